' Reads and writes application settings kept in ini files, exposing fixed section and key names as
' typed properties and functions. Reads go through GetString, GetInt or GetLong, which route by
' file name to fc.IniFc, fc.IniUpload or a color.ini opened from the executable folder on first
' use. Writes go through SetString, which refuses the protected file names, compares the new value
' with the stored one, and writes only when they differ and the target is firstCare.ini. Boolean
' settings are stored as "1" or "はい" for true and an empty string for false. The colour getters
' map a service-type code to a section name and turn "R,G,B" text into a Color.
Option Strict Off
Option Explicit On

Module PropIni

    ''' <summary>
    ''' Default target of every reader and writer here. Routing compares against it exactly, so the
    ''' same name in different case is not routed to fc.IniFc.
    ''' </summary>
    Public Const IniFileName As String = "firstCare.ini"
    ''' <summary>
    ''' Read-only in this module: GetString opens it from the executable folder, and SetString
    ''' rejects it in any case.
    ''' </summary>
    Public Const ColorIniName As String = "color.ini"
    ''' <summary>
    ''' SetString refuses writes to this name. No reader here routes to it either, so GetString
    ''' returns an empty string for it.
    ''' </summary>
    Public Const PropertyIniName As String = "property.ini"
    ''' <summary>
    ''' Like property.ini, SetString refuses writes to it and GetString in this module does not read
    ''' it.
    ''' </summary>
    Public Const RenrakuIniName As String = "renrakuhyo.ini"
    ''' <summary>
    ''' リムーバブルドライブに書き込み可能かどうか
    ''' </summary>
    Public WriteRemovable As Boolean = False


#Region "変数定義"
    ''' <summary>SQLServer名称</summary>
    Private mDataSource As String = ""
    ''' <summary>SQLデータベース名称</summary>
    Private mDataBase As String = ""
    ''' <summary>SQLITimeOut秒数</summary>
    ''' <remarks>この変数を参照することは無い。</remarks>
    Private mIniTimeOut As Integer = 0
    Private mIsSetIniTimeOut As Boolean = False
    ''' <summary>EXEフォルダのcolor.ini(最初に読む時に開く)</summary>
    Private mIniColor As cIniFile
#End Region

#Region "変数定義(テキストファイル印刷)"
    Private mIniPrintTextOnlyFile As Boolean = False
    ''' <summary>ファイルのみ出力/イメージを表示する?</summary>
    Private mIsPrintTextOnlyFile As Boolean = False
    ''' <summary>印刷時のファイル名</summary>
    Public PrintTextFileName As String = ""
#End Region

