'*****************************************************************************
'　ジョブが拠り所とする規則のテスト（伝票データ・JAN・入力チェック・共通ツール・印刷SQL）
'*****************************************************************************
Imports System.ComponentModel
Imports System.Reflection

''' <summary>
''' Tests the rules the SK0407 job relies on: IDOTZ slip storage through clsIDOT, JAN check digits,
''' NnsTextBox leave checks, the common tool functions, the screen item definition parser and the
''' print SQL. Database tests first call subDB, which gives each test a fresh copy of the sample
''' database. They then build slips with fncIns, which fills lines from index 1 and derives each
''' amount from the line number. Input checks go through fncLeave, which raises validation by
''' reflection and relies on the modTestHelper timer to answer any message box and record its text
''' in gMessages.
''' </summary>
Public Class RuleTests

    '*** 伝票を IDOTZ に登録（会社1・店舗1・処理日 20261214、振替種別は区分-10、n 行目は個数 n・下代 1000・上代 2000）
    Friend Shared Function fncIns(ByVal intKUBN As Integer, ByVal intDENP As Integer, ByVal intDDATE As Integer,
                                  ByVal intDENPR As Integer, ParamArray lngJAN() As Long) As clsIDOT.ClsIDOT
        Dim obj As New clsIDOT.ClsIDOT With {.mintKaisya = 1, .mlngTANTO = 1, .mstrPGMID = "SK0407", .mintM_udt_Max = lngJAN.Length}
        obj.mudtKey = New clsIDOT.ClsIDOT.Data_Key With {.intKAISYA = 1, .intS_DATE = 20261214, .intTENPO = 1,
            .intKUBN = intKUBN, .intDDATE = intDDATE, .intDENP = intDENP}
        ' Index 0 is left unused, so lines sit at 1 to Length, matching mintM_udt_Max.
        ReDim obj.mudtM(lngJAN.Length)
        For i As Integer = 1 To lngJAN.Length
            obj.mudtM(i) = New clsIDOT.ClsIDOT.Data_M With {.lngJAN = lngJAN(i - 1), .decKOSU = i, .decDKIN = 1000,
                .decUKIN = 2000, .decDKEI = 1000 * i, .decUKEI = 2000 * i, .intFRKUBN = intKUBN - 10, .intDENPR = intDENPR}
        Next
        ' A failed insert stops the test here, so every returned object is a stored slip.
        Assert.True(obj.FncIdotz_Insert_Syori())
        Return obj
    End Function

    '*** 見本DBを複製し、プログラムと同じく共通設定を読み接続する（画面なし）
    Friend Shared Sub subDB()
        fncSetupEnv()
        Assert.True(fncStartMain())
        ' The test expects an empty string from database initialisation when it succeeds.
        Assert.Equal("", fncInitDB())
    End Sub

    '*** 入力欄の離脱チェック（Validating）。True:離脱できる（エラーの値は後の検証に残さない）
    Private Shared Function fncLeave(ByVal txt As NnsTextBox.NnsTextBox, ByVal strText As String) As Boolean
        Dim e As New CancelEventArgs
        txt.Text = strText
        ' OnValidating is protected, so it is raised by reflection; a handler that rejects the
        ' value sets e.Cancel.
        txt.GetType.GetMethod("OnValidating", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(txt, {e})
        ' Pumps messages so the helper timer can answer and record any message box the check
        ' opened.
        Application.DoEvents()
        ' Clearing a rejected value keeps it from failing a later leave check on the same form.
        If e.Cancel Then txt.Text = ""
        Return Not e.Cancel
    End Function

#Region "clsIDOT"
    <Fact>
    Public Sub IDOT_件数は伝票単位で伝票日付0は日付を問わず削除済を除く()
        subDB()
        ' Slip 7 on 20261201 has two lines, but it must still count as one slip.
        fncIns(11, 7, 20261201, 0, 4901234567894, 4512345678906)
        fncIns(11, 8, 20261201, 0, 4901234567894)
        Dim obj As clsIDOT.ClsIDOT = fncIns(11, 7, 20261202, 0, 4901234567894)
        ' Date 0 counts slip 7 on both dates, giving 2 slips and not the 3 stored lines.
        obj.mudtKey.intDDATE = 0
        Assert.Equal(2, obj.FncIdotz_Check_SEQ())
        obj.mudtKey.intDDATE = 20261202
        Assert.Equal(1, obj.FncIdotz_Check_SEQ())
        Assert.True(obj.FncIdotz_Delete_Syori())
        ' After deletion the count is 0, so deleted slips are excluded.
        Assert.Equal(0, obj.FncIdotz_Check_SEQ())
    End Sub

    <Fact>
    Public Sub IDOT_同じキーの再登録は新しい連番になり_連番取得は最初の伝票()
        subDB()
        Dim objA As clsIDOT.ClsIDOT = fncIns(12, 9, 20261201, 0, 4901234567894)
        ' Same kind, number and date as objA, so the insert gives it the next sequence number
        ' instead of failing.
        Dim objB As clsIDOT.ClsIDOT = fncIns(12, 9, 20261201, 0, 4512345678906)
        Assert.Equal({1, 2}, {objA.mudtKey.intSEQ, objB.mudtKey.intSEQ})
        Assert.Equal(2, objB.FncIdotz_Check_SEQ())
        ' SEQ_Get sets the key back to the lowest sequence (1), not the one just inserted.
        Assert.True(objB.FncIdotz_SEQ_Get())
        Assert.Equal(1, objB.mudtKey.intSEQ)
    End Sub

    <Fact>
    Public Sub IDOT_変更登録は取消行を削除_既存行を書換え_追加行を最終行の次へ()
        subDB()
        Dim obj As clsIDOT.ClsIDOT = fncIns(11, 10, 20261201, 0, 4901234567894, 4901234567900, 4901234567917)
        Assert.True(obj.FncIdotz_DATA_Get())
        ' Rows 4 and 5 are new lines appended after the three loaded ones.
        ReDim Preserve obj.mudtM(5)
        obj.mudtM(1).intchkDelete = 1
        obj.mudtM(2).decKOSU = 5
        obj.mudtM(4).lngJAN = 4512345678906
        ' A new line already marked deleted must not be stored.
        obj.mudtM(5) = New clsIDOT.ClsIDOT.Data_M With {.lngJAN = 4512345678913, .intchkDelete = 1}
        obj.mintM_udt_Max = 5
        Assert.True(obj.FncIdotz_Update_Syori())
        Assert.True(obj.FncIdotz_DATA_Get())
        Assert.Equal({2, 3, 4}, obj.mudtM.Skip(1).Select(Function(m) m.intGYO))
        Assert.Equal({5D, 3D}, {obj.mudtM(1).decKOSU, obj.mudtM(2).decKOSU})
        Assert.Equal(4512345678906, obj.mudtM(3).lngJAN)
        ' The deleted line keeps its row with today's date in DELDATE; fncCount returns that
        ' scalar as an integer.
        Assert.Equal(CInt(Format(Today, "yyyyMMdd")), fncCount("SELECT DELDATE FROM IDOTZ WHERE DENP = 10 AND GYO = 1"))
    End Sub

    <Fact>
    Public Sub IDOT_印刷済更新は印刷した伝票の印刷待ちの有効な行だけ()
        subDB()
        fncIns(11, 20, 20261201, 1, 4901234567894)
        fncIns(12, 21, 20261201, 0, 4901234567894)
        ' Slip 22 is printed but then deleted, so its status must not move.
        Assert.True(fncIns(12, 22, 20261201, 1, 4901234567894).FncIdotz_Delete_Syori())
        fncIns(11, 23, 20261201, 1, 4901234567894)          '印刷していない伝票
        gdtbPrint = New DataTable
        ' gdtbPrint holds the keys of the printed slips; slip 23 is left out of it.
        gobjIDOTZ.FncSQL_DataTable_EXEC("SELECT KUBN, TENPO, DDATE, DENP FROM IDOTZ WHERE DENP IN (20, 21, 22)", gdtbPrint)
        Assert.True(New clsIDOT.ClsIDOT With {.mintKaisya = 1, .mstrPGMID = "SK0407"}.FncIdotz_Update_DENPR(11, 12))
        ' Only slip 20 moves from 1 to 2: 21 was not waiting (0), 22 is deleted, 23 was not
        ' printed.
        Assert.Equal({2, 0, 1, 1}, From i In {20, 21, 22, 23} Select fncCount("SELECT DENPR FROM IDOTZ WHERE DENP = " & i))
    End Sub

    <Fact>
    Public Sub IDOT_SQLエラーは負の戻値()
        subDB()
        ' A SQL error is reported by a negative return, not an exception.
        Assert.True(gobjIDOTZ.FncSQL_DataTable_EXEC("SELECT * FROM NO_TABLE", New DataTable) < 0)
    End Sub
#End Region

#Region "clsJAN"
    <Fact>
    Public Sub JAN_12桁と7桁にチェックデジット_他の桁数は不可()
        Dim obj As New clsJAN.mclsJAN
        ' Each pair is input and expected output: 12 digits become 13 and 7 become 8, each with
        ' its check digit appended.
        For Each lng() As Long In New Long()() {({451234567890, 4512345678906}), ({490123456790, 4901234567900}), ({4901234L, 49012347L})}
            obj.mlngInJAN = lng(0)
            Assert.True(obj.fncＪＡＮ_Chk_Add())
            Assert.Equal(lng(1), obj.mlngOutJAN)
        Next
        ' Eight digits is neither accepted length, so the check fails.
        obj.mlngInJAN = 12345678
        Assert.False(obj.fncＪＡＮ_Chk_Add())
    End Sub
#End Region

#Region "NnsTextBox"
    <Fact>
    Public Sub Nns_日付は整形し_無い日付はエラー()
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            Assert.True(fncLeave(frm.txtSDate, "20261215"))
            ' Eight plain digits are reformatted with slashes.
            Assert.Equal("2026/12/15", frm.txtSDate.Text)
            ' 2028 is a leap year, so this date is valid; the month is padded to two digits.
            Assert.True(fncLeave(frm.txtSDate, "2028/2/29"))
            Assert.Equal("2028/02/29", frm.txtSDate.Text)
            Assert.Empty(gMessages)
            ' 2026 is not a leap year, so 29 February is rejected and the field is flagged with
            ' NnsErrValue.
            Assert.False(fncLeave(frm.txtSDate, "2026/02/29"))
            Assert.True(frm.txtSDate.NnsErrValue)
            Assert.Equal({"入力の日付が正しくありません"}, gMessages)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Nns_数値の範囲と文字のバイト数_共通停止中はチェックしない()
        Dim frm As frmSK0407 = fncOpenForm()
        Try
            Assert.True(fncLeave(frm.txtDenp, "12"))
            Assert.False(fncLeave(frm.txtDenp, "0"))
            ' 25 full-width characters fit; swapping the last one for three half-width kana adds
            ' one byte and exceeds the limit.
            Assert.True(fncLeave(frm.txtBiko, New String("あ"c, 25)))
            Assert.False(fncLeave(frm.txtBiko, New String("あ"c, 24) & "ｱｲｳ"))
            Assert.Equal({"伝票番号は １ ～ ９９９９９９９９ です", "入力の値が正しくありません"}, gMessages)
            ' Shared switch: while False no field is checked, so even text is accepted and no
            ' third message appears.
            NnsTextBox.NnsTextBox.NnsExitCheckSh = False
            Assert.True(fncLeave(frm.txtDenp, "abc"))
            Assert.Equal(2, gMessages.Count)
        Finally
            frm.txtDenp.Text = ""
            ' The switch is shared across forms, so it is restored even on failure to keep later
            ' tests checking.
            NnsTextBox.NnsTextBox.NnsExitCheckSh = True
            frm.Close()
        End Try
    End Sub
#End Region

#Region "modMyTool"
    <Fact>
    Public Sub Tool_名称取得と数値変換()
        Dim dtb As New DataTable
        dtb.Columns.Add("CD", GetType(Long))
        dtb.Columns.Add("NM")
        dtb.Rows.Add(3, "秋  ")
        ' Names are trimmed; both a code with no row and a non-numeric code give 未登録.
        Assert.Equal({"秋", "未登録", "未登録"}, {fncGetNM_MyTable(dtb, "3"), fncGetNM_MyTable(dtb, 4), fncGetNM_MyTable(dtb, "x")})
        ' Slashes are dropped before conversion, and an empty string gives 0.
        Assert.Equal({20261215L, 0L}, {fncCheck_CLng("2026/12/15"), fncCheck_CLng("")})
        ' A value too large for Integer gives 0 instead of an error.
        Assert.Equal({20261215, 0}, {fncCheck_CInt("2026/12/15"), fncCheck_CInt("99999999999")})
    End Sub

    <Fact>
    Public Sub Tool_税込額は端数処理に従い_非課税部門はそのまま()
        subDB()
        ' Same base and department 10 or 20 give 1354 under mode 0 and 1355 under mode 2, so the
        ' modes round in different directions.
        Assert.Equal(1354D, fncGet税込額(1231, 0, 10))
        Assert.Equal(1359D, fncGet税込額(1235, 1, 10))
        ' Mode 2 gives -1355 for -1231, mirroring the positive result.
        Assert.Equal({1355D, -1355D}, {fncGet税込額(1231, 2, 20), fncGet税込額(-1231, 2, 20)})
        ' Department 30 returns the base amount unchanged.
        Assert.Equal(1231D, fncGet税込額(1231, 2, 30))
    End Sub
#End Region

#Region "画面定義"
    <Fact>
    Public Sub 画面定義_項目行を各欄へ展開し_欄の足りない行は例外()
        Using frm As New frmSK0407
            ' The row order is name, level, init, index, tab stop, focus, new value and two memos;
            ' padded fields are trimmed.
            fncCall(frm, "sub各項目定義変換処理", "店舗,2,1,3,0,1, 5 ,見出 ,ガイド ".Split(","c), ctrl店舗)
            With gudt項目Data(ctrl店舗)
                Assert.Equal({"店舗", "5", "見出", "ガイド"}, {.strName, .strNewSet, .strMemo1, .strMemo2})
                Assert.Equal({2, 1, 3, 0, 1}, {.intLevel, .intInit, .intIndex, .intTabStop, .intFocus})
            End With
            ' A row with only three fields fails; reflection wraps the error, hence ThrowsAny
            ' rather than an exact type.
            Assert.ThrowsAny(Of Exception)(Sub() fncCall(frm, "sub各項目定義変換処理", "店舗,1,0".Split(","c), ctrl店舗))
        End Using
    End Sub
#End Region

#Region "印刷SQL"
    <Fact>
    Public Sub 印刷SQL_商品の無い行も残す()
        subDB()
        ' The first JAN has no product record, yet its line must still appear in the print data.
        fncIns(11, 30, 20261201, 1, 9999999999999, 4901234567894)
        Using frm As New frmSK0407
            frm.txtTenpo.Text = "1"
            Dim dtb As New DataTable
            Assert.Equal(2, gobjIDOTZ.FncSQL_DataTable_EXEC(fncCall(frm, "fncMakePrintSQL", 11), dtb))
            ' The product-less line comes first, with an empty name.
            Assert.Equal({"", "ブラウス 白 M"}, From r In dtb.Rows.Cast(Of DataRow) Select r("JAN_NM").ToString.Trim)
            Assert.Equal(9999999999999, CLng(dtb.Rows(0)("JAN")))
        End Using
    End Sub
#End Region

End Class
