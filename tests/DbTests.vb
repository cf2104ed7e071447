''' <summary>
''' 管理情報の値(PropDB)、ログ(PropLog)、SQLのIn句(cSqlString)。データベースはfc.AdoObj/AdoObj_Seq(SQLite)。
''' </summary>
Public Class DbTests
    ''' <summary>
    ''' Each test starts with 管理情報 and log emptied. Because isErrMsg is False, a failing delete
    ''' throws instead of showing a message.
    ''' </summary>
    Public Sub New()
        試験環境.準備()
        fc.AdoObj.ExecCmd("DELETE FROM [管理情報]", False)
        fc.AdoObj.ExecCmd("DELETE FROM [log]", False)
    End Sub

    Private Function 一行(ByVal sql As String, ByVal ParamArray fields As String()) As String()
        ' Uses the second cAdo, so AdoObj's loaded rows are not replaced. Only the first row is
        ' read.
        fc.AdoObj_Seq.GetRs(sql)
        Return fields.Select(Function(f) fc.AdoObj_Seq.GetString(f)).ToArray()
    End Function

    <Fact>
    Public Sub 利用者Key_取得は次の番号_行がなければ0_設定で書込む()
        ' No row gives 0, a stored 41 gives 42, and setting 99 reads back as 100, so the getter
        ' returns the stored number plus one. It also accepts Nothing as its argument.
        Assert.Equal(0, PropDB.利用者Key_最大Seq番号_取得(fc.AdoObj_Seq))
        fc.AdoObj.ExecCmd("INSERT INTO [管理情報] ([登録番号]) VALUES (41)", False)
        Assert.Equal(42, PropDB.利用者Key_最大Seq番号_取得(Nothing))
        Assert.True(PropDB.利用者Key_最大Seq番号_設定(fc.AdoObj, 99))
        Assert.Equal(100, PropDB.利用者Key_最大Seq番号_取得(fc.AdoObj_Seq))
    End Sub

    <Fact>
    Public Sub バージョンアップ確認日付とPatch印_未設定は空_書いて読める()
        fc.AdoObj.ExecCmd("INSERT INTO [管理情報] ([登録番号]) VALUES (1)", False)
        ' Unset values read back as the Date default and as "".
        Assert.Equal(Nothing, PropDB.Isバージョンアップ確認メッセージ出力日付)
        Assert.Equal("", PropDB.Patch_島村_計画書2_移行)
        PropDB.Isバージョンアップ確認メッセージ出力日付 = #12/16/2026 10:20:30 AM#
        ' The single quote checks that such values are stored and read back unchanged.
        PropDB.Patch_島村_計画書2_移行 = "2026/12/16 O'Neil"
        Assert.Equal(#12/16/2026 10:20:30 AM#, PropDB.Isバージョンアップ確認メッセージ出力日付)
        Assert.Equal("2026/12/16 O'Neil", PropDB.Patch_島村_計画書2_移行)
    End Sub

    <Fact>
    Public Sub PutLog_一行_引用符は置換_呼び出し元は関数名アット利用者()
        PropRes.LoginUser = "山田"
        ' The quote in the message is expected in storage as &Q_s, and the caller field gets "@"
        ' and the login user appended.
        PropLog.PutLog(PropLog.LOG_ERROR, "保存", "It's", "Form1.Save")
        Dim row As String() = 一行("SELECT * FROM [log]", "日時", "レベル", "操作内容", "メッセージ", "呼び出し元", "ログ書込PC名")
        ' The timestamp must fall within the last minute.
        Assert.InRange(CDate(row(0)), Now.AddMinutes(-1), Now)
        Assert.Equal({"E", "保存", "It&Q_s", "Form1.Save@山田", Environment.MachineName}, row.Skip(1).ToArray())
        ' Exactly one row was written.
        fc.AdoObj_Seq.MoveNext()
        Assert.True(fc.AdoObj_Seq.EOF)
    End Sub

    <Fact>
    Public Sub PutLog_全角文字は二つと数えて切る()
        ' 1 half-width plus 3000 full-width characters keep 1 + 2994 × 2 = 5989 units. One more
        ' full-width character would pass the limit.
        PropLog.PutLog(PropLog.LOG_INFORMATION, "保存", "a" & New String("あ"c, 3000))
        Assert.Equal("a" & New String("あ"c, 2994), 一行("SELECT [メッセージ] FROM [log]", "メッセージ")(0))
    End Sub

    <Fact>
    Public Sub SqlString_In句_カッコと重複なしとAnd()
        Dim s As New cSqlString
        ' Without items the text is empty, not an empty In list.
        Assert.Equal("", s.Text("ID"))
        s.Add("a", True)
        s.Add("O'Neil", True)
        s.Add("a", True)
        ' With True, duplicates are skipped. Quotes are doubled, and the default form adds " And "
        ' and brackets the name. With False, the name is used as given.
        Assert.Equal(" And [ID] In ('a','O''Neil')", s.Text("ID"))
        Assert.Equal("[ID] In ('a','O''Neil')", s.Text("[ID]", False))
        ' Without the second argument a duplicate stays in List.
        s.Add("a")
        Assert.Equal({"a", "O'Neil", "a"}, s.List)
    End Sub

    <Fact>
    Public Sub SqlString_AddText_Adoは全行を読みEOFで終わる()
        fc.AdoObj.ExecCmd("DELETE FROM [利用者]", False)
        fc.AdoObj.ExecCmd("INSERT INTO [利用者] ([ID]) VALUES ('001'), ('002')", False)
        fc.AdoObj.GetRs("SELECT [ID] FROM [利用者] ORDER BY [ID]")
        ' Reads the ID column from the current row to the end, leaving AdoObj at EOF.
        Assert.Equal(" And [利用者ID] In ('001','002')", New cSqlString().AddText_Ado(fc.AdoObj, "ID", "利用者ID"))
        Assert.True(fc.AdoObj.EOF)
    End Sub
End Class
