'*************************************************************************************
'　処理概要：入力チェック付きテキストボックス
'　機能説明：離脱時(Validating)に NnsMode に応じて数値・日付・バイト数をチェックし、
'　　　　　　エラー時は NnsMsg を表示してフォーカスを留める。
'*************************************************************************************
Namespace NnsTextBox

    ''' <summary>
    ''' Behaviour is set per instance through the Nns properties. The check result is both shown to
    ''' the user and stored in NnsErrValue for the form to read.
    ''' </summary>
    Public Class NnsTextBox
        Inherits TextBox

#Region "列挙・プロパティ"
        Public Enum USE_MODE
            NUMBER          '数値
            DATE_T          '日付
            STRING_SINGLE   '文字列(バイト数チェック)
        End Enum

        Public Enum CHAR_MODE
            All             '制限なし
        End Enum

        ''' <summary>
        ''' The default mode only checks length in bytes. Numeric and date checking must be selected
        ''' explicitly.
        ''' </summary>
        Public Property NnsMode As USE_MODE = USE_MODE.STRING_SINGLE
        Public Property NnsCharMode As CHAR_MODE = CHAR_MODE.All
        Public Property NnsDecimal As Integer = 0                  '小数桁数
        Public Property NnsDefault As String = ""
        Public Property NnsFormat As String = ""                   '表示書式
        ''' <summary>
        ''' Applies only in STRING_SINGLE mode, measured with fncByteCount.
        ''' </summary>
        Public Property NnsMaxByte As Integer = 32767
        Public Property NnsMaxValue As Decimal = 99999999D
        Public Property NnsMinValue As Decimal = 0D
        Public Property NnsMsg As String = ""                      'エラーメッセージ
        Public Property NnsNextFocus As Boolean = True             'Enterで次項目へ
        Public Property NnsOnlyChar As String = ""                 '入力可能文字(空=制限なし)
        Public Property NnsSelAll As Boolean = True                'フォーカス時全選択
        Public Property Nnsﾏｲﾅｽ As Boolean = False                 'マイナス入力可
        Public Property NnsExitCheck As Boolean = True             '離脱時チェック
        ''' <summary>
        ''' Written only when the check actually runs. While NnsExitCheck or NnsExitCheckSh is
        ''' False, it keeps its previous value.
        ''' </summary>
        Public Property NnsErrValue As Boolean = False             'チェック結果(True=エラー)

        '全インスタンス共通の離脱時チェック(False の間はチェックしない)
        Public Shared NnsExitCheckSh As Boolean = True
#End Region

#Region "イベント処理"
        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            If NnsSelAll Then SelectAll()
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            ' The e.Handled test lets a form-level KeyDown handler that already consumed Enter
            ' stop the focus move. SuppressKeyPress keeps Enter from reaching the text box as a
            ' character.
            If e.KeyCode = Keys.Enter AndAlso NnsNextFocus AndAlso Not e.Handled Then
                e.SuppressKeyPress = True
                Dim ctl As Control = FindForm()
                ' Falls back to the parent container when the box is not yet on a form.
                If ctl Is Nothing Then ctl = Parent
                ' Moves forward through tab stops only, searching nested containers and wrapping
                ' from the last control to the first.
                If ctl IsNot Nothing Then ctl.SelectNextControl(Me, True, True, True, True)
            End If
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            '入力可能文字の制限
            If NnsOnlyChar <> "" AndAlso Not Char.IsControl(e.KeyChar) AndAlso NnsOnlyChar.IndexOf(e.KeyChar) < 0 Then
                ' The key is rejected before MyBase runs, so KeyPress subscribers see Handled
                ' already set. Control characters such as Backspace always pass.
                e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
            If NnsExitCheck AndAlso NnsExitCheckSh Then
                If fncCheck() Then
                    NnsErrValue = False
                Else
                    NnsErrValue = True
                    MessageBox.Show(If(NnsMsg = "", "入力の値が正しくありません", NnsMsg), "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    SelectAll()
                    ' Cancelling Validating keeps focus in this box, so the user cannot leave
                    ' until the value passes or checking is switched off.
                    e.Cancel = True
                    'メッセージ後にフォーカスが戻らない環境(Mono)のため、戻す
                    BeginInvoke(New MethodInvoker(Sub() If Not Focused Then Focus()))
                End If
            End If
            ' The base call comes last, so Validating handlers on the form run after the built-in
            ' check and can read NnsErrValue.
            MyBase.OnValidating(e)
        End Sub
#End Region

#Region "入力チェック"
        '***********************************************************************
        ' 戻値：True=正常　（日付は NnsFormat で整形して Text に戻す）
        '***********************************************************************
        Private Function fncCheck() As Boolean
            ' A trimmed copy is used for the numeric and date checks. Byte mode counts the
            ' untrimmed Text.
            Dim str As String = Text.Trim
            Select Case NnsMode
                Case USE_MODE.NUMBER
                    ' A blank entry is valid in this mode, and the minimum and maximum are not
                    ' applied to it.
                    If str = "" Then Return True
                    Dim dec As Decimal
                    ' Parsing uses the invariant culture and allows only a sign and a decimal
                    ' point. "-12.5" parses; "1,000" and "1e3" fail.
                    If Not Decimal.TryParse(str, Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowDecimalPoint, _
                                            Globalization.CultureInfo.InvariantCulture, dec) Then Return False
                    If dec < 0 AndAlso Not Nnsﾏｲﾅｽ Then Return False
                    ' This is the decimal-places check. With NnsDecimal 1, 12.34 rounds to 12.3,
                    ' which differs, so it fails; 12.30 equals 12.3, so it passes.
                    If dec <> Math.Round(dec, NnsDecimal) Then Return False
                    If dec < NnsMinValue OrElse NnsMaxValue < dec Then Return False
                    ' Text is reformatted only after every check has passed.
                    If NnsFormat <> "" Then Text = Format(dec, NnsFormat)
                    Return True

                Case USE_MODE.DATE_T
                    If str = "" Then Return True
                    Dim strYMD() As String = str.Split("/"c)
                    Dim intYMD(2) As Integer
                    Dim dtm As Date
                    ' Slash-separated input with exactly three parts is zero-padded to 4/2/2
                    ' digits and joined into yyyyMMdd. Any other shape is parsed as typed, so
                    ' eight plain digits also work.
                    If strYMD.Length = 3 Then
                        For i As Integer = 0 To 2
                            If Not Integer.TryParse(strYMD(i), intYMD(i)) OrElse intYMD(i) < 0 Then Return False
                        Next
                        str = intYMD(0).ToString("0000") & intYMD(1).ToString("00") & intYMD(2).ToString("00")
                    End If
                    ' The exact-format parse rejects impossible values such as month 13 or day 32,
                    ' and also rejects text that is not eight digits.
                    If Not Date.TryParseExact(str, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, _
                                              Globalization.DateTimeStyles.None, dtm) Then Return False
                    ' Text is rebuilt from the yyyyMMdd digits as a number, so the default digit
                    ' pattern places slashes between year, month and day.
                    Text = Format(CInt(str), If(NnsFormat = "", "0000/00/00", NnsFormat))
                    Return True

                Case Else
                    ' The untrimmed Text is measured, so leading and trailing spaces count toward
                    ' NnsMaxByte.
                    Return fncByteCount(Text) <= NnsMaxByte
            End Select
        End Function

        'Shift_JIS 換算のバイト数(半角=1、それ以外=2)
        Private Shared Function fncByteCount(ByVal str As String) As Integer
            Dim intCnt As Integer = 0
            For Each c As Char In str
                ' Characters below U+0080 and in U+FF61–U+FF9F (half-width katakana) count 1;
                ' every other character counts 2. For example, "AB" followed by two full-width
                ' characters gives 2 + 4 = 6.
                intCnt += If(c < ChrW(&H80) OrElse (c >= ChrW(&HFF61) AndAlso c <= ChrW(&HFF9F)), 1, 2)
            Next
            Return intCnt
        End Function
#End Region

    End Class

End Namespace
