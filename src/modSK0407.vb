'*****************************************************************************
'　機能：SK0407 振替伝票入力　共通定義（大域変数・定数・列挙）
'*****************************************************************************
Public Module modSK0407

#Region "処理モード"
    ''' <summary>処理区分（新規=1, 変更=2, 削除=3）</summary>
    Public Enum 処理Mode
        新規 = 1
        変更 = 2
        削除 = 3
    End Enum

    ''' <summary>
    ''' The mode starts as 新規 until the input screen changes it.
    ''' </summary>
    Public genmMode As 処理Mode = 処理Mode.新規
#End Region

#Region "画面項目定義"
    ''' <summary>画面定義XMLの1項目（名称,レベル,初期表示,タブ順,タブ移動,フォーカス,新規値,見出1,見出2）</summary>
    Public Class 項目
        ''' <summary>
        ''' The field order matches the nine grid columns of frmSK0407_設定, which reads and writes
        ''' these fields by position.
        ''' </summary>
        Public strName As String = ""
        Public intLevel As Integer
        Public intInit As Integer
        Public intIndex As Integer
        Public intTabStop As Integer
        Public intFocus As Integer
        Public strNewSet As String = ""
        Public strMemo1 As String = ""
        Public strMemo2 As String = ""
    End Class

    '0:タイトル 1:プリンター 2～10:キー項目（区分～伝票番号）
    Public gudt項目Data As New List(Of 項目)(From i In Enumerable.Range(0, 11) Select New 項目)

    ''' <summary>キー項目（コントロールのTag、gudt項目Dataの添字）</summary>
    Public Enum KeyCtrl
        区分 = 2
        伝票印刷 = 3
        振替種別 = 4
        店舗 = 5
        担当者 = 6
        備考 = 7
        処理日付 = 8
        伝票日付 = 9
        伝票番号 = 10
    End Enum

    ''' <summary>
    ''' These Integer copies of KeyCtrl serve directly as list indexes and loop bounds. For example,
    ''' ctrl区分 To ctrl伝票番号 covers indexes 2 to 10, which is nine entries.
    ''' </summary>
    Public Const ctrl区分 As Integer = KeyCtrl.区分
    Public Const ctrl伝票印刷 As Integer = KeyCtrl.伝票印刷
    Public Const ctrl振替種別 As Integer = KeyCtrl.振替種別
    Public Const ctrl店舗 As Integer = KeyCtrl.店舗
    Public Const ctrl担当者 As Integer = KeyCtrl.担当者
    Public Const ctrl備考 As Integer = KeyCtrl.備考
    Public Const ctrl処理日付 As Integer = KeyCtrl.処理日付
    Public Const ctrl伝票日付 As Integer = KeyCtrl.伝票日付
    Public Const ctrl伝票番号 As Integer = KeyCtrl.伝票番号

    'ファンクションキー番号
    Public Const ctrlF_1 As Integer = 1
    Public Const ctrlF_3 As Integer = 3
    Public Const ctrlF_5 As Integer = 5
    Public Const ctrlF_6 As Integer = 6
    Public Const ctrlF_7 As Integer = 7
    Public Const ctrlF_8 As Integer = 8
    Public Const ctrlF_9 As Integer = 9
    Public Const ctrlF_24 As Integer = 24
#End Region

#Region "色・表示文字"
    Public gcolB新規 As Color = Color.FromArgb(192, 255, 192)
    Public gcolF新規 As Color = Color.DarkGreen
    Public gcolB変更 As Color = Color.FromArgb(255, 255, 192)
    Public gcolF変更 As Color = Color.DarkBlue
    Public gcolB削除 As Color = Color.FromArgb(255, 192, 192)
    Public gcolF削除 As Color = Color.DarkRed
    Public gcolBフリー As Color = Color.LightGray
    Public gcolFフリー As Color = Color.Black
    Public gcolB印字 As Color = Color.LightSkyBlue
    Public gcolF印字 As Color = Color.Black

    Public gstr新規処理 As String = "新規登録"
    Public gstr変更処理 As String = "変更登録"
    Public gstr削除処理 As String = "削除処理"

    Public gstrMsg商品未登録 As String = "商品 未登録"
    Public gstrMsg税区分不正 As String = "課税区分 不正"
