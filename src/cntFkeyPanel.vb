'*************************************************************************************
'　処理概要：ファンクションキーパネル（画面下部）
'　機能説明：F1～F12 のボタン(Shift 押下中は F13～F24)、ガイドメッセージ行、進捗バー。
'　　　　　　キー押下・ボタンクリックで cntFkey_Down を発生させる。
'*************************************************************************************
Namespace cntFkeyPanel

    ''' <summary>
    ''' The form fills the public arrays, and cntsubFP_Disp pushes them to the buttons. Keys handled
    ''' by the form arrive through cntFkey_Down_Chk, clicks arrive through the buttons, and both
    ''' raise cntFkey_Down with a number from 1 to 24.
    ''' </summary>
    Public Class cntFkeyPanel
        Inherits UserControl

#Region "公開変数・イベント"
        ''' <summary>
        ''' Indexed by key number 1–24; index 0 is unused.
        ''' </summary>
        Public mcntFPintF_FUNC(24) As Boolean           '使用可否
        Public mcntFPstrL_NAME(24) As String            'キー名
        Public mcntFPstrB_NAME(24) As String            'ボタン名
        Public mcntFPcolBColor(24) As Color             '背景色
        Public mcntFPcolFColor(24) As Color             '文字色
        Public mcntFPstrMsg As String = ""              'ガイドメッセージ
        ''' <summary>
        ''' Read only by cntsubFP_Disp(6).
        ''' </summary>
        Public mcntFPintPbar(1) As Integer              '進捗バー 0=最大値 1=現在値

        ''' <summary>
        ''' The argument is the key number 1–24, already adjusted for Shift or the displayed page.
        ''' </summary>
        Public Event cntFkey_Down(ByVal e As Integer)
        ''' <summary>
        ''' e is True on a mouse press and False on release, or when the press was refused because
        ''' focus could not move.
        ''' </summary>
        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)

        ''' <summary>
        ''' Twelve physical buttons serve both pages.
        ''' </summary>
        Private mbtnKey(11) As clsKeyButton
        Private mlblMsg As Label
        Private mpbrBar As ProgressBar
        ''' <summary>
        ''' Added to each button's number: 0 shows F1–F12 and 12 shows F13–F24.
        ''' </summary>
        Private mintPage As Integer = 0                 '表示中 0=F1～F12 12=F13～F24
#End Region

#Region "初期化"
        Public Sub New()
            Dim intI As Integer
            'パネル自体はフォーカスを持たない(フォーカス管理はフォーム側で行い、入力項目の Validating を正しく働かせる)
            SetStyle(ControlStyles.ContainerControl Or ControlStyles.Selectable, False)
            Size = New Size(1012, 100)
            mlblMsg = New Label With {.Location = New Point(4, 4), .Size = New Size(1004, 24), .BorderStyle = BorderStyle.Fixed3D, _
                                      .BackColor = Color.White, .TextAlign = ContentAlignment.MiddleLeft}
            ' The progress bar sits over the right end of the message label. It is added first, so
            ' it lies above the label in z-order.
            mpbrBar = New ProgressBar With {.Location = New Point(808, 6), .Size = New Size(198, 20), .Visible = False}
            Controls.Add(mpbrBar)
            Controls.Add(mlblMsg)
            For intI = 0 To 11
                ' X position is 6 + n×82, plus 10 for each completed group of four. For example,
                ' the fifth button (n = 4) sits at 6 + 328 + 10 = 344. TabStop False keeps Tab
                ' from landing on the buttons.
                mbtnKey(intI) = New clsKeyButton With {.mintNo = intI + 1, .TabStop = False, .UseVisualStyleBackColor = False, _
                                                       .Size = New Size(78, 62), .Location = New Point(6 + intI * 82 + (intI \ 4) * 10, 32)}
                AddHandler mbtnKey(intI).evtPress, AddressOf subKey_Press
                AddHandler mbtnKey(intI).evtKey, AddressOf subKey_Down
                Controls.Add(mbtnKey(intI))
            Next
            ' Resetting the arrays does not repaint the buttons. cntsubFP_Disp must be called
            ' before the reset shows.
            mcntFP_Init()
        End Sub

        Public Sub mcntFP_Init()
            Dim intI As Integer
            For intI = 0 To 24
                mcntFPintF_FUNC(intI) = False
                ' Key names repeat on both pages. For example, index 13 gives (12 Mod 12) + 1 = 1,
                ' so it shows "F1" like index 1.
                mcntFPstrL_NAME(intI) = If(intI = 0, "", "F" & ((intI - 1) Mod 12 + 1))
                mcntFPstrB_NAME(intI) = ""
                mcntFPcolBColor(intI) = Color.Empty
                mcntFPcolFColor(intI) = Color.Empty
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
        End Sub
#End Region