#Region "iniファイルに文字列を書き込む"
    ''' <summary>
    ''' iniファイルに文字列を書き込む
    ''' </summary>
    ''' <param name="section">セクション名</param>
    ''' <param name="keyword">キーワード</param>
    ''' <param name="value">文字列</param>
    ''' <param name="iniPath">iniファイルのパス</param>
    Public Sub SetString(ByVal section As String, ByVal keyword As String, ByVal value As String, Optional ByVal iniPath As String = IniFileName)
        ' Writes only through fc.IniFc, so a value reaches disk only when iniPath is exactly
        ' IniFileName; the comparison is case-sensitive. The protected names are checked first and
        ' without regard to case.
        '保護している色情報を読み込むiniファイルが、アクセスされないか、念の為。
        If LCase(iniPath) = LCase(ColorIniName) Or _
            LCase(iniPath) = LCase(PropertyIniName) Or _
            LCase(iniPath) = LCase(RenrakuIniName) Then
            ' The message names the offending path so the caller can be traced from the dialog and
            ' the log entry.
            Dim errMsg As String = "書き換え不可のファイルに対し、書き換えようとしました。 - " & iniPath
            MsgBox(errMsg)
            ' Execution halts at Stop only when fc._IsDebug() returns true. Otherwise it goes
            ' straight on to logging.
            If fc._IsDebug() Then
                Stop
            End If
            ' The entry is logged at LOG_ERROR through PropLog.PutLog, which inserts a row into
            ' the log table. The sub then returns without touching any file.
            PropLog.PutLog(PropLog.LOG_ERROR, "共通Ini SetString()", errMsg)
            Exit Sub
        End If

        ' The current value is read first, so an unchanged value causes no write. For example,
        ' setting ds to "SRV" when the file already holds "SRV" does nothing. For Upload.ini the
        ' comparison runs, but nothing is written.
        Dim srcValue As String = GetString(section, keyword, iniPath)
        If srcValue <> value Then
            If iniPath = IniFileName Then
                fc.IniFc.PutString(section, keyword, value)
            End If
        End If

    End Sub
#End Region

#Region "iniファイルから文字列を読込む"
    ''' <summary>
    ''' iniファイルから文字列を読込む
    ''' </summary>
    ''' <param name="section">セクション名</param>
    ''' <param name="keyword">キーワード</param>
    ''' <param name="iniPath">iniファイルのパス</param>
    Public Function GetString(ByVal section As String, ByVal keyword As String, Optional ByVal iniPath As String = IniFileName) As String
        Dim rStr As String = ""
        ' Only firstCare.ini (exact case), Upload.ini and color.ini (any case) are read. Any other
        ' name returns an empty string.
        If iniPath = IniFileName Then
            rStr = fc.IniFc.GetString(section, keyword)
        ElseIf LCase(iniPath) = LCase("Upload.ini") Then
            rStr = fc.IniUpload.GetString(section, keyword)
        ElseIf LCase(iniPath) = LCase(ColorIniName) Then
            ' color.ini is opened once, on the first request, from the executable's folder, with
            ' AddTail making sure there is a trailing backslash. Later calls reuse the same
            ' mIniColor instance.
            If mIniColor Is Nothing Then mIniColor = New cIniFile(fc.s文字関係.AddTail(fc.aシステム関係.実行時のEXEパス(), "\") & iniPath)
            rStr = mIniColor.GetString(section, keyword)
        End If
        Return rStr
    End Function
#End Region

#Region "iniファイルからIntegerを読込む"
    ''' <summary>
    ''' iniファイルからIntegerを読込む。
    ''' デフォルトはfirstCare.iniから取得する。
    ''' </summary>
    ''' <param name="section">セクション名</param>
    ''' <param name="keyword">キーワード</param>
    ''' <param name="iniPath">iniファイルのパス</param>
    Public Function GetInt(ByVal section As String, ByVal keyword As String, Optional ByVal iniPath As String = IniFileName) As Integer
        ' Only the exact name firstCare.ini is read. Every other name, including color.ini and
        ' Upload.ini, returns 0.
        If iniPath = IniFileName Then
            Return fc.IniFc.GetInt(section, keyword)
        End If
        Return 0
    End Function
#End Region

