' Builds SQL value lists for IN clauses. Each Add appends a quoted, delimited value to a text
' buffer and records the raw value in a parallel array. Text then wraps the buffer as "[field] In
' (...)", optionally prefixed with " And ", and AddText_Ado fills it from every remaining row of a
' cAdo cursor. The raw array serves duplicate checks, Find and List.
Option Explicit On
Imports System.Text

Public Class cSqlString
    ' * 説明：SQL文字列を作成するクラス.

    Private mStr As StringBuilder
    Private mValList() As String

    Public Sub New()
        mStr = New StringBuilder
        ' ReDim to -1 makes an empty array, so UBound is -1 and the first Add grows it to index 0.
        ReDim mValList(-1)
    End Sub

    ' [Get] 値一覧(文字列はデフォルトシングルなし）
    Public ReadOnly Property List() As String()
        Get
            List = mValList
        End Get
    End Property

    ' [Get] 値なし？
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            IsEmpty = ("" = mStr.ToString)
        End Get
    End Property

    ' [Set] 追加
    Public Sub Add(ByVal 値 As String,
                   Optional ByVal 引用符 As String = "'",
                   Optional ByVal 区切り文字 As String = ",")
        ' 空文字なら何もしない.
        If 値 = "" Then Return

        ' 区切り文字付加.
        If mStr.Length > 0 Then mStr.Append(区切り文字)

        ' 引用符補正.
        Dim 閉じ引用符 As String
        ' An opening bracket gets its matching closer; any other quote string is reused on both
        ' sides, so "[" with "A" gives "[A]" and "'" gives 'A'.
        If 引用符 = "[" Then
            閉じ引用符 = "]"
        ElseIf 引用符 = "(" Then
            閉じ引用符 = ")"
        ElseIf 引用符 = "{" Then
            閉じ引用符 = "}"
        ElseIf 引用符 = "<" Then
            閉じ引用符 = ">"
        Else
            閉じ引用符 = 引用符
        End If

        ' 値一覧拡張.
        ReDim Preserve mValList(UBound(mValList) + 1)
        mValList(UBound(mValList)) = 値

        ' 引用符がシングルの時は値内のシングルを二重化する.
        Dim strVal As String = 値
        ' Doubling happens only for the single-quote default: "O'Neil" becomes 'O''Neil' in the
        ' text, while the list keeps O'Neil unescaped.
        If 引用符 = "'" Then strVal = Replace(値, "'", "''")

        ' 文字列連結.
        mStr.Append(引用符 & strVal & 閉じ引用符)

    End Sub
    Public Sub Add(ByVal 値 As String, ByVal is値重複なし As Boolean,
                   Optional ByVal 引用符 As String = "'",
                   Optional ByVal 区切り文字 As String = ",")
        If is値重複なし = False Then
            Add(値, 引用符, 区切り文字)
            Exit Sub
        End If

        ' Duplicates are checked against raw, unquoted values, so a value already added with a
        ' different quote still counts as present.
        Dim i As Integer = 0
        For i = 0 To mValList.Length - 1
            If 値 = mValList(i) Then Exit Sub
        Next i
        Add(値, 引用符, 区切り文字)

    End Sub
    Public Function AddText_Ado(ByVal adoObj As cAdo,
                       ByVal getStringFieldName As String,
                       Optional ByVal sqlFieldName As String = "",
                       Optional ByVal isAnd付加 As Boolean = True,
                       Optional ByVal 引用符 As String = "'",
                       Optional ByVal 区切り文字 As String = ",") As String
        ' * 機能：現在行を文字列化して追加し、「フィールド名 In (～)」形式のＷＨＥＲＥ句を取得する(最初はAnd付加).
        ' <<Input>
        '   getStringFieldName:  文字列化するフィールド名
        '   sqlFieldName:        ＳQL作成用フィールド名
        '   isAnd付加:           Andを最初に付加する
        '   引用符:              引用符.
        '   区切り文字:          区切り文字   
        ' <<Output>>             WHERE句.

        ' ＳQL作成用フィールド名がなければGetString()フィールド名で代用する.
        If "" = sqlFieldName Then sqlFieldName = getStringFieldName

        ' 文字列列挙＆MoveNext.
        While adoObj.EOF = False
            ' 文字列化.
            Add(adoObj.GetString(getStringFieldName), 引用符, 区切り文字)

            ' Every row is consumed, leaving the cursor at EOF; the plain Add is used, so values
            ' repeated across rows are added again.
            adoObj.MoveNext()
        End While

        ' WHERE句作成.
        Return Text(sqlFieldName, isAnd付加)
    End Function

    Public Function Find(ByVal 検索値 As String) As String
        Dim v As String
        For Each v In mValList
            If v = 検索値 Then Return v
        Next
        ' An empty string stands for no match.
        Return ""
    End Function

    ' 値がひとつでもあればWHERE句を取得する.
    Public Function Text(ByVal DBフィールド名 As String,
                         Optional ByVal isAnd付加 As Boolean = True,
                         Optional ByVal isフィールド名にカッコなし As Boolean = False) As String
        If mStr.Length = 0 Then Return ""

        If DBフィールド名 <> "" Then
            ' フィールド名にカッコ付加されていない時ONになるboolean.
            Dim is付加対象 As Boolean
            If isフィールド名にカッコなし Then
                is付加対象 = False
            Else
                ' [0]と文字の位置.
                is付加対象 = (Mid(DBフィールド名, 1, 1) <> "[")
            End If

            ' Mid with only a start of Len gives the last character, so brackets are added only
            ' when neither end already has one: "Code" becomes "[Code]", "[Code]" stays as it is.
            If is付加対象 And
            (Mid(DBフィールド名, Len(DBフィールド名)) <> "]") Then
                ' フィールド名にカッコが付加されていなければ付加する.
                DBフィールド名 = "[" & DBフィールド名 & "]"
            End If
        End If

        If DBフィールド名 = "" Then
            ' フィールド名がなければ括弧なし値一覧.
            Return mStr.ToString
        ElseIf isAnd付加 = True Then
            ' For example, after Add("A") and Add("B") with the field "Code", the result is " And
            ' [Code] In ('A','B')".
            Return " And " & DBフィールド名 & " In (" & mStr.ToString & ")"
        Else
            Return DBフィールド名 & " In (" & mStr.ToString & ")"
        End If
    End Function
    ' SQL文は取得しない文字列を取得する.
    Public Function TextExceptSQL() As String
        Return mStr.ToString
    End Function

End Class
