'*****************************************************************************
'　機能：商品マスタ（SYOHN）の取得
'*****************************************************************************
Namespace clsSYOHN
    ''' <summary>
    ''' The lookup works in place. The caller puts the company, store and JAN into mudtSYOHN(0), and
    ''' fnc商品_get replaces that element with the matching row.
    ''' </summary>
    Public Class mclsSYOHN

#Region "構造体"
        '*** 商品（フィールド名 = "m" + 型接頭辞 + SYOHN の列名）
        Public Structure Data
            Dim mintKAISYA As Integer       '会社
            Dim mintTENPO As Integer        '店舗
            Dim mlngCD As Long              'ＪＡＮ
            Dim mstrNM As String            '商品名
            Dim mintBUMON As Integer        '部門
            Dim mintSIIRE As Integer        '仕入先
            Dim mintMAKER As Integer
            Dim mintSETKUB As Integer
            Dim mintITAK As Integer         '委託区分
            Dim mintSIRTAX As Integer       '課税区分（9:部門に従う）
            ''' <summary>
            ''' Prices are filled from the row's columns through fncSetFields, so each field name
            ''' after its four-character prefix must match a SYOHN column.
            ''' </summary>
            Dim mdecDKIN As Decimal         '下代
            Dim mdecDKINS As Decimal
            Dim mdecUKIN As Decimal         '上代
            Dim mdecUKINS As Decimal
            Dim mstrHINBAN As String        '品番
            Dim mintCOLONO As Integer
            Dim mintSIZENO As Integer
            Dim mintKISETU As Integer       '季節
            Dim mintKIKAKCD1 As Integer
            Dim mintKIKAKCD2 As Integer
            Dim mintKIKAKCD3 As Integer
            Dim mintKIKAKCD4 As Integer
            Dim mintKIKAKCD5 As Integer
            Dim mintKIKAKCD6 As Integer
            Dim mintHINKUBN1 As Integer
            Dim mintHINKUBN2 As Integer
            Dim mintGENKA As Integer        '原価方式
            Dim mintPRES As Integer
        End Structure
#End Region

        ''' <summary>
        ''' Only index 0 is used.
        ''' </summary>
        Public mudtSYOHN(0) As Data

        '*** mudtSYOHN(0) の会社・店舗・コードの商品を mudtSYOHN(0) へ。無い時 False
        Public Function fnc商品_get() As Boolean
            Try
                ' The store is part of the key, so the same JAN in another store is a separate
                ' row.
                Dim dtb As DataTable = clsIDOT.ClsIDOT.fncTable("SELECT * FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD",
                    "KAISYA", mudtSYOHN(0).mintKAISYA, "TENPO", mudtSYOHN(0).mintTENPO, "CD", mudtSYOHN(0).mlngCD)
                If dtb.Rows.Count = 0 Then Return False
                ' A skip of 4 maps mlngCD to CD and mdecDKIN to DKIN. Fields without a matching
                ' column keep their earlier values, and nulls become 0 or "".
                mudtSYOHN(0) = CType(clsIDOT.ClsIDOT.fncSetFields(mudtSYOHN(0), dtb.Rows(0), 4), Data)
                Return True
            Catch ex As Exception
                ' Errors are indistinguishable from a product that was not found.
                Return False
            End Try
        End Function

    End Class
End Namespace