#Region "iniファイルからLongを読込む"
    ''' <summary>
    ''' iniファイルからLongを読込む。
    ''' デフォルトはfirstCare.iniから取得する。
    ''' </summary>
    ''' <param name="section">セクション名</param>
    ''' <param name="keyword">キーワード</param>
    ''' <param name="iniPath">iniファイルのパス</param>
    Public Function GetLong(ByVal section As String, ByVal keyword As String, Optional ByVal iniPath As String = IniFileName) As Long
        If iniPath = IniFileName Then
            ' Uses the same Integer reader as GetInt, so the result is that Integer value widened
            ' to Long. Any other file name returns 0.
            Return fc.IniFc.GetInt(section, keyword)
        End If
        Return 0
    End Function
#End Region

#Region "プロパティ"

    ''' <summary>
    ''' ic2をネットワーク空間から起動する時に、
    ''' サーバー名やデータベース名は、
    ''' 別のiniファイルを読込んで接続する必要があります。
    ''' このサーバーのＩＰアクセスブロックの原因となるので。。
    ''' </summary>
    Public Property MSEE_ServerName() As String
        Get
            ' An empty ds falls back to this computer's name, so a blank setting means the local
            ' machine. The result is upper-cased either way; for example, ds=srv01 gives SRV01.
            If "" = GetString("MSEE", "ds", IniFileName) Then
                Return UCase(fc.nネットワーク関係.コンピュータ名())
            Else
                Return UCase(GetString("MSEE", "ds", IniFileName))
            End If
        End Get
        Set(ByVal Value As String)
            ' Setting the local computer's name, compared without regard to case, stores an empty
            ' ds instead, which the getter maps back to that name. Any other value is stored as
            ' given.
            If UCase(fc.nネットワーク関係.コンピュータ名()) = UCase(Value) Then
                SetString("MSEE", "ds", "", IniFileName)
            Else
                SetString("MSEE", "ds", Value, IniFileName)
            End If
        End Set
    End Property
    ''' <summary>
    ''' ic2をネットワーク空間から起動する時に、
    ''' サーバー名やデータベース名は、
    ''' 別のiniファイルを読込んで接続する必要があります。
    ''' このサーバーのＩＰアクセスブロックの原因となるので。。
    ''' </summary>
    Public Property MSEE_DbName() As String
        Get
            ' Upper-cased only when read. The setter stores the value exactly as passed.
            Return UCase(GetString("MSEE", "db", IniFileName))
        End Get
        Set(ByVal Value As String)
            SetString("MSEE", "db", Value, IniFileName)
        End Set
    End Property

    ''' <summary>
    ''' This and the next two properties pass the MSEE values through unchanged, with no defaulting
    ''' or case conversion.
    ''' </summary>
    Public Property IniLoginUserOption() As String
        Get
            Return PropIni.GetString("MSEE", "ユーザー名を記憶", IniFileName)
        End Get
        Set(ByVal Value As String)
            PropIni.SetString("MSEE", "ユーザー名を記憶", Value, IniFileName)
        End Set
    End Property

    Public Property IniLoginUserSimei() As String
        Get
            Return PropIni.GetString("MSEE", "ユーザー氏名", IniFileName)
        End Get
        Set(ByVal Value As String)
            PropIni.SetString("MSEE", "ユーザー氏名", Value, IniFileName)
        End Set
    End Property
    Public Property IniLoginUserName() As String
        Get
            Return PropIni.GetString("MSEE", "ユーザー名", IniFileName)
        End Get
        Set(ByVal Value As String)
            PropIni.SetString("MSEE", "ユーザー名", Value, IniFileName)
        End Set
    End Property

    Public Property IniLoginTimeOut() As Integer
        Get
            Return PropIni.GetInt("MSEE", "ログインタイムアウト秒数", IniFileName)
        End Get
        Set(ByVal Value As Integer)
            ' Zero is stored as an empty value rather than "0". For example, 30 writes "30" and 0
            ' writes "". Reading goes back through GetInt.
            If Value = 0 Then
                PropIni.SetString("MSEE", "ログインタイムアウト秒数", "", IniFileName)
            Else
                PropIni.SetString("MSEE", "ログインタイムアウト秒数", CStr(Value), IniFileName)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The point is built from two separate keys, X座標 and Y座標, in the 画面 section of firstCare.ini.
    ''' </summary>
    Public Property 起動時の座標() As System.Drawing.Point
        Get
            起動時の座標 = New System.Drawing.Point(PropIni.GetInt("画面", "X座標", IniFileName), PropIni.GetInt("画面", "Y座標", IniFileName))
        End Get
        Set(ByVal Value As System.Drawing.Point)
            ' The empty Then branch skips writing when both stored coordinates already match. If
            ' either one differs, both are passed to SetString, which still skips any key whose
            ' text is unchanged.
            If PropIni.GetInt("画面", "X座標", IniFileName) = Value.X AndAlso PropIni.GetInt("画面", "Y座標", IniFileName) = Value.Y Then
            Else
                PropIni.SetString("画面", "X座標", CStr(Value.X), IniFileName)
                PropIni.SetString("画面", "Y座標", CStr(Value.Y), IniFileName)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns true unless PropRes reports IsTokuyo or IsSeikatuKaigo. No ini setting is consulted.
    ''' </summary>
    Public Function IsJigyosyoRenkei() As Boolean
        If PropRes.IsTokuyo Or PropRes.IsSeikatuKaigo Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 実績送信時、被保を自動チェックをつけるかどうか。
    ''' true-ON
    ''' false-Off
    ''' </summary>
    Public Function IsJigyosyoRenkeiJissekiDefaultCheck() As Boolean
        ' Any non-empty text counts as on. Otherwise the function ends without a Return and yields
        ' False, the Boolean default.
        Dim s As String = PropIni.GetString("FC_CENTER", "実績受信時自動チェック", IniFileName)
        If s <> "" Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' 実績送信時、被保を自動チェックをつけるかどうか。
    ''' </summary>
    ''' <remarks>プロパティの新設はお手間をかけさせるので関数を使用している。</remarks>
    Public WriteOnly Property JigyosyoRenkeiJissekiDefaultCheck() As Boolean
        Set(ByVal value As Boolean)
            Dim s As String
            ' Stores "1" for true and an empty string for false, which matches the non-empty test
            ' in the reader. iniPath is left at its default, firstCare.ini.
            If value Then
                s = "1"
            Else
                s = ""
            End If
            PropIni.SetString("FC_CENTER", "実績受信時自動チェック", s)
        End Set
    End Property

    ''' <summary>
    ''' 提供票を自動送信するリストであれば、true
    ''' </summary>
    Public Function IsJigyosyoRenkeiDefaultSosinTeikyohyo() As Boolean
        ' Follows the same non-empty rule as the other FC_CENTER flags and falls through to False
        ' when the key is empty.
        Dim tmp As String = PropIni.GetString("FC_CENTER", "自動_提供票送信対象", IniFileName)
        If tmp <> "" Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' Write side of IsJigyosyoRenkeiDefaultSosinTeikyohyo: it stores "1" or "" under the same key.
    ''' </summary>
    Public WriteOnly Property JigyosyoRenkeiDefaultSosinTeikyohyo() As Boolean
        Set(ByVal value As Boolean)
            Dim s As String
            If value Then
                s = "1"
            Else
                s = ""
            End If
            PropIni.SetString("FC_CENTER", "自動_提供票送信対象", s)
        End Set
    End Property
    ''' <summary>
    ''' Any non-empty 自動_実績報告送信対象 value returns true. An empty value falls through to False.
    ''' </summary>
    Public Function IsJigyosyoRenkeiDefaultSosinJisseki() As Boolean
        Dim s As String = PropIni.GetString("FC_CENTER", "自動_実績報告送信対象", IniFileName)
        If s <> "" Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' Write side of IsJigyosyoRenkeiDefaultSosinJisseki, with the same "1" or "" encoding.
    ''' </summary>
    Public WriteOnly Property JigyosyoRenkeiDefaultSosinJisseki() As Boolean
        Set(ByVal value As Boolean)
            Dim s As String
            If value Then
                s = "1"
            Else
                s = ""
            End If
            PropIni.SetString("FC_CENTER", "自動_実績報告送信対象", s)
        End Set
    End Property


    ''' <summary>
    ''' Reads the DEBUG section. Any non-empty text turns it on, otherwise the result is the default
    ''' False.
    ''' </summary>
    Public Function IsJigyosyoRenkeiDebug() As Boolean
        Dim s As String = PropIni.GetString("DEBUG", "事業所連携DEBUG", IniFileName)
        If s <> "" Then
            Return True
        End If
    End Function

