' Moves transfer-slip detail lines between the shared gudtMeisai array and the mrsMEISAI grid,
' totals them, and finds, loads and prepares one slip through gobjIDOTZ. Grid row r always maps to
' array element r+1, and the grid keeps one extra trailing row, so the loops over lines run from 0
' to MaxMRows-2. To load a slip, fncGet_1伝票 requires fncGetDenpCount to report exactly one match
' and then reads it; sub表示_1伝票 copies gobjIDOTZ.mudtM into gudtMeisai and calls subDisp_MrsGrid
' and then subTotal_Mrs. To save, fncMake振替Data rebuilds the key from the form and hands
' gudtMeisai back as mudtM.
Partial Public Class frmSK0407
    Inherits System.Windows.Forms.Form

    '//=======================================================================
    '//
    '
    ' Ｆキー処理タイプ

    '
    '//=======================================================================
    '//
    Private Sub subSet_MeisaiArray(ByVal intMRow As Integer, _
                                   ByVal udtSYOHN As clsSYOHN.mclsSYOHN.Data, _
                                   ByVal intSIZEKUBN As Integer)
        ' Fills array element intMRow+1 from a product record plus header values (担当, 振替種別, 処理日付),
        ' so grid row 0 lands in element 1.
        Dim i As Integer

        '//メインデータへの転送
        i = intMRow + 1

        gudtMeisai(i).intLine = intMRow + 1
        gudtMeisai(i).intMKUBN = udtSYOHN.mintSETKUB
        gudtMeisai(i).intBGYO = 0
        gudtMeisai(i).lngTANTO = fncCheck_CLng(txtTanto.Text)
        gudtMeisai(i).intSIIRE = udtSYOHN.mintSIIRE                                 '仕入先
        gudtMeisai(i).intMAKER = udtSYOHN.mintMAKER                                 'メーカー
        gudtMeisai(i).intBUMON = udtSYOHN.mintBUMON                                 '部門
        gudtMeisai(i).intABUMON = 0
        gudtMeisai(i).lngJAN = udtSYOHN.mlngCD                                      'ＪＡＮ
        gudtMeisai(i).intITAK = udtSYOHN.mintITAK                                   '委託区分
        gudtMeisai(i).intTAXKUBN = udtSYOHN.mintSIRTAX                              '課税区分
        gudtMeisai(i).decDKIN = udtSYOHN.mdecDKIN                                   '下代
        gudtMeisai(i).decDKINS = udtSYOHN.mdecDKINS
        gudtMeisai(i).decUKIN = udtSYOHN.mdecUKIN                                   '上代
        gudtMeisai(i).decUKINS = udtSYOHN.mdecUKINS
        ' Line totals use whatever decKOSU the element already holds, because this method never
        ' sets the quantity. Set the quantity before calling. For example, a 下代 of 1200 and a KOSU
        ' of 3 give a decDKEI of 3600, while a KOSU still at 0 gives 0.
        gudtMeisai(i).decDKEI = gudtMeisai(i).decDKIN * gudtMeisai(i).decKOSU
        gudtMeisai(i).decDKEIS = gudtMeisai(i).decDKINS * gudtMeisai(i).decKOSU
        gudtMeisai(i).decUKEI = gudtMeisai(i).decUKIN * gudtMeisai(i).decKOSU
        gudtMeisai(i).decUKEIS = gudtMeisai(i).decUKINS * gudtMeisai(i).decKOSU
        gudtMeisai(i).intFRKUBN = fncCheck_CInt(txt振替種別.Text)
        ' Only lines with intGYO = 0 have their change-tracking fields cleared. Any other line
        ' keeps the *_Old snapshot taken when subDisp_MrsGrid loaded the slip, so the original
        ' JAN, quantity and totals are still there to compare against.
        If gudtMeisai(i).intGYO = 0 Then
            gudtMeisai(i).intSKUBN = 0
            gudtMeisai(i).intZKOSIN = 0
            gudtMeisai(i).lngJan_Old = 0
            gudtMeisai(i).decZKOSU_Old = 0
            gudtMeisai(i).decZDKEI_Old = 0
            gudtMeisai(i).decZUKEI_Old = 0
        End If
        gudtMeisai(i).intNDATE = fncCheck_CInt(txtSDate.Text)
        gudtMeisai(i).strHINBAN = udtSYOHN.mstrHINBAN
        gudtMeisai(i).intCOLONO = udtSYOHN.mintCOLONO
        gudtMeisai(i).intSIZENO = udtSYOHN.mintSIZENO
        gudtMeisai(i).intKISETU = udtSYOHN.mintKISETU
        gudtMeisai(i).intKIKAKCD1 = udtSYOHN.mintKIKAKCD1
        gudtMeisai(i).intKIKAKCD2 = udtSYOHN.mintKIKAKCD2
        gudtMeisai(i).intKIKAKCD3 = udtSYOHN.mintKIKAKCD3
        gudtMeisai(i).intKIKAKCD4 = udtSYOHN.mintKIKAKCD4
        gudtMeisai(i).intKIKAKCD5 = udtSYOHN.mintKIKAKCD5
        gudtMeisai(i).intKIKAKCD6 = udtSYOHN.mintKIKAKCD6
        gudtMeisai(i).intHINKUBN1 = udtSYOHN.mintHINKUBN1
        gudtMeisai(i).intHINKUBN2 = udtSYOHN.mintHINKUBN2
        gudtMeisai(i).intGENKA = udtSYOHN.mintGENKA                                 '原価方式
        gudtMeisai(i).intPRES = udtSYOHN.mintPRES
        gudtMeisai(i).strNAME = udtSYOHN.mstrNM                     '商品名
        ' The size name depends on the intSIZEKUBN the caller passes. When a slip is loaded,
        ' subDisp_MrsGrid takes the value from the 部門 record instead.
        gudtMeisai(i).strCOLONAME = fncGetNM_MyTable(gdtbCOLOR, udtSYOHN.mintCOLONO)
        gudtMeisai(i).strSIZENAME = fncGetSIZE_NM(intSIZEKUBN, udtSYOHN.mintSIZENO)
        gudtMeisai(i).intSIRTAX = udtSYOHN.mintSIRTAX

    End Sub
    '
    '//-----------------------------------------------------------------------
    '//
    Private Sub subDisp_MeisaiArray(ByVal intMRow As Integer)
        ' Writes one array element back to grid row intMRow using the same +1 offset as
        ' subSet_MeisaiArray.
        Dim i As Integer

        i = intMRow + 1
        Me.mrsMEISAI(intMRow, "JAN").Value = gudtMeisai(i).lngJAN                              'JANコード
        Me.mrsMEISAI(intMRow, "NM_JAN").Value = gudtMeisai(i).strNAME                           '商品名
        Me.mrsMEISAI(intMRow, "SIIRE_NM").Value = fncGetNM_MyTable(gdtbSIIRE, gudtMeisai(i).intSIIRE)   '仕入先名
        Me.mrsMEISAI(intMRow, "HINBAN_CD").Value = gudtMeisai(i).strHINBAN                    '品番
        ' ITEM and KISETU are written only for a positive code. With a code of 0, the cell keeps
        ' whatever it showed before rather than being cleared.
        If 0 < gudtMeisai(i).intBUMON Then
            Me.mrsMEISAI(intMRow, "ITEM").Value = fncGetNM_MyTable(gdtbBUMON, gudtMeisai(i).intBUMON) 'アイテム
        End If
        If 0 < gudtMeisai(i).intKISETU Then
            Me.mrsMEISAI(intMRow, "KISETU").Value = fncGetNM_MyTable(gdtb季節, gudtMeisai(i).intKISETU) '季節
        End If

        Me.mrsMEISAI(intMRow, "SIZE_A").Value = gudtMeisai(i).strSIZENAME                             'サイズ
        Me.mrsMEISAI(intMRow, "COLOR").Value = gudtMeisai(i).strCOLONAME                                 'カラー
        Me.mrsMEISAI(intMRow, "KOSU").Value = gudtMeisai(i).decKOSU                                    '個数
        ' The 下代 columns are filled only when gintIni下代表示 is positive. Otherwise those cells stay
        ' untouched.
        If 0 < gintIni下代表示 Then
            Me.mrsMEISAI(intMRow, "DKIN").Value = gudtMeisai(i).decDKIN
            ' Both totals here are recomputed as price times quantity instead of using the stored
            ' decDKEI and decUKEI. The grid therefore matches the current quantity even if the
            ' stored totals were not refreshed.
            Me.mrsMEISAI(intMRow, "DKEI").Value = gudtMeisai(i).decDKIN * gudtMeisai(i).decKOSU
        End If
        Me.mrsMEISAI(intMRow, "UKIN").Value = gudtMeisai(i).decUKIN                                  '上代
        Me.mrsMEISAI(intMRow, "UKEI").Value = gudtMeisai(i).decUKIN * gudtMeisai(i).decKOSU         '上代計
    End Sub

    '//(処理概要)
    '// 1.使用するグリッドを表示してあるか
    '// 2.明細の行数分　に関する処理　（Focusをセットする行は別に）
    '//
    Private Sub subDisp_MrsGrid(ByVal udtkey As clsIDOT.ClsIDOT.Data_Key, _
                               ByVal intReadMax As Integer)
        ' For each of the intReadMax loaded lines, looks up names from the masters, stores a
        ' snapshot for change checks, and writes the line to grid row i-1.
        Dim i As Integer
        Dim j As Integer


        ' Sizes the grid to one row more than the number of lines, which leaves an empty entry row
        ' at the bottom.
        Me.mrsMEISAI.MaxMRows = intReadMax + 1

        For i = 1 To intReadMax
            j = i - 1
            With gudtMeisai(i)
                .intLine = i
                ' The shared 部門 lookup object is reset to a single key element before each query,
                ' so no key from an earlier line carries over.
                ReDim gobjBumon.mudtBUMON(0)
                gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                gobjBumon.mudtBUMON(0).mintCD = .intBUMON
                If gobjBumon.fnc部門_get = True Then
                    Me.mrsMEISAI(j, "ITEM").Value = gobjBumon.mudtBUMON(0).mstrNM '部門名
                    .strSIZENAME = fncGetSIZE_NM(gobjBumon.mudtBUMON(0).mintSIZEKUBN, .intSIZENO)
                Else
                    ' If the 部門 lookup fails, the ITEM cell shows a placeholder and the size name
                    ' is blanked, since there is no size kubun to resolve it with.
                    Me.mrsMEISAI(j, "ITEM").Value = "アイテム 未登録"
                    .strSIZENAME = ""
                End If

                '//商品名の取りこみ
                ReDim gobjSYOHN.mudtSYOHN(0)
                gobjSYOHN.mudtSYOHN(0).mintKAISYA = udtkey.intKAISYA
                gobjSYOHN.mudtSYOHN(0).mintTENPO = udtkey.intTENPO
                gobjSYOHN.mudtSYOHN(0).mlngCD = .lngJAN
                ' The product lookup is keyed by company and store from the slip key plus the
                ' line's JAN. If it fails, only the name is replaced by gstrMsg商品未登録, and the 規格,
                ' 品区分, 原価 and PRES fields keep the values read from the slip.
                If gobjSYOHN.fnc商品_get() = True Then
                    .strNAME = gobjSYOHN.mudtSYOHN(0).mstrNM
                    .intKIKAKCD1 = gobjSYOHN.mudtSYOHN(0).mintKIKAKCD1
                    .intKIKAKCD2 = gobjSYOHN.mudtSYOHN(0).mintKIKAKCD2
                    .intKIKAKCD3 = gobjSYOHN.mudtSYOHN(0).mintKIKAKCD3
                    .intKIKAKCD4 = gobjSYOHN.mudtSYOHN(0).mintKIKAKCD4
                    .intKIKAKCD5 = gobjSYOHN.mudtSYOHN(0).mintKIKAKCD5
                    .intKIKAKCD6 = gobjSYOHN.mudtSYOHN(0).mintKIKAKCD6
                    .intHINKUBN1 = gobjSYOHN.mudtSYOHN(0).mintHINKUBN1
                    .intHINKUBN2 = gobjSYOHN.mudtSYOHN(0).mintHINKUBN2
                    .intGENKA = gobjSYOHN.mudtSYOHN(0).mintGENKA
                    .intPRES = gobjSYOHN.mudtSYOHN(0).mintPRES
                Else
                    .strNAME = gstrMsg商品未登録
                End If

                .intJAN_Out_Flag = 0
                .intJAN_In_Flag = 0
                .strCOLONAME = fncGetNM_MyTable(gdtbCOLOR, .intCOLONO)
                .intSIRTAX = .intTAXKUBN
                ' Snapshots the loaded JAN, quantity and totals into the *_Old fields.
                ' subSet_MeisaiArray keeps these for lines whose intGYO is nonzero.
                .lngJan_Old = .lngJAN '//old ｾｯﾄ
                .decZKOSU_Old = .decKOSU
                .decZDKEI_Old = .decDKEI
                .decZUKEI_Old = .decUKEI

                '//
                '//=============================================================
                '//1行目
                Me.mrsMEISAI(j, "JAN").Value = .lngJAN          'JAN
                Me.mrsMEISAI(j, "NM_JAN").Value = .strNAME      '商品名
                Me.mrsMEISAI(j, "SIIRE_NM").Value = fncGetNM_MyTable(gdtbSIIRE, .intSIIRE)
                Me.mrsMEISAI(j, "HINBAN_CD").Value = .strHINBAN
                Me.mrsMEISAI(j, "KISETU").Value = fncGetNM_MyTable(gdtb季節, .intKISETU)
                Me.mrsMEISAI(j, "SIZE_A").Value = .strSIZENAME
                Me.mrsMEISAI(j, "COLOR").Value = .strCOLONAME  '色
                If 0 < gintIni下代表示 Then
                    Me.mrsMEISAI(j, "DKIN").Value = .decDKIN   '下代
                    Me.mrsMEISAI(j, "DKEI").Value = .decDKEI ' 下代計
                End If
                Me.mrsMEISAI(j, "KOSU").Value = .decKOSU        '個数
                Me.mrsMEISAI(j, "UKIN").Value = .decUKIN        '上代
                Me.mrsMEISAI(j, "UKEI").Value = .decUKEI ' 上代計

                '//変更時の比較のため退避しておく
                gudtIniValue(i).decDKIN = .decDKIN
                gudtIniValue(i).decDKINS = .decDKINS
                gudtIniValue(i).decDKINN = .decDKIN
                gudtIniValue(i).decUKIN = .decUKIN
                gudtIniValue(i).decUKINS = .decUKINS
                gudtIniValue(i).decUKINN = .decUKIN
            End With
        Next i
        ' Marks the extra trailing row's header with "*" so it reads as the entry row.
        Me.mrsMEISAI.RowHeaders(Me.mrsMEISAI.MaxMRows - 1, 0, 0).Caption = "*"
    End Sub
    '//-----------------------------------------------------------------------
    '//(処理概要)　明細部分の合計を計算し書式設定する
    '//(注意)　小数点以下は表示上で処理する
    '//          計算は少数点以下でする
    Private Sub subTotal_Mrs()
        ' Adds up quantity and the stored line totals for every line not flagged as deleted, then
        ' shows the quantity and both totals in the footer labels.
        Dim j As Integer
        Dim k As Integer

        Dim decTotal_KOSU As Decimal = 0
        Dim decTotal_DKIN As Decimal = 0
        Dim decTotal_DKINS As Decimal = 0
        Dim decTotal_UKIN As Decimal = 0
        Dim decTotal_UKINS As Decimal = 0


        '//=======================================================================
        For k = 0 To Me.mrsMEISAI.MaxMRows - 2
            j = k + 1
            ' A nonzero intchkDelete leaves the line out of the totals, although it still exists
            ' in the array.
            If 0 = gudtMeisai(j).intchkDelete Then
                decTotal_KOSU = decTotal_KOSU + gudtMeisai(j).decKOSU
                decTotal_DKIN = decTotal_DKIN + gudtMeisai(j).decDKEI
                decTotal_DKINS = decTotal_DKINS + gudtMeisai(j).decDKEIS
                decTotal_UKIN = decTotal_UKIN + gudtMeisai(j).decUKEI
                decTotal_UKINS = decTotal_UKINS + gudtMeisai(j).decUKEIS
            End If
        Next


        ' The format string has no decimal places, so totals show as whole numbers with thousands
        ' separators. For example, 1234567 shows as "1,234,567".
        Me.lblTkosu.Text = Format(decTotal_KOSU, "##,###,###,##0")
        Me.lblTDkei.Text = Format(decTotal_DKIN, "##,###,###,##0")

        Me.lblTUkei.Text = Format(decTotal_UKIN, "##,###,###,##0")
    End Sub

    '//(機能)伝票単位にデータをまとめる
    '//(戻値)0:正常
    '//     :1:データ作成エラー

    Private Function fncMake振替Data(ByVal enmMode As 処理Mode) As Integer
        ' Sets the gobjIDOTZ key from the header controls, stamps each line with the print flag,
        ' and passes the whole array over as mudtM. It returns RTN_OK (0) on its only path.
        Dim j As Integer
        Dim i As Integer
        Dim k As Integer

        Const RTN_OK As Integer = 0

        If Me.chkPrint.Checked = True Then
            k = 1
        Else
            k = 0
        End If
        With gobjIDOTZ
            '//Key項目のセット
            .mudtKey.intKAISYA = gintIni会社
            .mudtKey.intS_DATE = fncCheck_CInt(txtSDate.Text)
            .mudtKey.intTENPO = fncCheck_CInt(txtTenpo.Text)
            ' The 区分 code is the combo index plus 11, so index 0 gives 11 and index 1 gives
            ' 12. The search dialog and fncGetDenpCount use the same offset, and
            ' fnc検索_FrmDENP_GET subtracts it again, so all of them must change together.
            .mudtKey.intKUBN = cboKUBUN.SelectedIndex + 11
            .mudtKey.intATEN = 0
            .mudtKey.intDDATE = fncCheck_CInt(txtDDate.Text)
            .mudtKey.intDENP = fncCheck_CInt(txtDenp.Text)
            gudtMeisai(1).strMEMO = txtBiko.Text.TrimEnd
            '//=======================================================================
            '//

            For j = 0 To Me.mrsMEISAI.MaxMRows - 2
                i = j + 1
                ' The JAN in/out flags are cleared only on lines that are not deleted, while
                ' intDENPR is set on every line, deleted ones included.
                If gudtMeisai(i).intchkDelete = 0 Then
                    gudtMeisai(i).intJAN_Out_Flag = 0
                    gudtMeisai(i).intJAN_In_Flag = 0
                End If
                gudtMeisai(i).intDENPR = k
            Next j
            ' mudtMB is cut back to a single element before mudtM is replaced with the current
            ' detail array.
            ReDim .mudtMB(0)
            .mudtM = gudtMeisai
            fncMake振替Data = RTN_OK


        End With

    End Function
    '//=======================================================================
    '// 機能 :同じJANがあればその場所を返す
    '//=======================================================================
    Private Function fncCheckSameJAN(ByVal lngJAN As Long, _
                                     ByVal intIn_MRow As Integer) As Integer
        ' Returns the 0-based grid row of another live line with the same JAN, or -1 if there is
        ' none. The row being edited (intIn_MRow) and deleted lines are skipped, and the first
        ' match from the top wins. For example, if rows 0 and 2 hold the same JAN, a call for row
        ' 2 returns 0.
        Dim intLine As Integer
        Dim i As Integer

        For i = 0 To Me.mrsMEISAI.MaxMRows - 2
            intLine = i + 1
            With gudtMeisai(intLine)
                If .intchkDelete = 0 Then
                    If intIn_MRow <> i Then
                        If lngJAN = .lngJAN Then
                            Return i
                        End If
                    End If
                End If
            End With
        Next i

        Return -1
    End Function
    '//**********************************************************
    '// 機能:1伝票の取得
    '// 戻り：伝票単位の取得がOKのときTrue,Falseのときは該当なし
    '//**********************************************************
    Private Function fncGet_1伝票(ByVal blnFullKey As Boolean) As Boolean
        ' Loads a slip only when exactly one match exists. A negative count means a check error, 0
        ' means no slip and more than 1 means the user must pick one with the F11 search. Each of
        ' these shows a warning and returns False.
        Dim intDE_Max As Integer
        Dim strMSG As String
        fncGet_1伝票 = False
        strMSG = ""
        ' fncGetDenpCount also leaves the search key in gobjIDOTZ.mudtKey, and FncIdotz_SEQ_Get
        ' below relies on that key being set.
        intDE_Max = fncGetDenpCount(blnFullKey)
        If 0 > intDE_Max Then
            strMSG = "伝票番号のチェック エラー。"
        End If
        If 0 = intDE_Max Then
            strMSG = "この振替伝票はありません。"
        End If
        If 1 < intDE_Max Then
            strMSG = "この振替伝票は複数あります。  F11 検索 で選択して下さい。"
        End If
        If strMSG <> "" Then
            strMSG = strMSG & vbCrLf & "処理を中止します"
            MessageBox.Show(strMSG, "確認", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return fncGet_1伝票
        End If
        ' The data read runs only if the SEQ lookup succeeded, and its result becomes the return
        ' value.
        fncGet_1伝票 = gobjIDOTZ.FncIdotz_SEQ_Get
        If fncGet_1伝票 = True Then
            fncGet_1伝票 = gobjIDOTZ.FncIdotz_DATA_Get
        End If
    End Function
    '//**********************************************************
    '// 機能:1伝票の表示
    '//**********************************************************
    Private Sub sub表示_1伝票()

        ' The array is sized five elements past the read count so there are spare slots beyond the
        ' loaded lines. CopyTo starts at index 0, which keeps each element at the same index it
        ' had in mudtM.
        gintReadMax = gobjIDOTZ.mintM_Read_Max

        ReDim gudtMeisai(gintReadMax + 5)
        ReDim gudtIniValue(gintReadMax + 5)

        gobjIDOTZ.mudtM.CopyTo(gudtMeisai, 0)

        '''''''''''''''''''''''''''''''''''''''''

        With Me
            '－－－基本データのセット
            .lbl振替種別NM.Text = fncGetNM_MyTable(gdtbSNAME, fncCheck_CInt(.txt振替種別.Text))
            .lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(.txtTenpo.Text))
            .lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, gudtMeisai(1).lngTANTO)
            .txtTanto.Text = gudtMeisai(1).lngTANTO.ToString
            .txtBiko.Text = gudtMeisai(1).strMEMO
            .chkPrint.Checked = gudtMeisai(1).intDENPR <> 0
            ' The numeric date is shown with slashes. For example, 12345678 is shown as
            ' "1234/56/78".
            .txtDDate.Text = Format(gobjIDOTZ.mudtKey.intDDATE, "####/##/##")
        End With
        ' The grid must be filled before the totals, because subTotal_Mrs loops up to the MaxMRows
        ' that subDisp_MrsGrid sets.
        Call subDisp_MrsGrid(gobjIDOTZ.mudtKey, gintReadMax)
        Call subTotal_Mrs()

        '－－－Ｆキー制御のセット
        Call sub処理区分Fkey設定(genmMode)


        '－－－操作できない場所の色を付ける
        With Me
            ' Once a slip is shown, the key fields are disabled so the loaded slip's key cannot be
            ' edited.
            .cboKUBUN.Enabled = False
            .txt振替種別.Enabled = False
            .cbo振替種別.Enabled = False
            .txtTenpo.Enabled = False
            .cboTenpo.Enabled = False
            .txtSDate.Enabled = False
            .txtDenp.Enabled = False
        End With
        ' In 変更 mode, focus goes to the grid's top row and last column. In 削除 mode, the F-key
        ' panel prompts for F12 and focuses the execute key.
        If genmMode = 処理Mode.変更 Then
            Me.mrsMEISAI.Focus()
            Me.mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.LastCol)
            Me.mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.TopRow)
        ElseIf genmMode = 処理Mode.削除 Then
            CntFP.mcntFPstrMsg = " F12実行で、この伝票を削除します。"
            CntFP.cntsubFP_Disp(5)
            CntFP.cntsubFP_Focus(F実行)
        End If
    End Sub

    ''' <summary>
    ''' Fills the slip search dialog's inputs from the form and shows it. Only when the user
    ''' confirms a choice does it copy the chosen key back into the form controls and into
    ''' gobjIDOTZ.mudtKey, and then return True.
    ''' </summary>
    Private Function fnc検索_FrmDENP_GET() As Boolean
        fnc検索_FrmDENP_GET = False

        With mobjDENP_Get
            .mcnnMate = gobjCommDB.mcnnMate '//データベースセット
            .gintInMode = 1
            .gintInDenpNo = 38
            .gintInIKaisya = gintIni会社
            .gintIn区分 = cboKUBUN.SelectedIndex + 11
            .gintIn処理日付 = 99999999
            .gintIn伝票日付 = 99999999
            .gintIn店舗 = fncCheck_CInt(txtTenpo.Text)
            .glngIn担当者 = 0
            .gintIn伝票番号 = 0
            .gintIn店舗in = 0
        End With

        mobjDENP_Get.ShowDialog()
        Me.Refresh()
        If mobjDENP_Get.gblnOutFlag = True Then '//フォームの戻り値確認

            With mobjDENP_Get
                ' Reverses the + 11 offset used to build the 区分 code.
                cboKUBUN.SelectedIndex = .gintOut区分 - 11
                txtSDate.Text = Format(.gintOut処理日付, "0000/00/00")
                txtDDate.Text = Format(.gintOut伝票日付, "0000/00/00")
                txt振替種別.Text = .glngOut振替.ToString
                txtDenp.Text = .gintOut伝票番号.ToString
                txtTenpo.Text = .gintOut店舗.ToString

            End With
            gobjIDOTZ.mintKaisya = gintIni会社
            With gobjIDOTZ
                .mudtKey.intKAISYA = gintIni会社
                .mudtKey.intS_DATE = mobjDENP_Get.gintOut処理日付
                .mudtKey.intTENPO = mobjDENP_Get.gintOut店舗
                .mudtKey.intKUBN = mobjDENP_Get.gintOut区分
                .mudtKey.intDDATE = mobjDENP_Get.gintOut伝票日付
                .mudtKey.intDENP = mobjDENP_Get.gintOut伝票番号
                ' intSEQ comes only from the dialog, because fncGetDenpCount builds its key from
                ' the form fields and never sets a 連番.
                .mudtKey.intSEQ = mobjDENP_Get.gintOut連番
            End With
            fnc検索_FrmDENP_GET = True
        End If
    End Function


    '//=======================================================================
    '//マスターを検索するが条件は一つ　戻り値は、０以上　エラー等は-1
    '//第１引数  -  おもに取得したいキーの値
    '//第２引数  -  取得データを表示するラベル属性
    Private Function fnc検索ByMasterGet(ByVal intMaster As Integer, _
                    Optional ByVal lblNM As Label = Nothing) As Long

        ' Opens the master search dialog and returns the chosen code, or -1 if the user cancels. A
        ' negative intMaster opens the same master as its absolute value but changes what happens
        ' after a pick, as in case -14.
        Dim lngReturn As Long


        lngReturn = -1

        With gFrmMs_Get
            .mblnInCond1_Flag = False
            .mstrInCond1_Name = ""
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0
            .mblnInCond2_Flag = False
            .mstrInCond2_Name = ""
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0

            If intMaster < 0 Then
                .mintInMaster = intMaster * -1
            Else
                .mintInMaster = intMaster
            End If

            .mintInKaisya = gintIni会社              'Key項目 会社

            ' Masters 3, 5, 8 and 13 show one range condition, with bounds set per master. For
            ' master 13, the sub-master (9 or 10) depends on the cboKUBUN index. Any other master
            ' shows no condition row.
            Select Case .mintInMaster
                Case 3
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = "店舗:"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 999
                Case 5
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = "部門:"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 9999
                Case 8
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = "仕入先:"
                    .mlngInCond1_From = 1
                    .mlngInCond1_To = 999999
                Case 13
                    .mblnInCond1_Flag = True
                    .mlngInCond1_From = 1
                    .mlngInCond1_To = 9999999999
                    If cboKUBUN.SelectedIndex = 0 Then
                        .mstrInCond1_Name = "振替種別:"
                        .mintInMasterSub = 9
                    ElseIf cboKUBUN.SelectedIndex = 1 Then
                        .mstrInCond1_Name = "振替種別:"
                        .mintInMasterSub = 10
                    End If

            End Select
            '//=====================================================================
            '//
            If .mblnInCond1_Flag = True Then
                ' The dialog is made taller only when condition rows are shown, at 500 for one row
                ' and 525 for two.
                .Height = 500
                If .mblnInCond2_Flag = True Then
                    .Height = 525
                End If
            End If

        End With

        ' mblnChk_Cancel stays True only while the modal dialog is open.
        mblnChk_Cancel = True
        gFrmMs_Get.ShowDialog()
        mblnChk_Cancel = False

        With gFrmMs_Get
            If .mblnOutFlag = True Then
                ' After a pick, -14 puts the code into CntHP name slot 8 and runs subTANTO_Get,
                ' master 5 leaves focus where it is, and every other value moves focus to the next
                ' control.
                Select Case intMaster
                    Case -14
                        Me.CntHP.mcntHP_NAME(8) = .mlngOutCD.ToString
                        subTANTO_Get(True)
                    Case 5 '部門
                    Case Else
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End Select
                lngReturn = .mlngOutCD '//

                If Not lblNM Is Nothing Then
                    lblNM.Text = .mstrOutNM.TrimEnd   '名称の表示
                End If
            End If
        End With

        Return lngReturn
    End Function

    '//**********************************************************
    '//同じキーを持つ複数の伝票の存在チェックし存在すればカウント数を返す
    '//処理内容　　：内部構造　会社、処理日付・区分・店舗　までが条件（個数を求める）
    Private Function fncGetDenpCount(ByVal blnFullKey As Boolean) As Integer
        ' Builds the slip key from the form, with 伝票日付 set to 0 when blnFullKey is False, and
        ' returns the FncIdotz_Check_SEQ count for it. The key stays in gobjIDOTZ for the caller.
        Dim intDenpDate As Integer

        intDenpDate = fncCheck_CInt(txtDDate.Text)

        gobjIDOTZ.mintKaisya = gintIni会社

        With gobjIDOTZ
            .mudtKey.intKAISYA = gintIni会社
            .mudtKey.intS_DATE = fncCheck_CInt(txtSDate.Text)
            .mudtKey.intTENPO = fncCheck_CInt(txtTenpo.Text)
            .mudtKey.intKUBN = cboKUBUN.SelectedIndex + 11
            .mudtKey.intDDATE = If(blnFullKey, intDenpDate, 0)
            .mudtKey.intDENP = fncCheck_CInt(txtDenp.Text)

        End With

        Return gobjIDOTZ.FncIdotz_Check_SEQ
    End Function


#Region "Xmlの構造体"
    ''' <summary>
    ''' Holds the screen's header settings as strings, one field per setting such as 区分, 店舗, 担当者 and
    ''' the two dates.
    ''' </summary>
    Public Structure XmlData
        Dim Xml名称 As String
        Dim XmlTitle As String
        Dim XmlMyPrinter As String
        Dim Xml区分 As String
        Dim Xml伝票印刷 As String
        Dim Xml振替種別 As String
        Dim Xml店舗 As String
        Dim Xml担当者 As String
        Dim Xml備考 As String
        Dim Xml処理日付 As String
        Dim Xml伝票日付 As String
        Dim Xml伝票番号 As String
    End Structure
#End Region

End Class
