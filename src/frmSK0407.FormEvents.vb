' Drives the form's lifecycle: loading shares an open connection, runs startup and sets up the
' screen, showing initializes the screen and starts the timer, and closing writes the current
' settings back to the XML configuration before closing the connection.
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.MultiRow
Imports DataDynamics.ActiveReports

Partial Public Class frmSK0407
    Inherits System.Windows.Forms.Form

    Private Sub frmSK0407_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        genmMode = 処理Mode.新規
        If mcnnMate.State = ConnectionState.Open Then
            gobjCommDB.mcnnMate = mcnnMate
        End If
        ' End stops the whole application when startup fails, so the screen setup after it never
        ' runs.
        If (Not fncStartMain()) Then End

        Call subXml_画面定義_Read()
        Call subInit_HeadPanel()
        Call subInit_FuncPanel(mblnFkeyUse)
        Call subSet_MrsPropaty()
    End Sub

    Private Sub frmSK0407_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Call sub画面初期化(True)
        Call subFkey_Function()

        CntHP.mcntHP_Disp()

        Timer1.Enabled = True
    End Sub

    Private Sub frmSK0407_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        'Xmlファイル設定情報の更新
        gobjCommDB.Xml初期設定.Xml担当者 = glngIni担当者.ToString
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        '共通処理の終了
        gobjCommDB.psb共通終了()
        ' The connection is closed only after the common shutdown routine has run.
        gobjCommDB.mcnnMate.Close()
    End Sub
End Class
