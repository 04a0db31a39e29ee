' Declares the SK0407 report class and binds its layout to typed fields. The constructor loads
' sections and controls from the embedded SK0407.rptSK0407.rpx layout, then looks up each section
' by name and each control by its index within its section. The event handlers in the partial
' class reach the layout only through these fields and share the two row counters declared here,
' so InitializeReport must run before rendering. Because controls are bound by position, adding,
' removing or reordering a control in the layout shifts every later index in that section, making
' the casts fail or binding the wrong control.
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Inherits ActiveReport, which supplies LoadLayout, the Sections collection and the DataInitialize
''' event handled in the partial class.
''' </summary>
Public Class rptSK0407

    Inherits ActiveReport

    ''' <summary>
    ''' 明細行数
    ''' </summary>
    Dim mintLineCnt As Integer = 0

    ''' <summary>
    ''' Running row number within the current DENP group, shown in txtLINE; unlike mintLineCnt it is
    ''' not zeroed at the forced page breaks, only in GroupHeader5_AfterPrint.
    ''' </summary>
    Dim mintLineGyo As Integer = 0

    ''' <summary>
    ''' Fields stay Nothing until InitializeReport runs, and every event handler dereferences them,
    ''' so the layout is loaded as the report is constructed.
    ''' </summary>
    Public Sub New()
        InitializeReport()
    End Sub

    ' NOTE: The following procedure is required by the ActiveReports Designer
    ' It can be modified using the ActiveReports Designer.
    ' Do not modify it using the code editor.
    Public Sub InitializeReport()
        ' Reads the layout from the embedded resource with this name, looked up through the
        ' assembly of this report's type; every section and control binding below depends on its
        ' contents.
        Me.LoadLayout(Me.GetType, "SK0407.rptSK0407.rpx")
        ' Sections are found by name, so their order in the layout does not matter here; CType
        ' throws InvalidCastException if a named section has another type. Only PageHeader,
        ' GroupHeader5, Detail and GroupFooter5 have controls bound below.
        Me.ReportHeader = CType(Me.Sections("ReportHeader"), DataDynamics.ActiveReports.ReportHeader)
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), DataDynamics.ActiveReports.GroupHeader)
        Me.GroupHeader2 = CType(Me.Sections("GroupHeader2"), DataDynamics.ActiveReports.GroupHeader)
        Me.GroupHeader3 = CType(Me.Sections("GroupHeader3"), DataDynamics.ActiveReports.GroupHeader)
        Me.GroupHeader4 = CType(Me.Sections("GroupHeader4"), DataDynamics.ActiveReports.GroupHeader)
        ' GroupHeader5 carries both BeforePrint and AfterPrint handlers in the partial class, so
        ' this assignment also attaches them.
        Me.GroupHeader5 = CType(Me.Sections("GroupHeader5"), DataDynamics.ActiveReports.GroupHeader)
        ' Detail is the section whose Format event drives row numbering and the fourteen-row page
        ' break.
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        ' GroupFooter5 is looked up before the outer footers, matching innermost-first nesting;
        ' lookup by name makes this order irrelevant to binding.
        Me.GroupFooter5 = CType(Me.Sections("GroupFooter5"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter4 = CType(Me.Sections("GroupFooter4"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter3 = CType(Me.Sections("GroupFooter3"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter2 = CType(Me.Sections("GroupFooter2"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        Me.ReportFooter = CType(Me.Sections("ReportFooter"), DataDynamics.ActiveReports.ReportFooter)
        ' Controls are bound by index in their section's Controls collection; PageHeader uses
        ' indexes 0 to 5. A Label where a TextBox is expected, or the reverse, makes CType throw
        ' InvalidCastException.
        Me.lblDATE = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.Label)
        Me.txtPage = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.PageHeader.Controls(5), DataDynamics.ActiveReports.Label)
        ' GroupHeader5 controls at indexes 0 to 50 print once per DENP group; DataInitialize also
        ' repeats this header on continued pages, so its contents, including the page counters,
        ' reappear at the top of each page of a long group.
        Me.Label1 = CType(Me.GroupHeader5.Controls(0), DataDynamics.ActiveReports.Label)
        Me.Label2 = CType(Me.GroupHeader5.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblH6 = CType(Me.GroupHeader5.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblH5 = CType(Me.GroupHeader5.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblH4 = CType(Me.GroupHeader5.Controls(4), DataDynamics.ActiveReports.Label)
        Me.Shape4 = CType(Me.GroupHeader5.Controls(5), DataDynamics.ActiveReports.Shape)
        Me.Shape3 = CType(Me.GroupHeader5.Controls(6), DataDynamics.ActiveReports.Shape)
        Me.Shape7 = CType(Me.GroupHeader5.Controls(7), DataDynamics.ActiveReports.Shape)
        Me.Shape6 = CType(Me.GroupHeader5.Controls(8), DataDynamics.ActiveReports.Shape)
        Me.Shape5 = CType(Me.GroupHeader5.Controls(9), DataDynamics.ActiveReports.Shape)
        Me.txtTANTO = CType(Me.GroupHeader5.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.txtDDATE = CType(Me.GroupHeader5.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_NM = CType(Me.GroupHeader5.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO = CType(Me.GroupHeader5.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.txtDENP = CType(Me.GroupHeader5.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.Label = CType(Me.GroupHeader5.Controls(15), DataDynamics.ActiveReports.Label)
        Me.Line = CType(Me.GroupHeader5.Controls(16), DataDynamics.ActiveReports.Line)
        ' txtFRKUBN_NM is filled in GroupHeader5_BeforePrint from the code in txtFRKUBN, bound
        ' next.
        Me.txtFRKUBN_NM = CType(Me.GroupHeader5.Controls(17), DataDynamics.ActiveReports.TextBox)
        Me.txtFRKUBN = CType(Me.GroupHeader5.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.Label3 = CType(Me.GroupHeader5.Controls(19), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(Me.GroupHeader5.Controls(20), DataDynamics.ActiveReports.Line)
        Me.txtTANTO_NM = CType(Me.GroupHeader5.Controls(21), DataDynamics.ActiveReports.TextBox)
        Me.Line2 = CType(Me.GroupHeader5.Controls(22), DataDynamics.ActiveReports.Line)
        Me.Line3 = CType(Me.GroupHeader5.Controls(23), DataDynamics.ActiveReports.Line)
        Me.Line4 = CType(Me.GroupHeader5.Controls(24), DataDynamics.ActiveReports.Line)
        Me.Label10 = CType(Me.GroupHeader5.Controls(25), DataDynamics.ActiveReports.Label)
        ' txtPageTotal and txtPageNum get PageCount summaries over GroupHeader5 in DataInitialize,
        ' and GroupHeader5_BeforePrint hides them together with lblHifun when the total is below
        ' 2.
        Me.txtPageTotal = CType(Me.GroupHeader5.Controls(26), DataDynamics.ActiveReports.TextBox)
        Me.txtPageNum = CType(Me.GroupHeader5.Controls(27), DataDynamics.ActiveReports.TextBox)
        Me.lblHifun = CType(Me.GroupHeader5.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lblH16 = CType(Me.GroupHeader5.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lblH17 = CType(Me.GroupHeader5.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lblH19 = CType(Me.GroupHeader5.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lblH21 = CType(Me.GroupHeader5.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lblH22 = CType(Me.GroupHeader5.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lblH23 = CType(Me.GroupHeader5.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lblH24 = CType(Me.GroupHeader5.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lblH25 = CType(Me.GroupHeader5.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lblH18 = CType(Me.GroupHeader5.Controls(37), DataDynamics.ActiveReports.Label)
        Me.Line8 = CType(Me.GroupHeader5.Controls(38), DataDynamics.ActiveReports.Line)
        Me.Line52 = CType(Me.GroupHeader5.Controls(39), DataDynamics.ActiveReports.Line)
        Me.Line53 = CType(Me.GroupHeader5.Controls(40), DataDynamics.ActiveReports.Line)
        Me.Line54 = CType(Me.GroupHeader5.Controls(41), DataDynamics.ActiveReports.Line)
        Me.Line56 = CType(Me.GroupHeader5.Controls(42), DataDynamics.ActiveReports.Line)
        Me.Line57 = CType(Me.GroupHeader5.Controls(43), DataDynamics.ActiveReports.Line)
        Me.Line58 = CType(Me.GroupHeader5.Controls(44), DataDynamics.ActiveReports.Line)
        Me.Line59 = CType(Me.GroupHeader5.Controls(45), DataDynamics.ActiveReports.Line)
        Me.Line60 = CType(Me.GroupHeader5.Controls(46), DataDynamics.ActiveReports.Line)
        Me.Line61 = CType(Me.GroupHeader5.Controls(47), DataDynamics.ActiveReports.Line)
        Me.Line62 = CType(Me.GroupHeader5.Controls(48), DataDynamics.ActiveReports.Line)
        Me.Line63 = CType(Me.GroupHeader5.Controls(49), DataDynamics.ActiveReports.Line)
        ' Last GroupHeader5 index; its text is compared with "11" to pick the FRKUBN name table.
        Me.txtKUBN = CType(Me.GroupHeader5.Controls(50), DataDynamics.ActiveReports.TextBox)
        ' Detail controls, indexes 0 to 20, repeat once per data row; Detail_Format numbers the
        ' rows through txtLINE at index 1.
        Me.txtMEMO = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtLINE = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtJAN_NM = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.TextBox)
        ' txtDKIN, txtDKEI at index 18 and txtSumDKEI in GroupFooter5 are hidden together when
        ' gintIni下代表示 is 0.
        Me.txtDKIN = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtJAN = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.Line64 = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.Line)
        Me.Line65 = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.Line)
        Me.Line66 = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.Line)
        Me.Line67 = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.Line)
        Me.Line69 = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.Line)
        Me.Line70 = CType(Me.Detail.Controls(11), DataDynamics.ActiveReports.Line)
        Me.Line71 = CType(Me.Detail.Controls(12), DataDynamics.ActiveReports.Line)
        Me.Line72 = CType(Me.Detail.Controls(13), DataDynamics.ActiveReports.Line)
        Me.Line73 = CType(Me.Detail.Controls(14), DataDynamics.ActiveReports.Line)
        Me.Line74 = CType(Me.Detail.Controls(15), DataDynamics.ActiveReports.Line)
        Me.Line75 = CType(Me.Detail.Controls(16), DataDynamics.ActiveReports.Line)
        Me.Line76 = CType(Me.Detail.Controls(17), DataDynamics.ActiveReports.Line)
        Me.txtDKEI = CType(Me.Detail.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.txtUKIN = CType(Me.Detail.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.txtUKEI = CType(Me.Detail.Controls(20), DataDynamics.ActiveReports.TextBox)
        ' GroupFooter5 controls, indexes 0 to 15, close each DENP group before the next one starts
        ' on a new page.
        Me.Line5 = CType(Me.GroupFooter5.Controls(0), DataDynamics.ActiveReports.Line)
        Me.Label7 = CType(Me.GroupFooter5.Controls(1), DataDynamics.ActiveReports.Label)
        Me.Label8 = CType(Me.GroupFooter5.Controls(2), DataDynamics.ActiveReports.Label)
        Me.Label9 = CType(Me.GroupFooter5.Controls(3), DataDynamics.ActiveReports.Label)
        Me.txtSumDKEI = CType(Me.GroupFooter5.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtSumUKEI = CType(Me.GroupFooter5.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.Line6 = CType(Me.GroupFooter5.Controls(6), DataDynamics.ActiveReports.Line)
        Me.Line7 = CType(Me.GroupFooter5.Controls(7), DataDynamics.ActiveReports.Line)
        Me.Line9 = CType(Me.GroupFooter5.Controls(8), DataDynamics.ActiveReports.Line)
        Me.Line10 = CType(Me.GroupFooter5.Controls(9), DataDynamics.ActiveReports.Line)
        Me.Line11 = CType(Me.GroupFooter5.Controls(10), DataDynamics.ActiveReports.Line)
        Me.Line12 = CType(Me.GroupFooter5.Controls(11), DataDynamics.ActiveReports.Line)
        Me.Line13 = CType(Me.GroupFooter5.Controls(12), DataDynamics.ActiveReports.Line)
        Me.Line14 = CType(Me.GroupFooter5.Controls(13), DataDynamics.ActiveReports.Line)
        Me.Line15 = CType(Me.GroupFooter5.Controls(14), DataDynamics.ActiveReports.Line)
        Me.txtSumKOSU = CType(Me.GroupFooter5.Controls(15), DataDynamics.ActiveReports.TextBox)
    End Sub
    ''' <summary>
    ''' WithEvents is required for the Handles clauses on Detail.Format and on
    ''' GroupHeader5.BeforePrint and AfterPrint; a handler attaches when InitializeReport assigns
    ''' the field and would move to a new object if the field were reassigned.
    ''' </summary>
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader
    ''' <summary>
    ''' PageHeader is the only Public field, so code outside the class can reach it and its
    ''' controls.
    ''' </summary>
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    ''' <summary>
    ''' DataInitialize sets these five headers to group on KUBN, TENPO, FRKUBN, DDATE and DENP
    ''' respectively, with only GroupHeader5 breaking the page before each group.
    ''' </summary>
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents GroupHeader2 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents GroupHeader3 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents GroupHeader4 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents GroupHeader5 As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    ''' <summary>
    ''' Footers are declared innermost first; only GroupFooter5 has bound controls, holding the
    ''' txtSum fields.
    ''' </summary>
    Private WithEvents GroupFooter5 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GroupFooter4 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GroupFooter3 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GroupFooter2 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter
    ''' <summary>
    ''' lblDATE receives the print timestamp in DataInitialize.
    ''' </summary>
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Fields from here through txtKUBN are the GroupHeader5 controls, declared in the same order
    ''' as their indexes.
    ''' </summary>
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label2 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private Shape4 As DataDynamics.ActiveReports.Shape
    Private Shape3 As DataDynamics.ActiveReports.Shape
    Private Shape7 As DataDynamics.ActiveReports.Shape
    Private Shape6 As DataDynamics.ActiveReports.Shape
    Private Shape5 As DataDynamics.ActiveReports.Shape
    Private txtTANTO As DataDynamics.ActiveReports.TextBox
    Private txtDDATE As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_NM As DataDynamics.ActiveReports.TextBox
    Private txtTENPO As DataDynamics.ActiveReports.TextBox
    Private txtDENP As DataDynamics.ActiveReports.TextBox
    Private Label As DataDynamics.ActiveReports.Label
    Private Line As DataDynamics.ActiveReports.Line
    Private txtFRKUBN_NM As DataDynamics.ActiveReports.TextBox
    Private txtFRKUBN As DataDynamics.ActiveReports.TextBox
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private txtTANTO_NM As DataDynamics.ActiveReports.TextBox
    Private Line2 As DataDynamics.ActiveReports.Line
    Private Line3 As DataDynamics.ActiveReports.Line
    Private Line4 As DataDynamics.ActiveReports.Line
    Private Label10 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Holds the page count of the current DENP group; GroupHeader5_BeforePrint converts its text
    ''' with CInt, so it must read as a whole number when the header prints.
    ''' </summary>
    Private txtPageTotal As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Page number within the current DENP group, restarting at 1 for each group because its
    ''' running sum is scoped to GroupHeader5.
    ''' </summary>
    Private txtPageNum As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Shown or hidden together with txtPageTotal and txtPageNum.
    ''' </summary>
    Private lblHifun As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    Private lblH17 As DataDynamics.ActiveReports.Label
    Private lblH19 As DataDynamics.ActiveReports.Label
    Private lblH21 As DataDynamics.ActiveReports.Label
    Private lblH22 As DataDynamics.ActiveReports.Label
    Private lblH23 As DataDynamics.ActiveReports.Label
    Private lblH24 As DataDynamics.ActiveReports.Label
    Private lblH25 As DataDynamics.ActiveReports.Label
    Private lblH18 As DataDynamics.ActiveReports.Label
    Private Line8 As DataDynamics.ActiveReports.Line
    Private Line52 As DataDynamics.ActiveReports.Line
    Private Line53 As DataDynamics.ActiveReports.Line
    Private Line54 As DataDynamics.ActiveReports.Line
    Private Line56 As DataDynamics.ActiveReports.Line
    Private Line57 As DataDynamics.ActiveReports.Line
    Private Line58 As DataDynamics.ActiveReports.Line
    Private Line59 As DataDynamics.ActiveReports.Line
    Private Line60 As DataDynamics.ActiveReports.Line
    Private Line61 As DataDynamics.ActiveReports.Line
    Private Line62 As DataDynamics.ActiveReports.Line
    Private Line63 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' Compared as text with "11" in GroupHeader5_BeforePrint; any other value, blank included,
    ''' selects gdtbSNAME_12.
    ''' </summary>
    Private txtKUBN As DataDynamics.ActiveReports.TextBox
    Private txtMEMO As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Receives mintLineGyo in Detail_Format, so rows read 1, 2, 3 and onward within each DENP
    ''' group, continuing across the forced page breaks.
    ''' </summary>
    Private txtLINE As DataDynamics.ActiveReports.TextBox
    Private txtJAN_NM As DataDynamics.ActiveReports.TextBox
    Private txtDKIN As DataDynamics.ActiveReports.TextBox
    Private txtJAN As DataDynamics.ActiveReports.TextBox
    Private txtKOSU As DataDynamics.ActiveReports.TextBox
    Private Line64 As DataDynamics.ActiveReports.Line
    Private Line65 As DataDynamics.ActiveReports.Line
    Private Line66 As DataDynamics.ActiveReports.Line
    Private Line67 As DataDynamics.ActiveReports.Line
    Private Line69 As DataDynamics.ActiveReports.Line
    Private Line70 As DataDynamics.ActiveReports.Line
    Private Line71 As DataDynamics.ActiveReports.Line
    Private Line72 As DataDynamics.ActiveReports.Line
    Private Line73 As DataDynamics.ActiveReports.Line
    Private Line74 As DataDynamics.ActiveReports.Line
    Private Line75 As DataDynamics.ActiveReports.Line
    Private Line76 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' Hidden with txtDKIN and txtSumDKEI when gintIni下代表示 is 0; txtUKIN and txtUKEI stay visible.
    ''' </summary>
    Private txtDKEI As DataDynamics.ActiveReports.TextBox
    Private txtUKIN As DataDynamics.ActiveReports.TextBox
    Private txtUKEI As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' GroupFooter5 fields follow, declared in index order 0 to 15.
    ''' </summary>
    Private Line5 As DataDynamics.ActiveReports.Line
    Private Label7 As DataDynamics.ActiveReports.Label
    Private Label8 As DataDynamics.ActiveReports.Label
    Private Label9 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Hidden in DataInitialize alongside the detail DKIN and DKEI fields under the same setting.
    ''' </summary>
    Private txtSumDKEI As DataDynamics.ActiveReports.TextBox
    Private txtSumUKEI As DataDynamics.ActiveReports.TextBox
    Private Line6 As DataDynamics.ActiveReports.Line
    Private Line7 As DataDynamics.ActiveReports.Line
    Private Line9 As DataDynamics.ActiveReports.Line
    Private Line10 As DataDynamics.ActiveReports.Line
    Private Line11 As DataDynamics.ActiveReports.Line
    Private Line12 As DataDynamics.ActiveReports.Line
    Private Line13 As DataDynamics.ActiveReports.Line
    Private Line14 As DataDynamics.ActiveReports.Line
    Private Line15 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' txtSumKOSU stays visible whatever the value of gintIni下代表示.
    ''' </summary>
    Private txtSumKOSU As DataDynamics.ActiveReports.TextBox
End Class
