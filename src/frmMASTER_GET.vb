'*****************************************************************************
'　機能：マスター検索画面（コード・名称の一覧から選択）
'　　　　mintInMaster 3:店舗 5:部門 8:仕入先 13:その他名称(SBT=mintInMasterSub) 14:担当者
'*****************************************************************************
Namespace frmMASTER_GET
	''' <summary>
	''' Callers set the mintIn and condition fields before showing the form. Each show reloads the
	''' master from gobjCommDB.mcnnMate, and the chosen row comes back through mblnOutFlag,
	''' mlngOutCD and mstrOutNM with DialogResult OK.
	''' </summary>
	Public Class mfrmMASTER_GET
		Inherits Form

#Region "変数宣言"
		'//入力
		Public mintInMaster As Integer
		Public mintInMasterSub As Integer
		''' <summary>
		''' Bound as the KAISYA parameter in every query.
		''' </summary>
		Public mintInKaisya As Integer
		''' <summary>
		''' When this is False the condition row is hidden and fncInRange accepts every code.
		''' </summary>
		Public mblnInCond1_Flag As Boolean
		Public mstrInCond1_Name As String
		Public mlngInCond1_From As Long
		Public mlngInCond1_To As Long
		Public mblnInCond2_Flag As Boolean
		Public mstrInCond2_Name As String
		Public mlngInCond2_From As Long
		Public mlngInCond2_To As Long
		'//出力
		Public mblnOutFlag As Boolean
		Public mlngOutCD As Long
		Public mstrOutNM As String

		''' <summary>
		''' Keeps the full query result for the current show, so subFilter narrows the list in
		''' memory without querying again.
		''' </summary>
		Private mdtbAll As DataTable
		Private txtFrom1 As New TextBox, txtTo1 As New TextBox, pnlCond1 As Panel
		Private txtFrom2 As New TextBox, txtTo2 As New TextBox, pnlCond2 As Panel
		Private WithEvents txtFind As New TextBox
		Private WithEvents lstData As New ListView
#End Region

		Public Sub New()
			Me.Text = "マスター検索"
			Me.StartPosition = FormStartPosition.CenterScreen
			Me.MinimizeBox = False : Me.MaximizeBox = False
			Me.ShowInTaskbar = False
			Me.KeyPreview = True
			Me.Size = New Size(420, 500)
			With lstData
				.Name = "lstData" : .Dock = DockStyle.Fill : .View = View.Details
				.FullRowSelect = True : .MultiSelect = False : .HideSelection = False
				.Columns.Add("コード", 100, HorizontalAlignment.Right)
				.Columns.Add("名称", 280)
			End With
			txtFind.Name = "txtFind" : txtFrom1.Name = "txtFrom1" : txtTo1.Name = "txtTo1"
			txtFrom2.Name = "txtFrom2" : txtTo2.Name = "txtTo2"
			pnlCond1 = fncRow(txtFrom1, txtTo1)
			pnlCond2 = fncRow(txtFrom2, txtTo2)
			' With no To box, this row has a single 200-wide text box, and Controls(0) is its
			' label.
			Dim pnlFind As Panel = fncRow(txtFind, Nothing)
			pnlFind.Controls(0).Text = "検索(コード・名称)"
			'//Dock は後に追加したものほど上
			Me.Controls.AddRange(New Control() {lstData, pnlFind, pnlCond2, pnlCond1})
		End Sub

		'//条件行（見出し＋From～To、To が Nothing なら検索文字）
		Private Function fncRow(ByVal txtF As TextBox, ByVal txtT As TextBox) As Panel
			Dim pnl As New Panel With {.Dock = DockStyle.Top, .Height = 28}
			pnl.Controls.Add(New Label With {.Location = New Point(6, 7), .AutoSize = True})
			txtF.SetBounds(130, 3, If(txtT Is Nothing, 200, 90), 20)
			' Every typed character runs subFilter again.
			AddHandler txtF.TextChanged, AddressOf subFilter
			pnl.Controls.Add(txtF)
			If txtT IsNot Nothing Then
				txtT.SetBounds(245, 3, 90, 20)
				AddHandler txtT.TextChanged, AddressOf subFilter
				pnl.Controls.AddRange(New Control() {New Label With {.Text = "～", .Location = New Point(225, 7), .AutoSize = True}, txtT})
			End If
			Return pnl
		End Function

		'//表示のたびに出力をクリアしてマスターを読込む
		Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
			MyBase.OnVisibleChanged(e)
			' Hiding the form also raises this event, so only the shown case clears the output and
			' reloads.
			If Not Me.Visible Then Exit Sub
			mblnOutFlag = False : mlngOutCD = 0 : mstrOutNM = ""
			Dim strTbl As String, strTitle As String
			Select Case mintInMaster
				Case 3 : strTbl = "TENPO" : strTitle = "店舗"
				Case 5 : strTbl = "BUMON" : strTitle = "部門"
				Case 8 : strTbl = "SIIRE" : strTitle = "仕入先"
				Case 13 : strTbl = "SNAME" : strTitle = "名称"
				' Any value other than 3, 5, 8 and 13, including 14, reads TANTO.
				Case Else : strTbl = "TANTO" : strTitle = "担当者"
			End Select
			Me.Text = strTitle & "検索"
			' The table name comes only from the fixed list above. The company and type values
			' travel as bind parameters.
			Dim cmd As New System.Data.OracleClient.OracleCommand("SELECT CD, NM FROM " & strTbl & _
				" WHERE KAISYA = :KAISYA" & If(mintInMaster = 13, " AND SBT = :SBT", "") & " ORDER BY CD", gobjCommDB.mcnnMate)
			cmd.Parameters.AddWithValue("KAISYA", mintInKaisya)
			If mintInMaster = 13 Then cmd.Parameters.AddWithValue("SBT", mintInMasterSub)
			mdtbAll = New DataTable
			Call New System.Data.OracleClient.OracleDataAdapter(cmd).Fill(mdtbAll)
			' Controls(0) is the label that fncRow adds first.
			pnlCond1.Visible = mblnInCond1_Flag : pnlCond1.Controls(0).Text = mstrInCond1_Name
			pnlCond2.Visible = mblnInCond2_Flag : pnlCond2.Controls(0).Text = mstrInCond2_Name
			txtFrom1.Text = mlngInCond1_From.ToString : txtTo1.Text = mlngInCond1_To.ToString
			txtFrom2.Text = mlngInCond2_From.ToString : txtTo2.Text = mlngInCond2_To.ToString
			txtFind.Text = ""
			' Called directly so the list is filled even when no text box changed.
			subFilter(Nothing, Nothing)
			Me.ActiveControl = lstData
		End Sub

		'//条件・検索文字で一覧を絞込む
		Private Sub subFilter(ByVal sender As Object, ByVal e As EventArgs)
			If mdtbAll Is Nothing Then Exit Sub
			Dim strFind As String = txtFind.Text.Trim
			lstData.BeginUpdate()
			lstData.Items.Clear()
			For Each r As DataRow In mdtbAll.Rows
				' Trailing blanks are removed from names before they are matched and displayed.
				Dim lngCD As Long = CLng(r("CD")), strNM As String = r("NM").ToString.TrimEnd
				' A row is kept when both range checks pass and its code starts with the search
				' text or its name contains it. An empty search text matches every row. For
				' example, "12" keeps code 120 and any name containing 12.
				If fncInRange(lngCD, mblnInCond1_Flag, txtFrom1, txtTo1) AndAlso fncInRange(lngCD, mblnInCond2_Flag, txtFrom2, txtTo2) _
				  AndAlso (lngCD.ToString.StartsWith(strFind) OrElse strNM.Contains(strFind)) Then
					lstData.Items.Add(New ListViewItem(New String() {lngCD.ToString, strNM}))
				End If
			Next
			' Both statements are conditional, so the first row is selected only when there is
			' one, and Enter can pick it at once.
			If lstData.Items.Count > 0 Then lstData.Items(0).Selected = True : lstData.Items(0).Focused = True
			lstData.EndUpdate()
		End Sub

		Private Function fncInRange(ByVal lngCD As Long, ByVal blnFlag As Boolean, ByVal txtF As TextBox, ByVal txtT As TextBox) As Boolean
			Dim lngF As Long, lngT As Long
			If Not blnFlag Then Return True
			' An unparsable To, such as an empty box, means no upper limit, and an unparsable From
			' leaves lngF at 0. For example, From "10" and To "" keep codes 10 and above.
			If Not Long.TryParse(txtT.Text, lngT) Then lngT = Long.MaxValue
			Long.TryParse(txtF.Text, lngF)
			Return lngF <= lngCD AndAlso lngCD <= lngT
		End Function

		'//選択した行を返して閉じる
		Private Sub subChoose()
			If lstData.SelectedItems.Count = 0 Then Exit Sub
			' The code is parsed back from the displayed text, which subFilter wrote with
			' lngCD.ToString.
			mlngOutCD = CLng(lstData.SelectedItems(0).Text)
			mstrOutNM = lstData.SelectedItems(0).SubItems(1).Text
			mblnOutFlag = True
			Me.DialogResult = DialogResult.OK
		End Sub

		Private Sub lstData_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstData.DoubleClick
			subChoose()
		End Sub

		Private Sub lstData_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lstData.KeyDown
			If e.KeyCode = Keys.Enter Then subChoose() : e.Handled = True
		End Sub

		'//検索文字で Enter・↓ は一覧へ
		Private Sub txtFind_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtFind.KeyDown
			' Moves focus to the list without changing its selection.
			If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Down Then lstData.Focus() : e.Handled = True
		End Sub

		'//Esc は選択なしで閉じる
		Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
			MyBase.OnKeyDown(e)
			' KeyPreview is True, so Escape reaches here from any child control. mblnOutFlag stays
			' False from the show.
			If e.KeyCode = Keys.Escape Then Me.Close()
		End Sub
	End Class
End Namespace
