'*****************************************************************************************************************
'* ActiveReports 帳票エンジンの代替（スタンドイン）
'* 市販エンジン ActiveReports はどのレジストリからも入手できないため、本プログラム(rptSK0407)が呼ぶ
'* メンバーだけを持つ簡易エンジンで置き換える。独自形式の XML レイアウト(.rpx)を読み、DataTable の行を
'* 走査してグループ・明細・集計・改頁を組み、各頁に印字された文字列を行として保持する。
'* 実際の描画・印刷は行わない。
'*****************************************************************************************************************
Imports System.Xml
Imports Doc = DataDynamics.ActiveReports.Document

Namespace DataDynamics.ActiveReports

#Region "列挙型"
    Public Enum GroupKeepTogether
        None
        FirstDetail
        All
    End Enum

    ''' <summary>改頁（Before/After はビットとして判定する）</summary>
    Public Enum NewPage
        None = 0
        Before = 1
        After = 2
        BeforeAfter = 3
    End Enum

    Public Enum RepeatStyle
        None
        All
        OnPageIncludeNoDetail
    End Enum

    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    ''' <summary>SubTotal はグループ内、GrandTotal は全行の DataField の合計。PageCount は頁数。</summary>
    Public Enum SummaryType
        None
        SubTotal
        GrandTotal
        PageCount
    End Enum
#End Region

#Region "コントロール"
    ''' <summary>レイアウト上のコントロール。Y は区域内の行、X は桁、W は右寄せ幅（Line は罫線の長さ）</summary>
    Public Class ReportControl
        Public Property Name As String
        Public Property Text As String = ""
        Public Property Visible As Boolean = True
        Public Property X As Integer
        Public Property Y As Integer
        Public Property W As Integer

        ''' <summary>印字する文字列</summary>
        Friend Overridable ReadOnly Property Out As String
            Get
                Return Text
            End Get
        End Property
    End Class

    Public Class Label
        Inherits ReportControl
    End Class

    Public Class Shape
        Inherits ReportControl
    End Class

    Public Class Line
        Inherits ReportControl
        Friend Overrides ReadOnly Property Out As String
            Get
                Return New String("-"c, W)
            End Get
        End Property
    End Class

    Public Class TextBox
        Inherits ReportControl
        Private mobjValue As Object
        Public Property DataField As String = ""
        Public Property OutputFormat As String = ""
        Public Property SummaryGroup As String = ""
        Public Property SummaryRunning As SummaryRunning
        Public Property SummaryType As SummaryType

        ''' <summary>値を設定すると OutputFormat で書式化した文字列が Text になる</summary>
        Public Property Value As Object
            Get
                Return mobjValue
            End Get
            Set(ByVal value As Object)
                mobjValue = value
                If TypeOf value Is IFormattable AndAlso OutputFormat <> "" Then
                    Text = CType(value, IFormattable).ToString(OutputFormat, Nothing)
                Else
                    Text = Convert.ToString(value)
                End If
            End Set
        End Property
    End Class
#End Region

#Region "セクション"
    Public Class Section
        Public Property Name As String
        Public Property NewPage As NewPage
        Public ReadOnly Property Controls As New List(Of ReportControl)
        Public Event Format As EventHandler
        Public Event BeforePrint As EventHandler
        Public Event AfterPrint As EventHandler

        ''' <summary>0:Format 1:BeforePrint 2:AfterPrint</summary>
        Friend Sub subFire(ByVal intKind As Integer)
            Select Case intKind
                Case 0 : RaiseEvent Format(Me, EventArgs.Empty)
                Case 1 : RaiseEvent BeforePrint(Me, EventArgs.Empty)
                Case Else : RaiseEvent AfterPrint(Me, EventArgs.Empty)
            End Select
        End Sub
    End Class

    Public Class ReportHeader
        Inherits Section
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class GroupHeader
        Inherits Section
        Public Property DataField As String = ""
        Public Property GroupKeepTogether As GroupKeepTogether
        Public Property KeepTogether As Boolean
        Public Property RepeatStyle As RepeatStyle
    End Class

    Public Class Detail
        Inherits Section
    End Class

    Public Class GroupFooter
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    Public Class ReportFooter
        Inherits Section
    End Class
