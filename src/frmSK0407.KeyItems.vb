' Builds and drives the header key area of a form for 出庫/入庫 slips. The screen definition XML is
' loaded into mXml画面定義 and split into gudt項目Data, which then decides which header controls are
' shown, their tab order, their defaults and which one gets first focus. subInit_HeadPanel reads
' mXml画面定義 and fills mctrlKey, so it needs the definition loaded first, and the later loops over
' ctrl区分..ctrl伝票番号 index that array. Pressing Enter on the slip number validates the key fields
' and either opens a new slip in the grid or loads an existing one. fncMakeNowSQL builds the
' SELECT for the slip named by gobjIDOTZ.mudtKey.
Option Explicit On

Imports SK0407.modSK0407
Imports SK0407.modMyMF_IndexGet
Imports SK0407.modMyTool
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

Partial Public Class frmSK0407
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns Oracle SQL for every live line of one slip: both kinds (KUBN 11 and 12) for the key
    ''' held in gobjIDOTZ.mudtKey, with product, store and staff names joined in; intKUBN is not
    ''' read by the statement.
    ''' </summary>
    Private Function fncMakeNowSQL(ByVal intKUBN As Integer) As String
        Dim strSQL As String = ""
        'intKUBN:11=出庫/12=入庫


        strSQL = strSQL & " SELECT "
        strSQL = strSQL & "   NVL(A.KUBN    ,0 ) AS KUBN   "      '区分
        strSQL = strSQL & "  ,NVL(A.TENPO   ,0 ) AS TENPO  "      '店舗番号
        strSQL = strSQL & "  ,NVL(C.NM   ,' '  ) AS TENPO_NM "      '店舗名称
        strSQL = strSQL & "  ,NVL(A.DDATE   ,0 ) AS DDATE  "      '処理日付
        strSQL = strSQL & "  ,NVL(A.DENP    ,0 ) AS DENP   "      '伝票番号
        strSQL = strSQL & "  ,NVL(A.FRKUBN  ,0 ) AS FRKUBN "      '振替種別
        strSQL = strSQL & "  ,NVL(A.GYO     ,0 ) AS GYO    "      '行
        strSQL = strSQL & "  ,NVL(A.TANTO   ,0 ) AS TANTO  "      '担当者
        strSQL = strSQL & "  ,NVL(E.NM   ,' '  ) AS TANTO_NM "      '担当者名称
        strSQL = strSQL & "  ,NVL(A.JAN     ,0 ) AS JAN    "      'ＪＡＮ
        strSQL = strSQL & "  ,NVL(B.NM     ,' ') AS JAN_NM    "    '商品名称
        ' ABS makes the quantity and the per-slip totals positive whatever sign is stored (stored
        ' -5 comes back as 5); the amounts DKIN and UKIN keep their sign.
        strSQL = strSQL & "  ,ABS(NVL(A.KOSU    ,0 )) AS KOSU   "      '個数
        strSQL = strSQL & "  ,NVL(A.DKIN    ,0 ) AS DKIN   "      '伝票金額-出庫
        strSQL = strSQL & "  ,NVL(A.UKIN    ,0 ) AS UKIN   "      '伝票金額-入庫
        strSQL = strSQL & "  ,ABS(NVL(A.DKEI    ,0 )) AS DKEI   "      '伝票番号計-出庫
        strSQL = strSQL & "  ,ABS(NVL(A.UKEI    ,0 )) AS UKEI   "      '伝票番号計-入庫
        strSQL = strSQL & "  ,NVL(A.MEMO  ,' ' ) AS MEMO "      '備考

        strSQL = strSQL & " FROM IDOTZ A, SYOHN B, TENPO C, TANTO E"
        strSQL = strSQL & " WHERE "
        strSQL = strSQL & "       A.KAISYA = " & gintIni会社
        ' Both kinds are fetched together, and DELDATE = 0 limits the result to rows with no
        ' delete date.
        strSQL = strSQL & "  AND A.KUBN BETWEEN 11 AND 12"
        strSQL = strSQL & "  AND A.DELDATE = 0 "

        With gobjIDOTZ
            strSQL = strSQL & "  AND A.S_DATE   = " & .mudtKey.intS_DATE
            strSQL = strSQL & "  AND A.TENPO   = " & .mudtKey.intTENPO
            strSQL = strSQL & "  AND A.SEQ   = " & .mudtKey.intSEQ
            strSQL = strSQL & "  AND A.DDATE   = " & .mudtKey.intDDATE
            strSQL = strSQL & "  AND A.DENP   = " & .mudtKey.intDENP

        End With
        ' The (+) outer joins keep a slip line even when its product, store or staff master row is
        ' absent; the NVL calls above then return ' ' for the missing names.
        strSQL = strSQL & "  AND A.KAISYA = B.KAISYA(+)"
        strSQL = strSQL & "  AND A.TENPO  = B.TENPO(+)"
        strSQL = strSQL & "  AND A.JAN    = B.CD(+)"

        strSQL = strSQL & "  AND A.KAISYA = C.KAISYA(+)"
        strSQL = strSQL & "  AND A.TENPO = C.CD(+)"

        strSQL = strSQL & "  AND A.KAISYA = E.KAISYA(+)"
        strSQL = strSQL & "  AND A.TANTO = E.CD(+)"

        ' Sorting by KUBN first puts all kind-11 lines before kind-12 lines, each group in line
        ' (GYO) order.
        strSQL = strSQL & " ORDER BY A.KUBN, A.TENPO, A.FRKUBN, A.DDATE, A.DENP, A.GYO "


        Return strSQL

    End Function

#Region "画面項目セット処理"
    ''' <summary>
    ''' Fills the head panel's nine caption slots (title, program name, version, then store,
    ''' terminal and staff labels with their values), fixes the window style, and maps each key
    ''' control to its KeyCtrl tag and to its mctrlKey slot.
    ''' </summary>
    Private Sub subInit_HeadPanel()
        With Me.CntHP
            .mcntHP_Init()

            .mcntHP_NAME(0) = mXml画面定義.XmlTitle
            .mcntHP_NAME(1) = gstrName
            .mcntHP_NAME(2) = gstrVER

            .mcntHP_NAME(3) = "店舗番号:"
            .mcntHP_NAME(4) = gintIni店舗.ToString
            .mcntHP_NAME(5) = "端末番号:"
            .mcntHP_NAME(6) = gintIni端末.ToString
            .mcntHP_NAME(7) = "担当者:"
            .mcntHP_NAME(8) = glngIni担当者.ToString
        End With


        With Me
            'フォームコントロール
            .MaximizeBox = False '最大化ボタンを無効
            .MinimizeBox = False '最小化ボタンを無効
            .ControlBox = False 'コントロールボタン（最大化・最小化・閉じる）の無効(アイコン表示も消える）

            .StartPosition = FormStartPosition.CenterScreen
            ' KeyPreview lets the form see key presses before the focused control does.
            .KeyPreview = True

            '共通項目
            .Text = "SK0407" & Replace(.CntHP.mcntHP_NAME(0), " ", "")
            .FormBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D '外枠変更

            '個別項目
            .lblPrnTitle.BorderStyle = System.Windows.Forms.BorderStyle.None
            .lblPrinter.BorderStyle = System.Windows.Forms.BorderStyle.None
            .lbl処理区分.BorderStyle = System.Windows.Forms.BorderStyle.None

        End With

        With Me
            ' Each control's Tag carries its KeyCtrl value so handlers can tell which key field
            ' raised an event.
            .cboKUBUN.Tag = KeyCtrl.区分
            .chkPrint.Tag = KeyCtrl.伝票印刷
            .txt振替種別.Tag = KeyCtrl.振替種別
            .txtTenpo.Tag = KeyCtrl.店舗
            .txtTanto.Tag = KeyCtrl.担当者
            .txtBiko.Tag = KeyCtrl.備考
            .txtSDate.Tag = KeyCtrl.処理日付
            .txtDDate.Tag = KeyCtrl.伝票日付
            .txtDenp.Tag = KeyCtrl.伝票番号

            ' mctrlKey is what the default, focus and check loops below index by ctrl constant, so
            ' every key control must be stored here before those run.
            mctrlKey(ctrl区分) = .cboKUBUN
            mctrlKey(ctrl伝票印刷) = .chkPrint
            mctrlKey(ctrl振替種別) = .txt振替種別
            mctrlKey(ctrl店舗) = .txtTenpo
            mctrlKey(ctrl担当者) = .txtTanto
            mctrlKey(ctrl備考) = .txtBiko
            mctrlKey(ctrl処理日付) = .txtSDate
            mctrlKey(ctrl伝票日付) = .txtDDate
            mctrlKey(ctrl伝票番号) = .txtDenp
        End With

    End Sub

    ''' <summary>
    ''' Sets label, caption, colours and enabled flag for each function key; at this stage only slot
    ''' 0, F1 (終了), 担当者 and 設定 are enabled.
    ''' </summary>
    Private Sub subInit_FuncPanel(ByRef blnFkeyUse() As Boolean)
        Dim intI As Integer

        With CntFP
            .mcntFP_Init()
            .mcntFPintF_FUNC(0) = True

            .mcntFPintF_FUNC(ctrlF_1) = True
            .mcntFPstrL_NAME(ctrlF_1) = "F1"
            .mcntFPstrB_NAME(ctrlF_1) = "終了"
            .mcntFPcolBColor(ctrlF_1) = Color.LightCoral
            .mcntFPcolFColor(ctrlF_1) = Color.Black


            .mcntFPintF_FUNC(ctrlF_3) = False
            .mcntFPstrL_NAME(ctrlF_3) = "F3"
            .mcntFPstrB_NAME(ctrlF_3) = "中止"
            .mcntFPcolBColor(ctrlF_3) = Color.LightPink
            .mcntFPcolFColor(ctrlF_3) = Color.Red

            .mcntFPintF_FUNC(ctrlF_5) = False
            .mcntFPstrL_NAME(ctrlF_5) = "F5"
            .mcntFPstrB_NAME(ctrlF_5) = ""
            .mcntFPcolBColor(ctrlF_5) = gcolBフリー
            .mcntFPcolFColor(ctrlF_5) = gcolFフリー


            .mcntFPintF_FUNC(ctrlF_6) = False
            .mcntFPstrL_NAME(ctrlF_6) = "F6"
            .mcntFPstrB_NAME(ctrlF_6) = "新規"
            .mcntFPcolBColor(ctrlF_6) = gcolB新規
            .mcntFPcolFColor(ctrlF_6) = gcolF新規

            .mcntFPintF_FUNC(ctrlF_7) = False
            .mcntFPstrL_NAME(ctrlF_7) = "F7"
            .mcntFPstrB_NAME(ctrlF_7) = "変更"
            .mcntFPcolBColor(ctrlF_7) = gcolB変更
            .mcntFPcolFColor(ctrlF_7) = gcolF変更

            .mcntFPintF_FUNC(ctrlF_8) = False
            .mcntFPstrL_NAME(ctrlF_8) = "F8"
            .mcntFPstrB_NAME(ctrlF_8) = "削除"
            .mcntFPcolBColor(ctrlF_8) = gcolB削除
            .mcntFPcolFColor(ctrlF_8) = gcolF削除

            .mcntFPintF_FUNC(ctrlF_9) = False
            .mcntFPstrL_NAME(ctrlF_9) = "F9"
            .mcntFPstrB_NAME(ctrlF_9) = "印刷"
            .mcntFPcolBColor(ctrlF_9) = gcolB印字
            .mcntFPcolFColor(ctrlF_9) = gcolF印字

            .mcntFPintF_FUNC(F検索) = False
            .mcntFPstrL_NAME(F検索) = "F11"
            .mcntFPstrB_NAME(F検索) = "検索"
            .mcntFPcolBColor(F検索) = Color.LightGray
            .mcntFPcolFColor(F検索) = Color.Black

            .mcntFPintF_FUNC(F実行) = False
            .mcntFPstrL_NAME(F実行) = "F12"
            .mcntFPstrB_NAME(F実行) = "実行"
            .mcntFPcolBColor(F実行) = Color.WhiteSmoke
            .mcntFPcolFColor(F実行) = Color.DarkGreen

            .mcntFPintF_FUNC(F担当) = True
            .mcntFPstrL_NAME(F担当) = "F1 "
            .mcntFPstrB_NAME(F担当) = "担当者"
            .mcntFPcolBColor(F担当) = Color.LightGray
            .mcntFPcolFColor(F担当) = Color.Black

            .mcntFPintF_FUNC(F設定) = True
            .mcntFPstrL_NAME(F設定) = "F5 "
            .mcntFPstrB_NAME(F設定) = "設定"
            .mcntFPcolBColor(F設定) = Color.LightGray
            .mcntFPcolFColor(F設定) = Color.Black

            ' Copies the enabled flag of every slot from ctrlF_1 through ctrlF_24 into the
            ' caller's array, which must therefore reach index ctrlF_24.
            For intI = ctrlF_1 To ctrlF_24
                blnFkeyUse(intI) = .mcntFPintF_FUNC(intI)
            Next
        End With

    End Sub

    ''' <summary>
    ''' Sets the detail grid's behaviour: alternating white and pale cyan rows, Return moving to the
    ''' next cell with wrap, overwrite-style editing, arrows leaving the editor, and no rows added
    ''' by the user.
    ''' </summary>
    Private Sub subSet_MrsPropaty()
        Dim aryColor(1) As Color
        With mrsMEISAI
            .AlternateMRowColor = True
            aryColor(0) = Color.White
            aryColor(1) = Color.FromArgb(192, 255, 255)
            .MRowColorPattern = aryColor

            .Shortcuts.Add(Keys.Return, New GrapeCity.Win.ElTabelle.MKeyAction() {GrapeCity.Win.ElTabelle.MKeyAction.NextCellWithWrap})
            .Shortcuts.Add(Keys.F4, New Integer() {-1})
            .KeepHighlighted = False
            .EditType = GrapeCity.Win.ElTabelle.EditType.OverwriteDropDown

            .HighlightEditText = True

            .ExitOnArrows = True

            .AllowUserToAddMRows = False    'ユーザによる行追加禁止
            ' When gintIni下代表示 is 0 the DKEI/UKEI total cells (row 5 and 6, column 1 of the
            ' template) are blanked along with their headers and labels; the template is edited as
            ' a copy and assigned back.
            If gintIni下代表示 = 0 Then
                Dim objTemplate As GrapeCity.Win.ElTabelle.Template = mrsMEISAI.Template
                objTemplate.Cells(5, 1).CanActivate = False '       数量計で使用	
                objTemplate.Cells(5, 1).Text = ""           'DKEI
                objTemplate.Cells(6, 1).Text = ""           'UKEI
                mrsMEISAI.Template = objTemplate
                mrsMEISAI.ColumnHeaders(5, 1).Value = ""
                mrsMEISAI.ColumnHeaders(6, 1).Value = ""
                'mrsMEISAI.Template.Cells ==> "行", "列" で使用
                lblDKEI.Visible = False
                lblTDkei.Visible = False
            End If


        End With
    End Sub

#End Region
#Region "XML定義ファイル取得・項目情報展開"
    ''' <summary>
    ''' Reads the definition file with the system default encoding, deserializes it into mXml画面定義,
    ''' then expands it and applies it to the controls; any exception inside the Try, including a
    ''' bad entry found while expanding, shows a message and ends the program.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        Dim strPath As String = ""
        Dim odrXSR As System.Xml.Serialization.XmlSerializer
        Dim oReader As System.IO.StreamReader

        strPath = gstrAPL_PATH & C_FILE_MyXML
        odrXSR = New System.Xml.Serialization.XmlSerializer(GetType(XmlData))


        oReader = New StreamReader(strPath, Encoding.Default)

        Try
            mXml画面定義 = CType(odrXSR.Deserialize(oReader), XmlData)
            ' The reader is closed before expansion, so the catch path closes it again after an
            ' expansion failure.
            oReader.Close()

            subXml_to_項目Data()

            sub画面項目セット処理()

        Catch ex As Exception
            oReader.Close()

            Dim strMSG As String = ""
            strMSG = "運用設定情報の取得エラー" & vbNewLine
            strMSG = strMSG & "プログラムを終了します"

            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End
        End Try

    End Sub
    ''' <summary>
    ''' Slots 0 and 1 keep only the title and printer name; each key field comes from a
    ''' comma-separated XML value that is split and stored under its ctrl index.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim strData() As String

        gudt項目Data(0).strName = mXml画面定義.XmlTitle
        gudt項目Data(1).strName = mXml画面定義.XmlMyPrinter
        strData = Split(mXml画面定義.Xml区分, ",")
        sub各項目定義変換処理(strData, ctrl区分)

        strData = Split(mXml画面定義.Xml伝票印刷, ",")
        sub各項目定義変換処理(strData, ctrl伝票印刷)

        strData = Split(mXml画面定義.Xml振替種別, ",")
        sub各項目定義変換処理(strData, ctrl振替種別)

        strData = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strData, ctrl店舗)

        strData = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strData, ctrl担当者)

        strData = Split(mXml画面定義.Xml備考, ",")
        sub各項目定義変換処理(strData, ctrl備考)

        strData = Split(mXml画面定義.Xml処理日付, ",")
        sub各項目定義変換処理(strData, ctrl処理日付)

        strData = Split(mXml画面定義.Xml伝票日付, ",")
        sub各項目定義変換処理(strData, ctrl伝票日付)

        strData = Split(mXml画面定義.Xml伝票番号, ",")
        sub各項目定義変換処理(strData, ctrl伝票番号)

    End Sub
    ''' <summary>
    ''' Expects at least nine parts, for example "区分,1,1,0,1,1,0,見出,x": name, level, initial-display
    ''' flag, tab index, tab stop, focus flag, new-entry default, and two caption texts. Fewer parts
    ''' raise an index error, which the read routine catches and turns into program exit.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, intI As Integer)
        gudt項目Data(intI).strName = strData(0)        '項目名
        gudt項目Data(intI).intLevel = strData(1)    'レベル
        gudt項目Data(intI).intInit = strData(2)    '初期表示
        gudt項目Data(intI).intIndex = strData(3)    'タブインデックス
        gudt項目Data(intI).intTabStop = strData(4) 'タブ移動
        gudt項目Data(intI).intFocus = strData(5)     'フォーカス可
        gudt項目Data(intI).strNewSet = strData(6).Trim   '新規登録時セット
        gudt項目Data(intI).strMemo1 = strData(7).Trim.TrimEnd    '見出名称
        gudt項目Data(intI).strMemo2 = strData(8).TrimEnd         '見出名称
    End Sub

