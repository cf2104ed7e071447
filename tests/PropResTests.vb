''' <summary>
''' 権限の確認(PropRes)。タブの番号は Run.MajorNo / MinorNo。
''' </summary>
Public Class PropResTests
    ''' <summary>
    ''' Resets the admin flag and clears each named public shared field by reflection. GetField
    ''' returns Nothing for a name that is not such a field, and SetValue then throws.
    ''' </summary>
    Private Sub 権限(ByVal isAdmin As Boolean)
        PropRes.IsUserAdmin = isAdmin
        For Each name As String In {"IsUserTabSeikyu", "IsUserSyokuin", "IsUserTabRiyosya", "IsUserTabToroku",
                                    "IsUser推移グラフ_利用者別", "IsUser推移グラフ_事業者別", "IsUser推移グラフ_自社実績推移",
                                    "IsUser統計情報_利用者", "IsUser統計情報_アセスメント", "IsUser統計情報_スケジュール実績", "IsUser統計情報_登録情報",
                                    "IsUser設定現況_サービス計画", "IsUser設定現況_月間スケジュール", "IsUser設定現況_スケジュール実績"}
            GetType(PropRes).GetField(name).SetValue(Nothing, False)
        Next
    End Sub

    ''' <summary>
    ''' Sets the current tab button and sheet, which the save check reads from Run.
    ''' </summary>
    Private Function 保存(ByVal major As en.タブボタン_番号, ByVal minor As en.タブシート_番号) As Boolean
        Run.MajorNo = major
        Run.MinorNo = minor
        Return PropRes.Is権限_保存または新規_可否確認()
    End Function

    <Fact>
    Public Sub 管理者以外はタブとページごとのフラグに従う()
        権限(False)
        ' A non-admin with every flag off is refused saving on these three sheets but allowed on
        ' 月間ケア実績_TOP.
        Assert.False(保存(en.タブボタン_番号.TOP画面, en.タブシート_番号.各種登録情報_職員))
        Assert.False(保存(en.タブボタン_番号.TOP画面, en.タブシート_番号.利用者情報_注意事項))
        Assert.False(保存(en.タブボタン_番号.TOP画面, en.タブシート_番号.各種登録情報_保険外サービス))
        Assert.True(保存(en.タブボタン_番号.TOP画面, en.タブシート_番号.月間ケア実績_TOP))
        PropRes.IsUserTabSeikyu = True
        ' IsUserTabSeikyu alone allows saving under 請求, even on 各種登録情報_職員.
        Assert.True(保存(en.タブボタン_番号.請求, en.タブシート_番号.各種登録情報_職員))

        Assert.True(PropRes.Isタブボタン_有効確認(en.タブボタン_番号.請求))
        ' 維持管理 stays enabled even with every flag off.
        Assert.True(PropRes.Isタブボタン_有効確認(en.タブボタン_番号.維持管理))
        PropRes.IsUserTabSeikyu = False
        ' With IsUserTabSeikyu cleared again, TOP画面 reports disabled.
        Assert.False(PropRes.Isタブボタン_有効確認(en.タブボタン_番号.TOP画面))

        Assert.False(PropRes.Isタブシート_有効確認(en.タブボタン_番号.各種登録情報, en.タブシート_番号.各種登録情報_職員))
        ' The same sheet is refused under 各種登録情報 but allowed under TOP画面, so the button matters as
        ' well as the sheet.
        Assert.True(PropRes.Isタブシート_有効確認(en.タブボタン_番号.TOP画面, en.タブシート_番号.各種登録情報_職員))
        Assert.False(PropRes.Isタブシート_有効確認(en.タブボタン_番号.維持管理, en.タブシート_番号.維持管理_ユーザログイン))
        Assert.False(PropRes.Isタブシート_有効確認(en.タブボタン_番号.月間ケア実績, en.タブシート_番号.月間ケア実績_グラフ))
        PropRes.IsUser推移グラフ_事業者別 = True
        ' IsUser推移グラフ_事業者別 alone opens the graph sheet.
        Assert.True(PropRes.Isタブシート_有効確認(en.タブボタン_番号.月間ケア実績, en.タブシート_番号.月間ケア実績_グラフ))

        ' The page index matters: for the graph sheet page 1 is allowed and page 0 is not, and for
        ' 居宅サービス計画書_TOP it is the reverse.
        Assert.True(PropRes.Isタブページ_有効確認(en.タブシート_番号.月間ケア実績_グラフ, 1))
        Assert.False(PropRes.Isタブページ_有効確認(en.タブシート_番号.月間ケア実績_グラフ, 0))
        Assert.False(PropRes.Isタブページ_有効確認(en.タブシート_番号.利用者情報_TOP, 0))
        Assert.False(PropRes.Isタブページ_有効確認(en.タブシート_番号.月間ケア実績_TOP, 1))
        Assert.False(PropRes.Isタブページ_有効確認(en.タブシート_番号.居宅サービス計画書_TOP, 1))
        Assert.True(PropRes.Isタブページ_有効確認(en.タブシート_番号.居宅サービス計画書_TOP, 0))
    End Sub

    <Fact>
    Public Sub 管理者は全て可()
        権限(True)
        ' Admin allows everything, although every other flag is False here.
        Assert.True(保存(en.タブボタン_番号.請求, en.タブシート_番号.各種登録情報_職員))
        Assert.True(PropRes.Isタブボタン_有効確認(en.タブボタン_番号.請求))
        Assert.True(PropRes.Isタブシート_有効確認(en.タブボタン_番号.維持管理, en.タブシート_番号.維持管理_ユーザログイン))
        Assert.True(PropRes.Isタブページ_有効確認(en.タブシート_番号.利用者情報_TOP, 0))
    End Sub
End Class