#End Region

    '*************************************************************************************************************
    '* 帳票本体
    '* Run は DataInitialize の後、行を２回走査する。１回目は頁数を数えるだけ（グループごとの頁数を記録）、
    '* ２回目で Document の頁に出力する。グループは DataField の値が前行と変わると切れ、外側が切れると内側も切れる。
    '* GroupFooter はレイアウト上で内側から並ぶので、逆順にして GroupHeader と対にする。
    '*************************************************************************************************************
    Public Class ActiveReport
        Public Event DataInitialize As EventHandler
        Public Property DataSource As Object
        Public ReadOnly Property Document As New Doc.Document

        Private mlstSec As New List(Of Section)
        Private mdtb As DataTable
        Private mlstGH As List(Of GroupHeader)
        Private mlstGF As List(Of Section)
        Private mintBrk() As Integer        ' 行ごとに切れる最も外側のグループ階層（切れなければ階層数）
        Private mintStart() As Integer      ' 階層ごとの現グループ開始行
        Private mintPgStart() As Integer    ' 階層ごとの現グループ開始頁
        Private mblnAct() As Boolean        ' 階層ごとのグループ印字中
        Private mdicPg As New Dictionary(Of String, Integer)   ' グループ(階層:開始行)の頁数
        Private mintTotPg As Integer
        Private mintPage As Integer
        Private mintRow As Integer
        Private mblnOut As Boolean          ' ２回目（出力）
        Private mobjPg As Doc.Page
        Private mblnBody As Boolean         ' 頁に本文を印字済
        Private mblnBreak As Boolean        ' 次の本文の前で改頁

        ''' <summary>型のアセンブリに埋め込まれたレイアウトを読む</summary>
        Public Sub LoadLayout(ByVal typ As Type, ByVal strName As String)
            Dim xdc As New XmlDocument
            Using stm = typ.Assembly.GetManifestResourceStream(strName)
                xdc.Load(stm)
            End Using
            For Each xs As XmlElement In xdc.DocumentElement.SelectNodes("S")
                Dim sec As Section = fncNew(xs.GetAttribute("n").TrimEnd("0123456789".ToCharArray))
                sec.Name = xs.GetAttribute("n")
                If TypeOf sec Is GroupHeader Then CType(sec, GroupHeader).DataField = xs.GetAttribute("d")
                For Each xc As XmlElement In xs.SelectNodes("*")
                    Dim ctl As ReportControl = fncNew(xc.Name)
                    ctl.Name = xc.GetAttribute("n")
                    ctl.Text = xc.GetAttribute("c")
                    ctl.Visible = xc.GetAttribute("v") <> "0"
                    ctl.X = Val(xc.GetAttribute("x"))
                    ctl.Y = Val(xc.GetAttribute("y"))
                    ctl.W = Val(xc.GetAttribute("w"))
                    If TypeOf ctl Is TextBox Then
                        With CType(ctl, TextBox)
                            .DataField = xc.GetAttribute("d")
                            .OutputFormat = xc.GetAttribute("f")
                            .SummaryGroup = xc.GetAttribute("sg")
                            If xc.HasAttribute("st") Then .SummaryType = [Enum].Parse(GetType(SummaryType), xc.GetAttribute("st"))
                            If xc.HasAttribute("sr") Then .SummaryRunning = [Enum].Parse(GetType(SummaryRunning), xc.GetAttribute("sr"))
                        End With
                    End If
                    sec.Controls.Add(ctl)
                Next
                mlstSec.Add(sec)
            Next
        End Sub

        Private Function fncNew(ByVal strType As String) As Object
            Return Activator.CreateInstance(GetType(Section).Assembly.GetType("DataDynamics.ActiveReports." & strType))
        End Function

        Public ReadOnly Property Sections(ByVal strName As String) As Section
            Get
                Return mlstSec.Find(Function(s) s.Name = strName)
            End Get
        End Property

        Public Sub Run(Optional ByVal blnSync As Boolean = False)
            mdtb = DataSource
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            mlstGH = mlstSec.OfType(Of GroupHeader).ToList
            mlstGF = mlstSec.Where(Function(s) TypeOf s Is GroupFooter).Reverse.ToList
            Dim n = mlstGH.Count, intCnt = mdtb.Rows.Count
            ReDim mintBrk(intCnt), mintStart(n), mintPgStart(n), mblnAct(n)
            For r = 0 To intCnt - 1
                mintBrk(r) = n
                For k = 0 To n - 1
                    Dim f = mlstGH(k).DataField
                    If r = 0 OrElse (f <> "" AndAlso Not mdtb.Rows(r)(f).Equals(mdtb.Rows(r - 1)(f))) Then
                        mintBrk(r) = k
                        Exit For
                    End If
                Next
            Next
            mintBrk(intCnt) = 0     ' データ終わりで全グループが切れる

            For intPass = 0 To 1
                mblnOut = (intPass = 1)
                Document.Pages.Clear()
                mobjPg = Nothing
                mintPage = 0
                mblnBreak = False
                subSec(Sections("ReportHeader"), 0)
                For r = 0 To intCnt - 1
                    mintRow = r
                    For k = mintBrk(r) To n - 1
                        mintStart(k) = r
                        subSec(mlstGH(k), r, k)
                        mblnAct(k) = True
                    Next
                    subSec(Sections("Detail"), r)
                    For k = n - 1 To mintBrk(r + 1) Step -1
                        subSec(mlstGF(k), r)
                        mblnAct(k) = False
                        If Not mblnOut Then mdicPg(k & ":" & mintStart(k)) = mintPage - mintPgStart(k) + 1
                    Next
                Next
                subSec(Sections("ReportFooter"), intCnt - 1)
                subSec(Sections("PageFooter"), mintRow, , False)
                mintTotPg = mintPage
            Next
        End Sub

        ''' <summary>区域を１つ印字する（Format → 改頁 → 集計 → BeforePrint → 出力 → AfterPrint）</summary>
        Private Sub subSec(ByVal sec As Section, ByVal intRow As Integer, Optional ByVal k As Integer = -1, Optional ByVal blnBody As Boolean = True)
            If sec Is Nothing Then Return
            subBind(sec, intRow)
            sec.subFire(0)
            If blnBody Then
                If (sec.NewPage And NewPage.Before) <> 0 AndAlso mblnBody Then mblnBreak = True
                If mobjPg Is Nothing OrElse (mblnBreak AndAlso sec.Controls.Count > 0) Then subNewPage()
                If k >= 0 Then mintPgStart(k) = mintPage
                If sec.Controls.Count > 0 Then mblnBody = True
            End If
            subSum(sec, intRow)
            sec.subFire(1)
            subText(sec)
            sec.subFire(2)
            If blnBody AndAlso (sec.NewPage And NewPage.After) <> 0 Then mblnBreak = True
        End Sub

        ''' <summary>改頁：前頁に頁フッタ、新頁に頁ヘッダと印字中グループのヘッダ（RepeatStyle、イベント無し）</summary>
        Private Sub subNewPage()
            If mobjPg IsNot Nothing Then subSec(Sections("PageFooter"), mintRow, , False)
            mobjPg = New Doc.Page
            Document.Pages.Add(mobjPg)
            mintPage += 1
            mblnBreak = False
            mblnBody = False
            subSec(Sections("PageHeader"), mintRow, , False)
            For k = 0 To mlstGH.Count - 1
                If mblnAct(k) AndAlso mlstGH(k).RepeatStyle <> RepeatStyle.None Then
                    subBind(mlstGH(k), mintStart(k))
                    subSum(mlstGH(k), mintStart(k))
                    subText(mlstGH(k))
                End If
            Next
        End Sub

        ''' <summary>DataField を持つ集計無しのテキストボックスに行の値を入れる</summary>
        Private Sub subBind(ByVal sec As Section, ByVal intRow As Integer)
            If intRow < 0 OrElse intRow >= mdtb.Rows.Count Then Return
            For Each t In sec.Controls.OfType(Of TextBox)
                If t.DataField <> "" AndAlso t.SummaryType = SummaryType.None Then t.Value = mdtb.Rows(intRow)(t.DataField)
            Next
        End Sub

        ''' <summary>集計：合計（グループ内／全行、累計は現在行まで）と頁数（累計はグループ内の現在頁）</summary>
        Private Sub subSum(ByVal sec As Section, ByVal intRow As Integer)
            For Each t In sec.Controls.OfType(Of TextBox)
                If t.SummaryType = SummaryType.None Then Continue For
                Dim k = If(t.SummaryType = SummaryType.GrandTotal, -1, mlstGH.FindIndex(Function(g) g.Name = t.SummaryGroup))
                Dim blnRun = t.SummaryRunning <> SummaryRunning.None
                If t.SummaryType = SummaryType.PageCount Then
                    If blnRun OrElse Not mblnOut Then
                        t.Value = mintPage - If(k < 0, 0, mintPgStart(k) - 1)
                    Else
                        t.Value = If(k < 0, mintTotPg, mdicPg(k & ":" & mintStart(k)))
                    End If
                Else
                    Dim s = If(k < 0 OrElse t.SummaryRunning = SummaryRunning.All, 0, mintStart(k))
                    Dim e = intRow
                    If Not blnRun Then
                        e = If(k < 0, mdtb.Rows.Count, s + 1)
                        Do While e < mdtb.Rows.Count AndAlso mintBrk(e) > k
                            e += 1
                        Loop
                        e -= 1
                    End If
                    Dim dec As Decimal = 0
                    For r = s To e
                        Dim v = mdtb.Rows(r)(t.DataField)
                        If Not IsDBNull(v) Then dec += CDec(v)
                    Next
                    t.Value = dec
                End If
            Next
        End Sub

        ''' <summary>表示中のコントロールを Y ごとに１行、X の桁に並べて頁に出力する（全角は２桁）</summary>
        Private Sub subText(ByVal sec As Section)
            If Not mblnOut Then Return
            Dim lst = sec.Controls.Where(Function(c) c.Visible AndAlso c.Out <> "")
            For Each g In lst.OrderBy(Function(c) c.Y).ThenBy(Function(c) c.X).GroupBy(Function(c) c.Y)
                Dim str = ""
                For Each c In g
                    Dim s = c.Out
                    If c.W > 0 Then s = Space(Math.Max(0, c.W - fncWid(s))) & s
                    str &= If(str <> "" AndAlso c.X <= fncWid(str), " ", Space(Math.Max(0, c.X - fncWid(str)))) & s
                Next
                mobjPg.Lines.Add(str.TrimEnd)
            Next
        End Sub

        Private Function fncWid(ByVal str As String) As Integer
            Return str.Sum(Function(ch) If(AscW(ch) > &HFF AndAlso (AscW(ch) < &HFF61 OrElse AscW(ch) > &HFF9F), 2, 1))
        End Function
    End Class
End Namespace

Namespace DataDynamics.ActiveReports.Document
    ''' <summary>Run の結果：頁の並び（各頁は印字された文字列の行）</summary>
    Public Class Document
        Public ReadOnly Property Printer As New Printer
        Public ReadOnly Property Pages As New List(Of Page)
    End Class

    Public Class Printer
        ''' <summary>
        ''' In this stub Landscape is only stored and nothing reads it, so it changes no page
        ''' layout, unlike ActiveReports, where it sets the print orientation.
        ''' </summary>
        Public Property Landscape As Boolean
    End Class

    Public Class Page
        Public ReadOnly Property Lines As New List(Of String)
    End Class
End Namespace