#Region "請求オプション"

    ''' <summary>
    ''' Only a setter for this key exists in this module. True stores "はい" and false clears the
    ''' value.
    ''' </summary>
    Public Sub 請求オプション_伝送による請求(ByVal RHS As Boolean)
        If RHS Then
            PropIni.SetString("請求情報", "伝送による請求", "はい", IniFileName)
        Else
            PropIni.SetString("請求情報", "伝送による請求", "", IniFileName)
        End If
    End Sub

    ''' <summary>
    ''' The overload with no arguments reads the key and the one-argument overload writes it,
    ''' standing in for a property.
    ''' </summary>
    Public Function 請求オプション_FDまたはMO() As String
        Return PropIni.GetString("請求情報", "FDまたはMO時のドライブ", IniFileName)
    End Function
    Public Sub 請求オプション_FDまたはMO(ByVal RHS As String)
        PropIni.SetString("請求情報", "FDまたはMO時のドライブ", RHS, IniFileName)
    End Sub

    ''' <summary>
    ''' Same read and write overload pattern as the FD/MO drive, under its own key.
    ''' </summary>
    Public Function 請求オプション_包括支援センター_FDまたはMO() As String
        Return PropIni.GetString("請求情報", "包括支援センター用FDまたはMO時のドライブ", IniFileName)
    End Function
    Public Sub 請求オプション_包括支援センター_FDまたはMO(ByVal RHS As String)
        PropIni.SetString("請求情報", "包括支援センター用FDまたはMO時のドライブ", RHS, IniFileName)
    End Sub

    ''' <summary>
    ''' Any non-empty text counts as true, not only the "はい" that the setter writes.
    ''' </summary>
    Public Function 請求オプション_ファイル分割() As Boolean
        Dim s As String = PropIni.GetString("請求情報", "FDまたはMO時のファイル分割", IniFileName)
        If s = "" Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub 請求オプション_ファイル分割(ByVal RHS As Boolean)
        If RHS Then
            PropIni.SetString("請求情報", "FDまたはMO時のファイル分割", "はい", IniFileName)
        Else
            PropIni.SetString("請求情報", "FDまたはMO時のファイル分割", "", IniFileName)
        End If
    End Sub

    Public Function 時間調整_分数() As Double
        Dim wk As String = PropIni.GetString("Debug", "当日の時間調整", IniFileName)
        Dim ret As Double = 0
        ' Turns a time-of-day string into minutes past midnight; for example, "1:30" gives 90.
        ' Empty text or text that is not a date leaves the result at 0.
        If "" <> wk AndAlso IsDate(wk) Then
            ret = DateDiff(DateInterval.Minute, CDate("0:00"), CDate(wk))
        End If
        Return ret
    End Function
    Public Property 週当たりの常勤換算時間数() As Double
        Get
            Dim wk As String = GetString("居宅介護支援", "週当たりの常勤換算時間数", IniFileName)
            Dim tmp As Double
            ' Missing or non-numeric text falls back to 40. Otherwise Val parses it, so "37.5"
            ' gives 37.5.
            If "" = wk OrElse Not IsNumeric(wk) Then
                tmp = 40
            Else
                tmp = Val(wk)
            End If
            Return tmp
        End Get
        Set(ByVal Value As Double)
            PropIni.SetString("居宅介護支援", "週当たりの常勤換算時間数", CStr(Value), IniFileName)
        End Set
    End Property
    Public Property 係数_全要支援() As Integer
        Get
            Dim wk As String = GetString("居宅介護支援", "全要支援の係数", IniFileName)
            Dim tmp As Integer
            ' Missing or non-numeric text falls back to 50. Otherwise fc.ToInt converts it.
            If "" = wk OrElse Not IsNumeric(wk) Then
                tmp = 50
            Else
                tmp = fc.ToInt(wk)
            End If
            Return tmp
        End Get
        Set(ByVal Value As Integer)
            PropIni.SetString("居宅介護支援", "全要支援の係数", CStr(Value), IniFileName)
        End Set
    End Property
    Public Property 係数_暫定_要介護() As Integer
        Get
            Dim wk As String = GetString("居宅介護支援", "暫定要介護の係数", IniFileName)
            Dim tmp As Integer
            ' Missing or non-numeric text falls back to 20 and is otherwise converted with
            ' fc.ToInt.
            If "" = wk OrElse Not IsNumeric(wk) Then
                tmp = 20
            Else
                tmp = fc.ToInt(wk)
            End If
            Return tmp
        End Get
        Set(ByVal Value As Integer)
            PropIni.SetString("居宅介護支援", "暫定要介護の係数", CStr(Value), IniFileName)
        End Set
    End Property
    Public Property 係数_暫定_要支援() As Integer
        Get
            Dim wk As String = GetString("居宅介護支援", "暫定要支援の係数", IniFileName)
            Dim tmp As Integer
            ' Missing or non-numeric text falls back to 10 and is otherwise converted with
            ' fc.ToInt.
            If "" = wk OrElse Not IsNumeric(wk) Then
                tmp = 10
            Else
                tmp = fc.ToInt(wk)
            End If
            Return tmp
        End Get
        Set(ByVal Value As Integer)
            PropIni.SetString("居宅介護支援", "暫定要支援の係数", CStr(Value), IniFileName)
        End Set
    End Property