#Region "表示"
        '***********************************************************************
        ' 引数：1=F1～F12 2=F13～F24 5=メッセージ 6=進捗バー
        '***********************************************************************
        Public Sub cntsubFP_Disp(ByVal intNo As Integer)
            Dim intI, intK As Integer
            Select Case intNo
                Case 1, 2
                    ' The page chosen here also sets which key number subKey_Press and subKey_Down
                    ' report.
                    mintPage = If(intNo = 1, 0, 12)
                    For intI = 0 To 11
                        ' On page 2, button index 0 shows key 13.
                        intK = intI + 1 + mintPage
                        With mbtnKey(intI)
                            .Text = mcntFPstrL_NAME(intK) & vbCrLf & mcntFPstrB_NAME(intK)
                            .BackColor = mcntFPcolBColor(intK)
                            .ForeColor = mcntFPcolFColor(intK)
                            ' A disabled button ignores presses, because WndProc only intercepts
                            ' them while Enabled.
                            .Enabled = mcntFPintF_FUNC(intK)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    If 0 < mcntFPintPbar(0) Then
                        mpbrBar.Maximum = mcntFPintPbar(0)
                        ' The current value is clamped into 0..maximum. With a maximum of 50, a
                        ' current value of 80 shows as 50 and a negative value shows as 0.
                        mpbrBar.Value = Math.Max(0, Math.Min(mcntFPintPbar(1), mcntFPintPbar(0)))
                        mpbrBar.Visible = True
                    Else
                        ' A maximum of 0 or less hides the bar.
                        mpbrBar.Visible = False
                    End If
                    ' Refresh paints at once, so progress shows even while a long task holds the
                    ' UI thread.
                    mpbrBar.Refresh()
            End Select
        End Sub

        'キー n のボタンにフォーカス
        Public Sub cntsubFP_Focus(ByVal intNo As Integer)
            ' Mod 12 sends both pages' keys to the same button, so key 13 focuses index 0.
            mbtnKey((intNo - 1) Mod 12).Focus()
        End Sub
#End Region

#Region "キー処理"
        '***********************************************************************
        ' 引数：1～12(F1～F12)　Shift 押下中は +12
        ' 機能：使用可のキーなら cntFkey_Down を発生
        '***********************************************************************
        Public Sub cntFkey_Down_Chk(ByVal intNo As Integer)
            ' Shift adds 12 only to numbers 1–12, so a number that is already 13–24 is not shifted
            ' twice. For example, Shift+F3 gives 15.
            If intNo <= 12 AndAlso (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then intNo += 12
            ' A disabled key or a number outside 1–24 is dropped without any event.
            If 0 < intNo AndAlso intNo <= 24 AndAlso mcntFPintF_FUNC(intNo) Then RaiseEvent cntFkey_Down(intNo)
        End Sub

        'パネル上(無効キーを含む)のクリックではフォーカスを取らない
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        End Sub

        Private Sub subKey_Press(ByVal btn As clsKeyButton, ByVal blnDown As Boolean)
            ' The reported number includes the page offset, matching what cntFkey_Down would
            ' carry.
            RaiseEvent cntFkey_Mouse(blnDown, btn.mintNo + mintPage)
        End Sub

        Private Sub subKey_Down(ByVal btn As clsKeyButton)
            ' Checked against the array rather than the button's Enabled state, because the arrays
            ' may have changed since the last cntsubFP_Disp.
            If mcntFPintF_FUNC(btn.mintNo + mintPage) Then RaiseEvent cntFkey_Down(btn.mintNo + mintPage)
        End Sub
#End Region

#Region "キーボタン"
        '***********************************************************************
        ' マウス押下をフォーカス移動(入力項目の Validating)より先に通知するボタン。
        ' 押下 evtPress(True) → フォーカス取得 → クリック evtKey → 離す evtPress(False)
        ' フォーカスを取れない(入力エラー)時は押下を取り消す。
        '***********************************************************************
        Private Class clsKeyButton
            Inherits Button
            Public mintNo As Integer
            Public Event evtPress(ByVal btn As clsKeyButton, ByVal blnDown As Boolean)
            Public Event evtKey(ByVal btn As clsKeyButton)
            Private mblnPress As Boolean = False

            Protected Overrides Sub WndProc(ByRef m As Message)
                ' The left-button press is caught before base processing, so evtPress fires before
                ' the focus move triggers Validating in the control being left.
                If m.Msg = &H201 AndAlso Enabled Then       'WM_LBUTTONDOWN
                    mblnPress = True
                    RaiseEvent evtPress(Me, True)
                    ' Taking focus runs Validating on the control being left. If that is
                    ' cancelled, as with an NnsTextBox error, focus stays there.
                    If Not Focused Then Focus()
                    If Not Focused Then
                        mblnPress = False
                        RaiseEvent evtPress(Me, False)
                        ' Returning without MyBase.WndProc discards the press, so no Click
                        ' follows.
                        Exit Sub
                    End If
                End If
                MyBase.WndProc(m)
            End Sub

            Protected Overrides Sub OnClick(ByVal e As EventArgs)
                MyBase.OnClick(e)
                ' The Focused test keeps evtKey from firing when focus could not be taken.
                If Focused Then RaiseEvent evtKey(Me)
            End Sub

            Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
                MyBase.OnMouseUp(e)
                ' The flag ensures one release event per accepted press. A refused press has
                ' already sent its release in WndProc.
                If mblnPress Then
                    mblnPress = False
                    RaiseEvent evtPress(Me, False)
                End If
            End Sub

            Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
                ' Enter and Space click the focused button. PerformClick goes through OnClick, so
                ' evtKey fires only while the button has focus.
                If keyData = Keys.Enter OrElse keyData = Keys.Space Then
                    PerformClick()
                    Return True
                End If
                Return MyBase.ProcessDialogKey(keyData)
            End Function
        End Class
#End Region

    End Class

End Namespace
