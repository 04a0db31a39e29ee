'***********************************************************************
' スタンドイン: 市販グリッド GrapeCity ElTabelle の MultiRowSheet（明細シート）の代替。
' どのレジストリにも無いため、SK0407 が呼ぶメンバだけを DataGridView の上に作る。
' MRow 1 行 = グリッド 1 行、テンプレートのセル 1 つ = グリッド 1 列。
'***********************************************************************
Imports System.ComponentModel
Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms

Namespace GrapeCity.Win.ElTabelle

#Region "列挙・イベント引数"
    Public Enum EditType
        Edit
        [ReadOnly]
        OverwriteDropDown
    End Enum

    Public Enum MKeyAction
        NextCellWithWrap
        FirstEnabledCell
        BlockEditorBegin
        LastCol
        TopRow
    End Enum

    Public Class MEnterEditEventArgs
        Inherits EventArgs
    End Class

    Public Class MRowInsertedEventArgs
        Inherits EventArgs
    End Class

    '*** MoveStatus: 10 Enter、12 Tab、0 矢印・クリック・コードからの移動。Cancel でセルに留まる
    Public Class MLeaveCellEventArgs
        Inherits CancelEventArgs
        Public MoveStatus As Integer
    End Class

    '*** Name: Shortcuts の Integer。チェックボックスセルのマークは 11
    Public Class MCellNotifyEventArgs
        Inherits EventArgs
        Public Name As Integer
    End Class
#End Region

#Region "テンプレート"
    '*** resx の文字列。1 行 1 セル「キー,列,行,見出し,幅,フラグ」 E=入力可 N=数値 C=チェックボックス
    <TypeConverter(GetType(TemplateDataConverter))> _
    Public Class TemplateData
        Friend mstrText As String
    End Class

    Public Class TemplateDataConverter
        Inherits TypeConverter
        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String)
        End Function
        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            Return New TemplateData With {.mstrText = CStr(value)}
        End Function
    End Class

    Public Class TemplateCell
        Public Text As String           '見出し
        Public CanActivate As Boolean   'カーソルが入れる
        Friend mstrItem() As String
    End Class

    Public Class Template
        Friend mlstCell As New List(Of TemplateCell)
        Public ReadOnly Property Cells(ByVal c As Integer, ByVal r As Integer) As TemplateCell
            Get
                Return mlstCell.Find(Function(x) x.mstrItem(1) = CStr(c) AndAlso x.mstrItem(2) = CStr(r))
            End Get
        End Property
    End Class
#End Region

#Region "セル・行ヘッダ"
    Public Class MCell
        Friend mobjSheet As MultiRowSheet
        Friend mobjCell As DataGridViewCell

        ''' <summary>値。文字セルは文字列で持つ（編集の確定が値の型に縛られないよう）。チェックボックスは 0/1</summary>
        Public Property Value() As Object
            Get
                If TypeOf mobjCell Is DataGridViewCheckBoxCell Then Return If(True.Equals(mobjCell.Value), 1, 0)
                Return mobjCell.Value
            End Get
            Set(ByVal value As Object)
                If mobjCell.IsInEditMode Then mobjSheet.subEndEdit()
                If TypeOf mobjCell Is DataGridViewCheckBoxCell Then
                    value = (CInt(value) <> 0)
                ElseIf value IsNot Nothing Then
                    value = value.ToString
                End If
                mobjCell.Value = value
            End Set
        End Property

        ''' <summary>表示文字列（編集中はエディタの文字列）。空の数値セルは "0"</summary>
        Public Property Text() As String
            Get
                Dim strText As String = If(mobjCell.IsInEditMode, mobjSheet.mgrd.EditingControl.Text, Value & "")
                If strText.Trim = "" AndAlso mobjSheet.fncFlag(mobjCell.ColumnIndex, "N") Then Return "0"
                Return strText
            End Get
            Set(ByVal value As String)
                If mobjCell.IsInEditMode Then
                    mobjSheet.mgrd.EditingControl.Text = value
                Else
                    Me.Value = value
                End If
            End Set
        End Property
    End Class

    Public Class MRowHeaders
        Public MaxMHeaders As Integer
        Friend mobjGrid As DataGridView
        Default Public ReadOnly Property Item(ByVal intMRow As Integer, ByVal r As Integer, ByVal c As Integer) As MRowHeader
            Get
                ' This stub ignores the r and c arguments, so every call gives the header of the
                ' whole grid row intMRow, unlike ElTabelle, where they pick one header cell inside
                ' a multi-row MRow.
                Return New MRowHeader With {.mobjRow = mobjGrid.Rows(intMRow)}
            End Get
        End Property
    End Class

    Public Class MRowHeader
        Friend mobjRow As DataGridViewRow
        Public WriteOnly Property Caption() As String
            Set(ByVal value As String)
                mobjRow.HeaderCell.Value = value
            End Set
        End Property
    End Class

    Public Class MRowFooters
        Public MaxMFooters As Integer
    End Class
