' Handles input events for the frmSK0407 header fields and the mrsMEISAI detail grid, and keeps
' the shared gudtMeisai and gudtIniValue arrays in step with what the grid shows. Header code
' boxes offer lookup dialogs through the Home key or a double-click, combo boxes that copy a code
' and name into the text box and label, and calendar pop-ups for the two date boxes; a successful
' pick moves focus to the next field. In the grid, each cell leave or validation runs
' fncCheckSet_MrsValue, which dispatches by cell key to the JAN, quantity and price routines. On
' success the row is redrawn by subDisp_MeisaiArray and totals are recomputed by subTotal_Mrs.
' Grid row n always maps to array slot n + 1.
Option Strict Off
Imports GrapeCity.Win.ElTabelle

Partial Public Class frmSK0407
    Inherits System.Windows.Forms.Form

    '*****************************************************************************
    '　機能：振替種別のｺﾝﾎﾞﾎﾞｯｸｽを表示する
    '　戻値：なし
    '*****************************************************************************
    Private Sub cboKUBUN_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cboKUBUN.SelectedIndexChanged
        ' Does nothing while gdtbSNAME_11 is still Nothing; otherwise each change of division
        ' rebuilds the 振替種別 combo through subSetcbo振替種別.
        If gdtbSNAME_11 Is Nothing Then Exit Sub
        subSetcbo振替種別()
    End Sub

    ''' <summary>
    ''' レイアウト下段に各項目のメモ表示
    ''' </summary>
    '''--------------------------------------------------------------------
    ''' <remarks>レイアウト下段に各項目のメモ表示</remarks>
    Private Sub KeyControl_GotFocus(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) _
        Handles _
            cboKUBUN.GotFocus, txt振替種別.GotFocus, txtTenpo.GotFocus, txtTanto.GotFocus _
            , txtDenp.GotFocus, txtDDate.GotFocus, txtSDate.GotFocus, txtBiko.GotFocus _
            , chkPrint.GotFocus
        Dim i As Integer
        ' gblnFlgGuidMsg残す works as a one-shot flag: when it is set, this focus event keeps the
        ' current guide message and clears the flag, so only the next focus change replaces the
        ' message.
        If gblnFlgGuidMsg残す = True Then
            gblnFlgGuidMsg残す = False
            Exit Sub
        End If
        ' Every control wired to this handler needs a numeric Tag that is a valid index into
        ' gudt項目Data; Option Strict Off lets the Tag convert implicitly.
        i = DirectCast(sender, Control).Tag
        CntFP.mcntFPstrMsg = gudt項目Data.Item(i).strMemo1
        ' The message is placed in CntFP.mcntFPstrMsg before cntsubFP_Disp(5) is called, the same
        ' two steps used for grid hints in mrsMEISAI_EnterEdit.
        CntFP.cntsubFP_Disp(5)
    End Sub

    Private Sub txt振替種別_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles txt振替種別.KeyDown
        Dim lngCD As Long
        Select Case e.KeyCode
            Case Keys.Home  '検索
                ' Calls the lookup with 13 and the name label. A return above -1 is taken as the
                ' chosen code and written to the box; -1 or below restores the label from
                ' gdtbSNAME, using the current text converted by fncCheck_CInt.
                lngCD = fnc検索ByMasterGet(13, lbl振替種別NM)                     '2015/07/22
                If -1 < lngCD Then
                    txt振替種別.Text = lngCD.ToString()
                Else
                    Me.lbl振替種別NM.Text = fncGetNM_MyTable(gdtbSNAME, _
                                                       fncCheck_CInt(txt振替種別.Text))
                End If
        End Select
        ' The label is refreshed after every key, not only Home.
        Me.lbl振替種別NM.Refresh()
        Exit Sub
    End Sub

    Private Sub txt振替種別_DoubleClick(sender As Object, e As System.EventArgs) _
        Handles txt振替種別.DoubleClick, lbl振替種別.Click
        Dim lngCD As Long
        ' A disabled box ignores both the double-click and a click on lbl振替種別, because both events
        ' share this handler.
        If Not txt振替種別.Enabled Then Exit Sub                          '2015/11/25
        lngCD = fnc検索ByMasterGet(13, lbl振替種別NM)                     '2015/07/22
        If -1 < lngCD Then
            txt振替種別.Text = lngCD.ToString()
            ' After a successful pick, focus moves to txtTenpo; on cancel it stays here so the
            ' code can be retyped.
            txtTenpo.Focus()
        Else
            Me.lbl振替種別NM.Text = fncGetNM_MyTable(gdtbSNAME, _
                                               fncCheck_CInt(txt振替種別.Text))
            txt振替種別.Focus()                                 '2015/07/22
        End If
        lbl振替種別NM.Refresh()
    End Sub


    Private Sub txtTenpo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles txtTenpo.KeyDown
        Dim lngCD As Long
        Select Case e.KeyCode
            Case Keys.Home  '検索
                ' Uses the same lookup pattern as the 振替種別 box, with 3, gdtbTENPO and lblTenpoNM.
                lngCD = fnc検索ByMasterGet(3, lblTenpoNM)                     '2015/07/22
                If -1 < lngCD Then
                    txtTenpo.Text = lngCD.ToString()
                Else
                    Me.lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, _
                                                       fncCheck_CInt(txtTenpo.Text))
                End If
        End Select
        Me.lblTenpoNM.Refresh()
        Exit Sub
    End Sub

    Private Sub txtTenpo_DoubleClick(sender As Object, e As EventArgs) _
        Handles txtTenpo.DoubleClick, lblTenpoCD.Click
        Dim lngCD As Long
        If Not txtTenpo.Enabled Then Exit Sub                          '2015/11/25
        lngCD = fnc検索ByMasterGet(3, lblTenpoNM)                     '2015/07/22
        If -1 < lngCD Then
            txtTenpo.Text = lngCD.ToString()
            ' A successful pick moves focus on to txtTanto; otherwise focus returns to txtTenpo.
            txtTanto.Focus()
        Else
            Me.lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, _
                                               fncCheck_CInt(txtTenpo.Text))
            txtTenpo.Focus()                                 '2015/07/22
        End If
        lblTenpoNM.Refresh()
    End Sub

    Private Sub txtTanto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles txtTanto.KeyDown
        Dim lngCD As Long
        Select Case e.KeyCode
            Case Keys.Home  '検索
                ' Uses the same pattern with 14 and gdtbTANTO. Here the label refresh sits inside
                ' the Home case, so other keys do not repaint lblTantoNM.
                lngCD = fnc検索ByMasterGet(14, lblTantoNM)                     '2015/07/22
                If -1 < lngCD Then
                    txtTanto.Text = lngCD.ToString()
                Else
                    Me.lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, _
                                                        fncCheck_CInt(txtTanto.Text))
                End If
                lblTantoNM.Refresh()
        End Select
    End Sub

    Private Sub txtTanto_DoubleClick(sender As Object, e As EventArgs) _
        Handles txtTanto.DoubleClick, lblTantoCD.Click
        Dim lngCD As Long
        If Not txtTanto.Enabled Then Exit Sub                           '2015/11/25
        lngCD = fnc検索ByMasterGet(14, lblTantoNM)                     '2015/07/22
        If -1 < lngCD Then
            txtTanto.Text = lngCD.ToString()
            ' A successful pick moves focus to txtBiko; otherwise focus stays on txtTanto.
            txtBiko.Focus()
        Else
            Me.lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, _
                                               fncCheck_CInt(txtTanto.Text))
            txtTanto.Focus()                                 '2015/07/22
        End If
        lblTantoNM.Refresh()
    End Sub

    ''' <summary>
    ''' The combo is widened by its name label's width while open, and cbo振替種別_DropDownClosed
    ''' subtracts the same amount. The two handlers must stay paired, or the width drifts by one
    ''' label width per opening.
    ''' </summary>
    Private Sub cbo振替種別_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cbo振替種別.DropDown
        '--- 22/09/24 ADD START E.250 K-20220706-001割増入力仕様変更対応
        cbo振替種別.Width += lbl振替種別NM.Width
        '--- 22/09/24 ADD  E.END
    End Sub

    ''' <summary>
    ''' The width is restored first. Focus then goes to txtTenpo, or to txtTanto when txtTenpo is
    ''' disabled.
    ''' </summary>
    Private Sub cbo振替種別_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cbo振替種別.DropDownClosed
        '--- 22/09/24 ADD START E.250 K-20220706-001割増入力仕様変更対応
        cbo振替種別.Width -= lbl振替種別NM.Width
        '--- 22/09/24 ADD  E.END
        If txtTenpo.Enabled Then
            txtTenpo.Focus()
        Else
            txtTanto.Focus()
        End If
    End Sub
    Private Sub cbo振替種別_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cbo振替種別.SelectionChangeCommitted
        ' SelectedIndex is used directly as a row index into gdtbSNAME, so the combo must list
        ' that table's rows in the same order, one item per row; for example, picking the third
        ' item copies CD and NM from Rows(2).
        txt振替種別.Text = gdtbSNAME.Rows(cbo振替種別.SelectedIndex)("CD").ToString()
        Me.lbl振替種別NM.Text = gdtbSNAME.Rows(cbo振替種別.SelectedIndex)("NM").ToString()
    End Sub

    ''' <summary>
    ''' Widens the combo the same way as cbo振替種別, using lblTenpoNM; cboTenpo_DropDownClosed undoes
    ''' it.
    ''' </summary>
    Private Sub cboTenpo_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cboTenpo.DropDown
        '--- 22/09/24 ADD START E.250 K-20220706-001割増入力仕様変更対応
        cboTenpo.Width += lblTenpoNM.Width
        '--- 22/09/24 ADD  E.END
    End Sub

    ''' <summary>
    ''' After the width is restored, focus always goes to txtTanto.
    ''' </summary>
    Private Sub cboTenpo_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cboTenpo.DropDownClosed
        '--- 22/09/24 ADD START E.250 K-20220706-001割増入力仕様変更対応
        cboTenpo.Width -= lblTenpoNM.Width
        '--- 22/09/24 ADD  E.END
        txtTanto.Focus()
    End Sub

    Private Sub cboTenpo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cboTenpo.SelectionChangeCommitted

        ' Follows the same item-equals-row rule as cbo振替種別: the index selects the gdtbTENPO row
        ' whose CD and NM are copied.
        txtTenpo.Text = gdtbTENPO.Rows(cboTenpo.SelectedIndex)("CD").ToString()
        lblTenpoNM.Text = gdtbTENPO.Rows(cboTenpo.SelectedIndex)("NM").ToString()
    End Sub

    Private Sub cboTanto_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cboTanto.DropDown
        '--- 22/09/24 ADD START E.250 K-20220706-001割増入力仕様変更対応
        cboTanto.Width += lblTantoNM.Width
        '--- 22/09/24 ADD  E.END
    End Sub

    ''' <summary>
    ''' Restores the width added on DropDown, then sends focus to txtBiko.
    ''' </summary>
    Private Sub cboTanto_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cboTanto.DropDownClosed
        '--- 22/09/24 ADD START E.250 K-20220706-001割増入力仕様変更対応
        cboTanto.Width -= lblTantoNM.Width
        '--- 22/09/24 ADD  E.END
        txtBiko.Focus()
    End Sub

    Private Sub cboTanto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cboTanto.SelectionChangeCommitted

        ' The index selects the gdtbTANTO row to copy, so combo items and table rows must stay in
        ' the same order.
        txtTanto.Text = gdtbTANTO.Rows(cboTanto.SelectedIndex)("CD").ToString()
        lblTantoNM.Text = gdtbTANTO.Rows(cboTanto.SelectedIndex)("NM").ToString()
    End Sub

    Private Sub txtSDate_DoubleClick(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) Handles txtSDate.DoubleClick
        ' Shows the calendar for the box itself. When mFrmMCalender.mblnOutFlag is set afterwards,
        ' focus moves on to txtDDate; otherwise it stays.
        subShowCalendar(sender)
        If mFrmMCalender.mblnOutFlag Then txtDDate.Focus()
    End Sub
    Private Sub lblSDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSDate.Click
        ' A click on the caption label passes txtSDate as sender, matching what the double-click
        ' handler passes.
        subShowCalendar(sender:=txtSDate)
        If mFrmMCalender.mblnOutFlag Then txtDDate.Focus()
    End Sub

    Private Sub txtSDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles txtSDate.KeyDown
        Select Case e.KeyCode
            Case Keys.Home  '検索
                ' Home behaves like a double-click on the box.
                subShowCalendar(sender)
                If mFrmMCalender.mblnOutFlag Then txtDDate.Focus()
                Exit Sub
        End Select

    End Sub


    Private Sub txtDDate_DoubleClick(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) Handles txtDDate.DoubleClick
        ' Same as the start date, except that focus advances to txtDenp.
        subShowCalendar(sender)
        If mFrmMCalender.mblnOutFlag Then txtDenp.Focus()
    End Sub

    Private Sub lblDDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDDate.Click
        ' Passes txtDDate explicitly so the label click acts like a double-click on the box.
        subShowCalendar(sender:=txtDDate)
        If mFrmMCalender.mblnOutFlag Then txtDenp.Focus()
    End Sub

    Private Sub txtDDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles txtDDate.KeyDown

        Select Case e.KeyCode
            Case Keys.Home  '検索
                ' txtDDate here is the same object as sender, because this handler only serves
                ' txtDDate.
                subShowCalendar(txtDDate)
                If mFrmMCalender.mblnOutFlag Then txtDenp.Focus()
                Exit Sub
        End Select
    End Sub