#End Region
#Region "項目書式設定処理"
    ''' <summary>
    ''' Applies the stored definition to each key field; the print check box is passed with no
    ''' caption label.
    ''' </summary>
    Private Sub sub画面項目セット処理()
        With Me
            subSet画面項目属性(ctrl区分, .lbl区分, .cboKUBUN)
            subSet画面項目属性(ctrl伝票印刷, Nothing, .chkPrint)
            subSet画面項目属性(ctrl振替種別, .lbl振替種別, .txt振替種別, .lbl振替種別NM)
            subSet画面項目属性(ctrl店舗, .lblTenpoCD, .txtTenpo, .lblTenpoNM)
            subSet画面項目属性(ctrl担当者, .lblTantoCD, .txtTanto, .lblTantoNM)
            subSet画面項目属性(ctrl備考, .lblBiko, .txtBiko)
            subSet画面項目属性(ctrl処理日付, .lblSDate, .txtSDate)
            subSet画面項目属性(ctrl伝票日付, .lblDDate, .txtDDate)
            subSet画面項目属性(ctrl伝票番号, .lblDenp, .txtDenp)
        End With
    End Sub

    ''' <summary>
    ''' Hides the caption, input and comment controls first, then shows them and sets caption, tab
    ''' index and tab stop only when the level is above 0, so a level of 0 or less leaves the field
    ''' hidden.
    ''' </summary>
    Private Sub subSet画面項目属性(ByVal intI As Integer, ByVal lbl項目名 As Label, ByVal NnsTxt As Control, Optional ByVal lblコメント As Label = Nothing)

        If lbl項目名 IsNot Nothing Then lbl項目名.Visible = False
        NnsTxt.Visible = False
        If lblコメント IsNot Nothing Then lblコメント.Visible = False

        If gudt項目Data(intI).intLevel > 0 Then
            If lbl項目名 IsNot Nothing Then lbl項目名.Visible = True
            NnsTxt.Visible = True
            If lbl項目名 IsNot Nothing Then lbl項目名.Text = Trim(gudt項目Data(intI).strName)    '項目名
            NnsTxt.TabIndex = gudt項目Data(intI).intIndex          'タブインデックス
            NnsTxt.TabStop = gudt項目Data(intI).intTabStop        'タブ移動
            If lblコメント IsNot Nothing Then lblコメント.Visible = True

        End If


    End Sub

    ''' <summary>
    ''' Shared by the combo box and the check box: Space toggles the print check box even when
    ''' pressed on the combo box, and Return moves forward to the next tab stop, wrapping at the
    ''' end.
    ''' </summary>
    Private Sub subNextCtrl_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles _
        cboKUBUN.KeyDown, chkPrint.KeyDown

        If e.KeyCode = Keys.Space Then
            chkPrint.Checked = Not chkPrint.Checked
        End If

        If e.KeyCode = Keys.Return Then
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Enter on the slip number starts the mode's work. In new mode the key must pass full checks
    ''' and must not already exist; the key fields are then locked so the key cannot change, and
    ''' focus moves into the grid's first editable cell with editing started. In change or delete
    ''' mode a looser check is followed by loading and showing the slip.
    ''' </summary>
    Private Sub txtDenp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDenp.KeyDown

        Dim strMSG As String = ""
        If e.KeyCode <> Keys.Enter Then Exit Sub    'ENTER以外は処理なし

        Select Case genmMode
            Case 処理Mode.新規

                If fncCheck_HeddaKeyValue() = False Then Exit Sub

                ' Any count above 0 means the slip already exists, so new entry stops before the
                ' key fields are locked.
                If 0 < fncGetDenpCount(True) Then
                    strMSG = "既にこの伝票はあります。 処理を中止します。"
                    MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                With Me
                    .cboKUBUN.Enabled = False
                    .txt振替種別.Enabled = False
                    .cbo振替種別.Enabled = False
                    .txtTenpo.Enabled = False
                    .cboTenpo.Enabled = False
                End With

                ' An empty grid gets one row marked "*" so there is a cell to move into.
                If mrsMEISAI.MaxMRows = 0 Then
                    mrsMEISAI.MaxMRows = 1
                    mrsMEISAI.RowHeaders(0, 0, 0).Caption = "*"
                End If

                sub処理区分Fkey設定(genmMode)
                mrsMEISAI.Focus()
                mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.FirstEnabledCell)
                mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.BlockEditorBegin)

            Case 処理Mode.変更, 処理Mode.削除

                If fncCheck_HeddaKey検索() = False Then Exit Sub

                If fncGet_1伝票(False) Then sub表示_1伝票()
        End Select

    End Sub

    ''' <summary>
    ''' Each Validated handler looks the entered code up in its table and shows the name, which is
    ''' "未登録" when no entry is found.
    ''' </summary>
    Private Sub txt振替種別_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt振替種別.Validated
        lbl振替種別NM.Text = fncGetNM_MyTable(gdtbSNAME, fncCheck_CInt(txt振替種別.Text))
        lbl振替種別NM.Refresh()
    End Sub

    Private Sub txtTenpo_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTenpo.Validated
        lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
        lblTenpoNM.Refresh()
    End Sub

    Private Sub txtTanto_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTanto.Validated
        lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(txtTanto.Text))
        lblTantoNM.Refresh()
    End Sub

