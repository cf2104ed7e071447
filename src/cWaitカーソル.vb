' Switches a form to the wait cursor and, by default, disables it for the lifetime of the object.
' Dispose undoes both changes, so the object is meant to wrap work in a Using block.
Option Explicit On
Public Class cWaitカーソル
    ' * 処理中モードの時はカーソル変更のみ.
    ' * 操作確認中モードの時は操作不能(強制)にする.
    Implements IDisposable
    ' * 処理中、マウスカーソルを変更するクラス.

    Private mForm As Form               '対象フォーム.
    Private mIsDisableForm As Boolean   'True:フォーム操作無効.

    ' * コンストラクタ.
    Public Sub New(ByVal formx As Form, Optional ByVal isFormDisable As Boolean = True)
        'カーソルを砂時計に変更する
        mForm = formx
        mForm.Cursor = Cursors.WaitCursor
        'フォーム操作できなくする.
        mIsDisableForm = isFormDisable
        If mIsDisableForm Then mForm.Enabled = False
    End Sub
    ' * デストラクタ.
    Private disposedValue As Boolean = False

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag turns repeat Dispose calls into no-ops; the cursor is reset to Default rather
        ' than to whatever cursor the form had before.
        If Not Me.disposedValue Then
            'カーソルを元に戻す
            mForm.Cursor = Cursors.Default
            'フォーム操作できるようにする
            If mIsDisableForm Then mForm.Enabled = True
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください. クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
