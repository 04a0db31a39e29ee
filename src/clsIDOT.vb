Imports System.Data.OracleClient
Imports System.Reflection

'*****************************************************************************
'　機能：振替伝票（IDOTZ）の取得・件数確認・登録・変更・削除・印刷済更新
'*****************************************************************************
Namespace clsIDOT
    ''' <summary>
    ''' One instance holds one transfer slip: mudtKey identifies it and mudtM holds its lines from
    ''' index 1. Each write method runs inside fncTran, so a failure on any line rolls back the
    ''' whole slip.
    ''' </summary>
    Public Class ClsIDOT

#Region "構造体"
        '*** 伝票キー
        Public Structure Data_Key
            ''' <summary>
            ''' Together with S_DATE, TENPO, KUBN and DENP, these fields form the condition built by
            ''' fncKey. intDDATE 0 acts as "any date" only when SEQ is not part of the condition.
            ''' </summary>
            Dim intKAISYA As Integer        '会社
            Dim intS_DATE As Integer        '処理日付
            Dim intTENPO As Integer         '店舗
            Dim intKUBN As Integer          '区分 11/12
            Dim intATEN As Integer          '相手店
            Dim intDDATE As Integer         '伝票日付
            Dim intDENP As Integer          '伝票番号
            Dim intSEQ As Integer           '連番
        End Structure

        '*** 明細１行（フィールド名 = 型接頭辞 + IDOTZ の列名）
        Public Structure Data_M
            ''' <summary>
            ''' Field names carry a three-character type prefix that fncSetFields and subLine strip
            ''' with Substring(3) to reach the column name. Fields with no matching column are
            ''' simply not loaded.
            ''' </summary>
            Dim intLine As Integer          '画面行
            ''' <summary>
            ''' A line read from the table keeps its stored GYO. A line added on screen has 0 and
            ''' receives the next free number in FncIdotz_Update_Syori.
            ''' </summary>
            Dim intGYO As Integer           '行（0:追加行）
            Dim lngJAN As Long
            Dim decKOSU As Decimal          '個数
            Dim decDKIN As Decimal          '下代
            Dim decDKINS As Decimal
            Dim decUKIN As Decimal          '上代
            Dim decUKINS As Decimal
            Dim decDKEI As Decimal          '下代計
            Dim decDKEIS As Decimal
            Dim decUKEI As Decimal          '上代計
            Dim decUKEIS As Decimal
            Dim intTAXKUBN As Integer       '課税区分
            Dim intSIRTAX As Integer
            Dim intSIIRE As Integer         '仕入先
            Dim intMAKER As Integer
            Dim intBUMON As Integer         '部門
            Dim intABUMON As Integer
            Dim intITAK As Integer          '委託区分
            Dim intMKUBN As Integer
            Dim intBGYO As Integer
            Dim lngTANTO As Long            '担当者
            Dim intFRKUBN As Integer        '振替種別
            Dim intSKUBN As Integer
            Dim intZKOSIN As Integer
            ''' <summary>
            ''' The _Old fields, like the names below them, are not among the written columns, so
            ''' they only hold values loaded from the row.
            ''' </summary>
            Dim lngJan_Old As Long          '読込時の値（変更比較用）
            Dim decZKOSU_Old As Decimal
            Dim decZDKEI_Old As Decimal
            Dim decZUKEI_Old As Decimal
            Dim intNDATE As Integer
            Dim strHINBAN As String         '品番
            Dim intCOLONO As Integer
            Dim intSIZENO As Integer
            Dim intKISETU As Integer        '季節
            Dim intKIKAKCD1 As Integer
            Dim intKIKAKCD2 As Integer
            Dim intKIKAKCD3 As Integer
            Dim intKIKAKCD4 As Integer
            Dim intKIKAKCD5 As Integer
            Dim intKIKAKCD6 As Integer
            Dim intHINKUBN1 As Integer
            Dim intHINKUBN2 As Integer
            Dim intGENKA As Integer         '原価方式
            Dim intPRES As Integer
            Dim strNAME As String           '商品名
            Dim strCOLONAME As String
            Dim strSIZENAME As String
            ''' <summary>
            ''' A nonzero value means the line is cancelled: it is skipped on insert, soft-deleted
            ''' on update when it already has a GYO, and ignored when it is a new line.
            ''' </summary>
            Dim intchkDelete As Integer     '1:取消行
            Dim intJAN_Out_Flag As Integer
            Dim intJAN_In_Flag As Integer
            Dim strMEMO As String           '備考
            Dim intDENPR As Integer         '伝票印刷 0:無 1:未印刷 2:印刷済
        End Structure