#End Region

#Region "明細データ"
    ''' <summary>明細行の初期単価（商品マスタの値）</summary>
    Public Structure IniValue
        Dim decDKIN As Decimal
        Dim decDKINS As Decimal
        Dim decDKINN As Decimal
        Dim decUKIN As Decimal
        Dim decUKINS As Decimal
        Dim decUKINN As Decimal
    End Structure

    ''' <summary>
    ''' Both arrays have an upper bound of 5, so each holds six elements (0 to 5) of matching index.
    ''' </summary>
    Public gudtMeisai(5) As clsIDOT.ClsIDOT.Data_M
    Public gudtIniValue(5) As IniValue
    Public gintReadMax As Integer
    Public gdtbPrint As DataTable
    Public gblnFlgGuidMsg残す As Boolean
#End Region

#Region "マスター一覧"
    ''' <summary>
    ''' The index subroutines in modMyMF_IndexGet fill these tables. gdtbSNAME refers to the same
    ''' object as gdtbSNAME_11 after subMF_Index_Get_SName.
    ''' </summary>
    Public gdtbSNAME As DataTable
    Public gdtbSNAME_11 As DataTable
    Public gdtbSNAME_12 As DataTable
    Public gdtbTENPO As DataTable
    Public gdtbTANTO As DataTable
    Public gdtbBUMON As DataTable
    Public gdtbSIIRE As DataTable
    Public gdtb季節 As DataTable
    Public gdtbCOLOR As DataTable
#End Region

#Region "オブジェクト"
    ''' <summary>
    ''' gobjCommDB is created when the module initialises, so fncInitDB can use its connection. The
    ''' other objects stay Nothing until fncStartMain or fncInitDB creates them.
    ''' </summary>
    Public gobjCommDB As New cls共通処理.cls共通DB
    Public gobjIDOTZ As clsIDOT.ClsIDOT
    Public gobjSYOHN As clsSYOHN.mclsSYOHN
    Public gobjBumon As clsBUMON.mclsBUMON
    Public gobjTanto As clsTANTO.mclsTANTO
    Public gobj共通JAN As clsJAN.mclsJAN
    Public gobjPassWord As FrmPassWard.frmPassW
    Public gFrmMs_Get As frmMASTER_GET.mfrmMASTER_GET
    Public gFrmSyohn_Get As frmMT2_SYOHN_GET.mfrmMT2_SYOHN_GET
    Public mobjDENP_Get As frmSK_DENP_GET.mFrmSK_DENP_GET
    Public mFrmMCalender As frmMCalender.mfrmMCalender
#End Region

#Region "運用設定"
    Public gstrAPL_PATH As String = Application.StartupPath
    Public gstrName As String = ""
    Public gstrVER As String = ""
    Public Const gstrPGMID As String = "SK0407"
    Public gintIni会社 As Integer
    Public gintIni端末 As Integer
    Public gintIni店舗 As Integer
    Public glngIni担当者 As Long
    Public gintIni担当Level As Integer
    Public gstrIniCSV_WRITE_PATHLast As String = ""
    ''' <summary>
    ''' 99999 is only the starting value; fncStartMain overwrites it from the common settings.
    ''' </summary>
    Public gintIni処理店舗 As Integer = 99999
    Public gintIni伝票変更Pass As Integer
    Public gblnIni実行chk As Boolean
    Public gintIni下代表示 As Integer
    Public gint端数処理 As Integer
    ''' <summary>
    ''' The rate is stored as a percentage: fncGet税込額 multiplies by (100 + rate) / 100, so 10 means
    ''' 10 percent.
    ''' </summary>
    Public gdecIni消費税率 As Decimal
#End Region

End Module
