Imports System.Data.OracleClient

'*****************************************************************************
'　機能：商品検索画面（会社・店舗の商品一覧、コード前方一致／商品名部分一致で絞込み）
'　　　　Enter・ダブルクリックで選択（mblnOutFlag=True, mlngOutCD）、Escで取消
'*****************************************************************************
Namespace frmMT2_SYOHN_GET
	''' <summary>
	''' Callers set company and store before showing the form. Each show reloads the product list,
	''' and a chosen product comes back as mlngOutCD with mblnOutFlag True and DialogResult OK.
	''' </summary>
	Public Class mfrmMT2_SYOHN_GET
		Inherits Form

#Region "変数宣言"
		Public mintInKaisya As Integer		'会社
		Public mintInTenpo As Integer		'店舗
		Public mblnOutFlag As Boolean		'選択あり
		Public mlngOutCD As Long			'選択された商品コード
		Private WithEvents txtFind As New TextBox
		''' <summary>
		''' The grid is read-only and selects whole rows, one at a time.
		''' </summary>
		Private WithEvents dgvData As New DataGridView
#End Region

		Public Sub New()
			Me.Text = "商品検索"
			Me.StartPosition = FormStartPosition.CenterParent
			Me.MinimizeBox = False
			Me.ShowInTaskbar = False
			Me.ClientSize = New Size(640, 420)
			txtFind.Name = "txtFind"
			txtFind.SetBounds(120, 8, 240, 20)
			With dgvData
				.Name = "dgvData"
				.SetBounds(8, 36, 624, 376)
				.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
				.ReadOnly = True : .AllowUserToAddRows = False : .AllowUserToDeleteRows = False
				.SelectionMode = DataGridViewSelectionMode.FullRowSelect : .MultiSelect = False
				.RowHeadersVisible = False
			End With
			Me.Controls.AddRange(New Control() {New Label With {.Text = "コード／商品名", _
				.Location = New Point(10, 11), .AutoSize = True}, txtFind, dgvData})
		End Sub

		'//表示のたびに出力をクリアして一覧を読み直す
		Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
			MyBase.OnVisibleChanged(e)
			If Me.Visible Then
				mblnOutFlag = False
				mlngOutCD = 0
				' The search text is cleared so that every show starts from an unfiltered search.
				txtFind.Text = ""
				subLoad()
				txtFind.Focus()
			End If
		End Sub

		'***********************************************************************
		' 機能：商品一覧の読込み（入力文字で絞込み）
		'***********************************************************************
		Private Sub subLoad()
			Dim strSQL As String
			' A new table is filled on each load and replaces the grid's DataSource.
			Dim dtbData As New DataTable
			Dim strHead() As String = {"商品コード", "商品名", "品番", "上代"}

			strSQL = "SELECT CD, NM, HINBAN, UKIN FROM SYOHN"
			strSQL &= " WHERE KAISYA = :KAISYA AND TENPO = :TENPO"
			' CD is cast to text so that the search matches codes by prefix, while the same :FIND
			' matches names anywhere. For example, "49" keeps codes starting with 49 and names
			' containing 49.
			strSQL &= "   AND (CAST(CD AS VARCHAR2(13)) LIKE :FIND || '%' OR NM LIKE '%' || :FIND || '%')"
			strSQL &= " ORDER BY CD"
			Dim objCmd As New OracleCommand(strSQL, gobjCommDB.mcnnMate)
			objCmd.Parameters.AddWithValue("KAISYA", mintInKaisya)
			objCmd.Parameters.AddWithValue("TENPO", mintInTenpo)
			objCmd.Parameters.AddWithValue("FIND", txtFind.Text.Trim)
			Call New OracleDataAdapter(objCmd).Fill(dtbData)

			' The grid builds its columns from the query's four columns in order, so indexes 0 to
			' 3 line up with CD, NM, HINBAN, UKIN and with strHead.
			dgvData.DataSource = dtbData
			For intI As Integer = 0 To 3
				dgvData.Columns(intI).HeaderText = strHead(intI)
			Next
			dgvData.Columns(0).Width = 130
			dgvData.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
			' Shows 12345 as 12,345.
			dgvData.Columns(3).DefaultCellStyle.Format = "#,##0"
			dgvData.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		End Sub

		Private Sub txtFind_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFind.TextChanged
			' Each change queries the database again. The Visible test skips loading while the
			' form is hidden.
			If Me.Visible Then subLoad()
		End Sub

		'//選択：現在行の商品コードを返して閉じる
		Private Sub subSelect()
			If dgvData.CurrentRow Is Nothing Then Exit Sub
			' Cell 0 holds CD.
			mlngOutCD = CLng(dgvData.CurrentRow.Cells(0).Value)
			mblnOutFlag = True
			Me.DialogResult = DialogResult.OK
		End Sub

		Private Sub dgvData_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) _
			Handles dgvData.CellDoubleClick
			' A double-click on a header gives RowIndex -1 and is ignored.
			If e.RowIndex >= 0 Then subSelect()
		End Sub

		'//Enter：選択、Esc：取消
		Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
			' ProcessCmdKey sees keys before the focused control, so a plain Enter selects even
			' while typing in txtFind. Enter with modifiers gives a different keyData and is
			' passed on.
			Select Case keyData
				Case Keys.Enter
					subSelect()
					Return True
				Case Keys.Escape
					' mblnOutFlag stays False, as set when the form was shown.
					Me.DialogResult = DialogResult.Cancel
					Return True
			End Select
			Return MyBase.ProcessCmdKey(msg, keyData)
		End Function
	End Class
End Namespace
