Option Strict Off
Option Explicit On

Module PropLog

    ''' <summary>ログのための、情報蓄積</summary>
    Public gLogPoolData As New List(Of String)

    ''' <summary>
    ''' 情報
    ''' </summary>
    Public Const LOG_INFORMATION As String = "I"
    ''' <summary>
    ''' ファイル操作に関する情報
    ''' </summary>
    Public Const LOG_FILE As String = "F"
    ''' <summary>
    ''' 警告
    ''' </summary>
    Public Const LOG_WARNING As String = "W"
    ''' <summary>
    ''' エラー
    ''' </summary>
    Public Const LOG_ERROR As String = "E"
    ''' <summary>
    ''' 問題あり
    ''' </summary>
    Public Const LOG_SERIOUS As String = "S"

    ''' <summary>
    ''' ログを書き込み
    ''' </summary>
    Public Sub PutLog(ByVal level As String, ByVal action As String, ByVal msg As String, Optional ByVal funcName As String = "")
        ' The level is one of the one-letter LOG_ constants. Quotes in level, action, caller and PC name
        ' are doubled for the SQL literal. Quotes in msg become "&Q_", and msg is then cut to 5990
        ' by midByte's count.
        Dim sql As New System.Text.StringBuilder()
        '本来ならば、funcNameは関数を使ってSystem.Reflection.MethodBase.GetCurrentMethod().Nameからでも取得すべきなんだが・・・
        sql.Append("INSERT INTO log (")
        sql.Append("[日時],[レベル],[操作内容],[メッセージ],[呼び出し元],[ログ書込PC名]) VALUES(")
        '日付
        sql.Append("'" & Format(fc.AdoObj.GetObjDate(), "yyyy/MM/dd HH:mm:ss") & "'")
        'レベル
        sql.Append(",'" & Replace(level, "'", "''") & "'")
        '動作内容
        sql.Append(",'" & Replace(action, "'", "''") & "'")
        'msgの' → &Q_
        sql.Append(",'" & midByte(Replace(msg, "'", "&Q_"), 5990) & "'")
        '呼び出し元
        sql.Append(",'" & Replace(funcName, "'", "''") & "@" & Replace(PropRes.LoginUser, "'", "''") & "'")
        sql.Append(",'" & Replace(fc.AdoObj.ClientPCName, "'", "''") & "'")
        sql.Append(")")
        fc.AdoObj.ExecCmd(sql, False)
    End Sub

    ''' <summary>
    ''' Counts a character whose Asc is outside 0 to 255 as two. It stops before the character that
    ''' would exceed outLen. For example outLen 5 on "ab" plus two such characters keeps "ab" and
    ''' one of them, since the count reaches 4, then 6.
    ''' </summary>
    Public Function midByte(ByVal inVal As String, ByVal outLen As Long) As String
        Dim res As String = ""
        Dim j, i As Integer
        j = 0
        Dim tmp As String
        For i = 1 To Len(inVal)
            tmp = Mid(inVal, i, 1)
            If Asc(tmp) > 255 Or Asc(tmp) < 0 Then j += 1
            j += 1
            If outLen < j Then Exit For
            res = res & tmp
        Next i
        Return res
    End Function

    ''' <summary>
    ''' ログに書き込む
    ''' </summary>
    ''' <param name="pLogStr">ログに書き込む文字</param>
    ''' <param name="isKyosei">強制書き込み(1件ぐらい書き込んでも左程負荷はないと考える。)</param>
    Public Sub SqlLogPut(ByVal pLogStr As String, Optional ByVal isKyosei As Boolean = False)
    End Sub

End Module
