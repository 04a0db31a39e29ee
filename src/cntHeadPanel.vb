'*************************************************************************************
'　処理概要：ヘッドパネル（画面上部）
'　機能説明：タイトル・システム名・バージョン・店舗・端末・担当者を表示する。
'　　　　　　（左下はフォーム側の処理区分・プリンタ表示の位置）
'*************************************************************************************
Namespace cntHeadPanel

    Public Class cntHeadPanel
        Inherits UserControl

#Region "公開変数"
        '0=タイトル 1=システム名 2=バージョン 3,4=店舗 5,6=端末 7,8,9=担当者(見出し,コード,名称)
        Public mcntHP_NAME(9) As String
        ''' <summary>
        ''' Holds one label per slot, indexed like mcntHP_NAME; their text changes only when
        ''' mcntHP_Disp copies the values across.
        ''' </summary>
        Private mlblName(9) As Label
#End Region

#Region "初期化・表示"
        Public Sub New()
            Dim intI As Integer
            '位置 X,Y,幅 (0～9 の順)
            Dim intPos(,) As Integer = {{264, 10, 480}, {4, 8, 256}, {4, 28, 256}, {756, 8, 84}, {840, 8, 60}, _
                                        {756, 32, 84}, {840, 32, 60}, {756, 56, 84}, {840, 56, 60}, {900, 56, 110}}
            ' Each row of intPos gives X, Y and width for the label with the same index. Every
            ' label is 20 high except label 0, which the With block below makes 40 high.
            Size = New Size(1013, 96)
            For intI = 0 To 9
                mlblName(intI) = New Label With {.AutoSize = False, .Location = New Point(intPos(intI, 0), intPos(intI, 1)), _
                                                 .Size = New Size(intPos(intI, 2), 20), .TextAlign = ContentAlignment.MiddleLeft}
                Controls.Add(mlblName(intI))
            Next
            With mlblName(0)
                .Height = 40
                .Font = New Font(Font.FontFamily, 20.0F, FontStyle.Bold)
                .TextAlign = ContentAlignment.MiddleCenter
            End With
            ' Empties all ten values, but the labels keep their empty text until mcntHP_Disp runs.
            mcntHP_Init()
        End Sub

        Public Sub mcntHP_Init()
            For intI As Integer = 0 To 9
                mcntHP_NAME(intI) = ""
            Next
        End Sub

        ''' <summary>
        ''' Edits to mcntHP_NAME appear on screen only after this copies every slot into its label.
        ''' </summary>
        Public Sub mcntHP_Disp()
            For intI As Integer = 0 To 9
                mlblName(intI).Text = mcntHP_NAME(intI)
            Next
        End Sub
#End Region

    End Class

End Namespace
