' Declares the designer-side part of a Windows form: its child controls, an Oracle connection, the
' name of an XML settings file, function-key numbers and several state flags. The constructor
' builds the controls through InitializeComponent. Dispose releases the designer's component
' container before the base form cleans up. The fields carry no logic of their own; they are state
' that the form's event handlers read and change.
Imports System.Runtime.InteropServices
Imports System.Data.OracleClient
Imports Microsoft.Win32
Imports GrapeCity.Win.MultiRow
Imports COM.クラス
Imports cls共通処理
Imports COM.frmSK_DENP_GET
Imports COM.frmMT2_SYOHN_GET

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSK0407
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when the designer added no container-owned components, so this
        ' check avoids a null reference. disposing is False on the finalizer path, where managed
        ' objects must not be touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in every case, so the form's own handle and child controls are always
        ' released.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods hook these controls' events through Handles clauses. Being Friend,
    ''' the fields are reachable from other code in the same assembly.
    ''' </summary>
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents CntHP As cntHeadPanel.cntHeadPanel
    Friend WithEvents lbl処理区分 As System.Windows.Forms.Label
    Friend WithEvents lblKOSU As System.Windows.Forms.Label
    Friend WithEvents lblDKEI As System.Windows.Forms.Label
    Friend WithEvents lblUKEI As System.Windows.Forms.Label
    Friend WithEvents pnlTAIL As System.Windows.Forms.Panel
    Friend WithEvents lblTkosu As System.Windows.Forms.Label
    Friend WithEvents lblTUkei As System.Windows.Forms.Label
    Friend WithEvents lblTDkei As System.Windows.Forms.Label
    Friend WithEvents lblPrinter As System.Windows.Forms.Label
    Friend WithEvents lblPrnTitle As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents pnlKey As System.Windows.Forms.Panel
    Friend WithEvents cboKUBUN As System.Windows.Forms.ComboBox
    Friend WithEvents lbl区分 As System.Windows.Forms.Label
    Friend WithEvents cboTenpo As System.Windows.Forms.ComboBox
    Friend WithEvents txtTenpo As NnsTextBox.NnsTextBox
    Friend WithEvents lblTenpoNM As System.Windows.Forms.Label
    Friend WithEvents lblTenpoCD As System.Windows.Forms.Label
    Friend WithEvents cboTanto As System.Windows.Forms.ComboBox
    Friend WithEvents cbo振替種別 As System.Windows.Forms.ComboBox
    Friend WithEvents chkPrint As System.Windows.Forms.CheckBox
    Friend WithEvents txtTanto As NnsTextBox.NnsTextBox
    Friend WithEvents txt振替種別 As NnsTextBox.NnsTextBox
    Friend WithEvents txtDenp As NnsTextBox.NnsTextBox
    Friend WithEvents txtDDate As NnsTextBox.NnsTextBox
    Friend WithEvents txtSDate As NnsTextBox.NnsTextBox
    Friend WithEvents lblDenp As System.Windows.Forms.Label
    Friend WithEvents lblDDate As System.Windows.Forms.Label
    Friend WithEvents lblSDate As System.Windows.Forms.Label
    Friend WithEvents lblBiko As System.Windows.Forms.Label
    Friend WithEvents txtBiko As NnsTextBox.NnsTextBox
    Friend WithEvents lblTantoNM As System.Windows.Forms.Label
    Friend WithEvents lbl振替種別NM As System.Windows.Forms.Label
    Friend WithEvents lblTantoCD As System.Windows.Forms.Label
    Friend WithEvents lbl振替種別 As System.Windows.Forms.Label
    Friend WithEvents mrsMEISAI As GrapeCity.Win.ElTabelle.MultiRowSheet

#Region "定数宣言"
    ''' <summary>
    ''' Created together with the form but not opened in the code shown. Being Public, other code
    ''' can reuse this same connection object.
    ''' </summary>
    Public mcnnMate As New System.Data.OracleClient.OracleConnection

    ''' <summary>
    ''' Begins with a backslash, so it is a relative path fragment to append to a base folder rather
    ''' than a full path.
    ''' </summary>
    Private Const C_FILE_MyXML As String = "\INI\SK0407_振替入力.xml"

    ''' <summary>
    ''' Function-key numbers used as plain integers. Values such as 2, 4 and 10 have no constant
    ''' here.
    ''' </summary>
    Private Const F終了 As Integer = 1
    Private Const F中止 As Integer = 3
    Private Const Fフリー As Integer = 5
    Private Const F新規 As Integer = 6
    Private Const F変更 As Integer = 7
    Private Const F削除 As Integer = 8
    Private Const F印刷 As Integer = 9
    Private Const F検索 As Integer = 11
    Private Const F実行 As Integer = 12
    Private Const F担当 As Integer = 13
    Private Const F設定 As Integer = 17

#End Region

#Region "システムメニュー定数宣言"
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds 25 flags, indexes 0 to 24, enough to index by
    ''' every key constant up to 17.
    ''' </summary>
    Private mblnFkeyUse(24) As Boolean
    Private mblnChk_Cancel As Boolean
#End Region

#Region "変数宣言"

    Private mblnERR_On As Boolean

    Private blnFlgUpKey As Boolean
    ''' <summary>
    ''' Indexed by the ctrl constants, ctrl区分 to ctrl伝票番号, so the upper bound is
    ''' ctrl伝票番号 (10).
    ''' </summary>
    Private mctrlKey(ctrl伝票番号) As Control

    ''' <summary>
    ''' XMLアクセスクラスのインスタンス
    ''' </summary>
    Private mXml画面定義 As XmlData

#End Region

#Region "画面読込み処理"

    'ダブルアクション防止用
    Private mblnDoubleAction As Boolean = False

#End Region

#Region "フィルダ変更時"

    '行高さが揃っていないと描画できないときがあります。
    Dim mblnFlgMrsNG As Boolean

#End Region

    ''' <summary>
    ''' InitializeComponent must run first, because every control field above is Nothing until it
    ''' creates them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