#End Region

#Region "メンバー"
        Public mudtKey As Data_Key
        ''' <summary>
        ''' Index 0 is never written to the table. FncIdotz_DATA_Get resizes the array to the number
        ''' of rows read.
        ''' </summary>
        Public mudtM(0) As Data_M           '明細（n行目を添字 n に）
        Public mudtMB(0) As Data_M
        Public mintKaisya As Integer
        Public mintTNMTNO As Integer        '端末
        Public mlngTANTO As Long
        Public mstrPGMID As String = ""
        ''' <summary>
        ''' The upper index walked by the insert and update loops. The caller sets it, and it must
        ''' not exceed the upper bound of mudtM.
        ''' </summary>
        Public mintM_udt_Max As Integer
        Public mintMB_udt_Max As Integer
        ''' <summary>
        ''' The row count from the last FncIdotz_DATA_Get.
        ''' </summary>
        Public mintM_Read_Max As Integer

        '書込む明細列（TANTO,MEMO,ATEN,TNMTNO,PGMID 以外は Data_M の同名フィールド）
        Private Const C_LINE As String = "ATEN,FRKUBN,TANTO,JAN,KOSU,DKIN,DKINS,UKIN,UKINS,DKEI,DKEIS,UKEI,UKEIS," &
            "TAXKUBN,SIRTAX,SIIRE,MAKER,BUMON,ABUMON,ITAK,MKUBN,BGYO,SKUBN,ZKOSIN,NDATE,HINBAN,COLONO,SIZENO,KISETU," &
            "KIKAKCD1,KIKAKCD2,KIKAKCD3,KIKAKCD4,KIKAKCD5,KIKAKCD6,HINKUBN1,HINKUBN2,GENKA,PRES,MEMO,DENPR,TNMTNO,PGMID"
#End Region

#Region "伝票の取得"
        '*** 伝票の件数（DDATE 0 は伝票日付を問わない）。エラー時 -1
        Public Function FncIdotz_Check_SEQ() As Integer
            Dim lst As New List(Of Object)
            Try
                ' Counts distinct DDATE/SEQ pairs among live rows, which is the number of slips
                ' sharing the key. When intDDATE is 0, every date counts. An error returns -1,
                ' which keeps it apart from a count of 0.
                Return CInt(fncCmd("SELECT COUNT(*) FROM (SELECT DISTINCT DDATE, SEQ FROM IDOTZ" & fncKey(False, lst) &
                                   " AND DELDATE = 0)", Nothing, lst.ToArray).ExecuteScalar)
            Catch ex As Exception
                Return -1
            End Try
        End Function

        '*** 該当伝票の連番・伝票日付をキーにセット
        Public Function FncIdotz_SEQ_Get() As Boolean
            Dim lst As New List(Of Object)
            Try
                ' When several slips match, the earliest DDATE wins, and within that date the
                ' lowest SEQ.
                Dim dtb As DataTable = fncTable("SELECT DDATE, SEQ FROM IDOTZ" & fncKey(False, lst) &
                                                " AND DELDATE = 0 ORDER BY DDATE, SEQ", lst.ToArray)
                If dtb.Rows.Count = 0 Then Return False
                mudtKey.intDDATE = CInt(dtb.Rows(0)("DDATE"))
                mudtKey.intSEQ = CInt(dtb.Rows(0)("SEQ"))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        '*** 伝票の明細を mudtM(1～n) へ
        Public Function FncIdotz_DATA_Get() As Boolean
            Dim lst As New List(Of Object)
            Try
                ' fncKey(True) always adds DDATE and SEQ, so both must already be set, for example
                ' by FncIdotz_SEQ_Get.
                Dim dtb As DataTable = fncTable("SELECT * FROM IDOTZ" & fncKey(True, lst) &
                                                " AND DELDATE = 0 ORDER BY GYO", lst.ToArray)
                mintM_Read_Max = dtb.Rows.Count
                ' ReDim without Preserve drops any earlier lines. When no rows are read, only an
                ' empty element 0 remains.
                ReDim mudtM(mintM_Read_Max)
                For i As Integer = 1 To mintM_Read_Max
                    ' The table is zero-based while lines start at index 1, hence i - 1.
                    mudtM(i) = CType(fncSetFields(mudtM(i), dtb.Rows(i - 1), 3), Data_M)
                    mudtM(i).intLine = i
                Next
                Return mintM_Read_Max > 0
            Catch ex As Exception
                Return False
            End Try
        End Function

        '*** SQL の結果を dtb へ（列も作り直す）。戻値 行数、エラー時 -1
        Public Function FncSQL_DataTable_EXEC(ByVal strSQL As String, ByVal dtb As DataTable) As Integer
            Try
                ' Clearing the columns too lets one table be reused for queries with different
                ' shapes.
                dtb.Clear()
                dtb.Columns.Clear()
                ' strSQL runs exactly as given, with no parameters, on the shared connection.
                Call New OracleDataAdapter(strSQL, gobjCommDB.mcnnMate).Fill(dtb)
                Return dtb.Rows.Count
            Catch ex As Exception
                Return -1
            End Try
        End Function
#End Region

#Region "登録・変更・削除"
        '*** 新規登録：取消行を除き行番号を振り直し、新しい連番で
        Public Function FncIdotz_Insert_Syori() As Boolean
            Return fncTran(Sub(objTx)
                               Dim lst As New List(Of Object)
                               Dim intGYO As Integer = 0
                               ' The new SEQ is the highest SEQ under the key plus 1, so existing
                               ' 1 and 3 give 4. Soft-deleted rows count, and so do all dates when
                               ' intDDATE is 0. The result is stored in mudtKey so that subLine
                               ' writes it.
                               mudtKey.intSEQ = CInt(fncCmd("SELECT NVL(MAX(SEQ), 0) FROM IDOTZ" & fncKey(False, lst),
                                                            objTx, lst.ToArray).ExecuteScalar) + 1
                               For i As Integer = 1 To mintM_udt_Max
                                   ' Cancelled lines do not use up a number. Kept, cancelled, kept
                                   ' lines are stored as GYO 1 and 2.
                                   If mudtM(i).intchkDelete = 0 Then
                                       intGYO += 1
                                       Call subLine(objTx, mudtM(i), intGYO, True)
                                   End If
                               Next
                           End Sub)
        End Function

        '*** 変更登録：取消行は削除、既存行は書換え、追加行は最終行番号の次へ
        Public Function FncIdotz_Update_Syori() As Boolean
            Return fncTran(Sub(objTx)
                               ' -1 means the highest GYO has not been fetched yet. It is read
                               ' once, for the first new line, and then counted up locally.
                               Dim intGYO As Integer = -1
                               For i As Integer = 1 To mintM_udt_Max
                                   With mudtM(i)
                                       ' The cases apply in this order: an existing cancelled line
                                       ' is soft-deleted, an existing line is rewritten, a new
                                       ' kept line is inserted, and a new cancelled line is
                                       ' ignored.
                                       If .intGYO > 0 AndAlso .intchkDelete <> 0 Then
                                           Call subDelete(objTx, .intGYO)
                                       ElseIf .intGYO > 0 Then
                                           Call subLine(objTx, mudtM(i), .intGYO, False)
                                       ElseIf .intchkDelete = 0 Then
                                           If intGYO < 0 Then
                                               Dim lst As New List(Of Object)
                                               ' MAX(GYO) includes soft-deleted rows, so a new line
                                               ' never reuses a deleted line's number. With a
                                               ' maximum of 5, the new lines become 6 and 7.
                                               intGYO = CInt(fncCmd("SELECT NVL(MAX(GYO), 0) FROM IDOTZ" & fncKey(True, lst),
                                                                    objTx, lst.ToArray).ExecuteScalar)
                                           End If
                                           intGYO += 1
                                           Call subLine(objTx, mudtM(i), intGYO, True)
                                       End If
                                   End With
                               Next
                           End Sub)
        End Function

        '*** 伝票削除
        Public Function FncIdotz_Delete_Syori() As Boolean
            ' GYO 0 means subDelete puts no line condition on the update, so every live line of
            ' the slip is marked.
            Return fncTran(Sub(objTx) subDelete(objTx, 0))
        End Function

        '*** 印刷した伝票（gdtbPrint の行）のうち印刷待ち（DENPR 1）を印刷済（2）に
        Public Function FncIdotz_Update_DENPR(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            Return fncTran(Sub(objTx)
                               ' ToTable(True, …) yields distinct KUBN/TENPO/DDATE/DENP
                               ' combinations from the view, honouring any filter, so each slip is
                               ' updated once however many print rows it has.
                               For Each dtr As DataRow In gdtbPrint.DefaultView.ToTable(True, "KUBN", "TENPO", "DDATE", "DENP").Rows
                                   ' Only rows with DENPR 1 change. Rows marked 0 or 2 are left
                                   ' alone, and KUBN must also lie within intFrom..intTo.
                                   Call fncCmd("UPDATE IDOTZ SET DENPR = 2, PGMID = :PGMID WHERE KAISYA = :KAISYA" &
                                          " AND KUBN BETWEEN :KFROM AND :KTO AND KUBN = :KUBN AND TENPO = :TENPO" &
                                          " AND DDATE = :DDATE AND DENP = :DENP AND DENPR = 1 AND DELDATE = 0", objTx,
                                          "PGMID", mstrPGMID, "KAISYA", mintKaisya, "KFROM", intFrom, "KTO", intTo, "KUBN", dtr("KUBN"),
                                          "TENPO", dtr("TENPO"), "DDATE", dtr("DDATE"), "DENP", dtr("DENP")).ExecuteNonQuery()
                               Next
                           End Sub)
        End Function
#End Region

#Region "共通処理"
        '*** パラメータ付きコマンド（objPrm: 名前, 値, 名前, 値 …）
        Friend Shared Function fncCmd(ByVal strSQL As String, ByVal objTx As OracleTransaction,
                                      ByVal ParamArray objPrm() As Object) As OracleCommand
            ' Every command runs on the one shared connection. Passing Nothing as objTx runs it
            ' outside any transaction, as fncTable does.
            fncCmd = New OracleCommand(strSQL, gobjCommDB.mcnnMate, objTx)
            ' Arguments are read in name/value pairs, and an unpaired last element is skipped. For
            ' example, ("KAISYA", 1, "CD", 5) adds two parameters.
            For i As Integer = 0 To objPrm.Length - 2 Step 2
                fncCmd.Parameters.AddWithValue(CStr(objPrm(i)), objPrm(i + 1))
            Next
        End Function

        '*** パラメータ付き SELECT の結果
        Friend Shared Function fncTable(ByVal strSQL As String, ByVal ParamArray objPrm() As Object) As DataTable
            fncTable = New DataTable
            ' The adapter fills a new table from the parameterised command, with no transaction
            ' attached.
            Call New OracleDataAdapter(fncCmd(strSQL, Nothing, objPrm)).Fill(fncTable)
        End Function

        '*** 行の値を構造体へ（フィールド名の先頭 intSkip 文字を除いた名前の列）
        Friend Shared Function fncSetFields(ByVal objUdt As ValueType, ByVal dtr As DataRow, ByVal intSkip As Integer) As ValueType
            ' The structure arrives boxed as ValueType, and SetValue changes that box. Callers
            ' must take back the returned box with CType because their own variable is not
            ' changed.
            For Each fld As FieldInfo In objUdt.GetType.GetFields
                Dim strCol As String = fld.Name.Substring(intSkip)
                If dtr.Table.Columns.Contains(strCol) Then
                    Dim objV As Object = dtr(strCol)
                    ' A database null becomes "" for a string field and 0 for any other field, and
                    ' ChangeType then turns that 0 into the field's type.
                    If IsDBNull(objV) Then objV = If(fld.FieldType Is GetType(String), "", CObj(0))
                    ' The value is converted to the field's type. A value that cannot be converted
                    ' throws, and each caller catches this and returns failure.
                    fld.SetValue(objUdt, Convert.ChangeType(objV, fld.FieldType))
                End If
            Next
            ' Only fields whose stripped name matches a column have changed. All others keep their
            ' incoming values.
            Return objUdt
        End Function

        '*** キー条件（blnSEQ で SEQ まで。伝票日付 0 は条件にしない）。パラメータは lst へ
        Private Function fncKey(ByVal blnSEQ As Boolean, ByVal lst As List(Of Object)) As String
            ' Each caller passes a fresh list. The name/value pairs added here must match the
            ' placeholders in the returned text.
            With mudtKey
                fncKey = " WHERE KAISYA = :KAISYA AND S_DATE = :S_DATE AND TENPO = :TENPO AND KUBN = :KUBN AND DENP = :DENP"
                lst.AddRange({"KAISYA", .intKAISYA, "S_DATE", .intS_DATE, "TENPO", .intTENPO, "KUBN", .intKUBN, "DENP", .intDENP})
                ' When blnSEQ is set, DDATE is always included, even if it is 0, so a full-key
                ' access needs the real slip date.
                If .intDDATE <> 0 OrElse blnSEQ Then
                    fncKey &= " AND DDATE = :DDATE"
                    lst.AddRange({"DDATE", .intDDATE})
                End If
                If blnSEQ Then
                    fncKey &= " AND SEQ = :SEQ"
                    lst.AddRange({"SEQ", .intSEQ})
                End If
            End With
        End Function

        '*** 明細１行の追加（blnInsert）または書換え。担当者・備考は伝票共通
        Private Sub subLine(ByVal objTx As OracleTransaction, ByVal udtM As Data_M, ByVal intGYO As Integer, ByVal blnInsert As Boolean)
            Dim lst As New List(Of Object)
            ' The full-key WHERE is built even for an insert, because its parameter pairs supply
            ' KAISYA through SEQ for the VALUES list.
            Dim strWhere As String = fncKey(True, lst)
            Dim strSet As String = ""
            ' GYO is always added as a parameter: INSERT uses it as a value, and UPDATE uses it in
            ' the WHERE clause.
            lst.AddRange({"GYO", intGYO})
            ' Walking C_LINE fixes both the column order and the parameter order. Every name other
            ' than the five special cases must match a Data_M field after its prefix, or
            ' Array.Find returns Nothing and GetValue throws, rolling back the slip.
            For Each strCol As String In C_LINE.Split(","c)
                Dim objV As Object
                Select Case strCol
                    Case "ATEN" : objV = mudtKey.intATEN
                    Case "TANTO" : objV = mlngTANTO
                    Case "MEMO" : objV = mudtM(1).strMEMO
                    Case "TNMTNO" : objV = mintTNMTNO
                    Case "PGMID" : objV = mstrPGMID
                    Case Else : objV = Array.Find(GetType(Data_M).GetFields, Function(f) f.Name.Substring(3) = strCol).GetValue(udtM)
                End Select
                ' A Nothing value, such as an unset string field, is sent as "".
                lst.AddRange({strCol, If(objV, "")})
                ' Builds ", COL = :COL" pieces, and Substring(2) later removes the leading ", ".
                strSet &= ", " & strCol & " = :" & strCol
            Next
            If blnInsert Then
                ' The VALUES placeholders come from C_LINE by turning each comma into ", :", so
                ' "ATEN,FRKUBN" becomes ":ATEN, :FRKUBN", lining up with the column list.
                strWhere = "INSERT INTO IDOTZ (KAISYA, S_DATE, TENPO, KUBN, DENP, DDATE, SEQ, GYO, " & C_LINE &
                    ") VALUES (:KAISYA, :S_DATE, :TENPO, :KUBN, :DENP, :DDATE, :SEQ, :GYO, :" & C_LINE.Replace(",", ", :") & ")"
            Else
                ' An update rewrites every C_LINE column of this GYO, including TANTO, TNMTNO,
                ' PGMID and DENPR.
                strWhere = "UPDATE IDOTZ SET " & strSet.Substring(2) & strWhere & " AND GYO = :GYO"
            End If
            Call fncCmd(strWhere, objTx, lst.ToArray).ExecuteNonQuery()
        End Sub

        '*** 削除（DELDATE に本日）。intGYO 0 は伝票全体
        Private Sub subDelete(ByVal objTx As OracleTransaction, ByVal intGYO As Integer)
            Dim lst As New List(Of Object)
            Dim strSQL As String = "UPDATE IDOTZ SET DELDATE = :DELDATE, TNMTNO = :TNMTNO, PGMID = :PGMID" &
                fncKey(True, lst) & " AND DELDATE = 0"
            ' DELDATE becomes today's date as a yyyyMMdd integer. The row stays in the table, and
            ' every read skips it because reads require DELDATE 0.
            lst.AddRange({"DELDATE", CInt(Format(Today, "yyyyMMdd")), "TNMTNO", mintTNMTNO, "PGMID", mstrPGMID})
            ' Without a positive GYO there is no line condition, so all live lines of the slip are
            ' marked.
            If intGYO > 0 Then
                strSQL &= " AND GYO = :GYO"
                lst.AddRange({"GYO", intGYO})
            End If
            Call fncCmd(strSQL, objTx, lst.ToArray).ExecuteNonQuery()
        End Sub

        '*** トランザクション内で処理（エラー時はロールバックして False）
        Private Function fncTran(ByVal subWork As Action(Of OracleTransaction)) As Boolean
            Dim objTx As OracleTransaction = Nothing
            Try
                ' The connection must already be open for BeginTransaction to succeed.
                objTx = gobjCommDB.mcnnMate.BeginTransaction()
                ' subWork must pass objTx to each fncCmd so that its statements join this
                ' transaction.
                subWork(objTx)
                objTx.Commit()
                Return True
            Catch ex As Exception
                Try
                    ' Errors raised by Rollback are swallowed so that the caller still receives
                    ' False.
                    If objTx IsNot Nothing Then objTx.Rollback()
                Catch
                End Try
                Return False
            End Try
        End Function
#End Region

    End Class
End Namespace
