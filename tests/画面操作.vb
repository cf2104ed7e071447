Imports System.Reflection

''' <summary>
''' 利用者のように操作する。メッセージボックスには answers の順に答える。
''' </summary>
Friend Class 画面操作
    ''' <summary>
    ''' Text of each message box, in the order shown.
    ''' </summary>
    Public ReadOnly メッセージ As New List(Of String)
    ''' <summary>Form1 の時、各メッセージが出た時の一覧</summary>
    Public ReadOnly メッセージ時の一覧 As New List(Of String())
    Private form As Form1
    ''' <summary>
    ''' First exception from any guarded action, thrown again at the end of 答えながら.
    ''' </summary>
    Private 失敗 As Exception

    ''' <summary>一覧の各行を「印|ファイル名|古い日付|新しい日付」にして、文字コード順に並べて返す</summary>
    Public Shared Function 一覧(ByVal form As Form1) As String()
        ' Ordinal sorting makes the order independent of culture and of the ListView's own order.
        Return form.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>
    ''' Form1 を表示し、一覧の作成(Timer1)が済んだら 操作 を一度行う。
    ''' </summary>
    Public Sub 実行(ByVal answers As String(), ByVal 操作 As Action(Of Form1))
        form = New Form1
        ' Makes the action run once, although the waiting callback fires every 100 ms.
        Dim 操作済み As Boolean = False
        答えながら(answers, Sub() Application.Run(form),
                   Sub()
                       ' The form is shown and Timer1 has stopped, meaning the list is built.
                       If Not 操作済み AndAlso form.Visible AndAlso Not form.Timer1.Enabled Then
                           ' Tick の外で操作する(Mono の Timer は Tick の実行中は次の Tick を出さない)
                           操作済み = True
                           ' BeginInvoke queues the action to run after the current Tick handler
                           ' returns.
                           form.BeginInvoke(Sub() 守る(Sub() 操作(form)))
                       End If
                   End Sub)
    End Sub

    ''' <summary>
    ''' 本体 を実行し、その間に出たメッセージボックスに答える。メッセージがない時は 待ち時 を呼ぶ。
    ''' </summary>
    Public Sub 答えながら(ByVal answers As String(), ByVal 本体 As Action, Optional ByVal 待ち時 As Action = Nothing)
        Dim queue As New Queue(Of String)(answers)
        ' The run is bounded at 30 seconds. After that any open box is closed and a
        ' TimeoutException is recorded.
        Dim deadline As Date = Now.AddSeconds(30)
        ' 画面の処理で起きた例外は、ダイアログを出さずに失敗とする
        Dim onError As Threading.ThreadExceptionEventHandler = Sub(sender, e) 守る(Sub() Throw e.Exception)
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick,
                Sub() 守る(
                    Sub()
                        ' Message boxes are found by the type name of their form among the open
                        ' forms.
                        Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                        If Now > deadline Then
                            If box IsNot Nothing Then box.Close()
                            Throw New TimeoutException("画面操作が終わりません: " & String.Join(" / ", メッセージ))
                        ElseIf box IsNot Nothing Then
                            メッセージ.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                            ' Only 実行 sets form, so the list snapshot is taken for Form1 runs
                            ' only.
                            If form IsNot Nothing Then メッセージ時の一覧.Add(一覧(form))
                            ' When the answers run out, "(なし)" matches no button, so an unexpected
                            ' message makes the lookup fail.
                            Dim answer As String = If(queue.Count > 0, queue.Dequeue(), "(なし)")
                            Dim btn As Button = box.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = answer)
                            If btn Is Nothing Then Throw New InvalidOperationException("答えられないメッセージ: " & メッセージ.Last())
                            btn.PerformClick()
                        ElseIf 待ち時 IsNot Nothing Then
                            待ち時()
                        End If
                    End Sub)
            ' Added before the body starts, so exceptions in form event handlers are recorded
            ' instead of showing the default dialog.
            AddHandler Application.ThreadException, onError
            t.Start()
            本体()
            ' Removed after the body returns, so later tests are not affected.
            RemoveHandler Application.ThreadException, onError
        End Using
        ' Failures from the timer or the form are thrown here, wrapped around the first one.
        If 失敗 IsNot Nothing Then Throw New Exception("画面操作に失敗", 失敗)
    End Sub

    ''' <summary>
    ''' Keeps only the first failure and disposes the form, so Application.Run(form) ends and the
    ''' test can finish.
    ''' </summary>
    Private Sub 守る(ByVal action As Action)
        Try
            action()
        Catch ex As Exception
            失敗 = If(失敗, ex)
            If form IsNot Nothing Then form.Dispose()
        End Try
    End Sub
End Class