#End Region

#Region "サービス種類と色"
    ''' <summary>
    ''' Maps a service-type code to the section suffix used in color.ini, so related codes share one
    ''' colour entry. For example, 62 gives "12_訪問入浴", and the section read becomes
    ''' "サービス種類_12_訪問入浴". Any code not listed shares "99_その他".
    ''' </summary>
    Private Function getServiceSyuruiName(ByVal serviceSyurui As Integer) As String
        Select Case serviceSyurui
            Case 11, 61, 71
                Return "11_訪問介護"
            Case 12, 62
                Return "12_訪問入浴"
            Case 13, 63
                Return "13_訪問看護"
            Case 14, 64
                Return "14_訪問リハ"
            Case 15, 65, 72, 74
                Return "15_通所介護"
            Case 16, 66
                Return "16_通所リハ"
            Case 17, 67
                Return "17_用具貸与"
            Case 21, 24
                Return "21_短期生活"
            Case 22, 25
                Return "22_短期老健"
            Case 23, 26
                Return "23_短期医療"
            Case 31, 34
                Return "31_療養指導"
            Case 32, 37
                Return "32_痴呆共同"
            Case 33, 35
                Return "33_特定施設"
            Case 38, 39
                Return "38_GH短期"
            Case 43, 46
                Return "43_サービス計画"
            Case 51
                Return "51_老人福祉施設"
            Case 73, 75
                Return "73_小規模多機能"
            Case Else
                Return "99_その他"
        End Select
    End Function

    Public Function ToRGB(ByVal s As String, ByVal 透明度 As Integer) As System.Drawing.Color
        ' Expects "R,G,B" text; for example, "255,128,0" with alpha 255 gives Color
        ' ARGB(255,255,128,0). Text with fewer than three comma-separated parts makes the index
        ' access throw, parts beyond the third are ignored, and FromArgb throws if any component
        ' is outside 0 to 255.
        Dim rgbs() As String = Split(s, ",")
        Return System.Drawing.Color.FromArgb(透明度, fc.ToInt(rgbs(0)), fc.ToInt(rgbs(1)), fc.ToInt(rgbs(2)))
    End Function
    ''' <summary>
    ''' サービス色_表面色
    ''' </summary>
    Public Function SS_FaceColor(ByVal serviceSyurui As Integer, Optional ByVal 透明度 As en.定義_透明度 = en.定義_透明度.不透明) As System.Drawing.Color
        ' Builds the section name from the service-type code, reads 表面色 from color.ini, and
        ' applies the requested alpha, which defaults to 不透明.
        Dim s As String = PropIni.GetString("サービス種類_" & getServiceSyuruiName(serviceSyurui), "表面色", ColorIniName)
        Return ToRGB(s, 透明度)
    End Function
    ''' <summary>
    ''' サービス色_ブライトシャドウ色
    ''' </summary>
    Public Function SS_BrightShadowColor(ByVal serviceSyurui As Integer, Optional ByVal 透明度 As en.定義_透明度 = en.定義_透明度.不透明) As System.Drawing.Color
        ' Same lookup as SS_FaceColor, but reads the 明影色 key.
        Dim s As String = PropIni.GetString("サービス種類_" & getServiceSyuruiName(serviceSyurui), "明影色", ColorIniName)
        Return ToRGB(s, 透明度)
    End Function
    ''' <summary>
    ''' サービス色_ダークシャドウ色
    ''' </summary>
    Public Function SS_DarkShadowColor(ByVal serviceSyurui As Integer, Optional ByVal 透明度 As en.定義_透明度 = en.定義_透明度.不透明) As System.Drawing.Color
        ' Same lookup as SS_FaceColor, but reads the 暗影色 key.
        Dim s As String = PropIni.GetString("サービス種類_" & getServiceSyuruiName(serviceSyurui), "暗影色", ColorIniName)
        Return ToRGB(s, 透明度)
    End Function
    ''' <summary>
    ''' サービス色_文字色1
    ''' </summary>
    Public Function SS_Text1Color(ByVal serviceSyurui As Integer, Optional ByVal 透明度 As en.定義_透明度 = en.定義_透明度.不透明) As System.Drawing.Color
        ' Same lookup as SS_FaceColor, but reads the 文字色1 key.
        Dim s As String = PropIni.GetString("サービス種類_" & getServiceSyuruiName(serviceSyurui), "文字色1", ColorIniName)
        Return ToRGB(s, 透明度)
    End Function
    ''' <summary>
    ''' サービス色_文字色2
    ''' </summary>
    Public Function SS_Text2Color(ByVal serviceSyurui As Integer, Optional ByVal 透明度 As Integer = en.定義_透明度.不透明) As System.Drawing.Color
        ' Unlike the other colour getters, this one takes the alpha as a plain Integer with a
        ' default of 不透明 (255).
        Dim s As String = PropIni.GetString("サービス種類_" & getServiceSyuruiName(serviceSyurui), "文字色2", ColorIniName)
        Return ToRGB(s, 透明度)
    End Function

