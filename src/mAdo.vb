''' <summary>
''' データベースの値の変換
''' </summary>
Module mAdo
    ''' <summary>日付が未設定(Dateの既定値)ならTrue</summary>
    Public Function isNullDate(ByVal d As Date) As Boolean
        ' Compares with the Date default, which cAdo.GetDate returns for a NULL column.
        Return d = Nothing
    End Function

    ''' <summary>Nothing/DBNullは0</summary>
    Public Function Null2Int(ByVal v As Object) As Integer
        ' Any other value goes through CInt, so a numeric string converts and a non-numeric one
        ' throws.
        If v Is Nothing OrElse IsDBNull(v) Then Return 0
        Return CInt(v)
    End Function
End Module
