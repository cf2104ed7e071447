''' <summary>
''' Reads and writes values kept in the 管理情報 table, which is treated as a single row. Every UPDATE
''' here has no WHERE clause, so it changes every row.
''' </summary>
Module PropDB

	''' <summary>
	''' Module-level fields live for the whole process and are shared by all code that uses the
	''' module; each one starts False until some other code assigns it.
	''' </summary>
	Public IsConnectionError As Boolean = False
	Public IsIgnoreConnectionError As Boolean = False
	Public IsTrial As Boolean = False
	Public IsNinsyoRenkei As Boolean = False
	Public IsHelperTrial As Boolean = False

	''' <summary>
	''' The getter opens 管理情報 through the updatable-recordset call on the shared fc.AdoObj rather
	''' than a plain SELECT. It then reads from whatever row that recordset is positioned on.
	''' </summary>
	Public Property HelperInstallDate() As Date
		Get
			fc.AdoObj.GetRs_Update("管理情報", "")
			' With no row, Nothing is returned, which for Date is Date.MinValue.
			If fc.AdoObj.EOF Then Return Nothing
			' This is reached only after the EOF test has passed, so the read always comes from an
			' existing row of the recordset opened just above.
			Return fc.AdoObj.GetDate("")
		End Get
		Set(ByVal Value As Date)
		End Set
	End Property

	''' <summary>
	''' Returns the next sequence number, not the stored one: a stored 登録番号 of 41 gives 42. With no
	''' row, the result is the Integer default of 0.
	''' </summary>
	Public Function 利用者Key_最大Seq番号_取得(ByVal adoObj As cAdo) As Integer
		' The Nothing check lets one function serve both kinds of caller. When no cAdo is
		' supplied, the query runs on the module-wide fc.AdoObj connection instead.
		If adoObj Is Nothing Then adoObj = fc.AdoObj	'通常処理から呼ばれる場合は null がセットされている。adoObjの場合は、mainFormの初期化で呼ばれるケース
		' The query has neither WHERE nor ORDER BY, so the number comes from the first row the
		' recordset yields. With the table kept to one row, that is the single stored 登録番号.
		adoObj.GetRs("Select [登録番号] from [管理情報]")
		' When EOF is True, the function name is never assigned, so 0 comes back. A stored 登録番号 of
		' -1 would also give 0, so a 0 result alone does not show that the table is empty.
		If adoObj.EOF = False Then
			利用者Key_最大Seq番号_取得 = adoObj.GetInt("登録番号") + 1
		End If
	End Function

	''' <summary>
	''' Unlike the getter, there is no fallback when adoObj is Nothing, so callers must pass one. It
	''' writes only when a row exists, yet returns True either way.
	''' </summary>
	Public Function 利用者Key_最大Seq番号_設定(ByVal adoObj As cAdo, ByVal value As Integer) As Boolean
		' The table is opened as an updatable recordset so that SetInt and Update below can write
		' back into the row it is positioned on. Unlike the getter, this takes the caller's cAdo
		' as is.
		adoObj.GetRs_Update("管理情報", "")
		If adoObj.EOF = False Then
			' The value is stored exactly as given, with no adjustment. To record that number 42
			' has been issued, pass 42; the getter will then hand out 43.
			adoObj.SetInt("登録番号", value)
			' SetInt only places the new value on the recordset row. Update is the call that
			' writes it, so skipping it would leave 登録番号 unchanged.
			adoObj.Update()
		End If
		' True comes back on the EOF path too, so a caller cannot use this result to detect that
		' nothing was written.
		Return True
	End Function

	''' <summary>
	''' The getter's SELECT and the setter's UPDATE both take the column name from this one field,
	''' so they always name the same column. The text must match the 管理情報 column exactly.
	''' </summary>
	Private バージョンアップ確認メッセージ出力日付_fldName As String = "前回バージョンアップ確認日時"
    ''' <summary>
    ''' Although the name starts with Is, the property holds a Date. The getter builds Select
    ''' [前回バージョンアップ確認日時] From [管理情報] and returns that column as a Date from the row the recordset
    ''' lands on.
    ''' </summary>
    Public Property Isバージョンアップ確認メッセージ出力日付() As Date
        Get
            With fc.AdoObj_Seq
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     バージョンアップ確認メッセージ出力日付_fldName, _
                                                     "管理情報")
                ' Reads through AdoObj_Seq, while the setter writes through AdoObj.
                .GetRs(strSQL)
                Return .GetDate(バージョンアップ確認メッセージ出力日付_fldName)
            End With
        End Get
        Set(ByVal Value As Date)
            With fc.AdoObj
                ' Value is inserted using the current culture's Date.ToString, so SQL Server must
                ' accept that text as a datetime.
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     バージョンアップ確認メッセージ出力日付_fldName, _
                                                     Value)
                ' ExecCmd runs the UPDATE statement directly, so no row has to be located first.
                ' On an empty table the statement matches zero rows, and nothing is stored.
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property


    'スキーマ、データ関係の出力メッセージ（済／未を区分）
    Private Patch_島村_計画書_利用者Keyセット_fldName As String = "データ更新情報_計画書_利用者Keyセット_更新日"
    ''' <summary>
    ''' Each patch property below maps one 管理情報 column. That column holds the text recorded when its
    ''' data migration ran, which tells done from not done. The getter reads it and the setter
    ''' overwrites it in every row. A column name that does not exist in the database fails only
    ''' when the statement runs.
    ''' </summary>
    Public Property Patch_島村_計画書_利用者Keyセット() As String
        Get
            ' The getter and setter go through different cAdo objects, AdoObj_Seq here and AdoObj
            ' below, so a read straight after a write is issued on a separate object from the one
            ' that wrote.
            With fc.AdoObj_Seq
                ' This produces Select [データ更新情報_計画書_利用者Keyセット_更新日] From [管理情報]. The square
                ' brackets let the Japanese column name be used as a plain identifier.
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     Patch_島村_計画書_利用者Keyセット_fldName, _
                                                     "管理情報")
                .GetRs(strSQL)
                ' GetString reads the column from the row the SELECT returned, so the text that
                ' comes back is whatever the setter last stored there.
                Return .GetString(Patch_島村_計画書_利用者Keyセット_fldName)
            End With
        End Get
        Set(ByVal Value As String)
            With fc.AdoObj
                ' Replace doubles each single quote so the value stays inside the '...' literal. A
                ' Value of 済'1 becomes '済''1' in the SQL, and the column then holds 済'1.
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     Patch_島村_計画書_利用者Keyセット_fldName, _
                                                     Replace(Value, "'", "''"))
                ' The statement is sent directly rather than through a recordset, so this setter
                ' writes the column whether or not the getter has been read first.
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property


    ''' <summary>
    ''' The column text says 居宅計画書2移行, while the property below is named 計画書2_移行. A search for the
    ''' column must use the string held here.
    ''' </summary>
    Private Patch_島村_計画書2_移行_fldName As String = "データ更新情報_居宅計画書2移行_更新日"
    Public Property Patch_島村_計画書2_移行() As String
        Get
            With fc.AdoObj_Seq
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     Patch_島村_計画書2_移行_fldName, _
                                                     "管理情報")
                .GetRs(strSQL)
                Return .GetString(Patch_島村_計画書2_移行_fldName)
            End With
        End Get
        Set(ByVal Value As String)
            With fc.AdoObj
                ' Setting the property to 済 yields update [管理情報] Set [データ更新情報_居宅計画書2移行_更新日] = '済',
                ' which overwrites any earlier text in that column.
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     Patch_島村_計画書2_移行_fldName, _
                                                     Replace(Value, "'", "''"))
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property

    ''' <summary>
    ''' The property below maps to the 居宅計画書担当者会議移行 column. Its column name again uses a different
    ''' wording from the property name.
    ''' </summary>
    Private Patch_島村_担当者会議_移行_fldName As String = "データ更新情報_居宅計画書担当者会議移行_更新日"
    Public Property Patch_島村_担当者会議_移行() As String
        Get
            With fc.AdoObj_Seq
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     Patch_島村_担当者会議_移行_fldName, _
                                                     "管理情報")
                .GetRs(strSQL)
                Return .GetString(Patch_島村_担当者会議_移行_fldName)
            End With
        End Get
        Set(ByVal Value As String)
            With fc.AdoObj
                ' The value goes through the same quote doubling as the other setters, so text
                ' containing an apostrophe is stored as typed rather than ending the SQL literal
                ' early.
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     Patch_島村_担当者会議_移行_fldName, _
                                                     Replace(Value, "'", "''"))
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property

    ''' <summary>
    ''' The property below keeps its state in the 居宅計画書照会内容移行 column. As with its neighbours,
    ''' reading and writing depend on that column existing in 管理情報.
    ''' </summary>
    Private Patch_島村_照会内容_移行_fldName As String = "データ更新情報_居宅計画書照会内容移行_更新日"
    Public Property Patch_島村_照会内容_移行() As String
        Get
            With fc.AdoObj_Seq
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     Patch_島村_照会内容_移行_fldName, _
                                                     "管理情報")
                .GetRs(strSQL)
                ' An empty string is returned only if GetString yields one for the column.
                ' Whatever text is there is passed through unchanged, with no trimming or parsing.
                Return .GetString(Patch_島村_照会内容_移行_fldName)
            End With
        End Get
        Set(ByVal Value As String)
            With fc.AdoObj
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     Patch_島村_照会内容_移行_fldName, _
                                                     Replace(Value, "'", "''"))
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property

    ''' <summary>
    ''' This column name carries an extra "Patch_" that the sibling names lack. The string must
    ''' match the database column exactly.
    ''' </summary>
    Private Patch_島村_計画書_最新作成日セット_fldName As String = "データ更新情報_Patch_島村_計画書_最新作成日セット_更新日"
    ''' <summary>
    ''' The getter and setter both use the field above, including its extra Patch_ segment. Changing
    ''' that field text alone would redirect reads and writes to another column.
    ''' </summary>
    Public Property Patch_島村_計画書_最新作成日セット() As String
        Get
            With fc.AdoObj_Seq
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     Patch_島村_計画書_最新作成日セット_fldName, _
                                                     "管理情報")
                .GetRs(strSQL)
                Return .GetString(Patch_島村_計画書_最新作成日セット_fldName)
            End With
        End Get
        Set(ByVal Value As String)
            With fc.AdoObj
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     Patch_島村_計画書_最新作成日セット_fldName, _
                                                     Replace(Value, "'", "''"))
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property

    ''' <summary>
    ''' This column is separate from the 計画書_最新作成日セット column above, so each migration is tracked on
    ''' its own.
    ''' </summary>
    Private Patch_島村_予防計画書_最新作成日セット_fldName As String = "データ更新情報_島村_予防計画書_最新作成日セット_更新日"
    ''' <summary>
    ''' This property tracks the preventive-plan migration separately from the one above, so setting
    ''' one leaves the other's column untouched.
    ''' </summary>
    Public Property Patch_島村_予防計画書_最新作成日セット() As String
        Get
            With fc.AdoObj_Seq
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     Patch_島村_予防計画書_最新作成日セット_fldName, _
                                                     "管理情報")
                .GetRs(strSQL)
                ' The stored text is returned as is. Any date inside it is not converted to a Date
                ' here, unlike the 前回バージョンアップ確認日時 property.
                Return .GetString(Patch_島村_予防計画書_最新作成日セット_fldName)
            End With
        End Get
        Set(ByVal Value As String)
            With fc.AdoObj
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     Patch_島村_予防計画書_最新作成日セット_fldName, _
                                                     Replace(Value, "'", "''"))
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property

    ''' <summary>
    ''' The word And is part of the column name text, not a SQL operator. Inside square brackets the
    ''' whole string is treated as one identifier.
    ''' </summary>
    Private Patch_島村_計画書基準And計画書1結合_fldName As String = "データ更新情報_島村_計画書基準And計画書1結合_更新日"
    Public Property Patch_島村_計画書基準And計画書1結合() As String
        Get
            With fc.AdoObj_Seq
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     Patch_島村_計画書基準And計画書1結合_fldName, _
                                                     "管理情報")
                .GetRs(strSQL)
                Return .GetString(Patch_島村_計画書基準And計画書1結合_fldName)
            End With
        End Get
        Set(ByVal Value As String)
            With fc.AdoObj
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     Patch_島村_計画書基準And計画書1結合_fldName, _
                                                     Replace(Value, "'", "''"))
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property
    Private patch_島村_予防支援計画表_移行_fldName As String = "データ更新情報_島村_予防支援計画表_移行_更新日"
    ''' <summary>
    ''' This property and its field begin with a lowercase patch_. Visual Basic identifiers ignore
    ''' case, so no member named Patch_ with the same remainder can be added to this module.
    ''' </summary>
    Public Property patch_島村_予防支援計画表_移行() As String
        Get
            With fc.AdoObj_Seq
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     patch_島村_予防支援計画表_移行_fldName, _
                                                     "管理情報")
                .GetRs(strSQL)
                Return .GetString(patch_島村_予防支援計画表_移行_fldName)
            End With
        End Get
        Set(ByVal Value As String)
            With fc.AdoObj
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     patch_島村_予防支援計画表_移行_fldName, _
                                                     Replace(Value, "'", "''"))
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property

    Private patch_島村_支援経過_移行_fldName As String = "データ更新情報_島村_支援経過_移行_更新日"
    ''' <summary>
    ''' The getter and setter pair below follows the same pattern for the 支援経過 migration column:
    ''' SELECT through AdoObj_Seq, then UPDATE through AdoObj.
    ''' </summary>
    Public Property patch_島村_支援経過_移行() As String
        Get
            With fc.AdoObj_Seq
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     patch_島村_支援経過_移行_fldName, _
                                                     "管理情報")
                .GetRs(strSQL)
                Return .GetString(patch_島村_支援経過_移行_fldName)
            End With
        End Get
        Set(ByVal Value As String)
            With fc.AdoObj
                ' For a Value of 完了 the statement becomes update [管理情報] Set
                ' [データ更新情報_島村_支援経過_移行_更新日] = '完了'.
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     patch_島村_支援経過_移行_fldName, _
                                                     Replace(Value, "'", "''"))
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property

    Private patch_島村_基本調査票_移行_fldName As String = "データ更新情報_島村_基本調査票_移行_更新日"
    ''' <summary>
    ''' The property below tracks the 基本調査票 migration. The getter reads the column from the row the
    ''' SELECT returns, and the setter rewrites it with the quote-doubled text.
    ''' </summary>
    Public Property patch_島村_基本調査票_移行() As String
        Get
            With fc.AdoObj_Seq
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     patch_島村_基本調査票_移行_fldName, _
                                                     "管理情報")
                .GetRs(strSQL)
                Return .GetString(patch_島村_基本調査票_移行_fldName)
            End With
        End Get
        Set(ByVal Value As String)
            With fc.AdoObj
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     patch_島村_基本調査票_移行_fldName, _
                                                     Replace(Value, "'", "''"))
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property

    Private patch_島村_ガイドライン_移行_fldName As String = "データ更新情報_島村_ガイドライン_移行_更新日"
    ''' <summary>
    ''' The ガイドライン migration column is handled like its siblings. Its state is only the text stored
    ''' in the column, which the getter returns verbatim.
    ''' </summary>
    Public Property patch_島村_ガイドライン_移行() As String
        Get
            With fc.AdoObj_Seq
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     patch_島村_ガイドライン_移行_fldName, _
                                                     "管理情報")
                .GetRs(strSQL)
                Return .GetString(patch_島村_ガイドライン_移行_fldName)
            End With
        End Get
        Set(ByVal Value As String)
            With fc.AdoObj
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     patch_島村_ガイドライン_移行_fldName, _
                                                     Replace(Value, "'", "''"))
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property

    Private patch_島村_利用者個人_計画書作成日_移行_fldName As String = "データ更新情報_島村_利用者個人_計画書作成日_移行_更新日"
    ''' <summary>
    ''' The column for this property carries both 利用者個人 and 計画書作成日, so it is distinct from the two
    ''' 最新作成日セット columns above.
    ''' </summary>
    Public Property patch_島村_利用者個人_計画書作成日_移行() As String
        Get
            With fc.AdoObj_Seq
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     patch_島村_利用者個人_計画書作成日_移行_fldName, _
                                                     "管理情報")
                .GetRs(strSQL)
                Return .GetString(patch_島村_利用者個人_計画書作成日_移行_fldName)
            End With
        End Get
        Set(ByVal Value As String)
            With fc.AdoObj
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     patch_島村_利用者個人_計画書作成日_移行_fldName, _
                                                     Replace(Value, "'", "''"))
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property

    Private patch_島村_日誌_基本フォーマットセット_fldName As String = "データ更新情報_島村_日誌_基本フォーマットセット_更新日"
    ''' <summary>
    ''' The property below records whether the 日誌 default format has been set, using the same
    ''' read-then-overwrite pattern as the other patch properties.
    ''' </summary>
    Public Property patch_島村_日誌_基本フォーマットセット() As String
        Get
            With fc.AdoObj_Seq
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     patch_島村_日誌_基本フォーマットセット_fldName, _
                                                     "管理情報")
                .GetRs(strSQL)
                Return .GetString(patch_島村_日誌_基本フォーマットセット_fldName)
            End With
        End Get
        Set(ByVal Value As String)
            With fc.AdoObj
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     patch_島村_日誌_基本フォーマットセット_fldName, _
                                                     Replace(Value, "'", "''"))
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property


    Private Patch_島村_ヒストリーコンボ項目セット_fldName As String = "データ更新情報_島村_ヒストリーコンボ項目セット_更新日"
    ''' <summary>
    ''' The ヒストリーコンボ column follows the same rule as the others: the setter replaces the stored text
    ''' outright, so passing an empty string overwrites any earlier recorded text.
    ''' </summary>
    Public Property Patch_島村_ヒストリーコンボ項目セット() As String
        Get
            With fc.AdoObj_Seq
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     Patch_島村_ヒストリーコンボ項目セット_fldName, _
                                                     "管理情報")
                .GetRs(strSQL)
                Return .GetString(Patch_島村_ヒストリーコンボ項目セット_fldName)
            End With
        End Get
        Set(ByVal Value As String)
            With fc.AdoObj
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     Patch_島村_ヒストリーコンボ項目セット_fldName, _
                                                     Replace(Value, "'", "''"))
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property


    ''' <summary>
    ''' The property is named Patch_予防計画書_移行セット, but the column it uses is データ更新情報_予防計画書_移行_更新日.
    ''' That column is distinct from the 予防計画書_最新作成日セット column.
    ''' </summary>
    Private Patch_島村_予防計画書_移行_fldName As String = "データ更新情報_予防計画書_移行_更新日"
    ''' <summary>
    ''' The property name lacks the extra segment that its field name has, so callers must use
    ''' Patch_予防計画書_移行セット while the field keeps the longer name.
    ''' </summary>
    Public Property Patch_予防計画書_移行セット() As String
        Get
            With fc.AdoObj_Seq
                Dim strSQL As String = String.Format("Select [{0}] From [{1}]", _
                                                     Patch_島村_予防計画書_移行_fldName, _
                                                     "管理情報")
                .GetRs(strSQL)
                Return .GetString(Patch_島村_予防計画書_移行_fldName)
            End With
        End Get
        Set(ByVal Value As String)
            With fc.AdoObj
                Dim strSQL As String = String.Format("update [{0}] Set [{1}] = '{2}'", _
                                                     "管理情報", _
                                                     Patch_島村_予防計画書_移行_fldName, _
                                                     Replace(Value, "'", "''"))
                .ExecCmd(strSQL, False)
            End With
        End Set
    End Property

End Module
