Imports System.IO
Imports System.Reflection

'*****************************************************************************
'　ジョブ 印刷・画面設定・明細の商品検索とチェックデジット
'*****************************************************************************
Public Class PrintSettingsTests

    '*** 開いている画面の中からコントロールを名前（無ければ文字）で探す
    Friend Shared Function fncFind(ByVal ctl As Control, ByVal strKey As String) As Control
        ' Searches depth first through nested containers and returns the first control whose Name
        ' or Text equals strKey, or Nothing. Matching on Text lets a button be found by its
        ' caption, as with 印刷.
        For Each c As Control In ctl.Controls
            If c.Name = strKey OrElse c.Text = strKey Then Return c
            Dim r As Control = fncFind(c, strKey)
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub 印刷待ちの伝票をプレビューし印刷済にする()
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            ' The UPDATE moves every voucher numbered 103 or above to store 2, leaving 101 (two
            ' lines) and 102 (one line) at store 1.
            RuleTests.fncIns(11, 101, 20261215, 1, 4901234567894, 4512345678906)
            RuleTests.fncIns(12, 102, 20261215, 1, 4900000000016)
            RuleTests.fncIns(11, 103, 20261215, 1, 4900000000016)
            RuleTests.fncIns(11, 104, 20261215, 1, Enumerable.Repeat(4900000000016, 15).ToArray)
            Call New System.Data.OracleClient.OracleCommand("UPDATE IDOTZ SET TENPO = 2 WHERE DENP >= 103", gobjCommDB.mcnnMate).ExecuteNonQuery()
            Dim lstPages As New List(Of String)
            ' The handler saves each preview page as one string of lines, then clicks the button
            ' captioned 印刷.
            Dim subPrint As Action(Of Form) = Sub(f)
                                                  For Each p In CType(f, frmViewSK0407).Viewer1.Document.Pages
                                                      lstPages.Add(String.Join(vbLf, p.Lines))
                                                  Next
                                                  CType(fncFind(f, "印刷"), Button).PerformClick()
                                              End Sub
            gHandlers.Enqueue(subPrint)
            frm.txtTenpo.Text = "1"
            frm.CntFP.cntFkey_Down_Chk(9)
            ' Store 1 prints one page each for 101 and 102. DENPR 2 is then found on 3 rows, the
            ' two lines of 101 and the one of 102, while 103 at store 2 keeps DENPR 1.
            Assert.Equal(2, lstPages.Count)
            Assert.Matches("伝票番号 +101(.|\n)*振替種別 +1 +破損(.|\n)*\n  1  4901234567894 (.|\n)*\n  2  4512345678906 (.|\n)*" &
                           "合　計 +3 点 +3,000 +6,000", lstPages(0))
            Assert.Matches("伝票番号 +102(.|\n)*振替種別 +2 +店間移動入(.|\n)*\n  1  4900000000016 (.|\n)*合　計 +1 点 +1,000 +2,000", lstPages(1))
            Assert.Equal(3, fncCount("SELECT COUNT(*) FROM IDOTZ WHERE DENPR = 2"))
            Assert.Equal(1, fncCount("SELECT DENPR FROM IDOTZ WHERE DENP = 103"))   '他店の印刷待ちは残る
            ' A second F9 for store 1 finds nothing left to print, which gives the first of the
            ' two messages checked at the end.
            frm.CntFP.cntFkey_Down_Chk(9)
            lstPages.Clear()
            gHandlers.Enqueue(subPrint)
            frm.txtTenpo.Text = "2"
            frm.CntFP.cntFkey_Down_Chk(9)
            Assert.Equal(2, fncCount("SELECT DENPR FROM IDOTZ WHERE DENP = 103"))
            ' Store 2 gives 3 pages: one for 103, with no page number, and two for the 15-line
            ' voucher 104, numbered 1 - 2 and 2 - 2.
            Assert.Equal(3, lstPages.Count)                 '15行の伝票は2頁、頁番号に総頁数が付く
            Assert.DoesNotMatch(" - ", lstPages(0))
            Assert.Matches("振替種別 .* 1 - 2\n", lstPages(1))
            Assert.Matches("振替種別 .* 2 - 2\n", lstPages(2))
            ' In change mode with no voucher shown, F9 gives the second message instead of
            ' printing.
            frm.CntFP.cntFkey_Down_Chk(7)                   '変更モードで伝票を表示せずに印刷
            frm.CntFP.cntFkey_Down_Chk(9)
            Assert.Equal({"印刷する伝票はありません。", "印刷する伝票データを検索、選択し、 表示してから行います。"}, gMessages)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub 設定画面の登録で項目を隠しガイドを変え_取消では変えない()
        Dim frm As frmSK0407 = fncOpenForm()
        Dim strXml As String = Path.Combine(gstrAPL_PATH, "INI", "SK0407_振替入力.xml")
        Try
            gHandlers.Enqueue(Sub(f)
                                  Dim dgv As DataGridView = fncFind(f, "dgvItem")
                                  ' Level 0 in column 1 hides the remarks field and column 7 sets
                                  ' the store guide text. btnYes writes both to SK0407_振替入力.xml,
                                  ' and the guide appears in the message area once the store box
                                  ' takes focus and DoEvents runs.
                                  dgv.Rows(ctrl備考 - 2).Cells(1).Value = 0
                                  dgv.Rows(ctrl店舗 - 2).Cells(7).Value = "店舗ガイド試験"
                                  CType(fncFind(f, "btnYes"), Button).PerformClick()
                              End Sub)
            frm.CntFP.cntFkey_Down_Chk(17)
            Assert.False(frm.txtBiko.Visible)
            Assert.True(frm.txtTenpo.Visible)
            Dim strText As String = File.ReadAllText(strXml)
            Assert.Contains("<Xml備考>備  考 :,0000,", strText)
            Assert.Contains(",店舗ガイド試験,", strText)
            frm.txtTenpo.Focus()
            Application.DoEvents()
            Assert.Equal("店舗ガイド試験", frm.CntFP.mcntFPstrMsg)

            ' Cancelling with btnNo leaves the store field visible, its level at 1 and the file
            ' text unchanged; the empty queue shows both handlers were consumed.
            gHandlers.Enqueue(Sub(f)
                                  CType(fncFind(f, "dgvItem"), DataGridView).Rows(ctrl店舗 - 2).Cells(1).Value = 0
                                  CType(fncFind(f, "btnNo"), Button).PerformClick()
                              End Sub)
            frm.CntFP.cntFkey_Down_Chk(17)
            Assert.True(frm.txtTenpo.Visible)
            Assert.Equal(1, gudt項目Data(ctrl店舗).intLevel)
            Assert.Equal(strText, File.ReadAllText(strXml))
            Assert.Empty(gHandlers)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub JANセルのEndでチェックデジット_Homeで商品検索()
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            frm.txt振替種別.Text = "1"
            frm.txtTenpo.Text = "1"
            frm.txtDenp.Text = "5"
            subKey(frm.txtDenp, Keys.Enter)
            Assert.Equal("JAN", frm.mrsMEISAI.ActiveCellKey)
            ' End appends the EAN-13 check digit. For 490123456789 the odd positions sum to 24 and
            ' the even positions to 34, so 24 + 3 × 34 = 126 and 10 − 6 = 4, giving 4901234567894.
            frm.mrsMEISAI.ActiveCell.Text = "490123456789"
            subSheetKey(frm.mrsMEISAI, Keys.End)
            Assert.Equal("4901234567894", frm.mrsMEISAI.ActiveCell.Text)

            Dim intRows As Integer
            ' The search lists 6 products before filtering. ProcessCmdKey is protected, so
            ' reflection sends Enter after スニーカー is typed, and the chosen JAN fills row 1 with the
            ' cursor moved to quantity.
            gHandlers.Enqueue(Sub(f)
                                  Dim dgv As DataGridView = fncFind(f, "dgvData")
                                  intRows = dgv.Rows.Count
                                  fncFind(f, "txtFind").Text = "スニーカー"
                                  f.GetType.GetMethod("ProcessCmdKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {New Message, Keys.Enter})
                              End Sub)
            subSheetKey(frm.mrsMEISAI, Keys.Home)
            Assert.Equal(6, intRows)
            Assert.Equal("4512345678913", CStr(frm.mrsMEISAI(0, "JAN").Value))
            Assert.Equal("KOSU", frm.mrsMEISAI.ActiveCellKey)
            Assert.Equal("スニーカー 白 25.0", CStr(frm.mrsMEISAI(0, "NM_JAN").Value))
            Assert.Empty(gMessages)
        Finally
            frm.Close()
        End Try
    End Sub

End Class