#Region "明細マルチロー"
    Private Sub mrsMEISAI_CellNotify(ByVal sender As Object, _
                                     ByVal e As GrapeCity.Win.ElTabelle.MCellNotifyEventArgs) _
            Handles mrsMEISAI.CellNotify
        Dim intMRow As Integer

        '   現在行index 取得
        intMRow = mrsMEISAI.ActiveMRowIndex

        ' Name 11 toggles the active row's delete check between 0 and 1, mirrors the value into
        ' gudtMeisai, then recomputes totals. Name 10 is accepted but does nothing, and any other
        ' name leaves at once.
        Select Case e.Name
            Case 10

            Case 11
                If CInt(mrsMEISAI(intMRow, "chkDelete").Value) = 0 Then
                    '   現在行削除
                    mrsMEISAI(intMRow, "chkDelete").Value = 1
                    ' Grid row n is stored at gudtMeisai(n + 1); for example, grid row 0 updates
                    ' slot 1.
                    gudtMeisai(intMRow + 1).intchkDelete = 1
                Else
                    mrsMEISAI(intMRow, "chkDelete").Value = 0
                    gudtMeisai(intMRow + 1).intchkDelete = 0
                End If
                subTotal_Mrs()
            Case Else
                Exit Sub
        End Select

    End Sub

    Private Sub mrsMEISAI_EnterEdit(ByVal sender As Object, _
                                        ByVal e As GrapeCity.Win.ElTabelle.MEnterEditEventArgs) _
           Handles mrsMEISAI.EnterEdit

        Dim strCell_key As String

        ' Entering edit clears mblnFlgMrsNG, which mrsMEISAI_Validated sets when a check fails on
        ' a row that is not the last.
        mblnFlgMrsNG = False

        strCell_key = mrsMEISAI.ActiveCellKey
        ' Only the listed cell keys set a new hint. Any other key leaves the previous text in
        ' CntFP.mcntFPstrMsg, which is still redisplayed below.
        Select Case strCell_key
            Case "JAN"
                CntFP.mcntFPstrMsg = "商品コードを入力して下さい。 Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ で商品検索"
            Case "KOSU"
                CntFP.mcntFPstrMsg = "数量を確認、入力して下さい"
            Case "UKIN"
                CntFP.mcntFPstrMsg = "上代を確認、入力して下さい"
            Case "DKIN"
                CntFP.mcntFPstrMsg = "下代を確認、入力してください"
            Case "chkDelete"
                ' The hint depends on genmMode: in 新規 mode a checked row is only left
                ' unregistered, otherwise it is deleted.
                If genmMode = 処理Mode.新規 Then
                    CntFP.mcntFPstrMsg = "この行を取り消す（登録しない）場合、チェックして下さい"
                Else
                    CntFP.mcntFPstrMsg = "この行を削除する場合、チェックして下さい"
                End If

        End Select
        CntFP.cntsubFP_Disp(5)
    End Sub

    Private Sub mrsMEISAI_MRowInserted(ByVal sender As Object, _
                                       ByVal e As MRowInsertedEventArgs) _
         Handles mrsMEISAI.MRowInserted
    End Sub
    Private Sub mrsMEISAI_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles mrsMEISAI.KeyDown
        Dim intMRow As Integer
        Dim strMsg As String

        '   現在行index 取得
        intMRow = mrsMEISAI.ActiveMRowIndex
        ' A negative index means there is no active row, so nothing is done.
        If intMRow < 0 Then
            Exit Sub
        End If

        Select Case e.KeyCode
            ' Arrow keys are listed only so they fall through with no action.
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down

            Case Keys.Home
                ' Home in the JAN cell opens gFrmSyohn_Get with the company from gintIni会社 and the
                ' store from txtTenpo. On OK the returned code fills the cell, the cursor jumps to
                ' KOSU, and Handled stops the grid from processing Home itself.
                If mrsMEISAI.ActiveCellKey = "JAN" Then
                    With gFrmSyohn_Get
                        .mintInKaisya = gintIni会社
                        .mintInTenpo = fncCheck_CInt(txtTenpo.Text)
                        .ShowDialog()
                        Me.Refresh()
                        If .mblnOutFlag Then
                            mrsMEISAI.ActiveCell.Text = .mlngOutCD.ToString
                            mrsMEISAI.ActiveCellKey = "KOSU"
                            e.Handled = True
                        End If
                    End With
                End If

            Case Keys.Enter
            Case Keys.End
                ' End in the JAN cell appends a check digit. A positive number goes to gobj共通JAN;
                ' on success the cell takes mlngOutJAN, otherwise a warning is shown and the text
                ' is left as typed. AndAlso keeps CLng from running unless the key is JAN.
                If mrsMEISAI.ActiveCellKey = "JAN" _
         AndAlso 0 < CLng(mrsMEISAI.ActiveCell.Text) Then
                    gobj共通JAN.mlngInJAN = mrsMEISAI.ActiveCell.Text
                    If gobj共通JAN.fncＪＡＮ_Chk_Add() Then
                        mrsMEISAI.ActiveCell.Text = gobj共通JAN.mlngOutJAN.ToString
                    Else
                        strMsg = "チェックディジットの付加エラー"
                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                End If

        End Select
    End Sub
    Private Sub mrsMEISAI_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles mrsMEISAI.DoubleClick
        ' Mirrors the Home key path in the JAN cell but needs at least one grid row. It sets no
        ' Handled because there is no key event.
        If mrsMEISAI.MaxMRows <= 0 Then Exit Sub
        If mrsMEISAI.ActiveCellKey <> "JAN" Then Exit Sub
        With gFrmSyohn_Get
            .mintInKaisya = gintIni会社
            .mintInTenpo = fncCheck_CInt(txtTenpo.Text)
            .ShowDialog()
            Me.Refresh()
            If .mblnOutFlag Then
                mrsMEISAI.ActiveCell.Text = .mlngOutCD.ToString
                mrsMEISAI.ActiveCellKey = "KOSU"
            End If
        End With
    End Sub
    Private Sub mrsMEISAI_LeaveCell(ByVal sender As Object, _
                                    ByVal e As GrapeCity.Win.ElTabelle.MLeaveCellEventArgs) _
           Handles mrsMEISAI.LeaveCell
        Dim intMRow As Integer
        Dim bln矢印Key As Boolean
        intMRow = mrsMEISAI.ActiveMRowIndex

        bln矢印Key = False
        Select Case e.MoveStatus
            ' MoveStatus 10 or 12 leaves bln矢印Key False. Every other status counts as arrow
            ' movement, which lets fncCheckSet_MrsValue skip work when a JAN or price is
            ' unchanged.
            Case 10, 12
            Case Else
                bln矢印Key = True
        End Select


        ' On success the row is redrawn from the array and totals are refreshed; on failure
        ' e.Cancel keeps the cursor in the cell.
        If fncCheckSet_MrsValue(sender, bln矢印Key) Then
            Call subDisp_MeisaiArray(intMRow)
            subTotal_Mrs()
        Else
            e.Cancel = True
        End If

    End Sub

    Private Sub mrsMEISAI_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles mrsMEISAI.Validated
        Dim bln矢印Key As Boolean
        Dim intMRow As Integer
        ' Validation passes False, so prices are always recalculated and an unchanged JAN is
        ' looked up again.
        bln矢印Key = False
        intMRow = mrsMEISAI.ActiveMRowIndex
        If intMRow < 0 Then
            Exit Sub
        End If
        If fncCheckSet_MrsValue(sender, bln矢印Key) Then
            Call subDisp_MeisaiArray(intMRow)
            subTotal_Mrs()
        Else
            '   前項目にリターン
            If intMRow + 1 < mrsMEISAI.MaxMRows Then
                mrsMEISAI.Focus()
                mblnFlgMrsNG = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Validates the active cell and stores its value in gudtMeisai. A False result keeps the user
    ''' on the cell.
    ''' </summary>
    Private Function fncCheckSet_MrsValue(ByVal sender As Object _
                                        , ByVal bln矢印key As Boolean) As Boolean
        Dim intMRow As Integer
        Dim intRet As Integer
        Dim strCell_key As String
        Dim ret As String = ""
        Dim decDKIN As Decimal
        Dim decUKIN As Decimal

        intMRow = mrsMEISAI.ActiveMRowIndex

        ' Both arrays grow ahead of the grid with spare slots; for example, 10 rows and a length
        ' of 10 give upper bound 15 (length 16). This keeps slot intMRow + 1 valid for every row.
        If gudtMeisai.Length <= mrsMEISAI.MaxMRows Then
            ReDim Preserve gudtMeisai(mrsMEISAI.MaxMRows + 5)
            ReDim Preserve gudtIniValue(mrsMEISAI.MaxMRows + 5)

        End If
        strCell_key = mrsMEISAI.ActiveCellKey
        Select Case strCell_key
            Case "JAN"
                ' A JAN of 0 passes only on the last row, the one headed "*"; on any other row it
                ' fails without a message.
                If mrsMEISAI.ActiveCell.Text = "0" Then
                    '   最終行 OK他 NG
                    If intMRow = mrsMEISAI.MaxMRows - 1 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
                ' fncCheckJAN_Tool screens the text first. mblnChk_Cancel is handed to it and
                ' later decides whether a lookup error is shown.
                If fncCheckJAN_Tool(mrsMEISAI.ActiveCell.Text, mblnChk_Cancel) = False Then
                    Return False
                End If
                '   同一JAN
                intRet = fncCheckSameJAN(fncCheck_CLng(mrsMEISAI.ActiveCell.Text), intMRow)
                If -1 < intRet Then
                    ret = "既に同じ商品コードが " & (intRet + 1).ToString & "行目に在ります。"
                    MessageBox.Show(ret, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

                ' If the slot already holds this JAN and the move was an arrow key, the product is
                ' not looked up again.
                If gudtMeisai(intMRow + 1).lngJAN = CLng(mrsMEISAI.ActiveCell.Text) Then
                    '   項目に変更ない
                    If bln矢印key Then
                        Return True
                    End If
                End If


                ' fncCell_JAN returns "" on success or a message. When mblnChk_Cancel is set, the
                ' message is suppressed but the cell still fails.
                ret = fncCell_JAN(intMRow)
                If ret <> "" Then
                    If Not mblnChk_Cancel Then   'キャンセルでない時
                        MessageBox.Show(ret, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    Return False
                End If
                ' A JAN entered on the last row numbers that row and appends a new row headed "*",
                ' up to 100 rows. For example, with 5 rows, row index 4 gets caption 5 and row
                ' index 5 is added; at 100 rows, no row is added.
                If (intMRow + 1) = mrsMEISAI.MaxMRows Then
                    If mrsMEISAI.MaxMRows < 100 Then
                        mrsMEISAI.RowHeaders(intMRow, 0, 0).Caption = (intMRow + 1).ToString
                        mrsMEISAI.MaxMRows += 1
                        mrsMEISAI.RowHeaders(mrsMEISAI.MaxMRows - 1, 0, 0).Caption = "*"
                    End If
                End If
            Case "KOSU"
                ' The text converts implicitly to the Decimal parameter, and the quantity is
                ' stored whether or not it changed.
                subCell_KOSU(intMRow, mrsMEISAI.ActiveCell.Text)
            Case "DKIN"
                '   OK
                decDKIN = CDec(mrsMEISAI.ActiveCell.Text)
                ' The price is recalculated when it differs from the stored one, and always when
                ' the move was not by arrow key.
                If gudtMeisai(intMRow + 1).decDKIN <> decDKIN Or bln矢印key = False Then
                    subCell_DKIN(intMRow, decDKIN)
                End If

            Case "UKIN"
                decUKIN = CDec(mrsMEISAI.ActiveCell.Text)
                If gudtMeisai(intMRow + 1).decUKIN <> decUKIN Or bln矢印key = False Then
                    subCell_UKIN(intMRow, decUKIN)
                End If

        End Select
        Return True
    End Function

    ''' <summary>
    ''' 商品ＪＡＮ 　よりデータの構成
    ''' </summary>
    Private Function fncCell_JAN(ByVal intMRow As Integer) As String
        ' Loads the product for the active JAN and then its department. It fills gudtIniValue and
        ' the detail row and returns "" or an error message.
        Dim strMsg As String = ""
        ' A fresh one-element array is set on each call, so the key fields below describe exactly
        ' one product for fnc商品_get.
        gobjSYOHN.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}
        With gobjSYOHN.mudtSYOHN(0)
            .mintKAISYA = gintIni会社
            .mintTENPO = fncCheck_CInt(txtTenpo.Text)
            .mlngCD = CLng(mrsMEISAI.ActiveCell.Text)
        End With

        ' On a lookup failure, the function returns before gudtIniValue is touched.
        If Not gobjSYOHN.fnc商品_get() Then
            Return gstrMsg商品未登録
        End If
        gobjBumon.mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}
        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
        gobjBumon.mudtBUMON(0).mintCD = gobjSYOHN.mudtSYOHN(0).mintBUMON
        If Not (gobjBumon.fnc部門_get()) Then
            Return "アイテム 未登録"
        End If

        ' A product tax class of 9 is replaced by the department's class before use. Any class
        ' other than 0, 1 and 2 rejects the product.
        If gobjSYOHN.mudtSYOHN(0).mintSIRTAX = 9 Then
            gobjSYOHN.mudtSYOHN(0).mintSIRTAX = gobjBumon.mudtBUMON(0).mintSIRTAX
        End If

        ' Class 0 takes the plain prices as decDKINN/decUKINN, while classes 1 and 2 take the S
        ' prices.
        Select Case gobjSYOHN.mudtSYOHN(0).mintSIRTAX
            Case 0
                gudtIniValue(intMRow + 1).decDKINN = gobjSYOHN.mudtSYOHN(0).mdecDKIN
                gudtIniValue(intMRow + 1).decUKINN = gobjSYOHN.mudtSYOHN(0).mdecUKIN
            Case 1, 2
                gudtIniValue(intMRow + 1).decDKINN = gobjSYOHN.mudtSYOHN(0).mdecDKINS
                gudtIniValue(intMRow + 1).decUKINN = gobjSYOHN.mudtSYOHN(0).mdecUKINS
            Case Else
                strMsg = gstrMsg税区分不正
                Return strMsg
        End Select
        ' Both price pairs are kept as initial values. subCell_DKIN and subCell_UKIN compare
        ' against them to reuse the stored S price while a price is left unchanged.
        gudtIniValue(intMRow + 1).decDKIN = gobjSYOHN.mudtSYOHN(0).mdecDKIN
        gudtIniValue(intMRow + 1).decUKIN = gobjSYOHN.mudtSYOHN(0).mdecUKIN
        gudtIniValue(intMRow + 1).decDKINS = gobjSYOHN.mudtSYOHN(0).mdecDKINS
        gudtIniValue(intMRow + 1).decUKINS = gobjSYOHN.mudtSYOHN(0).mdecUKINS
        ' The department's mintSIZEKUBN is passed along with the product to fill the row.
        Call subSet_MeisaiArray(intMRow, gobjSYOHN.mudtSYOHN(0), gobjBumon.mudtBUMON(0).mintSIZEKUBN)

        Return ""
    End Function

    ''' <summary>
    ''' 商品数量
    ''' </summary>
    Private Sub subCell_KOSU(ByVal intMRow As Integer, ByVal decKOSU As Decimal)
        ' Each total is the unit price times the quantity, for plain and S prices alike; for
        ' example, decDKIN 120 and quantity 3 give decDKEI 360.
        Dim intRow As Integer = intMRow + 1
        With gudtMeisai(intRow)
            .decKOSU = decKOSU
            .decDKEI = .decDKIN * .decKOSU
            .decDKEIS = .decDKINS * .decKOSU
            .decUKEI = .decUKIN * .decKOSU
            .decUKEIS = .decUKINS * .decKOSU
        End With

    End Sub

    ''' <summary>
    ''' 下代
    ''' </summary>
    Private Sub subCell_DKIN(ByVal intMRow As Integer, ByVal decDKINN As Decimal)
        Dim intRow As Integer = intMRow + 1
        With gudtMeisai(intRow)
            .decDKIN = decDKINN
            ' For kinds 0 and 1, an entered price equal to the initial one reuses the stored S
            ' price; any other price is recomputed by fncGet税込額 with gint端数処理 and the row's
            ' department. For example, re-entering an initial 1000 reuses the stored value, while
            ' 1100 is recomputed. Kind 2 copies the entered price, and any other kind leaves
            ' decDKINS as it was.
            Select Case .intTAXKUBN
                Case 0, 1   '非課税 OR 内税の場合
                    If gudtIniValue(intRow).decDKIN = decDKINN Then
                        .decDKINS = gudtIniValue(intRow).decDKINS
                    Else
                        .decDKINS = _
                            fncGet税込額(.decDKIN, gint端数処理, .intBUMON)
                    End If
                Case 2  '外税の場合
                    .decDKINS = decDKINN
            End Select
            ' Totals use the stored quantity, so a price change re-extends the line without
            ' touching KOSU.
            .decDKEI = .decDKIN * .decKOSU
            .decDKEIS = .decDKINS * .decKOSU
        End With
    End Sub

    ''' <summary>
    ''' 上代
    ''' </summary>
    Private Sub subCell_UKIN(ByVal intMRow As Integer, ByVal decUKINN As Decimal)
        Dim intRow As Integer = intMRow + 1
        With gudtMeisai(intRow)
            .decUKIN = decUKINN
            ' Applies the same rule as subCell_DKIN to the upper price and its initial values.
            Select Case .intTAXKUBN
                Case 0, 1   '非課税 OR 内税の場合
                    If gudtIniValue(intRow).decUKIN = decUKINN Then     '初期設定時の値
                        .decUKINS = gudtIniValue(intRow).decUKINS       '初期設定時の値
                    Else
                        .decUKINS = _
                            fncGet税込額(.decUKIN, gint端数処理, .intBUMON)
                    End If
                Case 2  '外税の場合
                    .decUKINS = decUKINN
            End Select
            ' Recomputes both upper totals from the stored quantity.
            .decUKEI = .decUKIN * .decKOSU
            .decUKEIS = .decUKINS * .decKOSU
        End With
    End Sub
#End Region
End Class
