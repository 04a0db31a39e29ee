'*****************************************************************************
'　機能：部門マスタ（BUMON）の取得
'*****************************************************************************
Namespace clsBUMON
    ''' <summary>
    ''' The lookup works in place. The caller fills the company and code into mudtBUMON(0), and
    ''' fnc部門_get then overwrites that same element with the table row.
    ''' </summary>
    Public Class mclsBUMON

#Region "構造体"
        '*** 部門（フィールド名 = "m" + 型接頭辞 + BUMON の列名）
        Public Structure Data
            Dim mintKAISYA As Integer       '会社
            Dim mintCD As Integer           '部門
            Dim mstrNM As String            '部門名
            Dim mintSIRTAX As Integer       '課税区分
            Dim mintSIZEKUBN As Integer     'サイズ区分
        End Structure
#End Region

        ''' <summary>
        ''' Only index 0 is ever read or written.
        ''' </summary>
        Public mudtBUMON(0) As Data

        '*** mudtBUMON(0) の会社・コードの部門を mudtBUMON(0) へ。無い時 False
        Public Function fnc部門_get() As Boolean
            Try
                ' The lookup key is taken from the element itself, so it must be set before the
                ' call.
                Dim dtb As DataTable = clsIDOT.ClsIDOT.fncTable("SELECT * FROM BUMON WHERE KAISYA = :KAISYA AND CD = :CD",
                    "KAISYA", mudtBUMON(0).mintKAISYA, "CD", mudtBUMON(0).mintCD)
                If dtb.Rows.Count = 0 Then Return False
                ' A skip of 4 strips the "m" plus the three-letter type prefix, so mstrNM maps to
                ' column NM. Fields with no matching column keep their values, and database nulls
                ' become 0 or "".
                mudtBUMON(0) = CType(clsIDOT.ClsIDOT.fncSetFields(mudtBUMON(0), dtb.Rows(0), 4), Data)
                Return True
            Catch ex As Exception
                ' A database or conversion error returns False, the same result as no row found.
                Return False
            End Try
        End Function

    End Class
End Namespace
