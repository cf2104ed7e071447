Imports System.IO

''' <summary>
''' メインプログラムと共通の関数群
''' </summary>
Module fc

    ''' <summary>
    ''' プログラム名を除いたコマンドライン引数(半角空白で区切る)。引数がなければ要素0は ""。
    ''' </summary>
    Public コマンドライン As String()

    ''' <summary>データベース(通常処理用)</summary>
    Public AdoObj As New cAdo
    ''' <summary>データベース(採番・参照用)</summary>
    Public AdoObj_Seq As New cAdo

    ''' <summary>
    ''' Backing fields for IniFc and IniUpload. Each is created on the first property access and
    ''' then reused.
    ''' </summary>
    Private mIniFc As cIniFile
    Private mIniUpload As cIniFile

    ''' <summary>
    ''' 初期化。コマンドラインは最初の呼び出しで取り込む。
    ''' </summary>
    Public Sub _Init()
        ' Runs only while コマンドライン is Nothing, so a value assigned earlier is kept. Split on one
        ' space keeps empty items: "a  b" gives {"a", "", "b"}, and an empty command line gives
        ' {""}.
        If コマンドライン Is Nothing Then コマンドライン = Split(Command(), " ")
    End Sub

    ''' <summary>デバッガの下で動いている時だけTrue</summary>
    Public Function _IsDebug() As Boolean
        ' Debugger.IsAttached, so the result can change if a debugger attaches later.
        Return Debugger.IsAttached
    End Function

    ''' <summary>
    ''' 先頭の数値を返す。空文字やNothingは0。例えば "50) COLLATE ..." は50。
    ''' </summary>
    Public Function ToInt(ByVal v As Object) As Integer
        If v Is Nothing Then Return 0
        ' Val reads the leading number and stops at the first character it cannot parse: "50)
        ' COLLATE" gives 50 and "abc" gives 0. Fix drops the fraction toward zero, so "-3.7" gives
        ' -3, before CInt, which would otherwise round.
        Return CInt(Fix(Val(CStr(v))))
    End Function

    ''' <summary>EXEフォルダのfirstCare.ini(最初に使われた時に開く)</summary>
    Public ReadOnly Property IniFc() As cIniFile
        Get
            ' The path is the EXE folder with a backslash ensured at the end, plus
            ' PropIni.IniFileName.
            If mIniFc Is Nothing Then mIniFc = New cIniFile(s文字関係.AppendYenChar(aシステム関係.実行時のEXEパス()) & PropIni.IniFileName)
            Return mIniFc
        End Get
    End Property

    ''' <summary>EXEフォルダのUpload.ini(最初に使われた時に開く)</summary>
    Public ReadOnly Property IniUpload() As cIniFile
        Get
            ' Same lazy creation as IniFc, but with a fixed file name.
            If mIniUpload Is Nothing Then mIniUpload = New cIniFile(s文字関係.AppendYenChar(aシステム関係.実行時のEXEパス()) & "Upload.ini")
            Return mIniUpload
        End Get
    End Property

    ''' <summary>ファイル関係</summary>
    Public Class fファイル関係
        Public Shared Function Isファイルが存在(ByVal fileName As String) As Boolean
            ' File.Exists returns False for a path it cannot check, as well as for a missing file.
            Return File.Exists(fileName)
        End Function

        Public Shared Function Isフォルダが存在(ByVal folderName As String) As Boolean
            Return Directory.Exists(folderName)
        End Function

        Public Shared Sub フォルダを作成(ByVal folderName As String)
            ' CreateDirectory also creates missing parent folders and does nothing if the folder
            ' exists.
            Directory.CreateDirectory(folderName)
        End Sub

        ''' <summary>上書きで複写する。複写先の更新日は複写元と同じ。</summary>
        Public Shared Sub ファイルを複写(ByVal srcFileName As String, ByVal dstFileName As String)
            ' Overwriting is allowed. The copy then gets the source's last write time, so a later
            ' date comparison sees the two files as equal.
            File.Copy(srcFileName, dstFileName, True)
            File.SetLastWriteTime(dstFileName, File.GetLastWriteTime(srcFileName))
        End Sub

        Public Shared Function ファイルの更新日を取得(ByVal fileName As String) As Date
            ' Local time, to match the values compared and formatted elsewhere.
            Return File.GetLastWriteTime(fileName)
        End Function

        ''' <summary>フォルダ内のフォルダ名の一覧。各要素は「指定フォルダ\名前」。</summary>
        Public Shared Function フォルダ名の全取得(ByVal folderName As String, ByVal pattern As String) As String()
            ' A missing folder yields an empty array instead of an exception.
            If Not Directory.Exists(folderName) Then Return New String() {}
            ' Each result is rebuilt from the caller's folder text, a backslash and the bare name,
            ' so the prefix keeps the caller's spelling of the folder.
            Return Directory.GetDirectories(folderName, pattern).Select(Function(f) folderName & "\" & Path.GetFileName(f)).ToArray()
        End Function

        ''' <summary>フォルダ内のファイル名の一覧。各要素は「指定フォルダ\名前」。</summary>
        Public Shared Function ファイル名の全取得(ByVal folderName As String, ByVal pattern As String) As String()
            If Not Directory.Exists(folderName) Then Return New String() {}
            ' Same rebuilding as for folders, using the file names that match the pattern.
            Return Directory.GetFiles(folderName, pattern).Select(Function(f) folderName & "\" & Path.GetFileName(f)).ToArray()
        End Function
    End Class

    ''' <summary>システム関係</summary>
    Public Class aシステム関係
        ''' <summary>fcUpdater.exeのフォルダ(末尾の区切りなし)</summary>
        Public Shared Function 実行時のEXEパス() As String
            ' Folder of the assembly that contains module fc, without a trailing separator. IniFc
            ' and IniUpload add one with AppendYenChar.
            Return Path.GetDirectoryName(GetType(fc).Assembly.Location)
        End Function

        ''' <summary>fcUpdater.exeの名前(拡張子なし)</summary>
        Public Shared Function 実行時のEXE名() As String
            Return Path.GetFileNameWithoutExtension(GetType(fc).Assembly.Location)
        End Function

        ''' <summary>コマンドラインのプログラムを起動する</summary>
        Public Shared Sub プログラムの起動(ByVal commandLine As String, ByVal isWait As Boolean, ByVal style As AppWinStyle)
            ' Interaction.Shell. With isWait True the call blocks until the started program exits.
            Shell(commandLine, style, isWait)
        End Sub
    End Class

    ''' <summary>日付関係</summary>
    Public Class d日付関係
        Public Shared Function 西暦YMDHMS(ByVal d As Date) As String
            ' The "/" and ":" in the pattern are replaced by the current culture's separators; HH
            ' gives a 24-hour clock.
            Return Format(d, "yyyy/MM/dd HH:mm:ss")
        End Function
    End Class

    ''' <summary>文字関係</summary>
    Public Class s文字関係
        ''' <summary>末尾に「\」がなければ付ける</summary>
        Public Shared Function AppendYenChar(ByVal folderName As String) As String
            Return AddTail(folderName, "\")
        End Function

        ''' <summary>末尾にtailがなければ付ける</summary>
        Public Shared Function AddTail(ByVal s As String, ByVal tail As String) As String
            ' "C:\x" gives "C:\x\" and "C:\x\" is returned unchanged. A Nothing argument throws
            ' here.
            If s.EndsWith(tail) Then Return s
            Return s & tail
        End Function
    End Class

    ''' <summary>ネットワーク関係</summary>
    Public Class nネットワーク関係
        Public Shared Function コンピュータ名() As String
            Return Environment.MachineName
        End Function
    End Class

End Module
