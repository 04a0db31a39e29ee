'*****************************************************************************
'　機能：パスワード入力画面（伝票変更・削除、担当者のパスワード確認）
'　　　　入力値が gintIni伝票変更Pass と一致すれば DialogResult.Yes、他は No
'*****************************************************************************
Namespace FrmPassWard
	''' <summary>
	''' The modal result is all a caller needs: the DialogResult shows whether the input matched,
	''' and mintPassWord keeps the parsed number for any later check.
	''' </summary>
	Public Class frmPassW
		Inherits Form

#Region "変数宣言"
		''' <summary>入力されたパスワード（空・数値以外は 0）</summary>
		Public mintPassWord As Integer
		Private WithEvents txtPass As New TextBox
		Private WithEvents btnOK As New Button
		Private WithEvents btnCancel As New Button
#End Region

		Public Sub New()
			Me.Text = "パスワード入力"
			Me.FormBorderStyle = FormBorderStyle.FixedDialog
			Me.StartPosition = FormStartPosition.CenterScreen
			' There is no control box, so the dialog can only close through OK/Enter or
			' Cancel/Esc, and each of these sets DialogResult.
			Me.ControlBox = False
			Me.ShowInTaskbar = False
			Me.ClientSize = New Size(260, 90)
			With txtPass
				' MaxLength 8 keeps every all-digit entry within Integer range. For example,
				' "99999999" parses, so TryParse fails only on text that is not numeric.
				.Name = "txtPass" : .PasswordChar = "*"c : .MaxLength = 8
				.Location = New Point(100, 15) : .Width = 145
			End With
			With btnOK
				.Name = "btnOK" : .Text = "OK" : .Location = New Point(90, 52)
			End With
			With btnCancel
				.Name = "btnCancel" : .Text = "キャンセル" : .Location = New Point(170, 52)
				' Cancel closes the form through this preset DialogResult after its click handler
				' runs. OK instead sets DialogResult in code.
				.DialogResult = DialogResult.No
			End With
			Me.AcceptButton = btnOK
			Me.CancelButton = btnCancel
			Me.Controls.AddRange(New Control() {New Label With {.Text = "パスワード", _
				.Location = New Point(15, 18), .AutoSize = True}, txtPass, btnOK, btnCancel})
		End Sub

		'//表示のたびに入力をクリア
		Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
			MyBase.OnVisibleChanged(e)
			If Me.Visible Then
				mintPassWord = 0
				txtPass.Text = ""
				' The same form instance can be shown again, so focus is put back on the password
				' box on every showing, not only the first.
				Me.ActiveControl = txtPass
			End If
		End Sub

		'//OK（Enter）：入力値を判定して閉じる
		Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
			' Leading zeros are accepted: "0123" parses to 123. Blank or non-numeric text becomes
			' 0.
			If Not Integer.TryParse(txtPass.Text, mintPassWord) Then mintPassWord = 0
			' Assigning DialogResult closes the modal form, so a wrong entry returns No at once
			' rather than allowing a retry.
			Me.DialogResult = If(mintPassWord = gintIni伝票変更Pass, DialogResult.Yes, DialogResult.No)
		End Sub

		'//キャンセル（Esc）
		Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
			' Zeroed before the form closes through the button's preset DialogResult.
			mintPassWord = 0
		End Sub
	End Class
End Namespace
