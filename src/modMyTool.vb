'*****************************************************************************
'　機能：SK0407 共通ツール（起動・DB接続・変換・チェック）
'*****************************************************************************
Public Module modMyTool

#Region "起動・DB接続"
    ''' <summary>共通設定を読込み大域変数へセットする。False:プログラム終了</summary>
    Public Function fncStartMain() As Boolean
        ' CInt or CDec on a missing or non-numeric setting throws. Any such failure lands in the
        ' Catch, which reports one message and returns False.
        Try
            gobjCommDB.psb共通開始()
            With gobjCommDB.Xml初期設定
                gstrName = .Xml名称
                gstrVER = .XmlVER
                gintIni会社 = CInt(.Xml会社)
                gintIni端末 = CInt(.Xml端末)
                gintIni店舗 = CInt(.Xml店舗)
                glngIni担当者 = CLng(.Xml担当者)
                gintIni担当Level = CInt(.Xml担当Level)
                gstrIniCSV_WRITE_PATHLast = .XmlCSV_WRITE_PATHLast
                gintIni処理店舗 = CInt(.Xml処理店舗)
                gintIni伝票変更Pass = CInt(.Xml伝票変更Pass)
                ' Any nonzero value turns the check on.
                gblnIni実行chk = CInt(.Xml実行chk) <> 0
                gintIni下代表示 = CInt(.Xml下代表示)
                gint端数処理 = CInt(.Xml端数処理)
                gdecIni消費税率 = CDec(.Xml消費税率)
            End With
        Catch ex As Exception
            MessageBox.Show("共通設定情報の取得エラー" & vbNewLine & "プログラムを終了します", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try

        '検索画面
        gobjPassWord = New FrmPassWard.frmPassW
        ' The search forms are created once here and reused for the whole run. subShowCalendar and
        ' callers of mobjDENP_Get fail with a null reference if fncStartMain has not returned True
        ' first.
        gFrmMs_Get = New frmMASTER_GET.mfrmMASTER_GET
        gFrmSyohn_Get = New frmMT2_SYOHN_GET.mfrmMT2_SYOHN_GET
        mobjDENP_Get = New frmSK_DENP_GET.mFrmSK_DENP_GET
        mFrmMCalender = New frmMCalender.mfrmMCalender
        Return True
    End Function

    ''' <summary>データベース接続とデータクラスの作成。戻値 "":正常 他:エラーメッセージ</summary>
    Public Function fncInitDB() As String
        Try
            With gobjCommDB.mcnnMate
                ' The connection string is set and Open called only when the connection is not
                ' open, so a repeated call keeps the existing connection.
                If .State <> ConnectionState.Open Then
                    .ConnectionString = gobjCommDB.Xml初期設定.XmlConnect
                    .Open()
                End If
            End With
        Catch ex As Exception
            ' The error is returned as text instead of thrown. The caller treats any result other
            ' than "" as failure.
            Return "データベースに接続できません。" & vbNewLine & ex.Message & vbNewLine & "プログラムを終了します"
        End Try

        ' The data classes are created only after the connection succeeds; on the error path they
        ' stay Nothing.
        gobjIDOTZ = New clsIDOT.ClsIDOT
        gobjSYOHN = New clsSYOHN.mclsSYOHN
        gobjBumon = New clsBUMON.mclsBUMON
        gobjTanto = New clsTANTO.mclsTANTO
        gobj共通JAN = New clsJAN.mclsJAN
        Return ""
    End Function
#End Region

