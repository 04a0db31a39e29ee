'*****************************************************************************
'　機能：振替伝票検索画面（会社・区分・店舗の有効な伝票を一覧から選択）
'　　　　日付が 99999999 のときは全日付
'*****************************************************************************
Namespace frmSK_DENP_GET
	Public Class mFrmSK_DENP_GET
		Inherits Form

#Region "変数宣言"
		''' <summary>
		''' The caller assigns this connection before showing the form. The form neither opens nor
		''' closes it; the query in OnVisibleChanged only uses it.
		''' </summary>
		Public mcnnMate As System.Data.OracleClient.OracleConnection
		'//入力
		Public gintInMode As Integer
		''' <summary>
		''' These inputs are read each time the form becomes visible, so the caller must set them
		''' before every Show or ShowDialog.
		''' </summary>
		Public gintInDenpNo As Integer
		Public gintInIKaisya As Integer
		Public gintIn区分 As Integer
		Public gintIn処理日付 As Integer
		Public gintIn伝票日付 As Integer
		Public gintIn店舗 As Integer
		Public glngIn担当者 As Long
		Public gintIn伝票番号 As Integer
		Public gintIn店舗in As Integer
		'//出力
		Public gblnOutFlag As Boolean
		Public gintOut区分 As Integer
		Public gintOut処理日付 As Integer
		Public gintOut伝票日付 As Integer
		Public glngOut振替 As Long
		Public gintOut伝票番号 As Integer
		Public gintOut店舗 As Integer
		Public gintOut連番 As Integer

		Private WithEvents lstData As New ListView
