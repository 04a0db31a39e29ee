'***********************************************************************
' スタンドイン: GrapeCity.Win.ElTabelle（ElTabelle MultiRowSheet）の代替。
' 市販グリッドはどのレジストリからも入手できないため、SK0407 が呼ぶ型だけを持つ。
' このファイル: 列挙、イベント引数、テンプレート（resx の mrsMEISAI.Data）と補助クラス。
'***********************************************************************
Imports System.ComponentModel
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

    ''' <summary>セルを離れる前。MoveStatus 10 = Enter, 12 = Tab, 0 = 矢印・クリック・プログラム。Cancel で留まる</summary>
    Public Class MLeaveCellEventArgs
        Inherits CancelEventArgs
        Public ReadOnly MoveStatus As Integer
        Friend Sub New(ByVal intStatus As Integer)
            MoveStatus = intStatus
        End Sub
    End Class

    ''' <summary>Name: Shortcuts の Integer、または 11（チェックボックスセルのマーク）</summary>
    Public Class MCellNotifyEventArgs
        Inherits EventArgs
        Public ReadOnly Name As Integer
        Friend Sub New(ByVal intName As Integer)
            Name = intName
        End Sub
    End Class
#End Region

#Region "テンプレート"
    '*** resx の文字列から作られるテンプレートデータ
    '*** 書式: 1 行 1 セル「キー,列,行,見出し,幅,フラグ」 フラグ E=入力可 N=数値（右寄せ・空は "0"） C=チェックボックス
    <TypeConverter(GetType(TemplateDataConverter))> _
    Public Class TemplateData
        Friend mstrText As String
        Public Sub New(ByVal strText As String)
            mstrText = strText
        End Sub
    End Class

    Public Class TemplateDataConverter
        Inherits TypeConverter
        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function
        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            If TypeOf value Is String Then Return New TemplateData(CStr(value))
            Return MyBase.ConvertFrom(context, culture, value)
        End Function
    End Class

    '*** テンプレートのセル（グリッドの 1 列）
    Public Class TemplateCell
        Public Text As String           '見出し
        Public CanActivate As Boolean   'カーソルが入れる（入力セル）
        Friend mstrKey As String
        Friend mintCol As Integer
        Friend mintRow As Integer
        Friend mintWidth As Integer
        Friend mstrFlag As String
    End Class

    Public Class Template
        Friend mlstCell As New List(Of TemplateCell)

        Friend Sub New(ByVal strText As String)
            For Each strLine As String In strText.Split(ControlChars.Lf)
                Dim strItem() As String = strLine.Trim.Split(","c)
                If strItem.Length < 6 Then Continue For
                Dim objCell As New TemplateCell
                With objCell
                    .mstrKey = strItem(0)
                    .mintCol = CInt(strItem(1))
                    .mintRow = CInt(strItem(2))
                    .Text = strItem(3)
                    .mintWidth = CInt(strItem(4))
                    .mstrFlag = strItem(5)
                    .CanActivate = .mstrFlag.Contains("E")
                End With
                mlstCell.Add(objCell)
            Next
        End Sub

        ''' <summary>列 c・行 r のセル</summary>
        Public ReadOnly Property Cells(ByVal c As Integer, ByVal r As Integer) As TemplateCell
            Get
                Return mlstCell.Find(Function(x) x.mintCol = c AndAlso x.mintRow = r)
            End Get
        End Property
    End Class
#End Region

#Region "補助クラス"
    '*** シートのセル（Item(mrow, key) と ActiveCell）
    Public Class MCell
        Private mobjSheet As MultiRowSheet
        Private mobjCell As DataGridViewCell

        Friend Sub New(ByVal objSheet As MultiRowSheet, ByVal objCell As DataGridViewCell)
            mobjSheet = objSheet
            mobjCell = objCell
        End Sub

        ''' <summary>値（文字列）。チェックボックスセルは 0/1</summary>
        Public Property Value() As Object
            Get
                If TypeOf mobjCell Is DataGridViewCheckBoxCell Then
                    Return If(True.Equals(mobjCell.Value), 1, 0)
                End If
                Return mobjCell.Value
            End Get
            Set(ByVal value As Object)
                If mobjCell.IsInEditMode Then mobjSheet.subEndEdit()
                '文字セルは文字列で持つ（編集後の確定が値の型に縛られないように）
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
                Dim strText As String = If(Value Is Nothing, "", Value.ToString)
                If mobjCell.IsInEditMode Then strText = mobjSheet.mgrd.EditingControl.Text
                If strText.Trim = "" AndAlso mobjSheet.fncIsNum(mobjCell.ColumnIndex) Then Return "0"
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

    Public Class MRowHeader
        Private mobjRow As DataGridViewRow
        Friend Sub New(ByVal objRow As DataGridViewRow)
            mobjRow = objRow
        End Sub
        Public Property Caption() As String
            Get
                Return CStr(mobjRow.HeaderCell.Value)
            End Get
            Set(ByVal value As String)
                mobjRow.HeaderCell.Value = value
            End Set
        End Property
    End Class

    Public Class MRowHeaders
        Private mobjSheet As MultiRowSheet
        Public MaxMHeaders As Integer
        Friend Sub New(ByVal objSheet As MultiRowSheet)
            mobjSheet = objSheet
        End Sub
        ''' <summary>MRow intMRow の行ヘッダ（r, c は 0 のみ）</summary>
        Default Public ReadOnly Property Item(ByVal intMRow As Integer, ByVal r As Integer, ByVal c As Integer) As MRowHeader
            Get
                Return New MRowHeader(mobjSheet.mgrd.Rows(intMRow))
            End Get
        End Property
    End Class

    Public Class MRowFooters
        Public MaxMFooters As Integer
    End Class

    Public Class MShortcuts
        Friend mdicKey As New Dictionary(Of Keys, Object)
        Public Sub Add(ByVal key As Keys, ByVal actions() As MKeyAction)
            mdicKey(key) = actions
        End Sub
        Public Sub Add(ByVal key As Keys, ByVal names() As Integer)
            mdicKey(key) = names
        End Sub
    End Class
#End Region

End Namespace
