Imports System.IO
Imports System.Xml.Serialization

Namespace cls共通処理

    '*****************************************************************************
    '　機能：共通処理（データベース接続・共通設定ファイル）
    '*****************************************************************************
    Public Class cls共通DB

        ''' <summary>
        ''' Appended to gstrAPL_PATH, with this constant supplying the leading separator.
        ''' </summary>
        Public Const C_FILE_共通設定 As String = "\INI\共通設定.xml"

        ''' <summary>データベース接続（fncInitDBで開く）</summary>
        Public mcnnMate As New System.Data.OracleClient.OracleConnection

        ''' <summary>共通設定ファイルの内容</summary>
        Public Xml初期設定 As New XmlCommon

        ''' <summary>共通設定ファイルの読込み</summary>
        Public Sub psb共通開始()
            ' Reading and writing both use Encoding.Default, so the file is loaded in the same
            ' encoding it was saved in.
            Using oReader As New StreamReader(gstrAPL_PATH & C_FILE_共通設定, System.Text.Encoding.Default)
                ' A missing or malformed file throws from this method, since nothing here catches
                ' it. On success, a new instance replaces the defaults.
                Xml初期設定 = CType(New XmlSerializer(GetType(XmlCommon)).Deserialize(oReader), XmlCommon)
            End Using
        End Sub

        ''' <summary>共通終了：共通設定ファイルへの書戻し（次回起動時の担当者など）</summary>
        Public Sub psb共通終了()
            ' False means the file is overwritten, not appended, with the current Xml初期設定,
            ' including any values changed while the program ran.
            Using fs As New StreamWriter(gstrAPL_PATH & C_FILE_共通設定, False, System.Text.Encoding.Default)
                ' Every public field of XmlCommon is written as an element, in declaration order.
                Call New XmlSerializer(GetType(XmlCommon)).Serialize(fs, Xml初期設定)
            End Using
        End Sub

    End Class

    ''' <summary>共通設定ファイルの構造</summary>
    Public Class XmlCommon
        ''' <summary>
        ''' Every setting is kept as text. Elements missing from the file keep these initial values
        ''' after deserialising.
        ''' </summary>
        Public Xml名称 As String = ""
        Public XmlVER As String = ""
        Public XmlConnect As String = ""
        Public Xml会社 As String = "0"
        Public Xml端末 As String = "0"
        Public Xml店舗 As String = "0"
        Public Xml担当者 As String = "0"
        Public Xml担当Level As String = "0"
        Public XmlCSV_WRITE_PATHLast As String = ""
        ''' <summary>
        ''' Unlike the other numeric settings, this one starts at "99999" rather than "0".
        ''' </summary>
        Public Xml処理店舗 As String = "99999"
        Public Xml伝票変更Pass As String = "0"
        Public Xml実行chk As String = "0"
        Public Xml下代表示 As String = "0"
        Public Xml端数処理 As String = "0"
        Public Xml消費税率 As String = "0"
    End Class

End Namespace
