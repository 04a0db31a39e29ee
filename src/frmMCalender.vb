'*****************************************************************************
'　機能：カレンダー画面（mdteInDateの月を表示し、選んだ日を mdteOutDate に返す）
'　　　　日付のダブルクリック・Enter・決定で選択（mblnOutFlag=True）、Esc・取消で戻る
'*****************************************************************************
Namespace frmMCalender
	Public Class mfrmMCalender
		Inherits Form

#Region "変数宣言"
		Public mdteInDate As Date			'表示する日付
		Public mblnOutFlag As Boolean		'選択あり
		Public mdteOutDate As Date			'選択された日付
		Private WithEvents calMain As New MonthCalendar
		Private WithEvents btnOK As New Button
		Private WithEvents btnCancel As New Button
		''' <summary>
		''' Holds the time of the previous DateSelected. Together with mdteOutDate, it detects the
		''' same date being chosen twice within the system double-click time.
		''' </summary>
		Private mdteClick As Date			'前回クリックの時刻（ダブルクリック判定）
#End Region

		Public Sub New()
			Me.Text = "カレンダー"
			Me.FormBorderStyle = FormBorderStyle.FixedDialog
			Me.StartPosition = FormStartPosition.CenterParent
			Me.MinimizeBox = False : Me.MaximizeBox = False
			Me.ShowInTaskbar = False
			With calMain
				.Name = "calMain" : .Location = New Point(8, 8) : .MaxSelectionCount = 1
				.Font = New Font(.Font.FontFamily, 12)		'小さい文字では Mono で日付が描かれない
			End With
			btnOK.Name = "btnOK" : btnOK.Text = "決定"
			btnCancel.Name = "btnCancel" : btnCancel.Text = "取消"
			' Cancel closes the dialog without setting mblnOutFlag.
			btnCancel.DialogResult = DialogResult.Cancel
			Me.ClientSize = New Size(calMain.Width + 16, calMain.Height + 50)
			btnOK.Location = New Point(Me.ClientSize.Width - 170, calMain.Bottom + 12)
			btnCancel.Location = New Point(Me.ClientSize.Width - 85, calMain.Bottom + 12)
			' Enter anywhere in the form presses btnOK.
			Me.AcceptButton = btnOK
			Me.CancelButton = btnCancel
			Me.Controls.AddRange(New Control() {calMain, btnOK, btnCancel})
		End Sub

		'//表示のたびに出力をクリアして mdteInDate の月を開く
		Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
			MyBase.OnVisibleChanged(e)
			If Me.Visible Then
				mblnOutFlag = False
				' Resetting this also keeps the first click after a show from matching a date left
				' over from the previous show.
				mdteOutDate = Nothing
				' An unset Date (year 1) lies before MinDate, so an unset input opens on today.
				If mdteInDate < calMain.MinDate Then mdteInDate = Today
				calMain.SetDate(mdteInDate)
				calMain.Focus()
			End If
		End Sub

		'//選択：選ばれている日付を返して閉じる
		Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
			mdteOutDate = calMain.SelectionStart.Date
			mblnOutFlag = True
			Me.DialogResult = DialogResult.OK
		End Sub

		'//同じ日付を続けてクリック（ダブルクリック）で選択
		Private Sub calMain_DateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs) Handles calMain.DateSelected
			' For example, if the 5th is clicked twice within the double-click time, the first
			' call stores the 5th in mdteOutDate, and the second finds the same date in time and
			' presses btnOK.
			If (Now - mdteClick).TotalMilliseconds <= SystemInformation.DoubleClickTime _
				AndAlso calMain.SelectionStart.Date = mdteOutDate Then
				btnOK.PerformClick()
			End If
			' These are stored after the check so that the comparison uses the previous click.
			mdteClick = Now
			mdteOutDate = calMain.SelectionStart.Date
		End Sub
	End Class
End Namespace
