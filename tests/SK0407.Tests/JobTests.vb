Imports System.IO

'*****************************************************************************
'　ジョブ（起動・担当者・新規・変更・削除・行取消・中止と終了）の通しテスト
'*****************************************************************************
Public Class JobTests

    <Fact>
    Public Sub 起動で新規モードの画面とマスターが揃う()
        ' Each test builds its own form through fncOpenForm and closes it in Finally, so a failing
        ' assertion still closes the form.
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            Assert.Equal(処理Mode.新規, genmMode)
            ' Index 8 of the header name array holds the operator code, zero-padded to five
            ' digits, and index 9 holds the name; operator 1 is the value stored as <Xml担当者>1< in
            ' 共通設定.xml, which matches txtTanto being "1".
            Assert.Equal("00001", frm.CntHP.mcntHP_NAME(8))
            Assert.Equal("山田 太郎", frm.CntHP.mcntHP_NAME(9))
            Assert.Equal(3, gdtbSNAME_11.Rows.Count)
            Assert.Equal(2, frm.cboTenpo.Items.Count)
            Assert.True(frm.cbo振替種別.Items.Count > 0)
            Assert.Equal(Format(Today, "yyyy/MM/dd"), frm.txtSDate.Text)
            Assert.Equal("1", frm.txtTanto.Text)
            Assert.Equal(gstr新規処理, frm.lbl処理区分.Text)
            Assert.Equal(gcolB新規, frm.BackColor)
            Assert.True(frm.CntFP.mcntFPintF_FUNC(6))
            Assert.False(frm.CntFP.mcntFPintF_FUNC(12))
            Assert.Empty(gMessages)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub 担当者F13で検索とパスワードを経て切替わる()
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            'パスワード違い：メッセージの後に検索が開き直す（閉じる）、担当者は元のまま
            Dim strTitle As String = ""
            ' Handlers are queued in the order the forms are expected to open. The search picks
            ' operator 2 and the password dialog gets the wrong 9999. The next form is dismissed
            ' with OK, and the search shown again records its title and closes without a pick.
            gHandlers.Enqueue(fncPick("2"))
            gHandlers.Enqueue(fncPass("9999"))
            gHandlers.Enqueue(Sub(f) f.DialogResult = DialogResult.OK)
            gHandlers.Enqueue(Sub(f)
                                  strTitle = f.Text
                                  f.Close()
                              End Sub)
            frm.CntFP.cntFkey_Down_Chk(13)
            Assert.Equal("担当者検索", strTitle)
            ' With the reopened search closed unpicked, only the wrong-password text is recorded
            ' and the saved operator stays 1.
            Assert.Equal({"パスワードが違います。担当者入力できません"}, gMessages)
            Assert.Equal("山田 太郎", frm.CntHP.mcntHP_NAME(9))
            Assert.Equal(1L, glngIni担当者)

            '担当者 2（パスワード 1234）
            gHandlers.Enqueue(fncPick("2"))
            gHandlers.Enqueue(fncPass("1234"))
            ' With the right password, two handlers are enough: the search picks 2 and the dialog
            ' gets 1234. The header then shows code 00002 and the saved operator becomes 2.
            frm.CntFP.cntFkey_Down_Chk(13)
            Assert.Equal("00002", frm.CntHP.mcntHP_NAME(8))
            Assert.Equal("佐藤 花子", frm.CntHP.mcntHP_NAME(9))
            Assert.Equal(2L, glngIni担当者)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub 未登録の担当者は名称に示し検索を開く()
        ' Operator 8 is written to the settings file before the form opens, so the startup lookup
        ' fails. The handler is queued first because the search form already appears inside
        ' fncOpenForm.
        Dim strIni As String = Path.Combine(fncSetupEnv(), "INI", "共通設定.xml")
        File.WriteAllText(strIni, File.ReadAllText(strIni).Replace("<Xml担当者>1<", "<Xml担当者>8<"))
        Dim strTitle As String = ""
        gHandlers.Enqueue(Sub(f)
                              strTitle = f.Text
                              f.Close()
                          End Sub)
        Dim frm As frmSK0407 = fncOpenForm(False)
        Try
            Assert.Equal("担当者検索", strTitle)
            Assert.Equal("担当者未登録", frm.CntHP.mcntHP_NAME(9))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub 新規伝票を入力してF12で登録する()
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            ' After the key fields are entered there is one blank detail row with the cursor on
            ' its JAN cell, and division and store are locked.
            subKeys(frm, "100")
            Assert.Equal(1, frm.mrsMEISAI.MaxMRows)
            Assert.Equal("JAN", frm.mrsMEISAI.ActiveCellKey)
            Assert.False(frm.cboKUBUN.Enabled OrElse frm.txtTenpo.Enabled)

            ' A registered JAN fills the product columns, appends a new blank row (MaxMRows
            ' becomes 2) and moves the cursor to the quantity cell.
            frm.mrsMEISAI.ActiveCell.Text = "4901234567894"
            subSheetKey(frm.mrsMEISAI, Keys.Enter)
            Assert.Equal(2, frm.mrsMEISAI.MaxMRows)
            Assert.Equal("KOSU", frm.mrsMEISAI.ActiveCellKey)
            Assert.Equal({"ブラウス 白 M", "東西商事", "BL-1001", "婦人衣料", "春", "M", "ホワイト"},
                         From k In {"NM_JAN", "SIIRE_NM", "HINBAN_CD", "ITEM", "KISETU", "SIZE_A", "COLOR"} Select CStr(frm.mrsMEISAI(0, k).Value))

            frm.mrsMEISAI.ActiveCell.Text = "2"
            subSheetKey(frm.mrsMEISAI, Keys.Enter)
            ' Totals follow the quantity. Two pieces give lblTDkei 4,000 and lblTUkei 7,800, that
            ' is 2,000 and 3,900 per piece for this JAN, and the change test later expects UKEI
            ' 19,500 = 5 × 3,900.
            Assert.Equal("2", frm.lblTkosu.Text)
            Assert.Equal("4,000", frm.lblTDkei.Text)
            Assert.Equal("7,800", frm.lblTUkei.Text)

            ' F12 records only its confirmation and stores exactly one IDOTZ row, with KUBN 11,
            ' FRKUBN 1, store 1, operator 1 and GYO 1; the trailing blank row is not saved.
            frm.CntFP.cntFkey_Down_Chk(12)
            Assert.Equal({"　新規登録処理　を実行してもいよろしいですか？　"}, gMessages)
            Assert.Equal("伝票番号 :   100 を新規登録しました。", frm.CntFP.mcntFPstrMsg)
            Assert.Equal(1, fncCount("SELECT COUNT(*) FROM IDOTZ WHERE DENP = 100"))
            Assert.Equal(1, fncCount("SELECT COUNT(*) FROM IDOTZ WHERE DENP = 100 AND KUBN = 11 AND FRKUBN = 1 AND TENPO = 1" &
                                     " AND TANTO = 1 AND GYO = 1 AND JAN = 4901234567894 AND KOSU = 2 AND DKEI = 4000 AND UKEI = 7800"))
            '画面は初期状態へ
            Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
            Assert.Equal("", frm.txtDenp.Text)
            Assert.Equal("0", frm.lblTkosu.Text)
            Assert.True(frm.cboKUBUN.Enabled)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub 振替種別_店舗_担当者はコンボから続けて選べる()
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            ' Each combo is opened, set to index 0 and then 1, committed and closed. Its width
            ' must be back at the starting value after every cycle, and index 1 leaves "2" in the
            ' paired text box.
            Dim cbos() As ComboBox = {frm.cbo振替種別, frm.cboTenpo, frm.cboTanto}
            Dim ctls() As Control = {frm.txt振替種別, frm.txtTenpo, frm.txtTanto}
            For i As Integer = 0 To 2
                Dim intWidth As Integer = cbos(i).Width
                For Each intIdx As Integer In {0, 1}
                    fncCall(cbos(i), "OnDropDown", EventArgs.Empty)
                    cbos(i).SelectedIndex = intIdx
                    fncCall(cbos(i), "OnSelectionChangeCommitted", EventArgs.Empty)
                    fncCall(cbos(i), "OnDropDownClosed", EventArgs.Empty)
                    Assert.Equal(intWidth, cbos(i).Width)
                Next
                Assert.Equal("2", ctls(i).Text)
            Next
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub キー未入力_明細無し_既存伝票_商品未登録_同一JANはエラー()
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            ' Each step below adds one message, and all six are checked in order at the end. They
            ' are: Enter without a transfer type, F12 with no detail, an unregistered JAN (the
            ' cursor stays on JAN), the same JAN again on row 2, the confirmation for voucher 102,
            ' and reopening 102, which already exists.
            frm.txtDenp.Text = "101"
            subKey(frm.txtDenp, Keys.Enter)                 '振替種別が空
            Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
            subKeys(frm, "101")
            frm.CntFP.cntFkey_Down_Chk(12)                  '明細無し
            frm.mrsMEISAI.ActiveCell.Text = "4900000000023" '商品未登録
            subSheetKey(frm.mrsMEISAI, Keys.Enter)
            Assert.Equal("JAN", frm.mrsMEISAI.ActiveCellKey)
            subLine(frm, "4901234567894", "1")
            frm.mrsMEISAI.ActiveCell.Text = "4901234567894" '同一JAN
            subSheetKey(frm.mrsMEISAI, Keys.Enter)
            Assert.Equal(2, frm.mrsMEISAI.MaxMRows)
            ' F3 discards voucher 101 unsaved, so the final IDOTZ count of 1 is the single line of
            ' voucher 102.
            frm.CntFP.cntFkey_Down_Chk(3)

            subRegister(frm, "102", "4512345678906")
            subKeys(frm, "102")                             '既にある伝票
            Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
            Assert.Equal({"振替種別の入力がありません", "データが完全に入力されていません。 処理を中止します。", "商品 未登録",
                          "既に同じ商品コードが 1行目に在ります。", "　新規登録処理　を実行してもいよろしいですか？　",
                          "既にこの伝票はあります。 処理を中止します。"}, gMessages)
            Assert.Equal(1, fncCount("SELECT COUNT(*) FROM IDOTZ"))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub キー項目の未登録と伝票番号の空はエラー()
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            frm.cboKUBUN.SelectedIndex = 0
            ' Each array holds transfer type, store, operator and voucher number, and each case
            ' breaks one field. In the first three, 99, 9 and 8 are unregistered values, and in
            ' the fourth the voucher number is empty. The fifth, voucher 0, adds no message and
            ' opens no rows, so five entries yield four messages.
            For Each str() As String In {({"99", "1", "1", "1"}), ({"1", "9", "1", "1"}), ({"1", "1", "8", "1"}), ({"1", "1", "1", ""}), ({"1", "1", "1", "0"})}
                frm.txt振替種別.Text = str(0)
                frm.txtTenpo.Text = str(1)
                frm.txtTanto.Text = str(2)
                frm.txtDenp.Text = str(3)
                subKey(frm.txtDenp, Keys.Enter)
            Next
            Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
            Assert.Equal({"振替種別の登録がありません", "店舗番号の登録がありません", "担当者番号の登録がありません",
                          "伝票番号の入力がありません"}, gMessages)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub 変更で伝票を読込み数量を書換える()
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            ' Voucher 200 is stored with one line of quantity 3. F7 then switches to change mode,
            ' and the reload shows that line plus a blank row with the key fields locked.
            subRegister(frm, "200", "4901234567894")
            frm.CntFP.cntFkey_Down_Chk(7)
            Assert.Equal(処理Mode.変更, genmMode)
            subKeys(frm, "200")
            Assert.Equal(2, frm.mrsMEISAI.MaxMRows)
            Assert.Equal("ブラウス 白 M", frm.mrsMEISAI(0, "NM_JAN").Value)
            Assert.False(frm.txtDenp.Enabled OrElse frm.cboKUBUN.Enabled OrElse frm.txtTenpo.Enabled OrElse frm.txtSDate.Enabled)

            subSheetKey(frm.mrsMEISAI, Keys.Left, Keys.Left, Keys.Left) '取消→上代→下代→数量
            Assert.Equal("KOSU", frm.mrsMEISAI.ActiveCellKey)
            frm.mrsMEISAI.ActiveCell.Text = "5"
            subSheetKey(frm.mrsMEISAI, Keys.Enter)
            Assert.Equal("5", frm.lblTkosu.Text)
            frm.CntFP.cntFkey_Down_Chk(12)
            Assert.Equal("伝票番号 :   200 を変更登録しました。", frm.CntFP.mcntFPstrMsg)
            Assert.Equal(1, fncCount("SELECT COUNT(*) FROM IDOTZ WHERE DENP = 200 AND DELDATE = 0"))
            ' Changing the quantity to 5 updates the stored line rather than adding one: one live
            ' row (DELDATE 0) remains, with UKEI 19,500 = 5 × 3,900.
            Assert.Equal(1, fncCount("SELECT COUNT(*) FROM IDOTZ WHERE DENP = 200 AND KOSU = 5 AND UKEI = 19500"))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub パスワード違いはモードそのまま_同じ番号の伝票が複数ならF11で選ぶ()
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            ' A nonzero change password makes F7 ask for it: the wrong 1 keeps new mode, while
            ' 1234 switches to change mode.
            gintIni伝票変更Pass = 1234
            gHandlers.Enqueue(fncPass("1"))
            frm.CntFP.cntFkey_Down_Chk(7)
            Assert.Equal(処理Mode.新規, genmMode)
            gHandlers.Enqueue(fncPass("1234"))
            frm.CntFP.cntFkey_Down_Chk(7)
            Assert.Equal(処理Mode.変更, genmMode)

            ' Two vouchers share number 600 with different voucher dates, so entering 600 loads
            ' nothing and points to F11.
            RuleTests.fncIns(11, 600, 20261201, 0, 4901234567894, 4512345678906)
            RuleTests.fncIns(11, 600, 20261202, 0, 4512345678913)
            frm.txtSDate.Text = "2026/12/14"
            subKeys(frm, "600")
            Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
            Assert.Equal({"この振替伝票は複数あります。  F11 検索 で選択して下さい。" & vbCrLf & "処理を中止します"}, gMessages)

            Dim intItems As Integer
            gHandlers.Enqueue(Sub(f)
                                  Dim lst As ListView = CType(f.Controls.Find("lstData", True)(0), ListView)
                                  intItems = lst.Items.Count
                                  subKey(lst, Keys.Enter)           '先頭：伝票日付の新しい方
                              End Sub)
            frm.CntFP.cntFkey_Down_Chk(11)
            ' Two entries are listed, and the first is the second inserted voucher: its date fills
            ' txtDDate and its single JAN heads the detail.
            Assert.Equal(2, intItems)
            Assert.Equal("2026/12/02", frm.txtDDate.Text)
            Assert.Equal(2, frm.mrsMEISAI.MaxMRows)
            Assert.Equal("4512345678913", CStr(frm.mrsMEISAI(0, "JAN").Value))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub 削除した伝票は読込めない()
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            subRegister(frm, "300", "4901234567894", "4512345678906")
            ' In delete mode both lines load plus a blank row. F12 keeps the rows but gives both
            ' today's date as yyyyMMdd in DELDATE, so none stays at 0.
            frm.CntFP.cntFkey_Down_Chk(8)
            Assert.Equal(処理Mode.削除, genmMode)
            subKeys(frm, "300")
            Assert.Equal(3, frm.mrsMEISAI.MaxMRows)
            Assert.Equal("F12実行で、この伝票を削除します。", frm.CntFP.mcntFPstrMsg.Trim)
            frm.CntFP.cntFkey_Down_Chk(12)
            Assert.Equal("伝票番号 :   300 を削除しました。", frm.CntFP.mcntFPstrMsg)
            Assert.Equal(0, fncCount("SELECT COUNT(*) FROM IDOTZ WHERE DENP = 300 AND DELDATE = 0"))
            Assert.Equal(2, fncCount("SELECT COUNT(*) FROM IDOTZ WHERE DENP = 300 AND DELDATE = " & Format(Today, "yyyyMMdd")))

            gMessages.Clear()
            subKeys(frm, "300")
            Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
            Assert.Equal({"この振替伝票はありません。" & vbCrLf & "処理を中止します"}, gMessages)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub 取消した行は合計と登録から外れる()
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            subKeys(frm, "400")
            ' Three Enters after the quantity stop on the cancel cell. Space toggles it between 1
            ' and 0, and the quantity total drops to 0 and returns to 2 with it.
            subLine(frm, "4901234567894", "2", 3)           '取消セルで止まる
            Assert.Equal("chkDelete", frm.mrsMEISAI.ActiveCellKey)
            Assert.Equal("2", frm.lblTkosu.Text)
            subSheetKey(frm.mrsMEISAI, Keys.Space)
            Assert.Equal(1, frm.mrsMEISAI(0, "chkDelete").Value)
            Assert.Equal("0", frm.lblTkosu.Text)
            subSheetKey(frm.mrsMEISAI, Keys.Space)
            Assert.Equal(0, frm.mrsMEISAI(0, "chkDelete").Value)
            Assert.Equal("2", frm.lblTkosu.Text)
            ' The first line is left cancelled and a second line of 3 makes the total 3. F12
            ' stores only that line, numbered GYO 1, so the cancelled line uses no line number.
            subSheetKey(frm.mrsMEISAI, Keys.Space, Keys.Enter)
            subLine(frm, "4512345678906", "3")
            Assert.Equal("3", frm.lblTkosu.Text)
            frm.CntFP.cntFkey_Down_Chk(12)
            Assert.Equal(1, fncCount("SELECT COUNT(*) FROM IDOTZ WHERE DENP = 400"))
            Assert.Equal(1, fncCount("SELECT COUNT(*) FROM IDOTZ WHERE DENP = 400 AND GYO = 1 AND JAN = 4512345678906 AND KOSU = 3"))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub F3で画面を戻しF1で終了して担当者を保存する()
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            subKeys(frm, "500")
            Assert.Equal(1, frm.mrsMEISAI.MaxMRows)
            ' F3 clears transfer type and voucher number but keeps operator 1, unlocks the key
            ' fields, enables F1 and disables F12.
            frm.CntFP.cntFkey_Down_Chk(3)
            Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
            Assert.Equal({"", "", "1"}, {frm.txt振替種別.Text, frm.txtDenp.Text, frm.txtTanto.Text})
            Assert.True(frm.cboKUBUN.Enabled AndAlso frm.txtTenpo.Enabled AndAlso frm.CntFP.mcntFPintF_FUNC(1))
            Assert.False(frm.CntFP.mcntFPintF_FUNC(12))

            ' Operator 3 needs no password, so only the search handler is queued; F1 then disposes
            ' the form and saves 3 to 共通設定.xml.
            gHandlers.Enqueue(fncPick("3"))                 '担当者 3（パスワード無し）
            frm.CntFP.cntFkey_Down_Chk(13)
            frm.CntFP.cntFkey_Down_Chk(1)
            Assert.True(frm.IsDisposed)
            Assert.Contains("<Xml担当者>3</Xml担当者>", File.ReadAllText(Path.Combine(gstrAPL_PATH, "INI", "共通設定.xml")))
        Finally
            If Not frm.IsDisposed Then frm.Close()
        End Try
    End Sub