#End Region

#Region "ケアカレンダー(V4)介護予防"
    Public Function Get介護予防_文字色() As System.Drawing.Color
        Dim s As String = PropIni.GetString("V3介護予防", "表示文字色", ColorIniName)
        ' Always fully opaque, since alpha is fixed at 不透明.
        Return ToRGB(s, en.定義_透明度.不透明)
    End Function
#End Region

#Region "ケアカレンダー(V4)他事業所"
    Public Function Get他事業所_背景色() As System.Drawing.Color
        ' Reads from the V3他支援事業所 section of color.ini and always returns an opaque colour.
        Dim s As String = PropIni.GetString("V3他支援事業所", "背景色", ColorIniName)
        Return ToRGB(s, en.定義_透明度.不透明)
    End Function
#End Region

#Region "ケアカレンダー(V4)請求ロック中"
    ''' <summary>
    ''' Colour for entries that cannot be selected on the billing screen, read from V3請求画面 and
    ''' returned opaque.
    ''' </summary>
    Public Function Get請求_選択不可色() As System.Drawing.Color
        Dim s As String = PropIni.GetString("V3請求画面", "選択不可色", ColorIniName)
        Return ToRGB(s, en.定義_透明度.不透明)
    End Function
    ''' <summary>
    ''' Colour for selected entries, read from the same V3請求画面 section and also returned opaque.
    ''' </summary>
    Public Function Get請求_選択色() As System.Drawing.Color
        Dim s As String = PropIni.GetString("V3請求画面", "選択色", ColorIniName)
        Return ToRGB(s, en.定義_透明度.不透明)
    End Function
#End Region

#Region "印刷オプション"
    ''' <summary>カレンダー印刷</summary>
    Public Property PrintOptionCalendar() As Boolean
        Get
            ' Only the exact text "1" reads as true, unlike the FC_CENTER flags, where any
            ' non-empty text counts. The setter writes "1" or an empty string.
            Return "1" = PropIni.GetString("印刷オプション", "カレンダー印刷", IniFileName)
        End Get
        Set(ByVal Value As Boolean)
            Dim s As String = ""
            If Value Then s = "1"
            PropIni.SetString("印刷オプション", "カレンダー印刷", s, IniFileName)
        End Set
    End Property
    ''' <summary>利用者確認欄</summary>
    Public Property PrintOptionStamp() As Boolean
        Get
            Return "1" = PropIni.GetString("印刷オプション", "利用者確認欄", IniFileName)
        End Get
        Set(ByVal Value As Boolean)
            Dim s As String = ""
            If Value Then s = "1"
            PropIni.SetString("印刷オプション", "利用者確認欄", s, IniFileName)
        End Set
    End Property
    ''' <summary>事業者数分印刷</summary>
    Public Property PrintOptionJigyosyaSuCopies() As Boolean
        Get
            Return "1" = PropIni.GetString("印刷オプション", "事業者数分印刷", IniFileName)
        End Get
        Set(ByVal Value As Boolean)
            Dim s As String = ""
            If Value Then s = "1"
            PropIni.SetString("印刷オプション", "事業者数分印刷", s, IniFileName)
        End Set
    End Property
    ''' <summary>事業者数分印刷指定</summary>
    Public Property PrintOptionJigyosyaSuSitei() As Boolean
        Get
            Return "1" = PropIni.GetString("印刷オプション", "事業者数分印刷指定", IniFileName)
        End Get
        Set(ByVal Value As Boolean)
            Dim s As String = ""
            If Value Then s = "1"
            PropIni.SetString("印刷オプション", "事業者数分印刷指定", s, IniFileName)
        End Set
    End Property
    ''' <summary>公費情報</summary>
    Public Property PrintOptionKohi() As Boolean
        Get
            Return "1" = PropIni.GetString("印刷オプション", "公費情報", IniFileName)
        End Get
        Set(ByVal Value As Boolean)
            Dim s As String = ""
            If Value Then s = "1"
            PropIni.SetString("印刷オプション", "公費情報", s, IniFileName)
        End Set
    End Property
    ''' <summary>事業者順印刷指定</summary>
    Public Property PrintOptionJigyosyaOrderSitei() As Boolean
        Get
            Return "1" = PropIni.GetString("印刷オプション", "事業者順印刷指定", IniFileName)
        End Get
        Set(ByVal Value As Boolean)
            Dim s As String = ""
            If Value Then s = "1"
            PropIni.SetString("印刷オプション", "事業者順印刷指定", s, IniFileName)
        End Set
    End Property
    ''' <summary>提供票網掛指定</summary>
    Public Property PrintOptionAmikake() As Integer
        Get
            ' Stored as an integer rather than a flag. Reading goes through GetInt and then
            ' mAdo.Null2Int, and the setter writes CStr of the value.
            Return mAdo.Null2Int(PropIni.GetInt("印刷オプション", "提供票網掛け指定", IniFileName))
        End Get
        Set(ByVal Value As Integer)
            PropIni.SetString("印刷オプション", "提供票網掛け指定", CStr(Value), IniFileName)
        End Set
    End Property
    ''' <summary>保険外サービスを印刷しない</summary>
    Public Property PrintOptionNotSyurui99() As Boolean
        Get
            ' Same rule as the other print options: only "1" means true.
            Return "1" = PropIni.GetString("印刷オプション", "保険外サービスを印刷しない", IniFileName)
        End Get
        Set(ByVal Value As Boolean)
            Dim s As String = ""
            If Value Then s = "1"
            PropIni.SetString("印刷オプション", "保険外サービスを印刷しない", s, IniFileName)
        End Set
    End Property
    ''' <summary>担当者専門員番号を印刷しない</summary>
    Public Property PrintOptionSenmon() As Boolean
        Get
            ' Same rule as the other print options: only "1" means true.
            Return "1" = PropIni.GetString("印刷オプション", "担当者専門員番号を印刷しない", IniFileName)
        End Get
        Set(ByVal Value As Boolean)
            Dim s As String = ""
            If Value Then s = "1"
            PropIni.SetString("印刷オプション", "担当者専門員番号を印刷しない", s, IniFileName)
        End Set
    End Property
