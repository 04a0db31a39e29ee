'***********************************************************************
' スタンドイン: GrapeCity.Win.ElTabelle.MultiRowSheet（市販グリッド ElTabelle）の代替。
' どのレジストリからも入手できないため、SK0407 が呼ぶメンバだけを WinForms の
' DataGridView の上に実装する。MRow 1 行 = グリッド 1 行、テンプレートのセル 1 つ = 1 列。
'***********************************************************************
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace GrapeCity.Win.ElTabelle

    Public Class MultiRowSheet
        Inherits Control
        Implements ISupportInitialize

        Public Event EnterEdit(ByVal sender As Object, ByVal e As MEnterEditEventArgs)
        Public Event LeaveCell(ByVal sender As Object, ByVal e As MLeaveCellEventArgs)
        Public Event CellNotify(ByVal sender As Object, ByVal e As MCellNotifyEventArgs)
        Public Event MRowInserted(ByVal sender As Object, ByVal e As MRowInsertedEventArgs)

        Friend WithEvents mgrd As New MGrid
        Friend mblnInternal As Boolean      'True の間のカーソル移動は LeaveCell/EnterEdit を出さない
        Private mobjData As TemplateData
        Private mobjTemplate As New Template("")
        Private menmEditType As EditType = EditType.Edit
        Private mblnAlternate As Boolean
        Private mcolPattern() As Color
        Private mintMove As Integer         'キー操作中の MoveStatus

        Public ReadOnly RowHeaders As New MRowHeaders(Me)
        Public ReadOnly RowFooters As New MRowFooters
        Public ReadOnly Shortcuts As New MShortcuts
        Public KeepHighlighted As Boolean
        Public HighlightEditText As Boolean = True
        Public ExitOnArrows As Boolean = True
        Public AllowUserToAddMRows As Boolean

        Public Sub New()
            With mgrd
                .mobjSheet = Me
                .Dock = DockStyle.Fill
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .SelectionMode = DataGridViewSelectionMode.CellSelect
                .MultiSelect = False
                .RowHeadersWidth = 44
                .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
                .BackgroundColor = SystemColors.Window
            End With
            Controls.Add(mgrd)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

