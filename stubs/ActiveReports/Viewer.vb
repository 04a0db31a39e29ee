'*****************************************************************************************************************
'* ActiveReports 帳票エンジンの代替（スタンドイン）：プレビュー用ビューア
'* 市販エンジンのビューアの代わりに、Document の頁を文字列で１頁ずつ表示し、◀ ▶ で頁を移動する。
'*****************************************************************************************************************
Imports System.Drawing
Imports WF = System.Windows.Forms

Namespace DataDynamics.ActiveReports.Viewer
    Public Class Viewer
        Inherits WF.UserControl

        Private mobjDoc As Global.DataDynamics.ActiveReports.Document.Document
        Private mintPg As Integer
        Private WithEvents btnPrev As New WF.Button With {.Text = "◀", .Dock = WF.DockStyle.Left, .Width = 48}
        Private WithEvents btnNext As New WF.Button With {.Text = "▶", .Dock = WF.DockStyle.Left, .Width = 48}
        Private lblPg As New WF.Label With {.Dock = WF.DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}
        Private txtPg As New WF.TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .Dock = WF.DockStyle.Fill,
            .ScrollBars = WF.ScrollBars.Both, .BackColor = Color.White, .Font = New Font(FontFamily.GenericMonospace, 10)}

        Public Sub New()
            Dim pnl As New WF.Panel With {.Dock = WF.DockStyle.Top, .Height = 28}
            pnl.Controls.AddRange({lblPg, btnNext, btnPrev})
            Controls.AddRange({txtPg, pnl})
        End Sub

        Public Property Document As Global.DataDynamics.ActiveReports.Document.Document
            Get
                Return mobjDoc
            End Get
            Set(ByVal value As Global.DataDynamics.ActiveReports.Document.Document)
                mobjDoc = value
                subShow(0)
            End Set
        End Property

        ''' <summary>指定頁（0 から）を表示する</summary>
        Private Sub subShow(ByVal intPg As Integer)
            Dim n = If(mobjDoc Is Nothing, 0, mobjDoc.Pages.Count)
            mintPg = Math.Max(0, Math.Min(intPg, n - 1))
            ' Each page is shown as its text lines joined in a read-only monospace text box, with
            ' only previous and next buttons, unlike the ActiveReports viewer, which draws the
            ' rendered page with its own toolbar.
            txtPg.Text = If(n = 0, "", String.Join(vbCrLf, mobjDoc.Pages(mintPg).Lines))
            txtPg.Select(0, 0)
            lblPg.Text = If(n = 0, "", "  " & (mintPg + 1) & " / " & n & " 頁")
            btnPrev.Enabled = mintPg > 0
            btnNext.Enabled = mintPg < n - 1
        End Sub

        Private Sub btnPrev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrev.Click
            subShow(mintPg - 1)
        End Sub

        Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
            subShow(mintPg + 1)
        End Sub
    End Class
End Namespace
