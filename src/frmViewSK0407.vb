'*****************************************************************************************************************
'* 機能　　: 振替伝票 印刷プレビュー画面
'* 機能説明: Viewer1 に帳票の頁を表示する。印刷で DialogResult.Yes、閉じるで No を返して閉じる。
'*****************************************************************************************************************
Public Class frmViewSK0407
    Inherits Form

    Friend WithEvents Viewer1 As New DataDynamics.ActiveReports.Viewer.Viewer With {.Dock = DockStyle.Fill}

    Public Sub New()
        Dim pnl As New Panel With {.Dock = DockStyle.Bottom, .Height = 40}
        ' Neither button has a click handler. Each closes the form through its DialogResult, and
        ' the caller acts on Yes.
        Dim btn印刷 As New Button With {.Text = "印刷", .DialogResult = DialogResult.Yes, .Size = New Size(100, 30), .Location = New Point(8, 5)}
        Dim btn閉じる As New Button With {.Text = "閉じる", .DialogResult = DialogResult.No, .Size = New Size(100, 30), .Location = New Point(116, 5)}
        pnl.Controls.AddRange({btn印刷, btn閉じる})
        ' Viewer1 is added before the panel. Docking then places the bottom panel first, and the
        ' Fill viewer takes only the remaining space.
        Me.Controls.AddRange({Viewer1, pnl})
        Me.Text = "振替伝票 印刷プレビュー"
        Me.Size = New Size(1100, 700)
        Me.StartPosition = FormStartPosition.CenterScreen
        ' Esc acts like 閉じる and returns DialogResult.No.
        Me.CancelButton = btn閉じる
    End Sub
End Class
