''' <summary>
''' 更新画面の仕事(一覧、全て最新、更新、終了)。インストールフォルダはfcUpdater.exeのフォルダ(.ci/test が
''' 試験を動かす一時フォルダ)で、その download\ に新しいファイル、同じ日付のファイル、未インストールの
''' ファイル、下位フォルダのファイルを置く。
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' The update runs in the test executable's own folder, which is compared with its download
    ''' subfolder.
    ''' </summary>
    Private ReadOnly dir As String = fc.aシステム関係.実行時のEXEパス()
    ''' <summary>
    ''' Script launched as the main program; tests put it first in fc.コマンドライン and its arguments
    ''' after it.
    ''' </summary>
    Private ReadOnly stub As String = Path.Combine(dir, "mainprogram.sh")
    ''' <summary>スタブが起動の度に引数を一行書く</summary>
    Private ReadOnly record As String = Path.Combine(dir, "mainprogram.started")
    ''' <summary>
    ''' Files dated 旧日付 in the install folder are older than their download copies, so they are
    ''' listed as newer.
    ''' </summary>
    Private ReadOnly 旧日付 As Date = #1/1/2026 10:00:00 AM#
    Private ReadOnly 新日付 As Date = #2/1/2026 10:00:00 AM#
    ''' <summary>
    ''' Collects every message box text shown while the form runs.
    ''' </summary>
    Private ReadOnly 画面 As New 画面操作

    Public Sub New()
        ' Removes leftovers from a failed earlier run, then sets the single empty element that
        ' fc._Init gives for no arguments.
        Dispose()
        fc.コマンドライン = New String() {""}
    End Sub

    ''' <summary>
    ''' The last write time set here is what decides new or old.
    ''' </summary>
    Private Sub 置く(ByVal fileName As String, ByVal text As String, ByVal d As Date)
        Directory.CreateDirectory(Path.GetDirectoryName(fileName))
        File.WriteAllText(fileName, text)
        File.SetLastWriteTime(fileName, d)
    End Sub

    ''' <summary>
    ''' One older file, one with equal dates, one only in download, one in a download subfolder, and
    ''' a file named like the updater itself, which the list must leave out.
    ''' </summary>
    Private Sub 全部置く()
        置く(Path.Combine(dir, "更新.txt"), "旧", 旧日付)
        置く(Path.Combine(dir, "download", "更新.txt"), "新", 新日付)
        置く(Path.Combine(dir, "同じ.txt"), "旧", 新日付)
        置く(Path.Combine(dir, "download", "同じ.txt"), "新", 新日付)
        置く(Path.Combine(dir, "download", "新規.txt"), "新", 新日付)
        置く(Path.Combine(dir, "download", "追加", "下位.txt"), "新", 新日付)
        置く(Path.Combine(dir, "download", "fcUpdater.exe"), "自分", 新日付)
    End Sub

    ''' <summary>スタブのメインプログラムの起動記録(起動されなければNothing)</summary>
    Private Function 起動記録(ByVal seconds As Integer) As String
        ' Polls every 100 ms for about the given seconds. Once the record exists it waits 200 ms
        ' more so the stub can finish writing. Returns Nothing if nothing was started.
        For i As Integer = 1 To seconds * 10
            If File.Exists(record) Then
                Threading.Thread.Sleep(200)
                Return File.ReadAllText(record)
            End If
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub 一覧_新しいものに二重丸_なければファイルなし_自分は除く()
        全部置く()
        Dim rows As String() = Nothing
        画面.実行({"Yes"}, Sub(f)
                               ' Reads the list after it is built, then cancels; answering Yes to
                               ' the exit prompt closes the form.
                               rows = 画面操作.一覧(f)
                               f.btnキャンセル.PerformClick()
                           End Sub)
        ' Rows are in ordinal order of the whole line. ◎ marks a newer download file and － an
        ' unchanged one. A file missing from the install folder shows --- ファイルなし --- as its old
        ' date, and fcUpdater.exe is absent.
        Assert.Equal({"　◎|新規.txt|--- ファイルなし ---|2026/02/01 10:00:00",
                      "　◎|更新.txt|2026/01/01 10:00:00|2026/02/01 10:00:00",
                      "　◎|追加\下位.txt|--- ファイルなし ---|2026/02/01 10:00:00",
                      "　－|同じ.txt|2026/02/01 10:00:00|2026/02/01 10:00:00"}, rows)
    End Sub

    <Fact>
    Public Sub 全て最新_メッセージと更新開始の無効()
        置く(Path.Combine(dir, "同じ.txt"), "旧", 新日付)
        置く(Path.Combine(dir, "download", "同じ.txt"), "新", 新日付)
        ' Starts True, so the assertion fails if the action never runs.
        Dim enabled As Boolean = True
        画面.実行({"OK", "Yes"}, Sub(f)
                                     enabled = f.btn更新.Enabled
                                     f.btnキャンセル.PerformClick()
                                 End Sub)
        ' With nothing newer, the first message appears before the action runs.
        Assert.Equal({"全て、最新です。", "終了しますか？"}, 画面.メッセージ)
        Assert.False(enabled)
    End Sub

    <Fact>
    Public Sub 更新_新しいものを複写し黒丸_メインプログラムを引数付きで起動()
        全部置く()
        ' The first element is the program to start; the rest become its arguments.
        fc.コマンドライン = New String() {stub, "-a", "b"}
        画面.実行({"Yes", "OK"}, Sub(f) f.btn更新.PerformClick())
        Assert.Equal({"更新しますか？", "更新しました。次に最新のファーストケアを起動します。"}, 画面.メッセージ)
        ' Snapshot taken when the second message appeared: copied files now show ● instead of ◎.
        Assert.Equal({"　●|新規.txt|--- ファイルなし ---|2026/02/01 10:00:00",
                      "　●|更新.txt|2026/01/01 10:00:00|2026/02/01 10:00:00",
                      "　●|追加\下位.txt|--- ファイルなし ---|2026/02/01 10:00:00",
                      "　－|同じ.txt|2026/02/01 10:00:00|2026/02/01 10:00:00"}, 画面.メッセージ時の一覧(1))
        Assert.Equal("新", File.ReadAllText(Path.Combine(dir, "更新.txt")))
        ' The copy keeps the source's write time.
        Assert.Equal(新日付, File.GetLastWriteTime(Path.Combine(dir, "更新.txt")))
        Assert.Equal("新", File.ReadAllText(Path.Combine(dir, "新規.txt")))
        Assert.Equal("新", File.ReadAllText(Path.Combine(dir, "追加", "下位.txt")))
        ' A file with equal dates is not copied.
        Assert.Equal("旧", File.ReadAllText(Path.Combine(dir, "同じ.txt")))
        ' The stub wrote its arguments joined by a space, followed by a line feed.
        Assert.Equal("-a b" & vbLf, 起動記録(10))
    End Sub

    <Fact>
    Public Sub 終了_いいえで残り_はいでメインプログラムを起動()
        全部置く()
        fc.コマンドライン = New String() {stub}
        ' Answering No keeps the form open; Close asks again, Yes exits, and Yes to the launch
        ' prompt starts the stub.
        Dim 残った As Boolean = False
        画面.実行({"No", "Yes", "Yes"}, Sub(f)
                                             f.btnキャンセル.PerformClick()
                                             残った = f.Visible AndAlso Not f.IsDisposed
                                             f.Close()
                                         End Sub)
        Assert.True(残った)
        Assert.Equal({"終了しますか？", "終了しますか？", "ファーストケアを起動しますか？"}, 画面.メッセージ)
        ' Started with no arguments, so the record holds only a line feed.
        Assert.Equal(vbLf, 起動記録(10))
        ' Exiting copies no files.
        Assert.Equal("旧", File.ReadAllText(Path.Combine(dir, "更新.txt")))
    End Sub

    <Fact>
    Public Sub 終了_起動しないを選ぶと起動しない()
        全部置く()
        fc.コマンドライン = New String() {stub, "-a"}
        画面.実行({"Yes", "No"}, Sub(f) f.btnキャンセル.PerformClick())
        Assert.Equal({"終了しますか？", "ファーストケアを起動しますか？"}, 画面.メッセージ)
        ' Waits only 2 seconds, since no start is expected.
        Assert.Null(起動記録(2))
    End Sub

    ''' <summary>
    ''' Also called from the constructor. File.Delete does not throw for a missing file.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each name As String In {"更新.txt", "同じ.txt", "新規.txt", "mainprogram.started"}
            File.Delete(Path.Combine(dir, name))
        Next
        For Each name As String In {"追加", "download"}
            If Directory.Exists(Path.Combine(dir, name)) Then Directory.Delete(Path.Combine(dir, name), True)
        Next
    End Sub
End Class
