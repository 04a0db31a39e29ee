' Sets up and drives the SK0407 report at run time. Before binding, it nests five groups on KUBN,
' TENPO, FRKUBN, DDATE and DENP, starts a new page before each DENP group, scopes page numbering
' to that group and hides three amount fields under a setting. During rendering, each DENP header
' zeroes the row counters that Detail_Format advances to number rows and to break the page after
' every fourteenth row.
Imports DataDynamics.ActiveReports

Partial Public Class rptSK0407
#Region "プロパティ(変数)"
#End Region
    Private Sub rptSK0407_DataInitialize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.DataInitialize
        ' グループセクション設定（改頁制御など）
        With GroupHeader1
            .DataField = "KUBN"        ' グルーピング項目
            .GroupKeepTogether = GroupKeepTogether.All    ' 先頭行～前２行を改頁して印刷
            .KeepTogether = True            ' 連続印刷
            .NewPage = NewPage.None         ' 改頁無し
            .RepeatStyle = DataDynamics.ActiveReports.RepeatStyle.OnPageIncludeNoDetail    ' ページ跨ぎ時 先頭行に印字しない
        End With

        With GroupHeader2
            .DataField = "TENPO"        ' グルーピング項目
            .GroupKeepTogether = GroupKeepTogether.All    ' 先頭行～前２行を改頁して印刷
            .KeepTogether = True            ' 連続印刷
            .NewPage = NewPage.None         ' 改頁無し
            .RepeatStyle = DataDynamics.ActiveReports.RepeatStyle.OnPageIncludeNoDetail    ' ページ跨ぎ時 先頭行に印字しない
        End With

        With GroupHeader3
            .DataField = "FRKUBN"        ' グルーピング項目
            .GroupKeepTogether = GroupKeepTogether.All    ' 先頭行～前２行を改頁して印刷
            .KeepTogether = True            ' 連続印刷
            .NewPage = NewPage.None         ' 改頁無し
            .RepeatStyle = DataDynamics.ActiveReports.RepeatStyle.OnPageIncludeNoDetail    ' ページ跨ぎ時 先頭行に印字しない
        End With

        With GroupHeader4
            .DataField = "DDATE"        ' グルーピング項目
            .GroupKeepTogether = GroupKeepTogether.All    ' 先頭行～前２行を改頁して印刷
            .KeepTogether = True            ' 連続印刷
            .NewPage = NewPage.None         ' 改頁無し
            .RepeatStyle = DataDynamics.ActiveReports.RepeatStyle.All        ' ページ跨ぎ時 先頭行に印字する
        End With

        With GroupHeader5
            .DataField = "DENP"        ' グルーピング項目
            .GroupKeepTogether = GroupKeepTogether.All    ' 先頭行～前２行を改頁して印刷
            .KeepTogether = False
            ' Each DENP value starts on a new page, matching the per-group reset of the row
            ' counters in GroupHeader5_AfterPrint.
            .NewPage = NewPage.Before   ' 前で改頁
            .RepeatStyle = DataDynamics.ActiveReports.RepeatStyle.All    ' ページ跨ぎ時 先頭行に印字する
        End With

        txtPageNum.SummaryGroup = "GroupHeader5"      '合計対象グループを設定
        txtPageNum.SummaryRunning = SummaryRunning.Group    'ページ集計を設定
        txtPageNum.SummaryType = SummaryType.PageCount      '項目集計を設定
        ' With no running sum, this yields the total page count of the current DENP group, which
        ' GroupHeader5_BeforePrint reads back.
        txtPageTotal.SummaryGroup = "GroupHeader5"	'合計対象グループを設定()
        txtPageTotal.SummaryRunning = SummaryRunning.None    '累計無し
        txtPageTotal.SummaryType = SummaryType.PageCount    '項目集計を設定



        ' The time is taken once here, so every page shows the same print time.
        lblDATE.Text = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        If gintIni下代表示 = 0 Then
            txtDKIN.Visible = False
            txtDKEI.Visible = False
            txtSumDKEI.Visible = False

        End If

    End Sub

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As EventArgs) Handles Detail.Format

        mintLineCnt += 1
        mintLineGyo += 1
        txtLINE.Value = mintLineGyo

        ' Detail.NewPage persists between rows, so it must be set back to None for rows 1 to 13;
        ' row 14 ends its page and restarts the count, so rows 14, 28 and 42 end pages while
        ' txtLINE keeps counting.
        If mintLineCnt < 14 Then
            Me.Detail.NewPage = NewPage.None
        Else
            Me.Detail.NewPage = NewPage.After
            mintLineCnt = 0
        End If
    End Sub

    Private Sub GroupHeader5_AfterPrint(ByVal sender As System.Object, ByVal e As EventArgs) Handles GroupHeader5.AfterPrint
        ' Zeroing here restarts both the row count and the row number for the details of the DENP
        ' group whose header just printed.
        mintLineCnt = 0
        mintLineGyo = 0
    End Sub

    Private Sub GroupHeader5_BeforePrint(ByVal sender As Object, ByVal e As EventArgs) Handles GroupHeader5.BeforePrint
        ' A one-page group shows no page number, total or lblHifun.
        If CInt(txtPageTotal.Text) < 2 Then
            txtPageTotal.Visible = False
            txtPageNum.Visible = False
            lblHifun.Visible = False
        Else
            txtPageTotal.Visible = True
            txtPageNum.Visible = True
            lblHifun.Visible = True
        End If

        ' 振替区分
        If txtKUBN.Text = "11" Then
            ' KUBN "11" looks FRKUBN up in gdtbSNAME_11; every other KUBN value uses gdtbSNAME_12.
            txtFRKUBN_NM.Text = fncGetNM_MyTable(gdtbSNAME_11, fncCheck_CInt(txtFRKUBN.Text))
        Else
            txtFRKUBN_NM.Text = fncGetNM_MyTable(gdtbSNAME_12, fncCheck_CInt(txtFRKUBN.Text))
        End If
    End Sub

End Class
