'*****************************************************************************
'　機能：マスター一覧（コード・名称）の取得とコンボボックスへの設定
'*****************************************************************************
Public Module modMyMF_IndexGet

    ''' <summary>会社のマスター一覧（列 CD, NM）をコード順に取得する</summary>
    Private Function fncGetMasterTable(ByVal strTable As String, Optional ByVal intSBT As Integer = -1) As DataTable
        Dim dtb As New DataTable
        ' The table name is concatenated into the SQL because a table name cannot be a bind
        ' parameter. This module's callers pass only fixed names.
        Dim strSQL As String = "SELECT CD, NM FROM " & strTable & " WHERE KAISYA = :KAISYA"
        ' The default intSBT of -1 means no SBT filter. Any value of 0 or more filters by SBT, and
        ' the parameter is added under the same condition.
        If intSBT >= 0 Then strSQL = strSQL & " AND SBT = :SBT"
        Dim objCmd As New System.Data.OracleClient.OracleCommand(strSQL & " ORDER BY CD", gobjCommDB.mcnnMate)
        objCmd.Parameters.AddWithValue("KAISYA", gintIni会社)
        If intSBT >= 0 Then objCmd.Parameters.AddWithValue("SBT", intSBT)
        Call New System.Data.OracleClient.OracleDataAdapter(objCmd).Fill(dtb)
        Return dtb
    End Function

    Private Sub subSetCombo(ByVal cbo As ComboBox, ByVal dtb As DataTable)
        If cbo Is Nothing Then Exit Sub
        ' Only NM is displayed, and no ValueMember is set. The CD of a selection is reached
        ' through the bound row.
        cbo.DataSource = dtb
        cbo.DisplayMember = "NM"
    End Sub

    ''' <summary>振替種別（区分11:その他名称9、区分12:その他名称10）</summary>
    Public Sub subMF_Index_Get_SName(ByVal cbo As ComboBox)
        gdtbSNAME_11 = fncGetMasterTable("SNAME", 9)
        gdtbSNAME_12 = fncGetMasterTable("SNAME", 10)
        ' Both SNAME lists are loaded on every call. gdtbSNAME points to the same table object as
        ' gdtbSNAME_11, so the combo starts with type 9.
        gdtbSNAME = gdtbSNAME_11
        subSetCombo(cbo, gdtbSNAME)
    End Sub

    Public Sub subMF_Index_Get_Tenpo(ByVal cbo As ComboBox)
        gdtbTENPO = fncGetMasterTable("TENPO")
        subSetCombo(cbo, gdtbTENPO)
    End Sub

    Public Sub subMF_Index_Get_Tanto(ByVal cbo As ComboBox)
        gdtbTANTO = fncGetMasterTable("TANTO")
        subSetCombo(cbo, gdtbTANTO)
    End Sub

    Public Sub subMF_Index_Get_Bumon(ByVal cbo As ComboBox)
        gdtbBUMON = fncGetMasterTable("BUMON")
        subSetCombo(cbo, gdtbBUMON)
    End Sub

    Public Sub subMF_Index_Get_Siire(ByVal cbo As ComboBox)
        gdtbSIIRE = fncGetMasterTable("SIIRE")
        subSetCombo(cbo, gdtbSIIRE)
    End Sub

    ''' <summary>その他名称マスター（種別 3:季節 8:カラー 他）</summary>
    Public Sub subMF_Index_Get_その他名(ByRef dtb As DataTable, ByVal intType As Integer, ByVal cbo As ComboBox)
        ' dtb is ByRef so the caller's variable receives the newly loaded table.
        dtb = fncGetMasterTable("SNAME", intType)
        subSetCombo(cbo, dtb)
    End Sub

End Module