#End Region

    ''' <summary>月一サービスで実回数を印刷する</summary>
    ''' <remarks>ｶﾚﾝﾀﾞｰに印刷に影響する</remarks>
    Public Property Print月一サービス_実回数印刷() As Boolean
        Get
            ' Stored under the key 予防実回数印刷 in 印刷オプション, a name that differs from the property's
            ' own.
            Return "1" = PropIni.GetString("印刷オプション", "予防実回数印刷", IniFileName)
        End Get
        Set(ByVal Value As Boolean)
            Dim s As String = ""
            If Value Then s = "1"
            PropIni.SetString("印刷オプション", "予防実回数印刷", s, IniFileName)
        End Set
    End Property
    ''' <summary>カレンダー内に認知症を印刷しない</summary>
    Public Property Printカレンダ_認知症印刷抑止() As Boolean
        Get
            ' Key in 印刷オプション: only "1" suppresses the item, and the setter writes "1" or "".
            Return "1" = PropIni.GetString("印刷オプション", "カレンダ内に認知症を印刷しない", IniFileName)
        End Get
        Set(ByVal Value As Boolean)
            Dim s As String = ""
            If Value Then s = "1"
            PropIni.SetString("印刷オプション", "カレンダ内に認知症を印刷しない", s, IniFileName)
        End Set
    End Property

    ''' <summary>
    ''' FTPによる自動バージョンアップを行わない
    ''' </summary>
    Public Property IsFTPによる自動バージョンアップを行わない() As Boolean
        Get
            ' Kept in the Program section rather than with the print options. Only "1" counts as
            ' true.
            Return "1" = PropIni.GetString("Program", "自動バージョンアップ確認しない", IniFileName)
        End Get
        Set(ByVal Value As Boolean)
            Dim s As String = ""
            If Value Then s = "1"
            PropIni.SetString("Program", "自動バージョンアップ確認しない", s, IniFileName)
        End Set
    End Property

#End Region

End Module
