''' <summary>
''' 列挙型の定義
''' </summary>
Module en
    ''' <summary>メイン画面のタブボタン</summary>
    Public Enum タブボタン_番号
        ''' <summary>
        ''' Members have no explicit values, so they number from 0 in the listed order. Code that
        ''' compares these numbers, such as Run.MajorNo in the tests, changes meaning if members are
        ''' inserted or reordered.
        ''' </summary>
        TOP画面
        請求
        各種登録情報
        維持管理
        月間ケア実績
    End Enum

    ''' <summary>メイン画面のタブシート</summary>
    Public Enum タブシート_番号
        利用者情報_TOP
        利用者情報_基本
        利用者情報_被保
        利用者情報_公費
        利用者情報_負担額
        利用者情報_認定調査
        利用者情報_注意事項
        アセスメント_TOP
        居宅サービス計画書_TOP
        月間ケア計画_TOP
        月間ケア実績_TOP
        月間ケア実績_グラフ
        各種登録情報_TOP
        各種登録情報_保険者
        各種登録情報_サービス事業所
        各種登録情報_自社
        各種登録情報_初期値
        各種登録情報_祝祭日
        各種登録情報_保険外サービス
        各種登録情報_職員
        維持管理_ユーザログイン
    End Enum

    ''' <summary>色の透明度(アルファ値)</summary>
    Public Enum 定義_透明度
        不透明 = 255
    End Enum
End Module