#Region "テンプレート・表示"
        Public Property Data() As TemplateData
            Get
                Return mobjData
            End Get
            Set(ByVal value As TemplateData)
                mobjData = value
                Template = New Template(value.mstrText)
            End Set
        End Property

        ''' <summary>セル定義。設定すると見出しと入力可否を列に反映する</summary>
        Public Property Template() As Template
            Get
                Return mobjTemplate
            End Get
            Set(ByVal value As Template)
                mobjTemplate = value
                If mgrd.Columns.Count <> value.mlstCell.Count Then
                    mgrd.Rows.Clear()
                    mgrd.Columns.Clear()
                    For Each objCell As TemplateCell In value.mlstCell
                        Dim objCol As DataGridViewColumn
                        If objCell.mstrFlag.Contains("C") Then
                            objCol = New DataGridViewCheckBoxColumn
                        Else
                            objCol = New DataGridViewTextBoxColumn
                            objCol.ValueType = GetType(String)
                        End If
                        objCol.Name = objCell.mstrKey
                        objCol.Width = objCell.mintWidth
                        objCol.SortMode = DataGridViewColumnSortMode.NotSortable
                        If objCell.mstrFlag.Contains("N") Then
                            objCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        End If
                        mgrd.Columns.Add(objCol)
                    Next
                End If
                For i As Integer = 0 To value.mlstCell.Count - 1
                    mgrd.Columns(i).HeaderText = value.mlstCell(i).Text
                    mgrd.Columns(i).ReadOnly = Not value.mlstCell(i).CanActivate _
                        OrElse TypeOf mgrd.Columns(i) Is DataGridViewCheckBoxColumn
                Next
            End Set
        End Property

        ''' <summary>列 c・行 r のセルの列見出し（.Value が見出し文字列）</summary>
        Public ReadOnly Property ColumnHeaders(ByVal c As Integer, ByVal r As Integer) As DataGridViewColumnHeaderCell
            Get
                Return mgrd.Columns(mobjTemplate.mlstCell.IndexOf(mobjTemplate.Cells(c, r))).HeaderCell
            End Get
        End Property

        Public Property ScrollBars() As ScrollBars
            Get
                Return mgrd.ScrollBars
            End Get
            Set(ByVal value As ScrollBars)
                mgrd.ScrollBars = value
            End Set
        End Property

        Public Property AlternateMRowColor() As Boolean
            Get
                Return mblnAlternate
            End Get
            Set(ByVal value As Boolean)
                mblnAlternate = value
                subColor()
            End Set
        End Property

        Public Property MRowColorPattern() As Color()
            Get
                Return mcolPattern
            End Get
            Set(ByVal value As Color())
                mcolPattern = value
                subColor()
            End Set
        End Property

        Private Sub subColor()
            If mcolPattern Is Nothing OrElse mcolPattern.Length = 0 Then Exit Sub
            mgrd.RowsDefaultCellStyle.BackColor = mcolPattern(0)
            mgrd.AlternatingRowsDefaultCellStyle.BackColor = _
                mcolPattern(If(mblnAlternate AndAlso mcolPattern.Length > 1, 1, 0))
        End Sub

        ''' <summary>Edit/OverwriteDropDown は入力可、ReadOnly は入力不可</summary>
        Public Property EditType() As EditType
            Get
                Return menmEditType
            End Get
            Set(ByVal value As EditType)
                menmEditType = value
                If value = EditType.ReadOnly Then subEndEdit()
            End Set
        End Property
#End Region

#Region "行・セル"
        ''' <summary>行数。増やすと空行を追加、減らすと末尾から削除（0 で空）</summary>
        Public Property MaxMRows() As Integer
            Get
                Return mgrd.Rows.Count
            End Get
            Set(ByVal value As Integer)
                Dim blnSave As Boolean = mblnInternal
                mblnInternal = True
                Try
                    If value = 0 Then mgrd.Rows.Clear()
                    Do While value < mgrd.Rows.Count
                        mgrd.Rows.RemoveAt(mgrd.Rows.Count - 1)
                    Loop
                    If mgrd.Rows.Count < value Then
                        mgrd.Rows.Add(value - mgrd.Rows.Count)
                        RaiseEvent MRowInserted(Me, New MRowInsertedEventArgs)
                    End If
                Finally
                    mblnInternal = blnSave
                End Try
            End Set
        End Property

        ''' <summary>全セルの値を消す</summary>
        Public Sub Clear()
            mgrd.CancelEdit()
            subEndEdit()
            For Each objRow As DataGridViewRow In mgrd.Rows
                For Each objCell As DataGridViewCell In objRow.Cells
                    objCell.Value = Nothing
                Next
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal intMRow As Integer, ByVal strKey As String) As MCell
            Get
                Return New MCell(Me, mgrd.Rows(intMRow).Cells(strKey))
            End Get
        End Property

        ''' <summary>フォーカスを動かさずに編集を確定</summary>
        Friend Sub subEndEdit()
            mgrd.EndEdit(DataGridViewDataErrorContexts.LeaveControl)
        End Sub

        Public ReadOnly Property ActiveMRowIndex() As Integer
            Get
                If mgrd.CurrentCell Is Nothing Then Return -1
                Return mgrd.CurrentCell.RowIndex
            End Get
        End Property

        Public ReadOnly Property ActiveCell() As MCell
            Get
                If mgrd.CurrentCell Is Nothing Then Return Nothing
                Return New MCell(Me, mgrd.CurrentCell)
            End Get
        End Property

        ''' <summary>現在セルのキー。設定すると同じ行のそのセルへ移る（LeaveCell あり）</summary>
        Public Property ActiveCellKey() As String
            Get
                If mgrd.CurrentCell Is Nothing Then Return ""
                Return mgrd.Columns(mgrd.CurrentCell.ColumnIndex).Name
            End Get
            Set(ByVal value As String)
                If mgrd.CurrentCell Is Nothing Then Exit Property
                If Not fncLeave(0) Then Exit Property
                subGo(mgrd.CurrentCell.RowIndex, mgrd.Columns(value).Index)
            End Set
        End Property
#End Region

#Region "カーソル移動"
        Public Sub KeyAction(ByVal enmAction As MKeyAction)
            Dim intRow As Integer = Math.Max(ActiveMRowIndex, 0)
            Dim intCol As Integer = -1
            If mgrd.CurrentCell IsNot Nothing Then intCol = mgrd.CurrentCell.ColumnIndex
            If MaxMRows = 0 Then Exit Sub
            Select Case enmAction
                Case MKeyAction.NextCellWithWrap
                    '行の次の入力セル、なければ次の行の最初の入力セル（LeaveCell で行が増えてもよい）
                    If intCol < 0 OrElse Not fncLeave(mintMove) Then Exit Sub
                    Dim intNext As Integer = fncNextCol(intCol, 1)
                    If 0 <= intNext Then
                        subGo(intRow, intNext)
                    ElseIf intRow + 1 < MaxMRows Then
                        subGo(intRow + 1, fncNextCol(-1, 1))
                    Else
                        subEnter()
                    End If
                Case MKeyAction.FirstEnabledCell
                    subGo(intRow, fncNextCol(-1, 1))
                Case MKeyAction.BlockEditorBegin
                    subEnter()
                Case MKeyAction.LastCol
                    subGo(intRow, fncNextCol(mgrd.Columns.Count, -1))
                Case MKeyAction.TopRow
                    subGo(0, If(intCol < 0, fncNextCol(-1, 1), intCol))
            End Select
        End Sub

        ''' <summary>intCol から intStep 方向の次の入力セルの列（無ければ -1）</summary>
        Private Function fncNextCol(ByVal intCol As Integer, ByVal intStep As Integer) As Integer
            Dim i As Integer = intCol + intStep
            Do While 0 <= i AndAlso i < mgrd.Columns.Count
                If mobjTemplate.mlstCell(i).CanActivate Then Return i
                i += intStep
            Loop
            Return -1
        End Function


        Friend Function fncCanActivate(ByVal intCol As Integer) As Boolean
            Return mobjTemplate.mlstCell(intCol).CanActivate
        End Function

        ''' <summary>編集を確定して LeaveCell を出す。Cancel なら編集に戻り False</summary>
        Friend Function fncLeave(ByVal intStatus As Integer) As Boolean
            If mgrd.CurrentCell Is Nothing OrElse mblnInternal OrElse menmEditType = EditType.ReadOnly Then Return True
            mgrd.EndEdit()
            Dim e As New MLeaveCellEventArgs(intStatus)
            RaiseEvent LeaveCell(Me, e)
            If Not e.Cancel Then Return True
            subEnter()
            Return False
        End Function

        ''' <summary>LeaveCell なしでセルへ移り編集を始める</summary>
        Private Sub subGo(ByVal intRow As Integer, ByVal intCol As Integer)
            If intCol < 0 OrElse intRow < 0 OrElse MaxMRows <= intRow Then Exit Sub
            Dim blnSave As Boolean = mblnInternal
            mblnInternal = True
            Try
                mgrd.CurrentCell = mgrd.Rows(intRow).Cells(intCol)
            Finally
                mblnInternal = blnSave
            End Try
            subEnter()
        End Sub

        ''' <summary>現在セルが入力セルなら編集を始め EnterEdit を出す</summary>
        Friend Sub subEnter()
            If mgrd.CurrentCell Is Nothing OrElse menmEditType = EditType.ReadOnly Then Exit Sub
            Dim intCol As Integer = mgrd.CurrentCell.ColumnIndex
            If mgrd.IsCurrentCellInEditMode OrElse Not fncCanActivate(intCol) Then Exit Sub
            If Not mgrd.CurrentCell.ReadOnly AndAlso Not mgrd.BeginEdit(HighlightEditText) Then Exit Sub
            RaiseEvent EnterEdit(Me, New MEnterEditEventArgs)
        End Sub

        ''' <summary>グリッドとエディタのキー（ProcessCmdKey から）。True で処理済み</summary>
        Friend Function fncKey(ByVal keyData As Keys) As Boolean
            Dim e As New KeyEventArgs(keyData)
            OnKeyDown(e)
            If e.Handled Then Return True
            If mgrd.CurrentCell Is Nothing Then Return False
            Dim intRow As Integer = mgrd.CurrentCell.RowIndex
            Dim intCol As Integer = mgrd.CurrentCell.ColumnIndex
            Dim objAct As Object = Nothing
            If Not Shortcuts.mdicKey.TryGetValue(keyData, objAct) _
                AndAlso (keyData = Keys.Return OrElse keyData = Keys.Tab) Then
                objAct = New MKeyAction() {MKeyAction.NextCellWithWrap}
            End If
            If objAct IsNot Nothing AndAlso objAct.GetType Is GetType(Integer()) Then
                For Each intName As Integer In CType(objAct, Integer())
                    RaiseEvent CellNotify(Me, New MCellNotifyEventArgs(intName))
                Next
                Return True
            ElseIf objAct IsNot Nothing Then
                mintMove = If(keyData = Keys.Tab, 12, If(keyData = Keys.Return, 10, 0))
                For Each enmAct As MKeyAction In CType(objAct, MKeyAction())
                    KeyAction(enmAct)
                Next
                mintMove = 0
                Return True
            End If
            Select Case keyData
                Case Keys.Space
                    If Not TypeOf mgrd.CurrentCell Is DataGridViewCheckBoxCell Then Return False
                    subNotifyCheck()
                    Return True
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                    If mgrd.IsCurrentCellInEditMode AndAlso Not ExitOnArrows Then Return False
                    Select Case keyData
                        Case Keys.Up : intRow -= 1
                        Case Keys.Down : intRow += 1
                        Case Keys.Left : intCol = fncNextCol(intCol, -1)
                        Case Keys.Right : intCol = fncNextCol(intCol, 1)
                    End Select
                    If 0 <= intCol AndAlso 0 <= intRow AndAlso intRow < MaxMRows AndAlso fncLeave(0) Then
                        subGo(intRow, intCol)
                    End If
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>チェックボックスセルのマーク: 値は変えず CellNotify 11 を出す（値はフォームが切り替える）</summary>
        Friend Sub subNotifyCheck()
            If menmEditType = EditType.ReadOnly Then Exit Sub
            RaiseEvent CellNotify(Me, New MCellNotifyEventArgs(11))
        End Sub
