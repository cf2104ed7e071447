' Holds the application's shared state as public and private fields of a Module, so every form and
' routine in the project reads and writes the same copies without holding an instance. Most
' members are plain fields that one part of the program sets and another reads: login details,
' permission flags, the current selection, and option values that dialogs fill before their caller
' reads them back. The four permission functions are the only logic here. Each one returns True at
' once for an administrator. Otherwise it looks at the IsUser* flags for the tab, sheet or page
' number it is asked about. Those flags must already be set before any of these functions is
' called, because unset Boolean fields default to False.
Option Strict Off
Option Explicit On

Module PropRes

    Public Const FONT_GOTHIC As String = "ＭＳ ゴシック"
    Public Const FONT_pGOTHIC As String = "ＭＳ Ｐゴシック"
    Public Const FONT_MINCYO As String = "ＭＳ ゴシック"
    Public Const FONT_pMINCYO As String = "ＭＳ Ｐゴシック"
    Public Const FONT_TIMES_NEW As String = "Times New Roman"

    Public Const DOWNLOAD_LOGIN As String = "YOUR_DOWNLOAD_LOGIN"
    Public Const DOWNLOAD_PASSWORD As String = "YOUR_DOWNLOAD_PASSWORD"
    Public Const DOWNLOAD_URL As String = "http://www.vendor.example/download/app_v3/"
    Public Const DOWNLOAD_MESSAGE_TEXT As String = "message.txt"
    Public Const DOWNLOAD_FC_PROJECT As String = "zenlanix.ex_"
    Public Const UPLOAD_FTP_URL_LOG As String = "ftp://www.center.example/download_log/"
    Public Const UPLOAD_FTP_URL As String = "ftp://www.center.example/app_v3/"
    ''' <summary>
    ''' Ends in a question mark, so code that uses it must append query parameters to it rather than
    ''' a further path segment.
    ''' </summary>
    Public Const RENKEI_URL_LOGIN As String = "fc_inq_userid.php?"
    Public Const RENKEI_URL_HOME As String = "http://www.partner.example/"
    Public Const RENKEI_LINK_FOLDER As String = "link"
    Public Const RENKEI_TEMP_FOLDER As String = "temp"

    Public Const LOGIN_KANRISYA As String = "管理者"
    Public Const LOGIN_NORMAL As String = "通常"
    Public Const LOGIN_JISSEKI As String = "実績管理のみ"
    ''' <summary>
    ''' An upper bound of 99 gives 100 elements, indexed 0 through 99. Any index outside that range
    ''' throws at run time.
    ''' </summary>
    Private mIsUserService(99) As Boolean   '利用可能な表の種類
    ''' <summary>
    ''' Unlike LoginUserId and LoginUserName, which are declared without an initializer and start as
    ''' Nothing, this field starts initialized.
    ''' </summary>
    Public LoginUser As String = ""
    Public LoginAccess As String = ""
    Public ServerName As String = ""
    Public SQL_ServerName As String = ""
    Public SQL_Instance As String = ""
    Public SQL_DbName As String = ""
    Public SQL_Version As String = ""
    Public SQL_WorkStationName As String = ""
    Public LoginUserId As String
    Public LoginUserName As String
    ''' <summary>
    ''' Like every Boolean field in this module without an initializer, this flag starts as False. A
    ''' permission check therefore denies access until the flag is explicitly set to True.
    ''' </summary>
    Public IsFC_Center_Login As Boolean
    Public IsUserAdmin As Boolean
    Public IsUserRun43 As Boolean
    Public IsUserRunNot43 As Boolean
    Public IsUserTabRiyosya As Boolean
    Public IsUserTabKoza As Boolean
    Public IsUserTabToroku As Boolean
    Public IsUserTabSeikyu As Boolean
    Public IsUserSyokuin As Boolean
    Public IsUser統計情報_利用者 As Boolean
    Public IsUser統計情報_アセスメント As Boolean
    Public IsUser統計情報_スケジュール実績 As Boolean
    Public IsUser統計情報_登録情報 As Boolean
    Public IsUser設定現況_サービス計画 As Boolean
    Public IsUser設定現況_月間スケジュール As Boolean
    Public IsUser設定現況_スケジュール実績 As Boolean
    Public IsUser推移グラフ_利用者別 As Boolean
    Public IsUser推移グラフ_事業者別 As Boolean
    Public IsUser推移グラフ_自社実績推移 As Boolean
    Public isJisseki As Boolean
    Public IsServiceJigyosyoMode As Boolean
    Public IsTeikyohyoTab As Boolean
    Public IsSeikyu As Boolean
    Public IsSeikyuRiyosya As Boolean
    Public IsSisetu_32_33_51 As Boolean    '介護保険施設２７０，特養等１７０をひとまとめ(32, 33, 51に対応)
    Public IsTokuyo As Boolean
    Public IsSeikatuKaigo As Boolean
    Public IsTankiNyusyo As Boolean
    Public FormLeft As Long
    Public FormTop As Long
    Public IsTOPメニュー_事業者連携モード As Boolean
    Public 事業者連携_Is実績データ自動作成 As Boolean
    ''' <summary>
    ''' Declared but never created here. It stays Nothing until some caller assigns a New
    ''' Collection, so adding to it or iterating over it before that raises a null reference error.
    ''' </summary>
    Public 事業者連携_停止UserList As Collection
    Public 連携版_StopUserList As String = ""
    Public Is連携版_請求処理 As Boolean
    Public Is連携版_計画_送信 As Boolean
    Public Is連携版_提供_送信 As Boolean
    ''' <summary>
    ''' These four private collections are also left as Nothing. Nothing in this module reads or
    ''' fills them, so whatever code does so must create them first.
    ''' </summary>
    Private 連携版_Cash_計画プラン_List As Collection
    Private 連携版_Cash_計画実績_List As Collection
    Private 連携版_Cash_提供プラン_List As Collection
    Private 連携版_Cash_提供実績_List As Collection
    Public 日付ダイアログ_選択した日付 As Date

    ''' <summary>
    ''' Re-reads the assembly title from My.Application.Info on every access instead of caching it,
    ''' so it always reflects the title attribute built into the assembly.
    ''' </summary>
    Public ReadOnly Property AppTitle() As String
        Get
            AppTitle = My.Application.Info.Title
        End Get
    End Property

    ''' <summary>
    ''' Decides whether the screen that is currently active may save or create records. It reads the
    ''' active position from Run.MajorNo and Run.MinorNo, not from parameters, so that state must be
    ''' current when this is called.
    ''' </summary>
    Public Function Is権限_保存または新規_可否確認() As Boolean
        If IsUserAdmin Then Return True

        ' Checked before the sheet number. On the 請求 tab, IsUserTabSeikyu alone decides, whatever
        ' Run.MinorNo holds.
        If Run.MajorNo = en.タブボタン_番号.請求 Then
            Return IsUserTabSeikyu
        End If
        Select Case Run.MinorNo
            Case en.タブシート_番号.各種登録情報_職員
                Return IsUserSyokuin
            ' All six 利用者情報 sheets share one flag. For example, a non-admin with IsUserTabRiyosya
            ' False gets False on the 公費 sheet, the same as on the 基本 sheet.
            Case en.タブシート_番号.利用者情報_基本, en.タブシート_番号.利用者情報_被保, en.タブシート_番号.利用者情報_公費, _
                 en.タブシート_番号.利用者情報_負担額, en.タブシート_番号.利用者情報_認定調査, en.タブシート_番号.利用者情報_注意事項
                Return IsUserTabRiyosya
            Case en.タブシート_番号.各種登録情報_保険者, en.タブシート_番号.各種登録情報_サービス事業所, en.タブシート_番号.各種登録情報_自社, _
                 en.タブシート_番号.各種登録情報_初期値, en.タブシート_番号.各種登録情報_祝祭日, en.タブシート_番号.各種登録情報_保険外サービス
                Return IsUserTabToroku
            ' Sheets not listed here allow saving for every user, so a newly added sheet is
            ' writable by default until it is given a case.
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Gives the same answer for the 請求 tab and the TOP画面 tab, since both return IsUserTabSeikyu.
    ''' Every other tab is enabled for non-admins.
    ''' </summary>
    Public Function Isタブボタン_有効確認(ByVal iMajorNo As en.タブボタン_番号) As Boolean
        If IsUserAdmin Then Return True
        If iMajorNo = en.タブボタン_番号.請求 Then
            Return IsUserTabSeikyu
        ElseIf iMajorNo = en.タブボタン_番号.TOP画面 Then
            Return IsUserTabSeikyu
        End If
        Return True
    End Function

    ''' <summary>
    ''' Checks visibility at sheet level. Only three tab and sheet combinations can return False.
    ''' Every other pair falls through to True.
    ''' </summary>
    Public Function Isタブシート_有効確認(ByVal iMajorNo As en.タブボタン_番号, ByVal iMinorNo As en.タブシート_番号) As Boolean
        If IsUserAdmin Then Return True

        If iMajorNo = en.タブボタン_番号.各種登録情報 Then
            If iMinorNo = en.タブシート_番号.各種登録情報_職員 Then
                If Not IsUserSyokuin Then Return False
            End If
        ElseIf iMajorNo = en.タブボタン_番号.維持管理 Then
            ' No flag is consulted here, so for a non-admin this sheet is always hidden.
            If iMinorNo = en.タブシート_番号.維持管理_ユーザログイン Then Return False
        ElseIf iMajorNo = en.タブボタン_番号.月間ケア実績 Then
            ' The graph sheet stays visible while at least one of its three graph flags is True.
            ' The nested Ifs reach Return False only when all three are False. For example, with
            ' only IsUser推移グラフ_事業者別 True, the result is True.
            If iMinorNo = en.タブシート_番号.月間ケア実績_グラフ Then
                If Not IsUser推移グラフ_利用者別 Then
                    If Not IsUser推移グラフ_事業者別 Then
                        If Not IsUser推移グラフ_自社実績推移 Then Return False
                    End If
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Maps a page index inside a sheet to one permission flag. A page number the code does not
    ''' list, or a sheet not listed at all, yields True.
    ''' </summary>
    Public Function Isタブページ_有効確認(ByVal iMinorNo As en.タブシート_番号, ByVal iPageNo As Integer) As Boolean
        If IsUserAdmin Then Return True

        If iMinorNo = en.タブシート_番号.利用者情報_TOP Then
            If iPageNo = 0 Then Return IsUser統計情報_利用者
        ElseIf iMinorNo = en.タブシート_番号.アセスメント_TOP Then
            If iPageNo = 0 Then Return IsUser統計情報_アセスメント
        ElseIf iMinorNo = en.タブシート_番号.月間ケア実績_TOP Then
            ' For example, 月間ケア実績_TOP with page 0 returns the statistics flag, page 1 returns the
            ' settings flag, and page 2 reaches the final Return True.
            If iPageNo = 0 Then Return IsUser統計情報_スケジュール実績
            If iPageNo = 1 Then Return IsUser設定現況_スケジュール実績
        ElseIf iMinorNo = en.タブシート_番号.各種登録情報_TOP Then
            If iPageNo = 0 Then Return IsUser統計情報_登録情報
        ElseIf iMinorNo = en.タブシート_番号.居宅サービス計画書_TOP Then
            ' Here only page 1 is checked, so page 0 of 居宅サービス計画書_TOP and of 月間ケア計画_TOP is open to
            ' everyone.
            If iPageNo = 1 Then Return IsUser設定現況_サービス計画
        ElseIf iMinorNo = en.タブシート_番号.月間ケア計画_TOP Then
            If iPageNo = 1 Then Return IsUser設定現況_月間スケジュール
        ElseIf iMinorNo = en.タブシート_番号.月間ケア実績_グラフ Then
            If iPageNo = 0 Then Return IsUser推移グラフ_利用者別
            If iPageNo = 1 Then Return IsUser推移グラフ_事業者別
            If iPageNo = 2 Then
                Return IsUser推移グラフ_自社実績推移
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' As with mIsUserService, the upper bound of 99 gives 100 elements, from index 0 through 99.
    ''' </summary>
    Private mDlgSelectedServiceSyurui(99) As Integer

    Public RestoreFileName As String
    Public CsvFileName As String
    Public PageServiceSyurui As Integer

    Public DlgFileCaption As String
    Public DlgFileFullPath As String
    Public DlgFileExt As String
    Public DlgFileIsNeedExist As Boolean
    Public DlgFileSelectedFolder As String
    Public DlgFileSelectedFile As String

    Public DlgCsvService As String
    Public DlgCsvKyotakuType As Integer
    Public DlgCsvSiteiKikan As Boolean
    Public DlgCsvSiteiNengetu As Boolean
    Public DlgCsvSiteiKijitu As Boolean
    Public DlgCsvNengetu As Date
    Public DlgCsvKikanSu As Integer
    Public DlgCsvKaisiBi As Date
    Public DlgCsvSyuryoBi As Date
    Public DlgCsvSiteiYuko As Boolean
    Public DlgCsvYuko As String
    Public DlgCsvSiteiYokaigodo As Boolean
    Public DlgCsvYokaigodo As String
    Public DlgCsvSiteiHokensya As Boolean
    Public DlgCsvHokensya As String
    Public DlgCsvSiteiRiyosya As Boolean
    Public DlgCsvRiyosya As String
    Public DlgCsvSiteiSeibetu As Boolean
    Public DlgCsvSeibetu As String
    Public DlgCsvSiteiJigyosyo As Boolean
    Public DlgCsvJigyosyo As String
    Public DlgCsvSort1 As String
    Public DlgCsvSort1Order As Boolean
    Public DlgCsvSort2 As String
    Public DlgCsvSort2Order As Boolean
    Public DlgCsvSort3 As String
    Public DlgCsvSort3Order As Boolean
    Public DlgCsvFullPathName As String

    Private mSelectedHokensya As String
    Private mSelectedHiho As String
    Private mSelectedKohi As String
    Private mSelectedSeido As String
    Public SelectedPlanMain As String
    Private mSelectedWeek As String
    Private mSelectedMonth As String
    Public SelectedKeikakusyo As Long
    Private mSelectedJissekiRiyosyaToggle As Boolean
    Private mSelectedTeikyohyo As Collection
    Public RelayPlanMain As String
    Public SelectedYomi As Integer
    Public Selected利用者 As String
    Public Selected利用者_対象年月 As Date
    Public Selected利用者_プラン状態 As String
    Public Selected利用者_請求_対象年月 As Date
    Public SelectedSyokuin As String
    Public SelectedJigyosya As String
    Public Is認証失敗mode As Boolean
    Public SelectedTaiseiJigyosyo As String
    Public SelectedKeikakuKijun As Long

    Private mRiyosyaFaceColor As Long
    Private mRiyosyaBrightShadowColor As Long
    Private mRiyosyaDarkShadowColor As Long
    Private mKeikakuFaceColor As Long
    Private mKeikakuBrightShadowColor As Long
    Private mKeikakuDarkShadowColor As Long
    Private mCarePlanFaceColor As Long
    Private mCarePlanBrightShadowColor As Long
    Private mCarePlanDarkShadowColor As Long
    Private mJissekiFaceColor As Long
    Private mJissekiBrightShadowColor As Long
    Private mJissekiDarkShadowColor As Long
    Private mSeikyuFaceColor As Long
    Private mSeikyuBrightShadowColor As Long
    Private mSeikyuDarkShadowColor As Long
    Private mTorokuFaceColor As Long
    Private mTorokuBrightShadowColor As Long
    Private mTorokuDarkShadowColor As Long
    Private mIjiFaceColor As Long
    Private mIjiBrightShadowColor As Long
    Private mIjiDarkShadowColor As Long
    Private mMidasiTextColor As Long
    Private mMidasiFaceColor As Long
    Private mMidasiBrightShadowColor As Long
    Private mMidasiDarkShadowColor As Long
    Private mYoboRiyosyaColor As Long
    Private mYoboRiyosyaGrayColor As Long
    Private mYoboRiyosyaSelColor As Long
    Private mCurrentYear As Integer
    Private mCurrentMonth As Integer
    Private mCurrentDay As Integer

    ''' <summary>
    ''' These start at 0 and as an empty string, so readers can tell the values are still unset
    ''' until they are filled.
    ''' </summary>
    Public DbVersionNo As Integer = 0
    Public DbSqlTimeStamp As String = ""
    Public DbTimeOutSeconds As Integer = 0

    ''' <summary>
    ''' The Dlg* fields carry no state of their own. Whatever value one holds was left by the last
    ''' code to assign it, so a reader must set or reset it before showing a dialog. Otherwise a
    ''' value from an earlier use can leak through.
    ''' </summary>
    Public DlgLoginSuccess As Boolean
    Public DlgLoginUser As String
    Public DlgSelectedId As String
    Public DlgSelectedName As String
    Public DlgSelectedAllOrKyotakuOrYobo As Integer
    Public DlgSelectedTajigyosyoOnly As Boolean
    Public DlgSelectedYYYYMMDD As Date
    Public DlgPrintTitle As String
    Public DlgPrintYear As Integer
    Public DlgPrintMonth As Integer
    Public DlgPrintDay As Integer
    Public DlgPrintRiyosyaId As String
    Public DlgPrintSortOrder As Integer
    Public DlgOK As Boolean
    Public DlgOK_Extra As Boolean
    Public DlgPrintLeft As Integer
    Public DlgPrintTop As Integer
    Public DlgPrintDeviceName As String
    Public DlgPrintDirection As Boolean
    Public DlgPrintPaper As Boolean
    Public DlgPrintMode As Boolean
    Public DlgPrintTaisyoNengetu As Date
    Public DlgPrintTaisyoPlanJotai As String
    Public DlgPrintDate As Date
    Public DlgSeikyuDate As Date
    Public DlgYosikiSel As String
    Public DlgWakugaiInsatuBi As Date
    Public DlgPrintRiyohyo As Boolean
    Public DlgPrintTeikyohyo As Boolean
    Public DlgPrintRiyoBepyo As Boolean
    Public DlgPrintTeikyoBepyo As Boolean
    Public DlgPrintCalendar As Boolean
    Public DlgPrintBusu As Integer
    Public DlgPrintByJigyosyo As Boolean
    Public DlgPrintBy1CopyByJigyosyo As Boolean
    Public DlgPrintOrderJigyosyo As Boolean
    Public DlgPrintStampBox As Boolean
    Public DlgPrintKohi As Boolean
    Public DlgPrintTantosyaName As String
    Public DlgPrintSelTantosya As String
    Public DlgPrintAmikake As Integer
    Public DlgPrintSyurui99 As Boolean
    Public DlgPrintYoboKaisu As Boolean
    Public DlgPrintCalendarNotPrintNintisyo As Boolean
    Public DlgPrintJissekiItiran17 As Integer
    Public DlgPrintRiyosyaYobo As Integer
    Public DlgPrintRiyosyaKyotaku As Integer
    Public DlgPrintSenmonin As Boolean
    Public DlgTenkaiNengetu As Date
    Public DlgIsTankiAllDel As Boolean
    Public DlgDelAll_1X As Boolean
    Public DlgDelAll_17 As Boolean
    Public DlgDelAll_2X As Boolean
    Public DlgKeikakusyoPK_key As Long
    Public DlgKeikakusyoRiyosyaId As String
    Public DlgKeikakusyoNengetu As String
    Public DlgKeikakusyoPlanMainKey As String
    Public DlgKeikakusyoCopy As Boolean
    Public DlgKeikakusyoPrtName As String
    Public DlgKeikakusyoPrtPK_Key As String
    Public DlgKeikakusyoPrtSyomei As Boolean
    Public DlgKeikakusyoPrtSofu As Integer
    Public DlgKeikakusyoPrt1 As Integer
    Public DlgKeikakusyoPrt2 As Integer
    Public DlgKeikakusyoPrt3 As Integer
    Public DlgKeikakusyoPrt4 As Integer
    Public DlgKeikakusyoPrt5 As Integer
    Public DlgKeikakusyoPrt6 As Integer
    Public DlgKeikakusyoPrt7 As Integer
    Public DlgKeikakusyoPrt8 As Integer
    Public DlgKeikakusyoPrtNoSitei As Integer
    Public DlgKeikakusyoPrtKijun As String
    Public DlgKeikakusyoKeikakusyoNo As Integer
    Public DlgKeikakusyoPrt1_Jigyosyo As Boolean
    Public DlgKeikakusyoPrtSyomeiKofu As Integer
    Public DlgKeikakusyoYobo As Boolean
    ''' <summary>
    ''' Although the trailing note speaks of TRUE and FALSE, the field is an Integer, so callers
    ''' compare it against numbers.
    ''' </summary>
    Public DlgKeikakusyoYoboA4Yoko As Integer 'TRUE: Prt4は 4-1, 4-2を横で印刷, FALSE:　4-1, 4-2を縦に印刷
    ''' <summary>
    ''' The value selects a print layout by code, where 0, 1 and 2 are the three layouts listed in
    ''' the trailing note.
    ''' </summary>
    Public DlgKeikakusyoYoboBig As Integer   '0: 標のID A4横, 1: 標のID A4縦 , 2: 標のIDなし A4横
    Public DlgKeiakusyoDefaultKirokusya As Boolean
    Public DlgKeikakusyoIsCopyKijun As Boolean
    Public DlgKeikakusyoPrtSign4 As Boolean
    Public DlgJissekiRenzokuPrt As Boolean
    Public IsDlgProgressCancel As Boolean
    Public DlgDrive As String        'バックアップドライブ選択用
    Public IsDlgPlanNew_Created As Boolean
    Public DlgSimeiSyokuinOrRiyosya As Boolean
    Public DlgCreatePlanNengetu As Date
    Public DlgTenkaiDelete As Boolean
    ''' <summary>
    ''' The From and To day numbers are plain Integers. Nothing in this module checks their range or
    ''' that From is not after To.
    ''' </summary>
    Public DlgTenkaiFromDay As Integer
    Public DlgTenkaiToDay As Integer

End Module