#End Region
    ''' <summary>
    ''' Returns 1 when the code is found (strNM set and the text rewritten), -1 when it is not
    ''' registered, and 0 when the check is skipped or the box is empty. mblnERR_On stays True
    ''' unless the code is found or an unregistered code is allowed. sender must be an NnsTextBox.
    ''' </summary>
    Private Function fncGetNM(ByVal bln未登録_許可 As Boolean, ByVal sender As Object, ByRef strNM As String, ByVal dtb As DataTable) As Integer
        Dim CtlText As NnsTextBox.NnsTextBox
        Dim obj As Object
        Dim strWk As String

        CtlText = sender
        strWk = ""
        fncGetNM = 0

        mblnERR_On = True
        ' Checking is skipped while mblnChk_Cancel is set by code filling the fields, or when the
        ' box already reports an error value.
        If mblnChk_Cancel = True Or CtlText.NnsErrValue = True Then
            'キャンセル時,NnsErrValue = Trueの時はチェックしない。
        Else
            If CtlText.Text = "" Then
                CtlText.Focus()
                mblnERR_On = True
            Else
                obj = CtlText.Text
                strWk = fncGetNM_MyTable(dtb, obj)
                If strWk <> "未登録" Then
                    CtlText.Text = obj.ToString
                    mblnERR_On = False
                    strNM = strWk
                    fncGetNM = 1
                Else
                    fncGetNM = -1
                    If bln未登録_許可 = True Then
                        mblnERR_On = False
                    Else
                        CtlText.SelectAll()
                        CtlText.Focus()
                        mblnERR_On = True
                    End If
                End If
            End If
        End If

        ' The cancel flag is cleared on every path, so it suppresses one check only.
        mblnChk_Cancel = False
    End Function
    ''' <summary>
    ''' Writes default values into each key field whose definition asks for initial display, or into
    ''' all of them when bln初期化 is True. mblnChk_Cancel stays raised while they are written, so
    ''' fncGetNM skips its checks during that time.
    ''' </summary>
    Private Sub subInit_KeyControl(ByVal bln初期化 As Boolean)
        Dim intI As Integer

        'デフォルトデータセット
        For intI = ctrl区分 To ctrl伝票番号
            If gudt項目Data(intI).intInit > 0 Or bln初期化 = True Then

                mblnChk_Cancel = True

                Select Case intI

                    Case ctrl区分
                        ' For the combo box the new-entry default is used as the selected index.
                        cboKUBUN.SelectedIndex = fncCheck_CInt(gudt項目Data(intI).strNewSet)

                    Case ctrl伝票印刷
                        ' The default text is converted to Boolean, so it must be text such as
                        ' "True", "False" or a number.
                        chkPrint.Checked = gudt項目Data(intI).strNewSet

                    Case ctrl振替種別
                        mctrlKey(intI).Text = gudt項目Data(intI).strNewSet
                        'fncGetNMにてセット
                        lbl振替種別NM.Text = ""

                    Case ctrl店舗

                        ' When gintIni処理店舗 is 99999 the store fields are left blank; otherwise its
                        ' number and looked-up name are filled.
                        If gintIni処理店舗 <> 99999 Then
                            mctrlKey(intI).Text = gintIni処理店舗.ToString
                            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
                        Else
                            mctrlKey(intI).Text = ""

                            lblTenpoNM.Text = ""
                        End If

                    Case ctrl担当者
                        '固有設定の担当者のみセット
                        mctrlKey(intI).Text = glngIni担当者.ToString
                        lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, glngIni担当者)

                    Case ctrl処理日付, ctrl伝票日付

                        ' A default of 0 leaves the date empty; any other value puts today's date
                        ' as yyyy/MM/dd.
                        If 0 = fncCheck_CInt(gudt項目Data(intI).strNewSet) Then
                            mctrlKey(intI).Text = ""
                        Else
                            mctrlKey(intI).Text = Format(Today, "yyyy/MM/dd")
                        End If

                    ' The remark field lands here and takes its default text as is.
                    Case Else
                        '初期表示大域変数セット
                        mctrlKey(intI).Text = gudt項目Data(intI).strNewSet

                End Select
            End If
        Next

        mblnChk_Cancel = False
    End Sub

    ''' <summary>
    ''' Focuses the first key control, in ctrl order, whose definition has a focus flag above 0,
    ''' falling back to the 区分 combo box; the cancel flag is held while focus moves.
    ''' </summary>
    Private Sub subSetFocus_KeyControl()
        Dim intI As Integer

        mblnChk_Cancel = True
        'フォーカス指定
        For intI = ctrl区分 To ctrl伝票番号
            If gudt項目Data(intI).intFocus > 0 Then
                mctrlKey(intI).Focus()
                mblnChk_Cancel = False
                Exit Sub
            End If
        Next

        mctrlKey(ctrl区分).Focus()
        mblnChk_Cancel = False
    End Sub