#Region "変換"
    ''' <summary>テーブル(CD,NM)からコードの名称を返す。無い時 "未登録"</summary>
    Public Function fncGetNM_MyTable(ByVal dtb As DataTable, ByVal objCD As Object) As String
        ' The IsNumeric check keeps a non-numeric code from being converted to 0 and matching a
        ' row with CD 0. For example, "5" matches CD 5 and returns its NM without trailing spaces,
        ' while "abc" returns 未登録.
        Dim lngCD As Long = fncCheck_CLng(objCD)
        If dtb IsNot Nothing AndAlso IsNumeric(objCD) Then
            For Each dr As DataRow In dtb.Rows
                If CLng(dr("CD")) = lngCD Then Return dr("NM").ToString.TrimEnd
            Next
        End If
        Return "未登録"
    End Function

    ''' <summary>文字列の数値（空・数値以外は0、日付 "2026/12/15" は 20261215）</summary>
    Public Function fncCheck_CLng(ByVal objText As Object) As Long
        Dim lng As Long
        ' Slashes are removed before parsing, so "12/34" gives 1234. Text that TryParse rejects,
        ' such as "1,234" or a value beyond Long range, gives 0.
        If Long.TryParse(Convert.ToString(objText).Replace("/", "").Trim, lng) Then Return lng
        Return 0
    End Function

    Public Function fncCheck_CInt(ByVal objText As Object) As Integer
        Dim lng As Long = fncCheck_CLng(objText)
        ' A value outside Integer range gives 0 instead of raising an overflow; for example
        ' "3000000000" returns 0.
        If lng > Integer.MaxValue Or lng < Integer.MinValue Then Return 0
        Return CInt(lng)
    End Function

    ''' <summary>サイズ名称（部門のサイズ区分とサイズ番号から）</summary>
    Public Function fncGetSIZE_NM(ByVal intSIZEKUBN As Integer, ByVal intSIZENO As Integer) As String
        Dim objCmd As New System.Data.OracleClient.OracleCommand( _
            "SELECT NM FROM SIZEM WHERE KAISYA = :KAISYA AND SIZEKUBN = :SIZEKUBN AND CD = :CD", gobjCommDB.mcnnMate)
        objCmd.Parameters.AddWithValue("KAISYA", gintIni会社)
        objCmd.Parameters.AddWithValue("SIZEKUBN", intSIZEKUBN)
        objCmd.Parameters.AddWithValue("CD", intSIZENO)
        ' ExecuteScalar gives Nothing when no row matches and DBNull when NM is null, and both
        ' return "". The connection must already be open from fncInitDB.
        Dim obj As Object = objCmd.ExecuteScalar()
        If obj Is Nothing OrElse IsDBNull(obj) Then Return ""
        Return obj.ToString.TrimEnd
    End Function

    ''' <summary>税込額（部門の課税区分 0:非課税はそのまま、他は消費税率を掛け端数処理 0:切捨 1:四捨五入 2:切上）</summary>
    Public Function fncGet税込額(ByVal decKIN As Decimal, ByVal int端数処理 As Integer, ByVal intBUMON As Integer) As Decimal
        ' A new department object is created and queried on every call. If fnc部門_get returns
        ' False, the code falls through and applies tax anyway.
        Dim objBumon As New clsBUMON.mclsBUMON
        Dim decWK As Decimal

        objBumon.mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}
        objBumon.mudtBUMON(0).mintKAISYA = gintIni会社
        objBumon.mudtBUMON(0).mintCD = intBUMON
        If objBumon.fnc部門_get() AndAlso objBumon.mudtBUMON(0).mintSIRTAX = 0 Then Return decKIN

        ' The rate is a percentage. With a rate of 8, 105 becomes 113.4, which gives 113 for case
        ' 0, 113 for case 1 and 114 for case 2. For -105 (-113.4), case 2 uses Floor and gives
        ' -114, always rounding away from zero. The rounding follows the int端数処理 argument, not
        ' gint端数処理.
        decWK = decKIN * (100 + gdecIni消費税率) / 100
        Select Case int端数処理
            Case 1
                Return Math.Round(decWK, MidpointRounding.AwayFromZero)
            Case 2
                Return If(decWK < 0, Math.Floor(decWK), Math.Ceiling(decWK))
            Case Else
                Return Math.Truncate(decWK)
        End Select
    End Function
#End Region

#Region "チェック・表示"
    ''' <summary>商品コードとして正しいか（1～13桁の数字）。誤りはキャンセル時以外メッセージ</summary>
    Public Function fncCheckJAN_Tool(ByVal strJAN As String, ByVal blnCancel As Boolean) As Boolean
        Dim lngJAN As Long
        strJAN = strJAN.Trim
        ' Long.TryParse accepts a leading sign, so IndexOfAny rejects "+5". Leading zeros pass:
        ' "00123" is valid, but "0" fails the > 0 test. The 13-digit limit fits in a Long.
        If strJAN.Length <= 13 AndAlso Long.TryParse(strJAN, lngJAN) AndAlso lngJAN > 0 _
           AndAlso strJAN.IndexOfAny("+-.,".ToCharArray) < 0 Then Return True
        If Not blnCancel Then
            MessageBox.Show("商品コードが正しくありません", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        Return False
    End Function

    ''' <summary>プリンター表示（指定なしは通常使うプリンター）</summary>
    Public Function fncCheckPrinter(ByVal strPrinter As String) As String
        ' In VB, a string compared with "" is also equal when it is Nothing, so an unset printer
        ' name gets the label as well.
        If strPrinter = "" Then Return "通常使うプリンター"
        Return strPrinter
    End Function

    ''' <summary>カレンダーから日付を選択し、テキストボックスへ yyyy/MM/dd でセット</summary>
    Public Sub subShowCalendar(ByVal sender As Object)
        ' sender must be a Control whose Text is read and written. Text that IsDate rejects starts
        ' the calendar at today.
        Dim ctlText As Control = sender
        With mFrmMCalender
            .mdteInDate = Today
            If IsDate(ctlText.Text) Then .mdteInDate = CDate(ctlText.Text)
            .ShowDialog()
            ' The text is replaced only when the calendar reports a selection; a cancelled
            ' calendar leaves it as it was.
            If .mblnOutFlag Then ctlText.Text = Format(.mdteOutDate, "yyyy/MM/dd")
        End With
    End Sub
#End Region

End Module
