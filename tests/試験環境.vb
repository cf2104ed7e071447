''' <summary>
''' EXEフォルダのfirstCare.ini、color.iniと、SQL Serverの代わりのSQLite(Mono.Data.Sqlite)のテーブルを一度だけ用意する。
''' iniは最初に使われた時に読込むので、iniを使う試験は先にこれを呼ぶ。
''' </summary>
Friend Module 試験環境
    Public Const DbFile As String = "FCTEST.DB"
    Private 済み As Boolean = False

    Public Sub 準備()
        ' The flag is set before any file work, so a call that fails partway through is not
        ' retried by later calls.
        If 済み Then Return
        済み = True
        File.WriteAllLines(Path.Combine(fc.aシステム関係.実行時のEXEパス(), PropIni.IniFileName),
                           {"; 試験用", "[MSEE]", "provider=Mono.Data.Sqlite", "ds=" & DbFile, "db="})
        File.WriteAllLines(Path.Combine(fc.aシステム関係.実行時のEXEパス(), PropIni.ColorIniName),
                           {"[サービス種類_15_通所介護]", "表面色=255,128,0", "[V3介護予防]", "表示文字色=0,0,255"})
        ' Removing the previous database first lets the plain CREATE TABLE statements below run
        ' without clashing with tables left by an earlier run.
        File.Delete(DbFile)
        For Each sql As String In {"CREATE TABLE [管理情報] ([登録番号] INTEGER, [前回バージョンアップ確認日時] TEXT, [データ更新情報_居宅計画書2移行_更新日] TEXT)",
                                   "CREATE TABLE [log] ([日時] TEXT, [レベル] TEXT, [操作内容] TEXT, [メッセージ] TEXT, [呼び出し元] TEXT, [ログ書込PC名] TEXT)",
                                   "CREATE TABLE [利用者] ([ID] TEXT)"}
            fc.AdoObj.ExecCmd(sql, False)
        Next
    End Sub
End Module
