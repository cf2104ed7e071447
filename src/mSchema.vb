' Loads table and column definitions from a CREATE TABLE script beside the executable into the
' shared SchemaAllTables array, then answers column lookups and rebuilds CREATE TABLE statements
' from that array. MakeSchemaList reads the file and sets isInitFlag so that later normal calls
' skip the file. Schema_GetColInf loads on its own, but Schema_MakeCreateTableSQL reads the array
' as it stands, so a load must come first. The loader leaves slot 0 of the table array and of each
' column array unused, and readers of the columns start at index 1.
Option Explicit On 
Option Strict On

Imports System.IO

Module mSchema

    ''' <summary>
    ''' One parsed table; cols slot 0 stays empty, so its columns are cols(1) to cols(UBound).
    ''' </summary>
    Structure SCHEMA_TBLS
        Dim TableName As String     'テーブル名称
        Dim cols() As SCHEMA_COLS   'フィールド名称
    End Structure
    ''' <summary>
    ''' The loader sets colType only to "varchar", "int", "datetime" or "uniqueidentifier", or
    ''' leaves it empty.
    ''' </summary>
    Structure SCHEMA_COLS
        Dim colName As String
        Dim colType As String
        Dim colLen As Integer
    End Structure


    ''' <summary>
    ''' The loader leaves slot 0 empty, and Schema_GetColInf copies its last matched table there.
    ''' </summary>
    Public SchemaAllTables(0) As SCHEMA_TBLS
    Public DbVersion As String  'スキーマのVersion番号
    Public DbVerStatement As String  'スキーマのVersion

    ''' <summary>
    ''' A normal load sets this so later calls return at once; a recovery load clears it so the next
    ''' normal call reads the Data file again.
    ''' </summary>
    Private isInitFlag As Boolean = False

    ''' <summary>テーブル定義情報の初期化Sub</summary>
    Public Function MakeSchemaList(Optional ByVal isDataRecovery As Boolean = False) As Boolean

        ' A recovery load always rereads, even after a normal load has run.
        If isDataRecovery = False And isInitFlag = True Then Return True

        Dim cRec As Integer
        Dim iTable As Integer

        Dim FileDat() As String

        Dim tgtfilePath As String = fc.s文字関係.AppendYenChar(fc.aシステム関係.実行時のEXEパス) & "Data\" & "CreateTable.SQL.V2"
        If isDataRecovery Then
            tgtfilePath = fc.s文字関係.AppendYenChar(fc.aシステム関係.実行時のEXEパス) & "Backup\"
            ' When the check on the Backup folder path fails, the Backup copy of the script is
            ' read instead.
            If fc.fファイル関係.Isファイルが存在(tgtfilePath) = False Then
                '旧バージョンのテーブル定義情報の場合は
                tgtfilePath = fc.s文字関係.AppendYenChar(fc.aシステム関係.実行時のEXEパス) & "Backup\" & "CreateTable.SQL.V2"
            End If
        End If
        Try
            FileDat = System.IO.File.ReadAllLines(tgtfilePath, System.Text.Encoding.Default)
        Catch ex As Exception
            ' On failure the array, the version and the flag keep what an earlier load left.
            MsgBox("データ定義体が見つかりません。処理を中断します。 - " & tgtfilePath, MsgBoxStyle.Critical)
            Return False
        End Try
        ' 前回の読込みのテーブルは捨てる
        ReDim SchemaAllTables(0)

        For j As Integer = 0 To FileDat.Length - 1
            Dim strLine As String = FileDat(j)
            If Mid(strLine, 1, 6) = "$ Ver " Then
                Dim tmpDat() As String = Split(strLine, ".")
                ' Padding to four parts keeps tmpDat(1) valid on a line with no dot, where it is
                ' empty and so skipped; for "$ Ver 1.23.4" it is "23".
                ReDim Preserve tmpDat(3)
                If tmpDat(1) <> "" And IsNumeric(tmpDat(1)) = True Then
                    DbVersion = tmpDat(1)
                    DbVerStatement = strLine
                End If
            Else
                '=== テーブル情報のセット
                Dim strTableStart As String = UCase("CREATE TABLE [dbo].[")
                ' Both sides are upper-cased, so the match ignores case.
                If Mid(UCase(strLine), 1, Len(strTableStart)) = strTableStart Then
                    ' Tables start at index 1; a column line seen before any table line goes into
                    ' slot 0, because iTable is still 0.
                    iTable = UBound(SchemaAllTables) + 1
                    ReDim Preserve SchemaAllTables(iTable)
                    '*** テーブルのフィールド情報
                    cRec = 0
                    ' The new column array holds only the unused slot 0.
                    ReDim Preserve SchemaAllTables(iTable).cols(cRec)
                    ' Drops the 20-character prefix and the last three characters: "CREATE TABLE
                    ' [dbo].[Users] (" has 28 characters, so Mid takes 5 from position 21 and
                    ' gives "Users".
                    SchemaAllTables(iTable).TableName = Mid(strLine, Len(strTableStart) + 1, Len(strLine) - 4 - Len(strTableStart) + 1)
                End If

                '=== フィールド情報のセット
                ' 列の行は [列名] で始まる。型は列名の後ろから読む(名前やCONSTRAINTの int 等を型としない)
                Dim strType As String = ""
                If strLine.TrimStart().StartsWith("[") Then strType = LCase(Mid(strLine, InStr(strLine, "]") + 1))
                ' Matching is by substring, so a type such as bigint also counts as int, and
                ' nvarchar counts as varchar.
                If InStr(strType, "uniqueidentifier") > 0 Or _
                   InStr(strType, "varchar") > 0 Or _
                   InStr(strType, "int") > 0 Or _
                   InStr(strType, "datetime") > 0 Then
                    '*** テーブルのフィールド情報
                    cRec += 1
                    ReDim Preserve SchemaAllTables(iTable).cols(cRec)
                    ' Without the closing bracket the slot is still added, but its name and type
                    ' stay empty.
                    If InStr(strLine, "[") > 0 And InStr(strLine, "]") > 0 Then
                        SchemaAllTables(iTable).cols(cRec).colName = Mid(strLine, InStr(strLine, "[") + 1, InStr(strLine, "]") - InStr(strLine, "[") - 1)
                        If InStr(strType, "varchar") > 0 Then
                            SchemaAllTables(iTable).cols(cRec).colType = "varchar"
                            If InStr(strType, "(") > 0 And InStr(strType, ")") > 0 Then
                                ' The text after the type's first "(", such as "50) COLLATE ...",
                                ' goes to fc.ToInt. colLen stays 0 for every type other than varchar.
                                SchemaAllTables(iTable).cols(cRec).colLen = fc.ToInt(Mid(strType, InStr(strType, "(") + 1))
                            End If
                        ElseIf InStr(strType, "int") > 0 Then
                            SchemaAllTables(iTable).cols(cRec).colType = "int"
                        ElseIf InStr(strType, "datetime") > 0 Then
                            SchemaAllTables(iTable).cols(cRec).colType = "datetime"
                        ElseIf InStr(strType, "uniqueidentifier") > 0 Then
                            SchemaAllTables(iTable).cols(cRec).colType = "uniqueidentifier"
                        End If
                    End If
                End If
            End If
        Next

        If isDataRecovery Then
            isInitFlag = False
        Else
            isInitFlag = True
        End If
        Return True
    End Function

    ''' <summary>
    ''' Looks up colName in tblName, and both names must match exactly, case included. colType and
    ''' colLen come back as "" and 0 when either name is not found or the load failed; colName is
    ''' not changed.
    ''' </summary>
    Public Sub Schema_GetColInf(ByVal tblName As String, ByRef colName As String, ByRef colType As String, ByRef colLen As Integer)

        ' Reads the script on first use; after that this call returns at once.
        Call MakeSchemaList()

        colType = ""
        colLen = 0
        For jTable As Integer = 0 To UBound(SchemaAllTables)
            If SchemaAllTables(jTable).TableName = tblName Then
                For j As Integer = 1 To UBound(SchemaAllTables(jTable).cols)
                    If SchemaAllTables(jTable).cols(j).colName = colName Then
                        colType = SchemaAllTables(jTable).cols(j).colType
                        colLen = SchemaAllTables(jTable).cols(j).colLen
                        ' The structure copy into slot 0 shares the same cols array.
                        ' Schema_MakeCreateTableSQL starts at 1 and so never uses this copy.
                        SchemaAllTables(0) = SchemaAllTables(jTable)
                        Exit Sub
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>テーブル定義の一覧から指定されたテーブルのCREATE文を組み立てる</summary>
    ''' <param name="tblName">CREATE対象のテーブル名</param>
    ''' <returns>CREATEに必要なSQL文</returns>
    ''' <remarks> 現状は「データ型」が[int],[varchar],[datetime],[uniqueidentifier]のみ対応</remarks>
    Public Function Schema_MakeCreateTableSQL(ByVal tblName As String) As String
        Dim jTable As Integer
        ' No load happens here; with an unloaded list the loop does not run and "" is returned.
        For jTable = 1 To UBound(SchemaAllTables)
            If SchemaAllTables(jTable).TableName = tblName Then Exit For
        Next
        ' A loop that finds no match leaves jTable one past the last index, so an unknown table
        ' yields "".
        If jTable > UBound(SchemaAllTables) Then Return ""

        ' Lines are joined with vbCr alone. For Users with [Id] int and [Name] varchar(50), the
        ' lines are "CREATE TABLE [dbo].[Users] (", " [Id] [int] NULL,", " [Name] [varchar] (50)
        ' COLLATE Japanese_CI_AS NULL" and ") ON [PRIMARY]".
        Schema_MakeCreateTableSQL = "CREATE TABLE [dbo].[" & tblName & "] (" & vbCr
        For j As Integer = 1 To UBound(SchemaAllTables(jTable).cols)
            ' The comma goes before each column after the first, so none trails the last column.
            If j > 1 Then
                Schema_MakeCreateTableSQL = Schema_MakeCreateTableSQL & "," & vbCr
            End If
            ' Every column is nullable except uniqueidentifier, which becomes NOT NULL with a
            ' NEWID() default.
            If LCase(SchemaAllTables(jTable).cols(j).colType) = "varchar" Then
                Schema_MakeCreateTableSQL = Schema_MakeCreateTableSQL & " [" & _
                                                                        SchemaAllTables(jTable).cols(j).colName & "] [" & _
                                                                        "varchar" & "] (" & _
                                                                        SchemaAllTables(jTable).cols(j).colLen & ") COLLATE Japanese_CI_AS NULL"
            ElseIf LCase(SchemaAllTables(jTable).cols(j).colType) = "int" Then
                Schema_MakeCreateTableSQL = Schema_MakeCreateTableSQL & " [" & _
                                                                        SchemaAllTables(jTable).cols(j).colName & "] [int] NULL"
            ElseIf LCase(SchemaAllTables(jTable).cols(j).colType) = "datetime" Then
                Schema_MakeCreateTableSQL = Schema_MakeCreateTableSQL & " [" & _
                                                                        SchemaAllTables(jTable).cols(j).colName & "] [datetime] NULL"
            ElseIf LCase(SchemaAllTables(jTable).cols(j).colType) = "uniqueidentifier" Then
                Schema_MakeCreateTableSQL = Schema_MakeCreateTableSQL & " [" & _
                                                                        SchemaAllTables(jTable).cols(j).colName & "] [uniqueidentifier] DEFAULT(NEWID()) NOT NULL"
            End If
        Next
        Schema_MakeCreateTableSQL = Schema_MakeCreateTableSQL & vbCr & ") ON [PRIMARY]"

    End Function

End Module