#End Region

#Region "内部グリッドのイベント"
        ''' <summary>編集中のキーをフォームの KeyPreview へ回す（グリッドは編集中のキーを渡さないため）</summary>
        Friend Function fncPreview(ByRef m As Message) As Boolean
            Return MyBase.ProcessKeyPreview(m)
        End Function

        Public Shadows Function Focus() As Boolean
            Return mgrd.Focus()
        End Function

        Private Sub mgrd_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles mgrd.CellMouseClick
            If e.Button <> MouseButtons.Left OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
            If mgrd.CurrentCell Is mgrd.Rows(e.RowIndex).Cells(e.ColumnIndex) _
                AndAlso TypeOf mgrd.CurrentCell Is DataGridViewCheckBoxCell Then subNotifyCheck()
        End Sub

        Private Sub mgrd_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles mgrd.CellBeginEdit
            e.Cancel = (menmEditType = EditType.ReadOnly)
        End Sub

        Private Sub mgrd_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles mgrd.DoubleClick
            OnDoubleClick(e)
        End Sub

        Private Sub mgrd_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles mgrd.EditingControlShowing
            RemoveHandler e.Control.DoubleClick, AddressOf mgrd_DoubleClick
            AddHandler e.Control.DoubleClick, AddressOf mgrd_DoubleClick
            RemoveHandler e.Control.KeyPress, AddressOf subKeyPress
            AddHandler e.Control.KeyPress, AddressOf subKeyPress
        End Sub

        '*** 数値セルには数字・小数点・符号だけを入れる
        Private Sub subKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            If fncIsNum(mgrd.CurrentCell.ColumnIndex) AndAlso Not Char.IsControl(e.KeyChar) _
                AndAlso "0123456789.-".IndexOf(e.KeyChar) < 0 Then e.Handled = True
        End Sub

        Friend Function fncIsNum(ByVal intCol As Integer) As Boolean
            Return mobjTemplate.mlstCell(intCol).mstrFlag.Contains("N")
        End Function
#End Region

    End Class

    '*** 内部の DataGridView: キーとユーザのカーソル移動をシートへ回す
    Friend Class MGrid
        Inherits DataGridView
        Friend mobjSheet As MultiRowSheet

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If mobjSheet.fncKey(keyData) Then Return True
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Protected Overrides Function ProcessKeyPreview(ByRef m As Message) As Boolean
            If IsCurrentCellInEditMode AndAlso mobjSheet.fncPreview(m) Then Return True
            Return MyBase.ProcessKeyPreview(m)
        End Function

        '*** クリック等によるセル移動: 入れないセルには移らず、移る前に LeaveCell
        Protected Overrides Function SetCurrentCellAddressCore(ByVal columnIndex As Integer, ByVal rowIndex As Integer, _
                ByVal setAnchorCellAddress As Boolean, ByVal validateCurrentCell As Boolean, ByVal throughMouseClick As Boolean) As Boolean
            If mobjSheet.mblnInternal OrElse columnIndex < 0 OrElse rowIndex < 0 _
                OrElse (CurrentCell IsNot Nothing AndAlso CurrentCell.ColumnIndex = columnIndex AndAlso CurrentCell.RowIndex = rowIndex) Then
                Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
            End If
            Dim blnOK As Boolean = mobjSheet.fncCanActivate(columnIndex) AndAlso mobjSheet.fncLeave(0) _
                AndAlso MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
            '編集の開始はグリッドの処理が終わってから
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf mobjSheet.subEnter))
            Return blnOK
        End Function
    End Class

End Namespace
