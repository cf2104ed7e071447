''' <summary>
''' テーブル定義(mSchema): Data\CreateTable.SQL.V2、復旧時は Backup\。
''' </summary>
Public Class SchemaTests
    Implements IDisposable

    ''' <summary>
    ''' Backup folder next to the executable, created only by the tests that need it and removed in
    ''' Dispose.
    ''' </summary>
    Private ReadOnly backup As String = Path.Combine(fc.aシステム関係.実行時のEXEパス(), "Backup")
    ''' <summary>
    ''' Out values filled by Schema_GetColInf.
    ''' </summary>
    Private colType As String
    Private colLen As Integer

    ''' <summary>
    ''' Joins type and length with a space, so an unknown column gives " 0".
    ''' </summary>
    Private Function 列(ByVal tblName As String, ByVal colName As String) As String
        mSchema.Schema_GetColInf(tblName, colName, colType, colLen)
        Return colType & " " & colLen
    End Function

    <Fact>
    Public Sub 定義を読込み_版_列の型と長さ_CREATE文()
        Assert.True(mSchema.MakeSchemaList())
        ' The version read from the Data definition of the test setup.
        Assert.Equal("12", mSchema.DbVersion)
        Assert.Equal("varchar 6000", 列("log", "メッセージ"))
        Assert.Equal("int 0", 列("管理情報", "登録番号"))
        Assert.Equal(" 0", 列("管理情報", "なし"))
        ' Generated SQL puts each column on its own line separated by vbCr, with one leading space
        ' and no space before the comma.
        Assert.Equal("CREATE TABLE [dbo].[log] (" & vbCr &
                     " [日時] [datetime] NULL," & vbCr &
                     " [レベル] [varchar] (1) COLLATE Japanese_CI_AS NULL," & vbCr &
                     " [操作内容] [varchar] (100) COLLATE Japanese_CI_AS NULL," & vbCr &
                     " [メッセージ] [varchar] (6000) COLLATE Japanese_CI_AS NULL," & vbCr &
                     " [呼び出し元] [varchar] (100) COLLATE Japanese_CI_AS NULL," & vbCr &
                     " [ログ書込PC名] [varchar] (50) COLLATE Japanese_CI_AS NULL" & vbCr &
                     ") ON [PRIMARY]", mSchema.Schema_MakeCreateTableSQL("log"))
    End Sub

    <Fact>
    Public Sub 復旧はBackupから_次の通常の読込みはDataから_なければメッセージでFalse()
        Dim 画面 As New 画面操作
        Dim ok As Boolean = True
        画面.答えながら({"OK"}, Sub() ok = mSchema.MakeSchemaList(True))
        Assert.False(ok)
        Assert.StartsWith("データ定義体が見つかりません。処理を中断します。 - ", 画面.メッセージ.Single())

        Directory.CreateDirectory(backup)
        ' A minimal Backup definition; the test expects DbVersion "11" for its line $ Ver 4.11.0.
        File.WriteAllLines(Path.Combine(backup, "CreateTable.SQL.V2"),
                           {"$ Ver 4.11.0", "CREATE TABLE [dbo].[log] (", vbTab & "[メッセージ] [varchar] (100) COLLATE Japanese_CI_AS NULL", ") ON [PRIMARY]"})
        Assert.True(mSchema.MakeSchemaList(True))
        Assert.Equal("11", mSchema.DbVersion)
        Assert.Equal("CREATE TABLE [dbo].[log] (" & vbCr & " [メッセージ] [varchar] (100) COLLATE Japanese_CI_AS NULL" & vbCr & ") ON [PRIMARY]",
                     mSchema.Schema_MakeCreateTableSQL("log"))
        ' 列の参照は通常の読込みをするので、Data の定義に戻る
        Assert.Equal("varchar 6000", 列("log", "メッセージ"))
        ' DbVersion follows the reload as well.
        Assert.Equal("12", mSchema.DbVersion)
    End Sub

    <Fact>
    Public Sub 型は列名の後から読む_列でない行は列にしない()
        ' Types follow bracketed column names, one name contains parentheses, and constraint lines
        ' come after GO.
        Directory.CreateDirectory(backup)
        File.WriteAllLines(Path.Combine(backup, "CreateTable.SQL.V2"),
                           {"CREATE TABLE [dbo].[PrintLog] (",
                            vbTab & "[PrintDate] [datetime] NULL ,",
                            vbTab & "[備考(全角)] [varchar] (20) COLLATE Japanese_CI_AS NULL ,",
                            vbTab & "[PointID] [uniqueidentifier] NOT NULL",
                            ") ON [PRIMARY]", "GO",
                            "ALTER TABLE [dbo].[PrintLog] WITH NOCHECK ADD",
                            vbTab & "CONSTRAINT [PK_PrintLog] PRIMARY KEY CLUSTERED", vbTab & "(", vbTab & vbTab & "[PointID]", vbTab & ") ON [PRIMARY]", "GO"})
        Assert.True(mSchema.MakeSchemaList(True))
        ' Only columns inside CREATE TABLE are kept; [PointID] in the constraint block is ignored.
        ' The uniqueidentifier NOT NULL column gets DEFAULT(NEWID()) added.
        Assert.Equal("CREATE TABLE [dbo].[PrintLog] (" & vbCr &
                     " [PrintDate] [datetime] NULL," & vbCr &
                     " [備考(全角)] [varchar] (20) COLLATE Japanese_CI_AS NULL," & vbCr &
                     " [PointID] [uniqueidentifier] DEFAULT(NEWID()) NOT NULL" & vbCr &
                     ") ON [PRIMARY]", mSchema.Schema_MakeCreateTableSQL("PrintLog"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removing Backup makes later tests read from Data.
        If Directory.Exists(backup) Then Directory.Delete(backup, True)
    End Sub
End Class
