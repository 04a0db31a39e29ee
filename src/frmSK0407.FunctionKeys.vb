' Runs a slip entry screen that supports new, change and delete modes, from one-time startup
' through function-key handling, saving, printing and screen layout settings. Timer1_Tick connects
' to the database, loads master lists, validates the staff member and resets the screen. F1–F24
' presses go to CntFP, which raises cntFkey_Down, and CntFP_cntFkey_Down dispatches each key to
' its action. The mode in genmMode is shared state: it drives the background colours, the
' search-key flag, the execute path in fnc実行処理 (insert, update or delete through gobjIDOTZ) and
' the choice of print query. Key flags are kept in mblnFkeyUse and only take visible effect when
' subFkey_Function copies them into CntFP.
Imports System.Text
Imports System.IO
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.MultiRow

Partial Public Class frmSK0407
	Inherits System.Windows.Forms.Form

	'===============================================
	'ファンクション使用処理
	'===============================================
	'Fキー使用フラグ
	'(使用可 = TRUE 、使用不可 = FALSE)

	'=========================================================================================
	'担当者チェック用
	'=========================================================================================

	'=========================================================================================
	'終了処理
	'=========================================================================================

	'*************************************************************************************
	'　処理概要：初期情報取得処理
	'　関 数 名：Timer1_Tick
	'　戻 り 値：
	'　機能説明：
	'　備    考：
	'*************************************************************************************
	Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
		Dim strMsg As String

		' The timer is switched off first, so this initialization runs only once even though it is
		' driven by a timer event.
		Timer1.Enabled = False

		CntFP.mcntFPstrMsg = " 初期情報を取得中・・・  しばらくお待ち下さい"
		CntFP.cntsubFP_Disp(5)
		' Refresh forces the status text to paint before the blocking database and master loads
		' below.
		CntFP.Refresh()

		'初期処理　データベース接続等
		strMsg = fncInitDB()
		' Any non-empty string from fncInitDB is treated as failure, and End then terminates the
		' whole application after the message.
		If strMsg <> "" Then
			MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End
		End If

		'マスター情報を取得後にマスター再取得処理が出来るように修正
		subMF_Index_Get_SName(cbo振替種別)
		subMF_Index_Get_Tenpo(cboTenpo)
		subMF_Index_Get_Tanto(cboTanto)
		subMF_Index_Get_Bumon(Nothing)
		subMF_Index_Get_Siire(Nothing)
		subMF_Index_Get_その他名(gdtb季節, 3, Nothing)
		subMF_Index_Get_その他名(gdtbCOLOR, 8, Nothing)

		'プリンター
		lblPrinter.Text = fncCheckPrinter(mXml画面定義.XmlMyPrinter.Trim)

		'***担当者の処理　初期表示処理
		'担当者取得
		' subTANTO_Get reads the staff code from header slot 8, so the configured staff code must
		' be placed there before the first check.
		CntHP.mcntHP_NAME(8) = glngIni担当者.ToString
		Call subTANTO_Get(False)

		' The loop exits only once header slot 8 holds a value greater than zero. When a check
		' fails, subTANTO_Get opens the staff lookup, so the user is asked again until a code
		' passes.
		While CLng(CntHP.mcntHP_NAME(8)) <= 0

			Call subTANTO_Get(False)
		End While

		CntHP.mcntHP_Disp()

		'画面項目初期化
		Call sub画面初期化(False)
		'初期担当者・店舗表示
		txtTanto.Text = glngIni担当者.ToString
		' The name is looked up from the staff table for the configured code, not from the header
		' slot.
		lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, glngIni担当者)
		' When the configured store is 99999, the store text box and combo stay editable. Any
		' other value is fixed into txtTenpo and both controls are disabled, and sub画面初期化
		' re-enables them only in the 99999 case.
		If gintIni処理店舗 <> 99999 Then
			'99999以外だったら店舗コントロール使用不可
			txtTenpo.Text = gintIni処理店舗.ToString
			txtTenpo.Enabled = False
			cboTenpo.Enabled = False
			lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
		End If
		cboKUBUN.Focus()

		' This runs after the screen reset because it reads cboKUBUN.SelectedIndex and clears the
		' transfer-type text and label.
		Call subSetcbo振替種別()

		' The flag is left cleared so that later calls to subTANTO_Get perform their check.
		mblnChk_Cancel = False

	End Sub

	'***********************************************************************
	''Function  Funiton 1=表示　2=非表示
	'Function Fnuction=1～24　ファンクション制御
	'使用可能にする＝ｔｒｕｅ　使用不可＝ｆａｌｓｅ
	'***********************************************************************
	Private Sub subFkey_Function()
		Dim i As Integer

		' Each flag from ctrlF_1 through ctrlF_24 is copied into CntFP and the panel is then
		' redrawn. Changes to mblnFkeyUse have no visible effect until this runs.
		For i = ctrlF_1 To ctrlF_24
			CntFP.mcntFPintF_FUNC(i) = mblnFkeyUse(i)
		Next

		Call CntFP.cntsubFP_Disp(1)

	End Sub

	Private Sub subTextBox_Leave(ByVal sender As Object, ByVal e As EventArgs)
	End Sub

	'***********************************************************************
	' 引数：
	' 戻値：
	' 機能：画面コントロール　初期化
	' 備考：
	'***********************************************************************
	Private Sub sub画面初期化(ByVal blnKeyInit As Boolean)

		' While this flag is True, subTANTO_Get skips its staff lookup, which keeps handlers fired
		' by the control changes below from triggering it.
		mblnChk_Cancel = True
		'マスターKEYコントロール群
		Call subInit_KeyControl(blnKeyInit)

		'***１．個数
		lblTkosu.Text = "0"

		'***１．打消金額
		lblTDkei.Text = "0"

		'***１．売上金額
		lblTUkei.Text = "0"

		'***処理区分ラベル・背景表示制御
		sub処理区分画面設定(genmMode)

		' With blnKeyInit True, which is the settings-dialog path, only the key controls, totals
		' and mode display are reset. Control enablement, F-key flags, the grid and the work
		' arrays are kept.
		If blnKeyInit <> True Then

			'コントロール初期状態
			With Me
				If .pnlKey.Enabled = False Then .pnlKey.Enabled = True
				If gintIni処理店舗 = 99999 Then
					If .txtTenpo.Enabled = False Then .txtTenpo.Enabled = True
					If .cboTenpo.Enabled = False Then .cboTenpo.Enabled = True
				End If
				If .cboKUBUN.Enabled = False Then .cboKUBUN.Enabled = True
				' The transfer-type text box and combo are enabled together, keyed on the text
				' box's state.
				If .txt振替種別.Enabled = False Then
					.txt振替種別.Enabled = True
					.cbo振替種別.Enabled = True
				End If
				If .txtSDate.Enabled = False Then .txtSDate.Enabled = True
				If .txtDDate.Enabled = False Then .txtDDate.Enabled = True
				If .txtDenp.Enabled = False Then .txtDenp.Enabled = True

			End With

			'Fキー　表示制御
			mblnFkeyUse(F終了) = True
			mblnFkeyUse(F中止) = True
			mblnFkeyUse(F新規) = True
			mblnFkeyUse(F変更) = True
			mblnFkeyUse(F削除) = True
			mblnFkeyUse(F印刷) = True
			' In new mode search is off; F新規 also turns it off, while F変更 and F削除 turn it on.
			' Execute is always left disabled by this reset.
			If genmMode = 処理Mode.新規 Then
				mblnFkeyUse(F検索) = False
			Else
				mblnFkeyUse(F検索) = True
			End If
			mblnFkeyUse(F実行) = False
			mblnFkeyUse(F担当) = True
			mblnFkeyUse(F設定) = True
			subFkey_Function()

			'項目初期化
			If 0 < mrsMEISAI.MaxMRows Then
				'新Sheetクリア
				mrsMEISAI.Clear()
				mrsMEISAI.MaxMRows = 0
			End If

			' ReDim without Preserve discards the old contents and leaves six fresh elements
			' (indexes 0 to 5) in each array.
			ReDim gudtMeisai(5)
			ReDim gudtIniValue(5)

		End If
		mblnChk_Cancel = False

	End Sub

	'***********************************************************************
	' 引数：キー情報・シフト状態
	' 戻値：無し
	' 機能：KeyDown情報により処理へ渡す
	' 備考：
	'***********************************************************************
	Private Sub frmSK0407_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown

		'Shift Key
		Select Case e.KeyCode

			' Holding Shift switches the key panel to display mode 2, and frmSK0407_KeyUp switches
			' it back to mode 1 on release.
			Case Keys.ShiftKey
				Call CntFP.cntsubFP_Disp(2)

			' Keys.F1 is 112, so subtracting 111 maps F1 to 1, F5 to 5 and F24 to 24.
			Case Keys.F1 To Keys.F24
				Call CntFP.cntFkey_Down_Chk(e.KeyCode - 111)

			Case Keys.Up
				' Up moves focus backward except in the grid, in txt振替種別, or in txtTenpo while the
				' transfer type is disabled. In those cases the key is left to the control.
				' blnFlgUpKey is True only during the move, so handlers fired by it can tell that
				' the move came from Up.
				If Me.ActiveControl Is mrsMEISAI Then
				ElseIf Me.ActiveControl Is txt振替種別 Then
				ElseIf Me.ActiveControl Is txtTenpo And txt振替種別.Enabled = False Then
				Else
					blnFlgUpKey = True
					Me.SelectNextControl(Me.ActiveControl, False, True, True, True)
					blnFlgUpKey = False
				End If

			Case Keys.Down
				' Down moves focus forward except in the grid and in txtDenp, which is the last
				' key field.
				If Me.ActiveControl Is mrsMEISAI Then
				ElseIf Me.ActiveControl Is txtDenp Then
				Else
					Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
				End If

			Case Keys.PageUp

			Case Keys.PageDown

		End Select

	End Sub

	'***********************************************************************
	' 機能：KeyUp情報
	' 備考：
	'***********************************************************************
	Private Sub frmSK0407_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp

		If e.KeyCode = Keys.ShiftKey Then
			Call CntFP.cntsubFP_Disp(1)
		End If
		' Every key release is marked handled, not just Shift.
		e.Handled = True
	End Sub

	'***********************************************************************
	' 機能：MOUSE処理
	' 備考：
	'***********************************************************************
	Private Sub CntFP_cntFkey_Mouse(ByVal [e] As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse

		' A False event restores the exit check and clears the cancel flag. A True event for end,
		' cancel or staff clears NnsExitCheckSh and sets mblnChk_Cancel, which makes subTANTO_Get
		' skip its check.
		If e = False Then
			mblnChk_Cancel = False
			NnsTextBox.NnsTextBox.NnsExitCheckSh = True
		Else
			If intI = F終了 Or _
			   intI = F中止 Or _
			   intI = F担当 Then
				NnsTextBox.NnsTextBox.NnsExitCheckSh = False
				mblnChk_Cancel = True
			End If

		End If

	End Sub

	'***********************************************************************
	' 機能：FunctionKEY処理
	' 備考：
	'***********************************************************************
	Private Sub CntFP_cntFkey_Down(ByVal [e] As Integer) Handles CntFP.cntFkey_Down
		Dim strMsg As String
		Dim objSubForm As frmSK0407_設定

		Select Case e

			Case F終了
				Me.Close()
				Exit Sub

			Case F中止
				' Cancel performs a full reset, including F-key flags, grid and arrays, and then
				' blanks the status message.
				Call sub画面初期化(False)
				CntFP.mcntFPstrMsg = ""
				CntFP.cntsubFP_Disp(5)

				'カーソルセット　担当者
				Call subSetFocus_KeyControl()

			Case F新規
				'新規モード
				genmMode = 処理Mode.新規
				Call sub処理区分画面設定(genmMode)
				mblnFkeyUse(F検索) = False

				'Fキーコントロール
				subFkey_Function()

			Case F変更
				Dim frmPassW As FrmPassWard.frmPassW
				'変更モード
				frmPassW = Nothing
				' When gintIni伝票変更Pass is above 0, a password dialog is shown and the mode changes
				' only if it returns Yes. When it is 0, the mode changes with no prompt.
				If 0 < gintIni伝票変更Pass Then
					frmPassW = New FrmPassWard.frmPassW
					frmPassW.ShowDialog()
				End If

				If 0 = gintIni伝票変更Pass Then
					genmMode = 処理Mode.変更
				ElseIf frmPassW.DialogResult = Windows.Forms.DialogResult.Yes Then
					genmMode = 処理Mode.変更
				Else
					Exit Sub
				End If

				Call sub処理区分画面設定(genmMode)
				mblnFkeyUse(F検索) = True

				'Fキーコントロール
				subFkey_Function()

				subSetFocus_KeyControl()

			Case F削除
				Dim frmPassW As FrmPassWard.frmPassW
				'削除モード
				frmPassW = Nothing
				' Same password gate as F変更, leading to delete mode. Delete mode also makes the
				' grid read-only through sub処理区分画面設定.
				If 0 < gintIni伝票変更Pass Then
					frmPassW = New FrmPassWard.frmPassW
					frmPassW.ShowDialog()
				End If

				If 0 = gintIni伝票変更Pass Then
					genmMode = 処理Mode.削除
				ElseIf frmPassW.DialogResult = Windows.Forms.DialogResult.Yes Then
					genmMode = 処理Mode.削除
				Else
					Exit Sub
				End If

				Call sub処理区分画面設定(genmMode)
				mblnFkeyUse(F検索) = True

				'Fキーコントロール
				subFkey_Function()
				subSetFocus_KeyControl()

			Case F印刷
				Dim strSQLprint As String

				' New mode prints every slip for the store that fncMakePrintSQL selects. The other
				' modes require a displayed slip and use fncMakeNowSQL. The print flag is updated
				' only when fncPrint returns True.
				If genmMode = 処理Mode.新規 Then
					strSQLprint = fncMakePrintSQL(11)
				Else
					If mrsMEISAI.MaxMRows < 1 Then
						strMsg = "印刷する伝票データを検索、選択し、 表示してから行います。"
						Call MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
						Exit Sub
					End If

					strSQLprint = fncMakeNowSQL(11)
				End If

				If fncPrint(strSQLprint) = True Then
					Call fncUpdatePrintFlg(11)
				End If

				' The cursor, progress bar and status are restored whatever fncPrint returned.
				Me.Cursor = Cursors.Default
				CntFP.mcntFPintPbar(0) = 0
				CntFP.cntsubFP_Disp(6)

				CntFP.mcntFPstrMsg = ""
				CntFP.cntsubFP_Disp(5)
				Call subSetFocus_KeyControl()

			Case F検索
				' Search works only in change or delete mode. Focus is reset after a successful
				' selection even if loading the slip data fails.
				If genmMode = 処理Mode.変更 Or genmMode = 処理Mode.削除 Then
					If fnc検索_FrmDENP_GET() = True Then
						If gobjIDOTZ.FncIdotz_DATA_Get() = True Then
							sub表示_1伝票()
						End If
						subSetFocus_KeyControl()
					End If
				End If

			Case F実行
				' fnc実行処理 sets mblnDoubleAction at its start and it is cleared below after every
				' return, so a second F実行 arriving while one is running is ignored.
				If mblnDoubleAction Then Exit Sub

				If fnc実行処理(genmMode) = True Then

					Call sub画面初期化(False)
					gblnFlgGuidMsg残す = True
					'カーソルセット　キー
					Call subSetFocus_KeyControl()
				End If
				mblnDoubleAction = False

			Case F担当
				mblnChk_Cancel = False
				' The staff lookup uses the same -14 mode as subTANTO_Get, with the cancel flag
				' cleared first.
				Call fnc検索ByMasterGet(-14, Nothing)
				CntFP.cntsubFP_Disp(1)
			Case F設定

				'画面定義設定 ファンクションキー設定
				objSubForm = New frmSK0407_設定
				Call objSubForm.ShowDialog()

				' Only on Yes: the current definitions are saved first, so the re-read picks up
				' the saved file. The item data and screen are then rebuilt, followed by a partial
				' reset with True.
				If objSubForm.DialogResult = Windows.Forms.DialogResult.Yes Then
					Call subSaveMyXML() '定義情報設定内容を保存
					Call subXml_画面定義_Read() '読みこみ
					Call subXml_to_項目Data()
					Call sub画面項目セット処理()
					Call sub画面初期化(True)

				End If
				objSubForm = Nothing
				CntFP.cntsubFP_Disp(1)
				Call subSetFocus_KeyControl()

		End Select
	End Sub

	Private Sub subSaveMyXML()
		Dim fs As StreamWriter
		Dim serializer As System.Xml.Serialization.XmlSerializer
		Dim xmlFile As String

		'出力するファイル名
		xmlFile = gstrAPL_PATH & C_FILE_MyXML

		'書込ストリームを開く
		fs = New StreamWriter(xmlFile, False, System.Text.Encoding.Default)

		'XmlSerializerオブジェクトを作成
		'オブジェクトの型を指定
		serializer = New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

		' Each of the nine items is stored as one comma line. Members not assigned here, such as
		' XmlMyPrinter, keep their loaded values and are written back unchanged.
		With mXml画面定義
			.Xml区分 = fncMake1Line(gudt項目Data(ctrl区分))		'区分
			.Xml伝票印刷 = fncMake1Line(gudt項目Data(ctrl伝票印刷))	'伝票印刷
			.Xml振替種別 = fncMake1Line(gudt項目Data(ctrl振替種別))	'振替種別
			.Xml店舗 = fncMake1Line(gudt項目Data(ctrl店舗))		'店舗
			.Xml担当者 = fncMake1Line(gudt項目Data(ctrl担当者))		'担当者
			.Xml備考 = fncMake1Line(gudt項目Data(ctrl備考))		'備考
			.Xml処理日付 = fncMake1Line(gudt項目Data(ctrl処理日付))	'処理日付
			.Xml伝票日付 = fncMake1Line(gudt項目Data(ctrl伝票日付))	'伝票日付
			.Xml伝票番号 = fncMake1Line(gudt項目Data(ctrl伝票番号))	'伝票番号
		End With

		serializer.Serialize(fs, mXml画面定義)
		Call fs.Close()

	End Sub

	' 機能：処理区分の画面色設定
	'***********************************************************************
	Private Sub sub処理区分画面設定(ByVal enmMode As 処理Mode)

		'処理区分背景色設定
		Select Case enmMode

			' Each mode sets its own form, panel and label colours. New and change modes make the
			' grid editable, while delete mode makes it read-only.
			Case 処理Mode.新規
				Me.BackColor = gcolB新規
				pnlKey.BackColor = gcolB新規
				pnlTAIL.BackColor = gcolB新規
				lbl処理区分.Text = gstr新規処理
				lbl処理区分.ForeColor = gcolF新規
				lbl処理区分.Text = gstr新規処理
				mrsMEISAI.EditType = GrapeCity.Win.ElTabelle.EditType.Edit

			Case 処理Mode.変更
				Me.BackColor = gcolB変更
				pnlKey.BackColor = gcolB変更
				pnlTAIL.BackColor = gcolB変更
				lbl処理区分.Text = gstr新規処理
				lbl処理区分.ForeColor = gcolF変更
				lbl処理区分.Text = gstr変更処理
				mrsMEISAI.EditType = GrapeCity.Win.ElTabelle.EditType.Edit

			Case 処理Mode.削除
				Me.BackColor = gcolB削除
				pnlKey.BackColor = gcolB削除
				pnlTAIL.BackColor = gcolB削除
				lbl処理区分.Text = gstr新規処理
				lbl処理区分.ForeColor = gcolF削除
				lbl処理区分.Text = gstr削除処理
				mrsMEISAI.EditType = GrapeCity.Win.ElTabelle.EditType.ReadOnly

		End Select

	End Sub

	'***********************************************************************
	' 機能：処理区分のファンクションキー設定
	'***********************************************************************
	Private Sub sub処理区分Fkey設定(ByVal enmMode As 処理Mode)

		' For every mode this leaves cancel and execute enabled and end, new, change, delete,
		' search, staff and settings disabled. Print is enabled only in change or delete mode.
		Select Case enmMode

			Case 処理Mode.新規
				mblnFkeyUse(F終了) = False
				mblnFkeyUse(F中止) = True
				mblnFkeyUse(F新規) = False
				mblnFkeyUse(F変更) = False
				mblnFkeyUse(F削除) = False
				mblnFkeyUse(F印刷) = False
				mblnFkeyUse(F検索) = False
				mblnFkeyUse(F実行) = True
				mblnFkeyUse(F担当) = False
				mblnFkeyUse(F設定) = False

			Case 処理Mode.変更, 処理Mode.削除
				mblnFkeyUse(F終了) = False
				mblnFkeyUse(F中止) = True
				mblnFkeyUse(F新規) = False
				mblnFkeyUse(F変更) = False
				mblnFkeyUse(F削除) = False
				mblnFkeyUse(F印刷) = True
				mblnFkeyUse(F検索) = False
				mblnFkeyUse(F実行) = True
				mblnFkeyUse(F担当) = False
				mblnFkeyUse(F設定) = False

		End Select

		Call subFkey_Function()

	End Sub

	'***********************************************************************
	'　戻値 ：窓指定により処理に渡す
	'　機能：ﾏｽﾀｰ担当者指定
	'　引数：ABコントロールnumber Control,指定タイプType,名称指定ｓｔｒｉｎｇ,
	'　　：：hCTLkey = cHCtlNAME(担当者名から)　
	'          整理ボタン
	'               処理結果　0  True 処理続行　１  False 処理終了
	'***********************************************************************
	Private Sub subTANTO_Get(ByVal blnCheck As Boolean)
		Dim blnRET As Boolean
		Dim iMode As Integer = -14
		' The error flag starts True, and only subTANTO_OK clears it, so every failing or skipped
		' path leaves it set.
		mblnERR_On = True

		' The whole check runs only when not cancelled. The header is redrawn and the cancel flag
		' is cleared in either case.
		If mblnChk_Cancel = False Then
			Dim lngTANTO As Long = CLng(CntHP.mcntHP_NAME(8))
			gobjTanto.mintKAISYA = gintIni会社
			gobjTanto.mlngCD = lngTANTO
			blnRET = gobjTanto.fncTANTO_Check()

			If blnRET = True Then
				If blnCheck = False Then

					Call subTANTO_OK(lngTANTO)

				Else
					'パスワードチェック

					If gobjTanto.mintPassWord = 0 Then
						Call subTANTO_OK(lngTANTO)
					Else
						gobjPassWord.ShowDialog()

						If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
							Call subTANTO_OK(lngTANTO)
						Else
							Dim strMsg As String
							strMsg = "パスワードが違います。担当者入力できません"
							Call MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
							mblnERR_On = True

							Call fnc検索ByMasterGet(iMode, Nothing)
						End If
					End If
				End If

			Else
				CntHP.mcntHP_NAME(9) = "担当者未登録"
				mblnERR_On = True

				Call fnc検索ByMasterGet(iMode, Nothing)
			End If

		End If

		' ホットパネルへ表示
		CntHP.mcntHP_Disp()

		mblnChk_Cancel = False

	End Sub

	Private Sub subTANTO_OK(ByVal lngTANTO As Long)

		' The code is stored zero-padded to five digits (42 becomes "00042"). The validated code
		' and level also become the session's global staff values.
		CntHP.mcntHP_NAME(8) = Format(lngTANTO, "00000")
		CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name
		glngIni担当者 = lngTANTO
		gintIni担当Level = gobjTanto.mintLevel
		mblnERR_On = False

	End Sub

	'***********************************************************************
	' 引数：
	' 戻値；mblnChk_Cancel
	' 機能：実行処理  新規登録  販売伝票 Insert
	'　　：変更登録  販売伝票 Update
	'　　：削除処理  販売伝票 Update
	' 備考：
	'***********************************************************************
	Private Function fnc実行処理(ByVal enmMode As 処理Mode) As Boolean

		Dim blnRET As Boolean
		Dim rtn As DialogResult
		Dim strMsg As String = ""
		Dim strMsgTitle As String = ""

		'Fnuction 5=BAR MESSAGE 8=BAR 0 ITEM

		mblnDoubleAction = True

		'明細に１行も入力しない場合

		If mrsMEISAI.MaxMRows = 1 Then
			strMsg = "データが完全に入力されていません。" & " 処理を中止します。"
			MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

			Return False
		End If

		'キーデータの未入力チェック
		If fncCheck_HeddaKeyValue() = False Then
			Return False
		End If

		'新規、且つ取得データがある場合(既に該当伝票があればエラー)
		If enmMode = 処理Mode.新規 Then
			' In new mode, any existing slip counted by fncGetDenpCount aborts the insert.
			If 0 < fncGetDenpCount(True) Then
				strMsg = "既にこの伝票はあります。" & " 新規登録処理を中止します。"
				MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				Return False
			End If
		End If

		'実行、但し実行時にチェックは必要
		If gblnIni実行chk = True Then
			Select Case enmMode
				Case 処理Mode.新規
					strMsgTitle = "　新規登録処理　"
				Case 処理Mode.変更
					strMsgTitle = "　変更登録処理　"
				Case 処理Mode.削除
					strMsgTitle = "　削除処理　"
			End Select
			strMsg = strMsgTitle & "を実行してもいよろしいですか？　"
			rtn = MessageBox.Show(strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
			If rtn = Windows.Forms.DialogResult.No Then
				Return False
			End If
		End If

		'処理中メッセージ表示
		Me.Cursor = Cursors.WaitCursor
		CntFP.mcntFPstrMsg = strMsgTitle & " 実行中・・・"
		CntFP.cntsubFP_Disp(5)
		CntFP.Refresh()

		'データ作成
		'	1=New,2=change,3del, M=0=実行 =-1=ERR
		If fncMake振替Data(genmMode) < 0 Then
			strMsg = "実行時のデータチェックで失敗しました。" & " 処理を中止します。"
			MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			CntFP.mcntFPstrMsg = ""
			CntFP.cntsubFP_Disp(5)
			Me.Cursor = Cursors.Default
			Return False
		End If

		With gobjIDOTZ
			'データセットを行う

			.mintTNMTNO = gintIni端末
			.mlngTANTO = fncCheck_CLng(txtTanto.Text)
			.mintKaisya = gintIni会社
			.mstrPGMID = gstrPGMID

			' These are last indexes. For example, a grid with 4 rows gives mintM_udt_Max = 3, and
			' a 6-element mudtMB gives 5.
			.mintM_udt_Max = mrsMEISAI.MaxMRows - 1
			.mintMB_udt_Max = .mudtMB.Length - 1
			.mintM_Read_Max = gintReadMax

		End With

		'データを登録・変更・削除　実行
		Select Case enmMode
			Case 処理Mode.新規
				blnRET = gobjIDOTZ.FncIdotz_Insert_Syori()
				strMsg = "伝票番号 :   " & txtDenp.Text & " を新規登録しました。"
			Case 処理Mode.変更
				blnRET = gobjIDOTZ.FncIdotz_Update_Syori()
				strMsg = "伝票番号 :   " & txtDenp.Text & " を変更登録しました。"
			Case 処理Mode.削除
				blnRET = gobjIDOTZ.FncIdotz_Delete_Syori()
				strMsg = "伝票番号 :   " & txtDenp.Text & " を削除しました。"
		End Select

		' On success the message goes to the status bar. On failure a message box is shown and the
		' status is cleared.
		If blnRET = True Then
			CntFP.mcntFPstrMsg = strMsg
			CntFP.cntsubFP_Disp(5)
		Else
			strMsg = "伝票番号 :   " & txtDenp.Text & " の登録(削除)に失敗しました。"

			Call MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			CntFP.mcntFPstrMsg = ""
			CntFP.cntsubFP_Disp(5)
		End If
		Me.Cursor = Cursors.Default

		Return blnRET

	End Function

	'/***************************************
	'機能：1行の文字列を作る
	'/***************************************
	Private Function fncMake1Line(ByVal udt項目Data As 項目) As String
		' Fields are comma-joined. The numbers are zero-padded to four digits, except intFocus,
		' which uses five, and strNewSet is space-padded on the left to eight characters. For
		' example, "区分", 1, 0, 2, 1, 3, "ABC" and empty memos give "区分,0001,0000,0002,0001,00003,
		' ABC,,".
		Dim strLine As String
		strLine = udt項目Data.strName
		strLine = strLine & "," & Format(udt項目Data.intLevel, "0000")
		strLine = strLine & "," & Format(udt項目Data.intInit, "0000")
		strLine = strLine & "," & Format(udt項目Data.intIndex, "0000")
		strLine = strLine & "," & Format(udt項目Data.intTabStop, "0000")
		strLine = strLine & "," & Format(udt項目Data.intFocus, "00000")
		strLine = strLine & "," & udt項目Data.strNewSet.PadLeft(8)
		strLine = strLine & "," & udt項目Data.strMemo1
		strLine = strLine & "," & udt項目Data.strMemo2

		fncMake1Line = strLine
	End Function

	'*******************************************************
	'Name		:subSetcbo振替種別
	'Function	:区分に応じた振替種別コンボの設定
	'*******************************************************
	Private Sub subSetcbo振替種別()

		' Index 0 selects the 11 table and index 1 the 12 table. Any other index leaves gdtbSNAME
		' as it was before binding.
		If cboKUBUN.SelectedIndex = 0 Then
			gdtbSNAME = gdtbSNAME_11
		ElseIf cboKUBUN.SelectedIndex = 1 Then
			gdtbSNAME = gdtbSNAME_12
		End If

		With cbo振替種別
			.DataSource = gdtbSNAME
			.DisplayMember = "NM"
		End With

		txt振替種別.Text = ""
		lbl振替種別NM.Text = ""

	End Sub

	'*****************************************************************************************************************
	'* 機能　　: 伝票印刷処理
	'* 関数名　: fncPrint
	'* 機能説明: 伝票印刷処理を行う
	'*****************************************************************************************************************
	Private Function fncPrint(ByVal strSQL As String) As Boolean

		Dim intRET As Integer = -1
		Dim strMsg As String = ""

		Dim rpt As rptSK0407
		Me.Cursor = Cursors.WaitCursor

		CntFP.mcntFPstrMsg = " 印刷データ収集中・・・"
		CntFP.cntsubFP_Disp(5)

		CntFP.Refresh()

		CntFP.mcntFPintPbar(0) = 100
		CntFP.mcntFPintPbar(1) = 0

		' The table is created only when missing and is otherwise reused as the query target.
		If gdtbPrint Is Nothing Then
			gdtbPrint = New DataTable
		End If
		intRET = gobjIDOTZ.FncSQL_DataTable_EXEC(strSQL, gdtbPrint)
		' 0 rows gives an information message, and a negative result returns False silently. Only
		' positive counts go on to the report.
		If intRET = 0 Then
			strMsg = "印刷する伝票はありません。"
			Call MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
			Return False
		ElseIf intRET < 0 Then
			Return False
		End If

		CntFP.mcntFPintPbar(1) = 30
		CntFP.cntsubFP_Disp(6)

		rpt = New rptSK0407
		rpt.DataSource = gdtbPrint
		rpt.Document.Printer.Landscape = True
		' The report is landscape and is run before its document is handed to the preview viewer.
		' Only a Yes from the viewer counts as printed.
		rpt.Run(True)

		frmViewSK0407.Viewer1.Document = rpt.Document

		CntFP.mcntFPintPbar(1) = 100
		CntFP.cntsubFP_Disp(6)

		If frmViewSK0407.ShowDialog = Windows.Forms.DialogResult.Yes Then
			Return True
		Else
			Return False
		End If

	End Function

	'*****************************************************************************************************************
	'* 機能　　: 印刷用ＳＱＬ文字列作成 ※マスタデータの表示は今回は無し
	'* 関数名　: fncMakePrintSQL
	'* 機能説明: 画面検索用のＳＱＬ文字列を作る
	'*****************************************************************************************************************
	Private Function fncMakePrintSQL(ByVal intKUBN As Integer) As String
		Dim intTENPO As Integer
		Dim strSQL As String

		strSQL = ""
		'--- 項目のデータ型に合わせるため、数値型変換
		intTENPO = fncCheck_CInt(txtTenpo.Text)

		' NVL and the (+) outer joins are Oracle syntax. Missing product, store or staff rows
		' still produce a line, with ' ' as the name. ABS makes the printed quantities KOSU, DKEI
		' and UKEI non-negative.
		strSQL = strSQL & " SELECT "
		'区分
		strSQL = strSQL & "   NVL(A.KUBN    ,0 ) AS KUBN   "
		'店舗
		strSQL = strSQL & "  ,NVL(A.TENPO   ,0 ) AS TENPO  "
		'店舗名称
		strSQL = strSQL & "  ,NVL(C.NM   ,' '  ) AS TENPO_NM "
		'伝票日付
		strSQL = strSQL & "  ,NVL(A.DDATE   ,0 ) AS DDATE  "
		'伝票№
		strSQL = strSQL & "  ,NVL(A.DENP    ,0 ) AS DENP   "
		'振替種別
		strSQL = strSQL & "  ,NVL(A.FRKUBN  ,0 ) AS FRKUBN "
		'行
		strSQL = strSQL & "  ,NVL(A.GYO     ,0 ) AS GYO    "
		'担当者
		strSQL = strSQL & "  ,NVL(A.TANTO   ,0 ) AS TANTO  "
		'担当者名
		strSQL = strSQL & "  ,NVL(E.NM   ,' '  ) AS TANTO_NM "
		'JANコード
		strSQL = strSQL & "  ,NVL(A.JAN     ,0 ) AS JAN    "
		'商品名
		strSQL = strSQL & "  ,NVL(B.NM     ,' ') AS JAN_NM    "
		'個数
		strSQL = strSQL & "  ,ABS(NVL(A.KOSU    ,0 )) AS KOSU   "
		'打消金額
		strSQL = strSQL & "  ,NVL(A.DKIN    ,0 ) AS DKIN   "
		'売上金額
		strSQL = strSQL & "  ,NVL(A.UKIN    ,0 ) AS UKIN   "
		'打消形容
		strSQL = strSQL & "  ,ABS(NVL(A.DKEI    ,0 )) AS DKEI   "
		'売上形容数
		strSQL = strSQL & "  ,ABS(NVL(A.UKEI    ,0 )) AS UKEI   "
		'備考
		strSQL = strSQL & "  ,NVL(A.MEMO  ,' ' ) AS MEMO "
		strSQL = strSQL & " FROM IDOTZ A, SYOHN B, TENPO C, TANTO E"

		strSQL = strSQL & " WHERE "
		' The company and store numbers are concatenated straight into the text, with the store
		' taken from txtTenpo through fncCheck_CInt.
		strSQL = strSQL & "       A.KAISYA = " & gintIni会社

		'開発ＫＥＹの条件
		strSQL = strSQL & "  AND A.KUBN BETWEEN 11 AND 12"

		strSQL = strSQL & "  AND A.DENPR = 1 "

		strSQL = strSQL & "  AND A.TENPO   = " & intTENPO.ToString

		'削除されていないもの
		strSQL = strSQL & "  AND A.DELDATE = 0 "

		strSQL = strSQL & "  AND A.KAISYA = B.KAISYA(+)"
		strSQL = strSQL & "  AND A.TENPO  = B.TENPO(+)"
		strSQL = strSQL & "  AND A.JAN    = B.CD(+)"
		strSQL = strSQL & "  AND A.KAISYA = C.KAISYA(+)"
		strSQL = strSQL & "  AND A.TENPO = C.CD(+)"

		strSQL = strSQL & "  AND A.KAISYA = E.KAISYA(+)"
		strSQL = strSQL & "  AND A.TANTO = E.CD(+)"


		' The order groups lines by kind, store, transfer type, date and slip, with rows in line
		' order within each slip.
		strSQL = strSQL & " ORDER BY A.KUBN, A.TENPO, A.FRKUBN, A.DDATE, A.DENP, A.GYO "

		fncMakePrintSQL = strSQL

	End Function

	'*****************************************************************************************************************
	'* 機能　　: 印刷済フラグ更新
	'* 関数名　: fncUpdatePrintFlg
	'* 機能説明: 印刷済フラグを使用中のフラグに移し変える
	'*****************************************************************************************************************
	Private Function fncUpdatePrintFlg(ByVal intKUBN As Integer) As Boolean

		CntFP.mcntFPstrMsg = " 印刷済フラグ更新中・・・"
		CntFP.cntsubFP_Disp(5)
		CntFP.Refresh()

		' The company and program ID are set on the shared object before the flag update, as
		' fnc実行処理 does before saving.
		gobjIDOTZ.mintKaisya = gintIni会社
		gobjIDOTZ.mstrPGMID = gstrPGMID

		' With 11 as intKUBN, the arguments are 11 and 12, matching the KUBN BETWEEN 11 AND
		' 12 range used for printing.
		Return gobjIDOTZ.FncIdotz_Update_DENPR(intKUBN, intKUBN + 1)

	End Function

End Class