#Region "操作の共通手順"
    ''' <summary>キー項目（区分 11・振替種別 1・店舗 1、担当者・日付は初期値）と伝票番号を入れて Enter</summary>
    Private Sub subKeys(ByVal frm As frmSK0407, ByVal strDenp As String)
        ' Index 0 of the division combo is division 11, as KUBN = 11 in the stored rows shows.
        frm.cboKUBUN.SelectedIndex = 0
        frm.txt振替種別.Text = "1"
        frm.txtTenpo.Text = "1"
        frm.txtDenp.Text = strDenp
        subKey(frm.txtDenp, Keys.Enter)
    End Sub

    ''' <summary>明細 1 行：JAN・数量を入れ Enter（数量の後の Enter 既定 4 回で次の行の JAN へ）</summary>
    Private Sub subLine(ByVal frm As frmSK0407, ByVal strJAN As String, ByVal strKOSU As String, Optional ByVal intEnter As Integer = 4)
        frm.mrsMEISAI.ActiveCell.Text = strJAN
        subSheetKey(frm.mrsMEISAI, Keys.Enter)
        frm.mrsMEISAI.ActiveCell.Text = strKOSU
        ' A count of 3 stops on the cancel cell instead of reaching the next row's JAN.
        subSheetKey(frm.mrsMEISAI, Enumerable.Repeat(Keys.Enter, intEnter).ToArray)
    End Sub

    ''' <summary>新規モードで伝票を入力して F12（各行 数量 3）</summary>
    Private Sub subRegister(ByVal frm As frmSK0407, ByVal strDenp As String, ParamArray strJAN() As String)
        subKeys(frm, strDenp)
        For Each s As String In strJAN
            subLine(frm, s, "3")
        Next
        ' Each call adds the F12 confirmation to gMessages, which tests that compare the whole
        ' message list must include.
        frm.CntFP.cntFkey_Down_Chk(12)
    End Sub
#End Region

End Class
