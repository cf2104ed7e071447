' Compares files staged in a download folder beside the executable with their copies in the
' executable's own folder, lists both modification dates, and copies the newer ones over on
' request. Load starts a timer whose single tick builds three collections in the same order:
' relative paths, ViewItem records and ListView rows, so one index names the same file in all
' three. The update button copies flagged files, sets DialogResult to OK and closes. Closing joins
' fc.コマンドライン into one command and launches it when its first element names an existing file; the
' prompts are skipped after an update.
Imports VB = Microsoft.VisualBasic
Imports System.IO

Public Class Form1
    ''' <summary>
    ''' Subfolder under the executable's path that holds the staged files; every source path is
    ''' built from it.
    ''' </summary>
    Private 作業フォルダ名 As String = "download"
    Private FileMessageTxt As String = "message.txt"
    ''' <summary>
    ''' Paths relative to that folder, either "file" or "sub\file"; the same text also names the
    ''' destination under the executable's path.
    ''' </summary>
    Private 全ファイルリスト As New List(Of String)

    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Any close other than the one following a completed update asks first, and answering No
        ' cancels the close.
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            If MsgBox("終了しますか？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
            If "" <> fc.コマンドライン(0) AndAlso fc.fファイル関係.Isファイルが存在(fc.コマンドライン(0)) = True Then
                If MsgBox("ファーストケアを起動しますか？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
            End If
        End If
        ' Reached after an update or once the user agreed to both prompts. All elements are joined
        ' with single spaces, e.g. {"C:\a.exe", "/x"} gives "C:\a.exe /x".
        If fc.fファイル関係.Isファイルが存在(fc.コマンドライン(0)) = True Then
            Dim cmd_line As String = ""
            If 0 < fc.コマンドライン.Length Then
                For ii As Integer = 0 To fc.コマンドライン.Length - 1
                    If "" <> cmd_line Then
                        cmd_line += " "
                    End If
                    cmd_line += fc.コマンドライン(ii)
                Next
            End If
            fc.aシステム関係.プログラムの起動(cmd_line, False, AppWinStyle.NormalFocus)
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.FirstCare
        fc._Init()
        ' The scan runs in the timer's first tick rather than in Load, after fc._Init; the tick
        ' turns the timer off, so the scan happens once.
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' State for one row. oldDate stays Nothing, which is Date.MinValue, when no installed copy
    ''' exists.
    ''' </summary>
    Private Class ViewItem
        Public isUpdate As Boolean
        Public fileName As String
        Public oldDate As Date
        Public newDate As Date
    End Class
    Private ViewItemList As New List(Of ViewItem)

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Dim FileNames As String() = Nothing
        ' Files one level down are stored as "folder\file"; taking the text after the last
        ' backslash reduces "C:\app\download\sub" to "sub".
        For Each folderPath As String In fc.fファイル関係.フォルダ名の全取得(fc.aシステム関係.実行時のEXEパス() & "\" & 作業フォルダ名, "*.*")
            If "" = folderPath Then Continue For
            FileNames = fc.fファイル関係.ファイル名の全取得(folderPath, "*.*")
            For Each filePath As String In FileNames
                If "" = filePath Then Continue For
                全ファイルリスト.Add(Mid(folderPath, InStrRev(folderPath, "\") + 1) & "\" & System.IO.Path.GetFileName(filePath))
            Next
        Next
        FileNames = fc.fファイル関係.ファイル名の全取得(fc.aシステム関係.実行時のEXEパス() & "\" & 作業フォルダ名, "*.*")
        For Each filePath As String In FileNames
            If "" = filePath Then Continue For
            ' Skips any top-level file whose base name matches, ignoring case, the name 実行時のEXE名
            ' returns.
            If LCase(fc.aシステム関係.実行時のEXE名()) = LCase(Path.GetFileNameWithoutExtension(filePath)) Then Continue For
            全ファイルリスト.Add(Path.GetFileName(filePath))
        Next

        With ListView1
            .BeginUpdate()
            Dim itm As ViewItem
            Dim itmSub As System.Windows.Forms.ListViewItem.ListViewSubItem
            Dim fullPath As String
            For Each fileName As String In 全ファイルリスト
                With .Items
                    itm = New ViewItem
                    itm.fileName = fileName
                    itm.newDate = fc.fファイル関係.ファイルの更新日を取得(fc.aシステム関係.実行時のEXEパス() & "\" & 作業フォルダ名 & "\" & fileName)
                    itm.oldDate = Nothing
                    fullPath = fc.aシステム関係.実行時のEXEパス() & "\" & fileName
                    If fc.fファイル関係.Isファイルが存在(fullPath) = True Then itm.oldDate = fc.fファイル関係.ファイルの更新日を取得(fullPath)
                    ' A missing installed copy leaves oldDate at Date.MinValue, so any staged file
                    ' counts as newer. An equal or later installed date shows "－" and is not
                    ' copied.
                    If itm.oldDate < itm.newDate Then
                        itm.isUpdate = True
                        .Add("　◎")
                    Else
                        itm.isUpdate = False
                        .Add("　－")
                    End If
                    ViewItemList.Add(itm)
                    ' Subitems after the marker column are the file name, the installed date or a
                    ' no-file note, and the staged date.
                    With .Item(.Count - 1).SubItems
                        itmSub = New System.Windows.Forms.ListViewItem.ListViewSubItem
                        itmSub.Text = itm.fileName
                        .Add(itmSub)
                        itmSub = New System.Windows.Forms.ListViewItem.ListViewSubItem
                        If mAdo.isNullDate(itm.oldDate) Then
                            itmSub.Text = "--- ファイルなし ---"
                        Else
                            itmSub.Text = fc.d日付関係.西暦YMDHMS(itm.oldDate)
                        End If
                        .Add(itmSub)
                        itmSub = New System.Windows.Forms.ListViewItem.ListViewSubItem
                        itmSub.Text = fc.d日付関係.西暦YMDHMS(itm.newDate)
                        .Add(itmSub)
                    End With
                End With
            Next
            .EndUpdate()
        End With

        ' Returns at the first flagged file and leaves the update button enabled; the button is
        ' disabled only when nothing is flagged.
        For Each item As ViewItem In ViewItemList
            If item.isUpdate = True Then Exit Sub
        Next
        MsgBox("全て、最新です。")
        btn更新.Enabled = False
    End Sub

    Private Sub btnキャンセル_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnキャンセル.Click
        Me.Close()
    End Sub

    Private Sub btn更新_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn更新.Click
        If MsgBox("更新しますか？", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        ' Uses the row number to index 全ファイルリスト and ViewItemList, so it depends on the tick having
        ' added all three collections in step.
        For ii As Integer = 0 To ListView1.Items.Count - 1
            ' For "sub\a.dll", InStr returns 4, so Mid takes "sub". That folder is created under
            ' the executable's path before any copy into it.
            If InStr(全ファイルリスト(ii), "\") > 0 Then
                Dim folderPath As String = fc.aシステム関係.実行時のEXEパス() & "\" & Mid(全ファイルリスト(ii), 1, InStr(全ファイルリスト(ii), "\") - 1)
                If fc.fファイル関係.Isフォルダが存在(folderPath) = False Then
                    fc.fファイル関係.フォルダを作成(folderPath)
                End If
            End If
            If ViewItemList(ii).isUpdate = True Then
                fc.fファイル関係.ファイルを複写(fc.aシステム関係.実行時のEXEパス() & "\" & 作業フォルダ名 & "\" & 全ファイルリスト(ii), fc.aシステム関係.実行時のEXEパス() & "\" & 全ファイルリスト(ii))
                ' The row is replaced by a fresh item marked ●, and its subitems are rebuilt with
                ' the same texts the tick used.
                ListView1.Items(ii) = New ListViewItem("　●")
                With ListView1.Items(ii).SubItems
                    Dim itmSub As System.Windows.Forms.ListViewItem.ListViewSubItem
                    itmSub = New System.Windows.Forms.ListViewItem.ListViewSubItem
                    itmSub.Text = ViewItemList(ii).fileName
                    .Add(itmSub)
                    itmSub = New System.Windows.Forms.ListViewItem.ListViewSubItem
                    If mAdo.isNullDate(ViewItemList(ii).oldDate) Then
                        itmSub.Text = "--- ファイルなし ---"
                    Else
                        itmSub.Text = fc.d日付関係.西暦YMDHMS(ViewItemList(ii).oldDate)
                    End If
                    .Add(itmSub)
                    itmSub = New System.Windows.Forms.ListViewItem.ListViewSubItem
                    itmSub.Text = fc.d日付関係.西暦YMDHMS(ViewItemList(ii).newDate)
                    .Add(itmSub)
                End With
                ListView1.Refresh()
            End If
        Next
        MsgBox("更新しました。次に最新のファーストケアを起動します。")
        ' With OK set, FormClosing skips both prompts and goes straight to the launch.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Form1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Keeps the list sized to the form, with fixed margins of 40 and 88 pixels.
        ListView1.Width = Me.Width - 40
        ListView1.Height = Me.Height - 88
    End Sub
End Class
