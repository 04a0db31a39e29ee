'*****************************************************************************
'　ジョブ（J1～J10）の通しテスト
'*****************************************************************************
Public Class JobTests

    <Fact>
    Public Sub J1_起動で新規モードの画面とマスターが揃う()
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            Assert.Equal(処理Mode.新規, genmMode)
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

End Class
