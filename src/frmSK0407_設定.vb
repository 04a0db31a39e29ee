'*****************************************************************************
'　機能：画面定義設定（キー項目 gudt項目Data(2～10) の項目名・レベル・タブ順・ガイド等）
'　　　　登録：編集内容を gudt項目Data に書き戻して DialogResult.Yes、取消：No
'*****************************************************************************
Public Class frmSK0407_設定
	Inherits Form

	''' <summary>
	''' Each of the nine rows shows one entry of gudt項目Data, from index ctrl区分 (2) to ctrl伝票番号 (10).
	''' Row i maps to entry i + ctrl区分, both when loading in OnLoad and when writing back in
	''' btnYes_Click.
	''' </summary>
	Private WithEvents dgvItem As New DataGridView
	Private WithEvents btnYes As New Button
	Private WithEvents btnNo As New Button

	Public Sub New()
		' Headers, widths, the column loop bound of 8 and the cell indexes in btnYes_Click all
		' follow the field order of 項目. Adding a column means changing all four together.
		Dim strHead() As String = {"項目名", "レベル", "初期表示", "タブ順", "タブ移動", "フォーカス", "新規値", "ガイド1", "ガイド2"}
		Dim intWidth() As Integer = {90, 60, 70, 60, 70, 70, 70, 230, 160}

		Me.Text = "画面定義設定"
		Me.FormBorderStyle = FormBorderStyle.FixedDialog
		Me.StartPosition = FormStartPosition.CenterParent
		Me.MinimizeBox = False : Me.MaximizeBox = False
		Me.ShowInTaskbar = False
		Me.ClientSize = New Size(930, 300)
		With dgvItem
			.Name = "dgvItem"
			.SetBounds(8, 8, 914, 244)
			' Users cannot add or delete rows. btnYes_Click depends on this because it reads
			' exactly rows 0 to 8.
			.AllowUserToAddRows = False : .AllowUserToDeleteRows = False
			.RowHeadersVisible = False
			For intI As Integer = 0 To 8
				.Columns.Add("col" & intI, strHead(intI))
				.Columns(intI).Width = intWidth(intI)
				.Columns(intI).SortMode = DataGridViewColumnSortMode.NotSortable
			Next
		End With
		btnYes.Name = "btnYes" : btnYes.Text = "登録" : btnYes.SetBounds(750, 262, 80, 28)
		btnNo.Name = "btnNo" : btnNo.Text = "取消" : btnNo.SetBounds(840, 262, 80, 28)
		' btnNo closes the dialog through its DialogResult alone and leaves gudt項目Data unchanged.
		' btnYes has no DialogResult, so it closes only when btnYes_Click sets one.
		btnNo.DialogResult = DialogResult.No
		Me.CancelButton = btnNo
		Me.Controls.AddRange(New Control() {dgvItem, btnYes, btnNo})
	End Sub

	'//表示時：gudt項目Data(2～10) を一覧に表示
	Protected Overrides Sub OnLoad(ByVal e As EventArgs)
		MyBase.OnLoad(e)
		' The grid is cleared before refilling so that it always holds nine rows, in the same
		' order btnYes_Click reads them back.
		dgvItem.Rows.Clear()
		For intI As Integer = ctrl区分 To ctrl伝票番号
			With gudt項目Data(intI)
				dgvItem.Rows.Add(.strName, .intLevel, .intInit, .intIndex, .intTabStop, .intFocus, _
					.strNewSet, .strMemo1, .strMemo2)
			End With
		Next
	End Sub

	'***********************************************************************
	' 機能：登録（編集内容を gudt項目Data に書き戻す。数値以外は 0）
	' 備考：編集中のセルも EditedFormattedValue で読む。定義ファイルはカンマ区切りのため、
	'		文字項目のカンマは全角にする
	'***********************************************************************
	Private Sub btnYes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnYes.Click
		' The loop bound of 8 equals ctrl伝票番号 - ctrl区分. Changing the KeyCtrl range without
		' changing this loop would misalign rows and entries.
		For intI As Integer = 0 To 8
			Dim objCells As DataGridViewCellCollection = dgvItem.Rows(intI).Cells
			' Row intI is written back to entry intI + ctrl区分. For example, grid row 0 goes to
			' gudt項目Data(2), which is 区分.
			With gudt項目Data(intI + ctrl区分)
				.strName = fncStr(objCells(0).EditedFormattedValue)
				.intLevel = fncInt(objCells(1).EditedFormattedValue)
				.intInit = fncInt(objCells(2).EditedFormattedValue)
				.intIndex = fncInt(objCells(3).EditedFormattedValue)
				.intTabStop = fncInt(objCells(4).EditedFormattedValue)
				.intFocus = fncInt(objCells(5).EditedFormattedValue)
				.strNewSet = fncStr(objCells(6).EditedFormattedValue)
				.strMemo1 = fncStr(objCells(7).EditedFormattedValue)
				.strMemo2 = fncStr(objCells(8).EditedFormattedValue)
			End With
		Next
		Me.DialogResult = DialogResult.Yes
	End Sub

	Private Function fncInt(ByVal objValue As Object) As Integer
		Dim intValue As Integer
		' A failed TryParse leaves intValue at 0. So " 12 " gives 12, while "1.5", an empty cell
		' or a number outside Integer range gives 0.
		Integer.TryParse(Convert.ToString(objValue).Trim, intValue)
		Return intValue
	End Function

	Private Function fncStr(ByVal objValue As Object) As String
		' Convert.ToString turns an empty cell (Nothing) into "". Each half-width comma becomes
		' "、", so a typed "a,b" is stored as "a、b".
		Return Convert.ToString(objValue).Replace(",", "、")
	End Function
End Class
