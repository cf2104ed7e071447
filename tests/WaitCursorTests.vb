''' <summary>
''' 待ちカーソル(cWaitカーソル)。
''' </summary>
Public Class WaitCursorTests
    <Fact>
    Public Sub 待ちカーソルでフォームは無効_Disposeで戻る()
        Using f As New Form
            ' Constructing it disables the form and shows the wait cursor until Dispose.
            Using w As New cWaitカーソル(f)
                Assert.False(f.Enabled)
                Assert.Equal(Cursors.WaitCursor, f.Cursor)
            End Using
            ' Dispose restores Enabled and the default cursor.
            Assert.True(f.Enabled)
            Assert.Equal(Cursors.Default, f.Cursor)
        End Using
    End Sub
End Class
