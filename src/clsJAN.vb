'*****************************************************************************
'　機能：ＪＡＮチェックデジット（モジュラス10 ウェイト3・1）
'*****************************************************************************
Namespace clsJAN
    ''' <summary>
    ''' Adds a check digit using modulus 10 with weights 3 and 1.
    ''' </summary>
    Public Class mclsJAN

        Public mlngInJAN As Long            'チェックデジット無しのコード（7桁/12桁）
        Public mlngOutJAN As Long           'チェックデジット付きのコード

        '*** mlngInJAN にチェックデジットを付けて mlngOutJAN へ。7桁/12桁以外は False
        Public Function fncＪＡＮ_Chk_Add() As Boolean
            ' Long.ToString drops leading zeros, so a 12-digit code starting with 0 has only 11
            ' characters and returns False.
            Dim strJAN As String = mlngInJAN.ToString
            Dim intSum As Integer = 0
            If strJAN.Length <> 7 AndAlso strJAN.Length <> 12 Then Return False
            '右端の桁から ３,１,３,１… の重み（12桁は左から偶数桁、7桁は左から奇数桁が３）
            For i As Integer = 0 To strJAN.Length - 1
                ' The weight is 3 when the digit's position counted from the right is odd. For
                ' example, 1234567 gives 3+2+9+4+15+6+21 = 60.
                intSum += CInt(strJAN.Substring(i, 1)) * If((strJAN.Length - i) Mod 2 = 1, 3, 1)
            Next
            ' The outer Mod 10 turns a remainder of 0 into check digit 0 instead of 10. So 60
            ' gives digit 0, and the output is 12345670.
            mlngOutJAN = mlngInJAN * 10 + (10 - intSum Mod 10) Mod 10
            Return True
        End Function

    End Class
End Namespace