#End Region

    Public Class MultiRowSheet
        Inherits Control
        Implements ISupportInitialize

        Public Event EnterEdit(ByVal sender As Object, ByVal e As MEnterEditEventArgs)
        Public Event LeaveCell(ByVal sender As Object, ByVal e As MLeaveCellEventArgs)
        Public Event CellNotify(ByVal sender As Object, ByVal e As MCellNotifyEventArgs)
        Public Event MRowInserted(ByVal sender As Object, ByVal e As MRowInsertedEventArgs)

        Friend WithEvents mgrd As New MGrid
        Friend mblnInternal As Boolean      'True の間のカーソル移動は LeaveCell/EnterEdit なし
        Private mobjData As TemplateData
        Private mobjTemplate As New Template
        Private mcolPattern() As Color
        Private mintMove As Integer         'キーによる移動の MoveStatus

        Public ReadOnly RowHeaders As New MRowHeaders With {.mobjGrid = mgrd}
        Public ReadOnly RowFooters As New MRowFooters
        '*** キー → MKeyAction() または Integer()（CellNotify の Name）
        Public ReadOnly Shortcuts As New Dictionary(Of Keys, Object)
        Public EditType As EditType         'ReadOnly で入力不可
        Public AlternateMRowColor As Boolean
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
                .MultiSelect = False
                .RowHeadersWidth = 44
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
                Dim objTemplate As New Template
                For Each strLine As String In value.mstrText.Split(ControlChars.Lf)
                    Dim strItem() As String = strLine.Trim.Split(","c)
                    If strItem.Length = 6 Then objTemplate.mlstCell.Add( _
                        New TemplateCell With {.mstrItem = strItem, .Text = strItem(3), .CanActivate = strItem(5).Contains("E")})
                Next
                Template = objTemplate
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
                    For i As Integer = 0 To value.mlstCell.Count - 1
                        Dim objCol As DataGridViewColumn = New DataGridViewTextBoxColumn With {.ValueType = GetType(String)}
                        If fncFlag(i, "C") Then objCol = New DataGridViewCheckBoxColumn
                        objCol.Name = value.mlstCell(i).mstrItem(0)
                        objCol.Width = CInt(value.mlstCell(i).mstrItem(4))
                        objCol.SortMode = DataGridViewColumnSortMode.NotSortable
                        If fncFlag(i, "N") Then objCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        mgrd.Columns.Add(objCol)
                    Next
                End If
                For i As Integer = 0 To value.mlstCell.Count - 1
                    mgrd.Columns(i).HeaderText = value.mlstCell(i).Text
                    mgrd.Columns(i).ReadOnly = Not value.mlstCell(i).CanActivate OrElse fncFlag(i, "C")
                Next
            End Set
        End Property

        ''' <summary>列 c・行 r のセルの列見出し（.Value が見出しの文字列）</summary>
        Public ReadOnly Property ColumnHeaders(ByVal c As Integer, ByVal r As Integer) As DataGridViewColumnHeaderCell
            Get
                Return mgrd.Columns(mobjTemplate.mlstCell.IndexOf(mobjTemplate.Cells(c, r))).HeaderCell
            End Get
        End Property

        Friend Function fncFlag(ByVal intCol As Integer, ByVal strFlag As String) As Boolean
            Return mobjTemplate.mlstCell(intCol).mstrItem(5).Contains(strFlag)
        End Function

        Public Property ScrollBars() As ScrollBars
            Get
                Return mgrd.ScrollBars
            End Get
            Set(ByVal value As ScrollBars)
                mgrd.ScrollBars = value
            End Set
        End Property

        ''' <summary>行の背景色（AlternateMRowColor なら 2 色を交互に）</summary>
        Public Property MRowColorPattern() As Color()
            Get
                Return mcolPattern
            End Get
            Set(ByVal value As Color())
                mcolPattern = value
                mgrd.RowsDefaultCellStyle.BackColor = value(0)
                mgrd.AlternatingRowsDefaultCellStyle.BackColor = value(If(AlternateMRowColor, value.Length - 1, 0))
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
                If value = 0 Then mgrd.Rows.Clear()
                Do While value < mgrd.Rows.Count
                    mgrd.Rows.RemoveAt(value)
                Loop
                If mgrd.Rows.Count < value Then
                    mgrd.Rows.Add(value - mgrd.Rows.Count)
                    RaiseEvent MRowInserted(Me, New MRowInsertedEventArgs)
                End If
                mblnInternal = blnSave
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
                Return New MCell With {.mobjSheet = Me, .mobjCell = mgrd.Rows(intMRow).Cells(strKey)}
            End Get
        End Property

        Public ReadOnly Property ActiveMRowIndex() As Integer
            Get
                If mgrd.CurrentCell Is Nothing Then Return -1
                Return mgrd.CurrentCell.RowIndex
            End Get
        End Property

        Public ReadOnly Property ActiveCell() As MCell
            Get
                If mgrd.CurrentCell Is Nothing Then Return Nothing
                Return New MCell With {.mobjSheet = Me, .mobjCell = mgrd.CurrentCell}
            End Get
        End Property

        ''' <summary>現在セルのキー。設定すると同じ行のそのセルへ移る（LeaveCell あり）</summary>
        Public Property ActiveCellKey() As String
            Get
                If mgrd.CurrentCell Is Nothing Then Return ""
                Return mgrd.CurrentCell.OwningColumn.Name
            End Get
            Set(ByVal value As String)
                If ActiveMRowIndex >= 0 AndAlso fncLeave(0) Then subGo(ActiveMRowIndex, mgrd.Columns(value).Index)
            End Set
        End Property

        '*** フォーカスを動かさずに編集を確定（グリッドの EndEdit() はフォーカスを取る）
        Friend Sub subEndEdit()
            mgrd.EndEdit(DataGridViewDataErrorContexts.LeaveControl)
        End Sub

        Private ReadOnly Property blnReadOnly() As Boolean
            Get
                Return EditType = ElTabelle.EditType.ReadOnly
            End Get
        End Property
#End Region

#Region "カーソル移動"
        Public Sub KeyAction(ByVal enmAction As MKeyAction)
            Dim intRow As Integer = Math.Max(ActiveMRowIndex, 0)
            Dim intCol As Integer = -1
            If mgrd.CurrentCell IsNot Nothing Then intCol = mgrd.CurrentCell.ColumnIndex
            Select Case enmAction
                Case MKeyAction.NextCellWithWrap
                    '行の次の入力セル、無ければ次の行の最初の入力セル（LeaveCell で行が増えてもよい）
                    If intCol < 0 OrElse Not fncLeave(mintMove) Then Exit Sub
                    If 0 <= fncNextCol(intCol, 1) Then
                        subGo(intRow, fncNextCol(intCol, 1))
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

        '*** intCol から intStep 方向の次の入力セルの列（無ければ -1）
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

        '*** 編集を確定して LeaveCell。Cancel なら編集に戻って False
        Friend Function fncLeave(ByVal intStatus As Integer) As Boolean
            If mgrd.CurrentCell Is Nothing OrElse mblnInternal OrElse blnReadOnly Then Return True
            mgrd.EndEdit()
            Dim e As New MLeaveCellEventArgs With {.MoveStatus = intStatus}
            RaiseEvent LeaveCell(Me, e)
            If e.Cancel Then subEnter()
            Return Not e.Cancel
        End Function

        '*** LeaveCell なしでセルへ移り、編集を始める
        Private Sub subGo(ByVal intRow As Integer, ByVal intCol As Integer)
            If intCol < 0 OrElse intRow >= MaxMRows Then Exit Sub
            Dim blnSave As Boolean = mblnInternal
            mblnInternal = True
            mgrd.CurrentCell = mgrd.Rows(intRow).Cells(intCol)
            mblnInternal = blnSave
            subEnter()
        End Sub

        '*** 入力セルなら編集を始めて EnterEdit
        Friend Sub subEnter()
            If mgrd.CurrentCell Is Nothing OrElse blnReadOnly OrElse mgrd.IsCurrentCellInEditMode Then Exit Sub
            If Not fncCanActivate(mgrd.CurrentCell.ColumnIndex) Then Exit Sub
            If Not mgrd.CurrentCell.ReadOnly AndAlso Not mgrd.BeginEdit(HighlightEditText) Then Exit Sub
            RaiseEvent EnterEdit(Me, New MEnterEditEventArgs)
        End Sub

        '*** グリッドとエディタのキー（ProcessCmdKey から）。KeyDown を出し、移動・通知を行う。True で処理済み
        Friend Function fncKey(ByVal keyData As Keys) As Boolean
            Dim e As New KeyEventArgs(keyData)
            OnKeyDown(e)
            If e.Handled Then Return True
            If mgrd.CurrentCell Is Nothing Then Return False
            Dim intRow As Integer = mgrd.CurrentCell.RowIndex
            Dim intCol As Integer = mgrd.CurrentCell.ColumnIndex
            Dim objAct As Object = Nothing
            If Not Shortcuts.TryGetValue(keyData, objAct) AndAlso (keyData = Keys.Return OrElse keyData = Keys.Tab) Then
                objAct = New MKeyAction() {MKeyAction.NextCellWithWrap}
            End If
            If objAct IsNot Nothing AndAlso objAct.GetType Is GetType(Integer()) Then
                For Each intName As Integer In objAct
                    RaiseEvent CellNotify(Me, New MCellNotifyEventArgs With {.Name = intName})
                Next
                Return True
            ElseIf objAct IsNot Nothing Then
                mintMove = If(keyData = Keys.Tab, 12, If(keyData = Keys.Return, 10, 0))
                For Each enmAct As MKeyAction In objAct
                    KeyAction(enmAct)
                Next
                mintMove = 0
                Return True
            End If
            Select Case keyData
                Case Keys.Space
                    If Not fncFlag(intCol, "C") Then Return False
                    subNotifyCheck()
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                    If mgrd.IsCurrentCellInEditMode AndAlso Not ExitOnArrows Then Return False
                    Select Case keyData
                        Case Keys.Up : intRow -= 1
                        Case Keys.Down : intRow += 1
                        Case Keys.Left : intCol = fncNextCol(intCol, -1)
                        Case Keys.Right : intCol = fncNextCol(intCol, 1)
                    End Select
                    If intRow >= 0 AndAlso intRow < MaxMRows AndAlso intCol >= 0 AndAlso fncLeave(0) Then subGo(intRow, intCol)
                Case Else
                    Return False
            End Select
            Return True
        End Function

        '*** チェックボックスセルのマーク: 値は変えず CellNotify 11（フォームが値を切り替える）
        Private Sub subNotifyCheck()
            If Not blnReadOnly Then RaiseEvent CellNotify(Me, New MCellNotifyEventArgs With {.Name = 11})
        End Sub
#End Region

#Region "内部グリッドのイベント"
        '*** 編集中のキーをフォームの KeyPreview へ（グリッドは編集中のキーを渡さない）
        Friend Function fncPreview(ByRef m As Message) As Boolean
            Return MyBase.ProcessKeyPreview(m)
        End Function

        Public Shadows Function Focus() As Boolean
            Return mgrd.Focus()
        End Function

        Private Sub mgrd_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles mgrd.CellMouseClick
            If e.Button = MouseButtons.Left AndAlso e.RowIndex >= 0 AndAlso e.RowIndex = ActiveMRowIndex _
                AndAlso e.ColumnIndex = mgrd.CurrentCell.ColumnIndex AndAlso fncFlag(e.ColumnIndex, "C") Then subNotifyCheck()
        End Sub

        Private Sub mgrd_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles mgrd.CellBeginEdit
            e.Cancel = blnReadOnly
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

        '*** 数値セルには数字・小数点・符号だけ
        Private Sub subKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            e.Handled = fncFlag(mgrd.CurrentCell.ColumnIndex, "N") AndAlso Not Char.IsControl(e.KeyChar) _
                AndAlso "0123456789.-".IndexOf(e.KeyChar) < 0
        End Sub
#End Region

    End Class

    '*** 内部の DataGridView: キーとユーザのカーソル移動をシートへ回す
    Friend Class MGrid
        Inherits DataGridView
        Friend mobjSheet As MultiRowSheet

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            Return mobjSheet.fncKey(keyData) OrElse MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Protected Overrides Function ProcessKeyPreview(ByRef m As Message) As Boolean
            Return (IsCurrentCellInEditMode AndAlso mobjSheet.fncPreview(m)) OrElse MyBase.ProcessKeyPreview(m)
        End Function

        '*** クリック等の移動: 入れないセルへは移らず、移る前に LeaveCell
        Protected Overrides Function SetCurrentCellAddressCore(ByVal columnIndex As Integer, ByVal rowIndex As Integer, _
                ByVal setAnchorCellAddress As Boolean, ByVal validateCurrentCell As Boolean, ByVal throughMouseClick As Boolean) As Boolean
            If mobjSheet.mblnInternal OrElse rowIndex < 0 OrElse columnIndex < 0 _
                OrElse (rowIndex = mobjSheet.ActiveMRowIndex AndAlso columnIndex = CurrentCell.ColumnIndex) Then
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
