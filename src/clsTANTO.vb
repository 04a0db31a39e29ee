'*****************************************************************************
'　機能：担当者マスタ（TANTO）の確認
'*****************************************************************************
Namespace clsTANTO
    ''' <summary>
    ''' The caller sets mintKAISYA and mlngCD, then reads the name, password and level after a True
    ''' result.
    ''' </summary>
    Public Class mclsTANTO

        Public mintKAISYA As Integer        '会社
        Public mlngCD As Long               '担当者
        Public mstrTANTO_Name As String = ""
        Public mintPassWord As Integer      '0:パスワード無し
        Public mintLevel As Integer

        '*** 担当者が在れば True（名称・パスワード・レベルをセット）
        Public Function fncTANTO_Check() As Boolean
            Try
                ' NVL keeps nulls out: a null name becomes one space, which TrimEnd reduces to "",
                ' and a null password or level becomes 0.
                Dim dtb As DataTable = clsIDOT.ClsIDOT.fncTable("SELECT NVL(NM, ' ') AS NM, NVL(PASSWD, 0) AS PASSWD," &
                    " NVL(TLEVEL, 0) AS TLEVEL FROM TANTO WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", mintKAISYA, "CD", mlngCD)
                ' When the person is not found, the name, password and level from any earlier call
                ' stay unchanged.
                If dtb.Rows.Count = 0 Then Return False
                With dtb.Rows(0)
                    ' TrimEnd removes trailing padding from the stored name.
                    mstrTANTO_Name = CStr(.Item("NM")).TrimEnd
                    mintPassWord = CInt(.Item("PASSWD"))
                    mintLevel = CInt(.Item("TLEVEL"))
                End With
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class
End Namespace