#Region "キー項目の　入力/検索チェック"
    ''' <summary>
    ''' Checks the key before creating a new slip: every field from 振替種別 to 伝票番号 except the remark
    ''' must be filled, and the type, store and staff codes must exist in their tables. The first
    ''' failure shows a message, focuses that field and returns False. A slip number of 0 also
    ''' returns False, but with no message.
    ''' </summary>
    Private Function fncCheck_HeddaKeyValue() As Boolean
        Dim strMSG As String = ""
        Dim intI As Integer

        For intI = ctrl振替種別 To ctrl伝票番号
            If intI = ctrl備考 Then
                'ノータッチ

            ElseIf mctrlKey(intI).Text = "" Then
                Select Case intI
                    Case ctrl振替種別
                        strMSG = "振替種別の入力がありません"

                    Case ctrl店舗
                        strMSG = "店舗番号の入力がありません"

                    Case ctrl担当者
                        strMSG = "担当者の入力がありません"

                    Case ctrl処理日付
                        strMSG = "処理日の入力がありません"

                    Case ctrl伝票日付
                        strMSG = "伝票日付の入力がありません"

                    Case ctrl伝票番号
                        strMSG = "伝票番号の入力がありません"
                End Select

                ' Leaving the loop keeps intI on the empty field, which the Focus call below uses.
                Exit For
            End If
        Next

        If strMSG <> "" Then
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            mctrlKey(intI).Focus()
            Return False
        End If

        ' The lookups run in order type, store, staff; once one fails the later ones are skipped,
        ' so only the first missing code is reported.
        If fncGetNM_MyTable(gdtbSNAME, CInt(txt振替種別.Text)) = "未登録" Then
            strMSG = "振替種別の登録がありません"
            intI = ctrl振替種別
        End If

        If strMSG = "" Then
            If fncGetNM_MyTable(gdtbTENPO, CInt(txtTenpo.Text)) = "未登録" Then
                strMSG = "店舗番号の登録がありません"
                intI = ctrl店舗
            End If
        End If

        If strMSG = "" Then
            If fncGetNM_MyTable(gdtbTANTO, CInt(txtTanto.Text)) = "未登録" Then
                strMSG = "担当者番号の登録がありません"
                intI = ctrl担当者
            End If
        End If

        If strMSG <> "" Then
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            mctrlKey(intI).Focus()
            Return False
        Else
            If CInt(mctrlKey(ctrl伝票番号).Text.Trim) = 0 Then Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Checks the key before loading an existing slip: staff and slip date may be left empty, no
    ''' table lookups are made, and the first other empty field is reported with a warning icon and
    ''' gets focus.
    ''' </summary>
    Private Function fncCheck_HeddaKey検索() As Boolean

        Dim strMSG As String = ""
        Dim intI As Integer

        For intI = ctrl振替種別 To ctrl伝票番号
            If intI = ctrl備考 Then
                'ノータッチ

            ElseIf mctrlKey(intI).Text = "" Then
                Select Case intI
                    Case ctrl振替種別
                        strMSG = "振替種別の入力がありません"

                    Case ctrl店舗
                        strMSG = "店舗番号の入力がありません"

                    Case ctrl担当者
                        Continue For

                    Case ctrl処理日付
                        strMSG = "処理日の入力がありません"

                    Case ctrl伝票日付
                        Continue For

                    Case ctrl伝票番号
                        strMSG = "伝票番号の入力がありません"

                End Select

                Exit For
            End If
        Next


        If strMSG <> "" Then
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            mctrlKey(intI).Focus()
            Return False
        End If

        Return True

    End Function

#End Region

End Class