#End Region

		Public Sub New()
			Me.StartPosition = FormStartPosition.CenterScreen
			Me.MinimizeBox = False : Me.MaximizeBox = False
			Me.ShowInTaskbar = False
			' KeyPreview lets OnKeyDown see Escape even while the list has focus.
			Me.KeyPreview = True
			Me.Size = New Size(640, 420)
			With lstData
				.Name = "lstData" : .Dock = DockStyle.Fill : .View = View.Details
				.FullRowSelect = True : .MultiSelect = False : .HideSelection = False
				For Each s As String In New String() {"処理日付", "伝票日付", "伝票番号", "連番", "振替種別", "担当者", "行数", "数量"}
					' Only the two date columns are left-aligned; every other column is
					' right-aligned as a number.
					.Columns.Add(s, 75, If(s.EndsWith("日付"), HorizontalAlignment.Left, HorizontalAlignment.Right))
				Next
			End With
			Me.Controls.Add(lstData)
		End Sub

		'//表示のたびに出力をクリアして伝票を読込む
		Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
			MyBase.OnVisibleChanged(e)
			' OnVisibleChanged also fires when the form is hidden. Exiting here keeps a close from
			' clearing the outputs or querying again.
			If Not Me.Visible Then Exit Sub
			gblnOutFlag = False
			gintOut区分 = 0 : gintOut処理日付 = 0 : gintOut伝票日付 = 0 : glngOut振替 = 0
			gintOut伝票番号 = 0 : gintOut店舗 = 0 : gintOut連番 = 0
			Me.Text = "伝票検索　区分:" & gintIn区分 & "　店舗:" & gintIn店舗
			' Grouping by the key columns gives one list row per slip. CNT is the number of detail
			' rows and KOSU their summed quantity. FRKUBN and TANTO take the MAX within the group,
			' and only rows with DELDATE = 0 are included.
			Dim strSQL As String = "SELECT S_DATE, DDATE, DENP, SEQ, MAX(FRKUBN) AS FRKUBN, MAX(TANTO) AS TANTO," & _
				" COUNT(*) AS CNT, SUM(KOSU) AS KOSU FROM IDOTZ" & _
				" WHERE KAISYA = :KAISYA AND KUBN = :KUBN AND TENPO = :TENPO AND DELDATE = 0"
			' A date of 99999999 drops both the clause and its parameter. The SQL text and the
			' parameter list must stay in step, because each :name in the SQL needs a parameter
			' added below.
			If gintIn処理日付 <> 99999999 Then strSQL &= " AND S_DATE = :S_DATE"
			If gintIn伝票日付 <> 99999999 Then strSQL &= " AND DDATE = :DDATE"
			Dim cmd As New System.Data.OracleClient.OracleCommand(strSQL & _
				" GROUP BY KAISYA, S_DATE, TENPO, KUBN, DDATE, DENP, SEQ ORDER BY S_DATE DESC, DDATE DESC, DENP, SEQ", mcnnMate)
			With cmd.Parameters
				.AddWithValue("KAISYA", gintInIKaisya)
				.AddWithValue("KUBN", gintIn区分)
				.AddWithValue("TENPO", gintIn店舗)
				If gintIn処理日付 <> 99999999 Then .AddWithValue("S_DATE", gintIn処理日付)
				If gintIn伝票日付 <> 99999999 Then .AddWithValue("DDATE", gintIn伝票日付)
			End With
			Dim dtb As New DataTable
			Call New System.Data.OracleClient.OracleDataAdapter(cmd).Fill(dtb)
			lstData.BeginUpdate()
			lstData.Items.Clear()
			For Each r As DataRow In dtb.Rows
				' Format with "0000/00/00" inserts slashes into the 8-digit integer, so 12345678
				' shows as 1234/56/78. Tag keeps the DataRow so subChoose reads the raw values
				' rather than this formatted text.
				lstData.Items.Add(New ListViewItem(New String() {Format(CInt(r("S_DATE")), "0000/00/00"), _
					Format(CInt(r("DDATE")), "0000/00/00"), CInt(r("DENP")).ToString, CInt(r("SEQ")).ToString, _
					CLng(r("FRKUBN")).ToString, CLng(r("TANTO")).ToString, CInt(r("CNT")).ToString, _
					CDec(r("KOSU")).ToString("#,0.##")}) With {.Tag = r})
			Next
			' In a single-line If, both statements after Then depend on the condition.
			' Preselecting the first row lets Enter choose it at once.
			If lstData.Items.Count > 0 Then lstData.Items(0).Selected = True : lstData.Items(0).Focused = True
			lstData.EndUpdate()
			Me.ActiveControl = lstData
		End Sub

		'//選択した伝票のキーを返して閉じる
		Private Sub subChoose()
			' With nothing selected the form simply stays open.
			If lstData.SelectedItems.Count = 0 Then Exit Sub
			Dim r As DataRow = DirectCast(lstData.SelectedItems(0).Tag, DataRow)
			' 区分 and 店舗 are copied from the inputs because the query filtered on them and does not
			' return them.
			gintOut区分 = gintIn区分
			gintOut処理日付 = CInt(r("S_DATE"))
			gintOut伝票日付 = CInt(r("DDATE"))
			glngOut振替 = CLng(r("FRKUBN"))
			gintOut伝票番号 = CInt(r("DENP"))
			gintOut店舗 = gintIn店舗
			gintOut連番 = CInt(r("SEQ"))
			gblnOutFlag = True
			' Setting DialogResult closes the form when it was opened with ShowDialog.
			Me.DialogResult = DialogResult.OK
		End Sub

		Private Sub lstData_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstData.DoubleClick
			subChoose()
		End Sub

		Private Sub lstData_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lstData.KeyDown
			' Handled is set so the Enter key is not processed any further after the choice.
			If e.KeyCode = Keys.Enter Then subChoose() : e.Handled = True
		End Sub

		'//Esc は選択なしで閉じる
		Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
			MyBase.OnKeyDown(e)
			' Closing here does not touch the outputs, so the caller sees gblnOutFlag False.
			If e.KeyCode = Keys.Escape Then Me.Close()
		End Sub
	End Class
End Namespace
