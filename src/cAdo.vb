Imports System.Data.Common

''' <summary>
''' SQL Serverへのデータベースアクセス。接続はfirstCare.iniの[MSEE] ds, dbから作り、最初に使う時に開く。
''' [MSEE] providerがあれば、そのプロバイダ(不変名)で接続する。
''' </summary>
Public Class cAdo

    ''' <summary>
    ''' Opened once by Conn and then reused by every later query, update and command of this
    ''' instance.
    ''' </summary>
    Private mConn As DbConnection
    ''' <summary>読込んだ行と、フィールド名から列番号</summary>
    Private mRows As New List(Of Object())
    ''' <summary>
    ''' Maps each column name of the last GetRs result to its index in the row arrays. Lookups
    ''' ignore case, so GetString("id") finds column ID. A name that is not in the result makes the
    ''' lookup throw KeyNotFoundException.
    ''' </summary>
    Private mCols As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Index of the current row in mRows. GetRs resets it to 0, MoveNext advances it, and EOF turns
    ''' True once it reaches the row count.
    ''' </summary>
    Private mPos As Integer
    ''' <summary>GetRs_Updateのテーブル、Where句と、SetIntで設定したフィールド</summary>
    Private mUpdTable As String
    ''' <summary>
    ''' Either empty or " Where " plus the condition. Update appends it verbatim, so the update
    ''' touches the same rows that GetRs_Update read.
    ''' </summary>
    Private mUpdWhere As String
    ''' <summary>
    ''' Pending field values for Update. A second SetInt on the same field replaces the earlier
    ''' value. Keys use the default case-sensitive comparer, unlike mCols.
    ''' </summary>
    Private mUpdFields As New Dictionary(Of String, Object)

    ''' <summary>
    ''' Builds the connection string from the ini values and opens the connection on first use;
    ''' later calls return the same connection. Initial Catalog and Integrated Security are set only
    ''' when a database name is configured, so an empty name leaves only Data Source.
    ''' </summary>
    Private Function Conn() As DbConnection
        If mConn Is Nothing Then
            Dim provider As String = PropIni.GetString("MSEE", "provider")
            If provider = "" Then provider = "System.Data.SqlClient"
            Dim db As String = PropIni.MSEE_DbName
            Dim csb As New DbConnectionStringBuilder
            csb("Data Source") = PropIni.MSEE_ServerName
            If db <> "" Then
                csb("Initial Catalog") = db
                csb("Integrated Security") = True
            End If
            ' The factory is looked up by invariant name, so the provider must be registered with
            ' DbProviderFactories or GetFactory throws.
            mConn = DbProviderFactories.GetFactory(provider).CreateConnection()
            mConn.ConnectionString = csb.ConnectionString
            mConn.Open()
        End If
        Return mConn
    End Function

    ''' <summary>
    ''' Name of the machine running this program, taken from Environment.MachineName.
    ''' </summary>
    Public ReadOnly Property ClientPCName() As String
        Get
            Return fc.nネットワーク関係.コンピュータ名()
        End Get
    End Property

    ''' <summary>
    ''' Local clock of this machine, not the database server's.
    ''' </summary>
    Public Function GetObjDate() As Date
        Return Now
    End Function

    ''' <summary>SQLの結果を読込み、先頭行に位置づける</summary>
    Public Sub GetRs(ByVal sql As String)
        ' Everything from the previous result is dropped before the new query runs, including
        ' pending SetInt values and the update target. GetRs_Update sets mUpdTable again only
        ' after this call.
        mRows.Clear()
        mCols.Clear()
        mUpdFields.Clear()
        mUpdTable = ""
        mPos = 0
        Using cmd As DbCommand = Conn().CreateCommand()
            cmd.CommandText = sql
            Using rd As DbDataReader = cmd.ExecuteReader()
                ' Column names are recorded before any row is read. With duplicate names the later
                ' index wins.
                For i As Integer = 0 To rd.FieldCount - 1
                    mCols(rd.GetName(i)) = i
                Next
                ' Every row is copied into memory, so the reader and command are closed before
                ' GetRs returns. Callers then navigate with EOF and MoveNext only.
                While rd.Read()
                    ' The bound FieldCount - 1 gives exactly FieldCount elements for GetValues.
                    Dim vals(rd.FieldCount - 1) As Object
                    rd.GetValues(vals)
                    mRows.Add(vals)
                End While
            End Using
        End Using
    End Sub

    ''' <summary>更新用に、テーブルの全フィールドを読込む(条件 "" は全行)</summary>
    Public Sub GetRs_Update(ByVal tableName As String, ByVal where As String)
        ' Example: where "ID = 5" yields " Where ID = 5". It is used for the Select and again for
        ' the later Update. An empty where means the Update changes every row of the table.
        mUpdWhere = If(where = "", "", " Where " & where)
        GetRs("Select * From [" & tableName & "]" & mUpdWhere)
        ' Assigned after GetRs, because GetRs clears mUpdTable.
        mUpdTable = tableName
    End Sub

    Public ReadOnly Property EOF() As Boolean
        Get
            ' True straight after a query that returned no rows, since 0 >= 0.
            Return mPos >= mRows.Count
        End Get
    End Property

    Public Sub MoveNext()
        ' No bound check here. Reading after passing the end throws from the list indexer.
        mPos += 1
    End Sub

    Private Function GetValue(ByVal fieldName As String) As Object
        ' Reads from the current row, so calling it while EOF is True throws.
        Dim v As Object = mRows(mPos)(mCols(fieldName))
        ' DBNull becomes Nothing, so the typed getters can substitute their own defaults.
        If IsDBNull(v) Then Return Nothing
        Return v
    End Function

    Public Function GetString(ByVal fieldName As String) As String
        ' NULL reads as "". Other values go through CStr, so the number 5 becomes "5".
        Return CStr(If(GetValue(fieldName), ""))
    End Function

    Public Function GetInt(ByVal fieldName As String) As Integer
        ' NULL gives 0. CInt rounds a fractional value to the nearest even integer, so 2.5 gives
        ' 2.
        Return CInt(If(GetValue(fieldName), 0))
    End Function

    Public Function GetDate(ByVal fieldName As String) As Date
        ' NULL gives Nothing, which CDate turns into the Date default value; mAdo.isNullDate
        ' recognises that value.
        Return CDate(If(GetValue(fieldName), Nothing))
    End Function

    ''' <summary>
    ''' Changes the cached row, so later getters see the new value, and queues the value for Update.
    ''' Nothing reaches the database until Update runs.
    ''' </summary>
    Public Sub SetInt(ByVal fieldName As String, ByVal value As Integer)
        mRows(mPos)(mCols(fieldName)) = value
        mUpdFields(fieldName) = value
    End Sub

    ''' <summary>SetIntした値を、GetRs_Updateで読込んだ行に書込む</summary>
    Public Sub Update()
        ' Each pending field becomes a bracketed column set to a numbered parameter. Fields A and
        ' B give "Update [T] Set [A] = @p0, [B] = @p1" followed by mUpdWhere. The statement hits
        ' every row matched by the GetRs_Update condition, not only the current row.
        Using cmd As DbCommand = Conn().CreateCommand()
            Dim sets As New List(Of String)
            For Each fld As KeyValuePair(Of String, Object) In mUpdFields
                Dim prm As DbParameter = cmd.CreateParameter()
                prm.ParameterName = "@p" & sets.Count
                prm.Value = fld.Value
                cmd.Parameters.Add(prm)
                sets.Add("[" & fld.Key & "] = " & prm.ParameterName)
            Next
            cmd.CommandText = "Update [" & mUpdTable & "] Set " & Join(sets.ToArray(), ", ") & mUpdWhere
            cmd.ExecuteNonQuery()
        End Using
        ' Reached only after ExecuteNonQuery succeeds; if it throws, the values stay queued.
        mUpdFields.Clear()
    End Sub

    ''' <summary>SQLを実行する。isErrMsgがTrueなら、エラーはメッセージを出してFalseを返す。</summary>
    Public Function ExecCmd(ByVal sql As String, ByVal isErrMsg As Boolean) As Boolean
        ' When isErrMsg is False the exception filter does not match. The error then propagates to
        ' the caller instead of returning False.
        Try
            Using cmd As DbCommand = Conn().CreateCommand()
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception When isErrMsg
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Return False
        End Try
        Return True
    End Function

    Public Function ExecCmd(ByVal sql As System.Text.StringBuilder, ByVal isErrMsg As Boolean) As Boolean
        ' Runs the text built in the StringBuilder through the String overload.
        Return ExecCmd(sql.ToString(), isErrMsg)
    End Function

End Class
