''' <summary>
''' 設定(PropIni: firstCare.ini, Upload.ini)、サービス色(color.ini)、cIniFile。
''' </summary>
Public Class IniTests
    Private ReadOnly dir As String = fc.aシステム関係.実行時のEXEパス()

    Public Sub New()
        試験環境.準備()
    End Sub

    ''' <summary>
    ''' Reads the file on disk to check what was actually written.
    ''' </summary>
    Private Function 行(ByVal name As String) As String()
        Return File.ReadAllLines(Path.Combine(dir, name))
    End Function

    <Fact>
    Public Sub PropIni_書いて読める_ファイルにも書かれる_フラグ()
        ' Setting a property writes through to the ini file under the keys checked below; True is
        ' stored as 1.
        PropIni.IniLoginUserName = "佐藤"
        PropIni.PrintOptionCalendar = True
        PropIni.JigyosyoRenkeiJissekiDefaultCheck = True
        Assert.Equal("佐藤", PropIni.IniLoginUserName)
        Assert.True(PropIni.PrintOptionCalendar)
        Assert.True(PropIni.IsJigyosyoRenkeiJissekiDefaultCheck())
        Assert.Contains("ユーザー名=佐藤", 行(PropIni.IniFileName))
        Assert.Contains("カレンダー印刷=1", 行(PropIni.IniFileName))
        PropIni.JigyosyoRenkeiJissekiDefaultCheck = False
        Assert.False(PropIni.IsJigyosyoRenkeiJissekiDefaultCheck())
        File.WriteAllLines(Path.Combine(dir, "Upload.ini"), {"[FTP]", "User=abc"})
        ' Section, key and file name are matched regardless of case.
        Assert.Equal("abc", PropIni.GetString("ftp", "USER", "upload.INI"))
    End Sub

    <Fact>
    Public Sub MSEE_ServerName_空はこのコンピュータ名_コンピュータ名は空で保存()
        ' Finally restores the test database setting for later tests.
        Try
            PropIni.MSEE_ServerName = "srv1"
            ' The name reads back upper-cased.
            Assert.Equal("SRV1", PropIni.MSEE_ServerName)
            ' The local machine name, in any case, is saved as an empty ds= and reads back as the
            ' upper-cased machine name.
            PropIni.MSEE_ServerName = LCase(Environment.MachineName)
            Assert.Contains("ds=", 行(PropIni.IniFileName))
            Assert.Equal(UCase(Environment.MachineName), PropIni.MSEE_ServerName)
        Finally
            PropIni.MSEE_ServerName = 試験環境.DbFile
        End Try
    End Sub

    <Fact>
    Public Sub 係数_全要支援_空や数値でなければ50_設定した値()
        ' Empty or non-numeric text falls back to 50; a set value reads back unchanged.
        PropIni.SetString("居宅介護支援", "全要支援の係数", "")
        Assert.Equal(50, PropIni.係数_全要支援)
        PropIni.SetString("居宅介護支援", "全要支援の係数", "abc")
        Assert.Equal(50, PropIni.係数_全要支援)
        PropIni.係数_全要支援 = 30
        Assert.Equal(30, PropIni.係数_全要支援)
    End Sub

    <Fact>
    Public Sub SetString_color_iniは拒否_メッセージとエラーログ_ファイルは変わらない()
        ' Empties log so the single error row is the first row.
        fc.AdoObj.ExecCmd("DELETE FROM [log]", False)
        Dim before As String = File.ReadAllText(Path.Combine(dir, PropIni.ColorIniName))
        Dim 画面 As New 画面操作
        画面.答えながら({"OK"}, Sub() PropIni.SetString("V3介護予防", "表示文字色", "0,0,0", "Color.ini"))
        Dim msg As String = "書き換え不可のファイルに対し、書き換えようとしました。 - Color.ini"
        Assert.Equal({msg}, 画面.メッセージ)
        fc.AdoObj.GetRs("SELECT [レベル], [操作内容], [メッセージ] FROM [log]")
        Assert.Equal({"E", "共通Ini SetString()", msg}, {fc.AdoObj.GetString("レベル"), fc.AdoObj.GetString("操作内容"), fc.AdoObj.GetString("メッセージ")})
        Assert.Equal(before, File.ReadAllText(Path.Combine(dir, PropIni.ColorIniName)))
    End Sub

    <Fact>
    Public Sub サービス色_color_iniから_透明度付き()
        ' The alpha given is used; without one the default 不透明 gives 255. Colors come from
        ' color.ini of the test setup.
        Assert.Equal(Color.FromArgb(128, 255, 128, 0), PropIni.SS_FaceColor(65, CType(128, en.定義_透明度)))
        Assert.Equal(Color.FromArgb(255, 255, 128, 0), PropIni.SS_FaceColor(15))
        Assert.Equal(Color.FromArgb(255, 0, 0, 255), PropIni.Get介護予防_文字色())
    End Sub

    <Fact>
    Public Sub cIniFile_書換はコメントと他の行を残す_キーとセクションの追加_大文字小文字を区別しない()
        Dim f As String = Path.GetTempFileName()
        ' Contains a leading comment, an inline comment after spaces, a key with spaces around
        ' "=", and an empty line.
        File.WriteAllLines(f, {"; 先頭", "[Main]", "Path=C:\x   ; 場所", "Count=3", "  Size = 10", "", "[Other]", "Name=abc"})
        Dim ini As New cIniFile(f)
        ' The inline comment and trailing spaces are cut from the value.
        Assert.Equal("C:\x", ini.GetString("MAIN", "path"))
        Assert.Equal(3, ini.GetInt("main", "COUNT"))
        Assert.Equal(10, ini.GetInt("main", "size"))
        ' A replaced value keeps the spacing and inline comment after it. A key written with
        ' spaces is rewritten as Size=20. A new key goes at the end of its section and a new
        ' section at the end of the file.
        ini.PutString("main", "PATH", "D:\y")
        ini.PutString("main", "Size", "20")
        ini.PutString("Other", "New", "1")
        ini.PutString("追加", "キー", "値")
        Assert.Equal({"; 先頭", "[Main]", "Path=D:\y   ; 場所", "Count=3", "Size=20", "", "[Other]", "Name=abc", "New=1", "[追加]", "キー=値"}, File.ReadAllLines(f))
        Assert.Equal("値", ini.GetString("追加", "キー"))
        File.Delete(f)
    End Sub

    <Fact>
    Public Sub cIniFile_ファイルがなければメッセージ_空と0_書けばファイルを作る()
        Dim f As String = Path.Combine(dir, "なし.ini")
        Dim ini As cIniFile = Nothing
        Dim 画面 As New 画面操作
        画面.答えながら({"OK"}, Sub() ini = New cIniFile(f))
        Assert.StartsWith("Ini File Open Error - ", 画面.メッセージ.Single())
        Assert.Equal("", ini.GetString("a", "b"))
        Assert.Equal(0, ini.GetInt("a", "b"))
        ' 書けない時のメッセージには答えず、失敗とする
        Call New 画面操作().答えながら({}, Sub() ini.PutString("a", "b", "c"))
        Assert.Equal({"[a]", "b=c"}, File.ReadAllLines(f))
        Assert.Equal("c", ini.GetString("a", "b"))
        File.Delete(f)
    End Sub
End Class
