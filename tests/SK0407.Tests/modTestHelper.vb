Imports System.IO
Imports System.Reflection

'*****************************************************************************
'　テスト共通：見本DBの複製、画面の起動、モーダル画面（メッセージ・ダイアログ）の自動応答
'*****************************************************************************
Public Module modTestHelper

    ''' <summary>表示されたメッセージ（本文）</summary>
    Public gMessages As New List(Of String)
    ''' <summary>次に開くモーダル画面への応答（順に使う）。無い時はメッセージはOK/Yes、他は閉じる</summary>
    Public gHandlers As New Queue(Of Action(Of Form))
    ''' <summary>
    ''' Created once and shared by all forms; its ticks arrive through the message loop, so modal
    ''' forms are answered only while code pumps messages.
    ''' </summary>
    Private WithEvents mTimer As Timer
    ''' <summary>
    ''' The main form is never answered or closed by the timer.
    ''' </summary>
    Private mMain As Form
    ''' <summary>
    ''' Forms being answered right now; a handler that pumps messages can re-enter the tick, and
    ''' this list keeps the same form from getting a second answer.
    ''' </summary>
    Private mlstBusy As New List(Of Form)

    ''' <summary>見本DBとINIを一時フォルダへ複製し、共通設定の接続先をそこへ向ける</summary>
    Public Function fncSetupEnv() As String
        Dim strBase As String = AppDomain.CurrentDomain.BaseDirectory
        ' A new folder per call, so every test works on its own copy of the database and settings.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "sk0407_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        For Each strFile As String In Directory.GetFiles(Path.Combine(strBase, "INI"))
            File.Copy(strFile, Path.Combine(strDir, "INI", Path.GetFileName(strFile)))
        Next
        File.Copy(Path.Combine(strBase, "SK0407.db"), Path.Combine(strDir, "SK0407.db"))
        Dim strIni As String = Path.Combine(strDir, "INI", "共通設定.xml")
        ' Rewrites the database name in the common settings so the connection opens the copy, not
        ' the file beside the tests.
        File.WriteAllText(strIni, File.ReadAllText(strIni).Replace("SK0407.db", Path.Combine(strDir, "SK0407.db")))

        ' Closes the previous connection before replacing the object, so a closed connection is
        ' left behind instead of an open one.
        If gobjCommDB.mcnnMate.State = ConnectionState.Open Then gobjCommDB.mcnnMate.Close()
        gobjCommDB = New cls共通処理.cls共通DB
        gstrAPL_PATH = strDir
        genmMode = 処理Mode.新規
        ' Messages and queued answers are cleared, so each test sees only its own.
        gMessages.Clear()
        gHandlers.Clear()
        Return strDir
    End Function

    ''' <summary>プログラムと同じく主画面を開き、初期処理（Timer1）の終了まで待つ</summary>
    Public Function fncOpenForm(Optional ByVal blnSetup As Boolean = True) As frmSK0407
        If blnSetup Then fncSetupEnv()
        Dim frm As New frmSK0407
        mMain = frm
        ' Only the first call creates and starts the timer; later forms reuse it.
        If mTimer Is Nothing Then
            mTimer = New Timer With {.Interval = 50}
            mTimer.Start()
        End If
        frm.Show()
        ' pnlKey becoming enabled marks the end of start-up processing.
        subWait(Function() frm.pnlKey.Enabled)
        Return frm
    End Function

    Public Sub subWait(ByVal fnc As Func(Of Boolean), Optional ByVal intMs As Integer = 10000)
        Dim dte As Date = Now.AddMilliseconds(intMs)
        ' Polls the condition while pumping messages until it holds or the deadline passes; either
        ' way it returns, leaving the caller to check.
        Do While Not fnc() AndAlso Now < dte
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        ' One more pump, so messages queued after the condition turned true are also handled.
        Application.DoEvents()
    End Sub

    ''' <summary>モーダル画面が開いていれば、用意した応答で閉じる</summary>
    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
        ' A copy is iterated because answering a form closes it and changes OpenForms.
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
            '応答中の画面（応答内の DoEvents での再入）は飛ばす：閉じる前の同じ画面へ次の応答を渡さないため
            If frm Is mMain OrElse mlstBusy.Contains(frm) OrElse Not frm.Visible OrElse Not frm.Modal Then Continue For
            ' Message box forms are recognised by their private msgbox_text field, whose text is
            ' recorded.
            Dim fld As FieldInfo = frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If fld IsNot Nothing Then gMessages.Add(CStr(fld.GetValue(frm)))
            mlstBusy.Add(frm)
            Try
                If gHandlers.Count > 0 Then
                    gHandlers.Dequeue()(frm)
                ElseIf fld IsNot Nothing Then
                    ' Setting DialogResult closes the modal form; Yes is chosen when any control
                    ' reads Yes or はい, otherwise OK.
                    frm.DialogResult = If(frm.Controls.Cast(Of Control).Any(Function(c) c.Text.Contains("Yes") OrElse c.Text.Contains("はい")), DialogResult.Yes, DialogResult.OK)
                Else
                    frm.Close()
                End If
            Finally
                mlstBusy.Remove(frm)
            End Try
            ' At most one form is handled per tick; nested modal forms are answered on later
            ' ticks.
            Exit For
        Next
    End Sub

    ''' <summary>コントロールへキーを押す（KeyDown を発生させる）</summary>
    Public Sub subKey(ByVal ctl As Control, ByVal key As Keys)
        ctl.GetType.GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {New KeyEventArgs(key)})
        Application.DoEvents()
    End Sub

    ''' <summary>明細シートでキーを押す（スタンドインの ProcessCmdKey と同じ fncKey へ）</summary>
    Public Sub subSheetKey(ByVal sheet As Control, ParamArray keys() As Keys)
        For Each key As Keys In keys
            ' Calls the sheet's private fncKey once per key, pumping messages between keys.
            sheet.GetType.GetMethod("fncKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(sheet, {key})
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>応答：マスター検索の一覧でコード strCD の行を選んで Enter</summary>
    Public Function fncPick(ByVal strCD As String) As Action(Of Form)
        Return Sub(frm)
                   Dim lst As ListView = CType(frm.Controls.Find("lstData", True)(0), ListView)
                   For Each itm As ListViewItem In lst.Items
                       ' Selects only the matching item and deselects every other one before
                       ' Enter.
                       itm.Selected = (itm.Text = strCD)
                   Next
                   subKey(lst, Keys.Enter)
               End Sub
    End Function

    ''' <summary>応答：パスワード画面へ strPass を入れて OK</summary>
    Public Function fncPass(ByVal strPass As String) As Action(Of Form)
        Return Sub(frm)
                   frm.Controls.Find("txtPass", True)(0).Text = strPass
                   CType(frm.Controls.Find("btnOK", True)(0), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>画面の Private 処理を呼ぶ</summary>
    Public Function fncCall(ByVal obj As Object, ByVal strName As String, ParamArray args() As Object) As Object
        ' Returns the method's result; an exception inside it arrives wrapped by reflection.
        Return obj.GetType.GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(obj, args)
    End Function

    ''' <summary>DBの件数</summary>
    Public Function fncCount(ByVal strSQL As String) As Integer
        ' Returns the first column of the first row as an integer, so it also reads single values
        ' such as DENPR or DELDATE.
        Return CInt(New System.Data.OracleClient.OracleCommand(strSQL, gobjCommDB.mcnnMate).ExecuteScalar())
    End Function

End Module
