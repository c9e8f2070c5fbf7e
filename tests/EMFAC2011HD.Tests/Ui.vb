Imports System.Reflection
Imports MySql.Data.MySqlClient

''' <summary>
''' Drives the program as a user does. A timer answers each message box and folder dialog while
''' its modal loop runs (every box is answered, so none is left open), and WaitFor pumps the
''' message loop until a background worker is done. Uses the README's sign-in values.
''' </summary>
Public Module Ui
    Public Const Server As String = "localhost"
    Public Const User As String = "hduser"
    Public Const Password As String = "hdpass"

    ' The text of every message box shown, in order.
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly answers As New List(Of String())
    Private ReadOnly choices As New Dictionary(Of Form, String)
    Private folderDialog As FolderBrowserDialog
    Private folderPath As String
    Private WithEvents ticker As New Timer With {.Interval = 50, .Enabled = True}

    ''' <summary>The next message box whose text contains part is answered with button.</summary>
    Public Sub Answer(part As String, button As String)
        answers.Add({part, button})
    End Sub

    ''' <summary>The next time dialog shows, path is chosen and OK pressed.</summary>
    Public Sub AnswerFolder(dialog As FolderBrowserDialog, path As String)
        folderDialog = dialog
        folderPath = path
    End Sub

    Private Sub ticker_Tick(sender As Object, e As EventArgs) Handles ticker.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name <> "MessageBoxForm" Then Continue For
            Dim buttons = f.Controls.OfType(Of Button)().ToList()
            If buttons.Count = 0 Then Continue For
            If Not choices.ContainsKey(f) Then
                Dim text = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                Messages.Add(text)
                Dim rule = answers.FirstOrDefault(Function(a) text.Contains(a(0)))
                If rule IsNot Nothing Then answers.Remove(rule)
                choices(f) = If(rule Is Nothing, "", rule(1))
            End If
            ' Unexpected boxes are closed with their safest button. The click is tried again on
            ' each tick, as it does nothing while a box opened later has the input.
            For Each name In {choices(f), "OK", "No", "Cancel"}
                Dim b = buttons.FirstOrDefault(Function(x) x.Text.Replace("&", "") = name)
                If b Is Nothing Then Continue For
                ' A box shown by a background worker runs its loop on that worker's thread.
                If b.InvokeRequired Then b.BeginInvoke(New MethodInvoker(AddressOf b.PerformClick)) Else b.PerformClick()
                Exit For
            Next
        Next
        If folderDialog IsNot Nothing Then
            Dim form = CType(GetType(CommonDialog).GetField("form", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(folderDialog), Form)
            If form IsNot Nothing AndAlso form.Visible Then
                Dim ok = CType(GetType(FolderBrowserDialog).GetField("okButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(folderDialog), Button)
                folderDialog.SelectedPath = folderPath
                folderDialog = Nothing
                ok.PerformClick()
            End If
        End If
    End Sub

    ''' <summary>Pumps the message loop until condition holds; fails after the timeout.</summary>
    Public Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 300)
        Dim limit = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > limit Then Assert.Fail("Timed out. Messages: " & String.Join(" | ", Messages))
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>The main window, shown as at start-up; its Load opens the sign-in window.</summary>
    Public Function Parent() As Frm_parent
        Dim p = EMFAC2011_HD.My.MyProject.Forms.Frm_parent
        If Not p.Visible Then p.Show()
        Application.DoEvents()
        Return p
    End Function

    ''' <summary>Signs in through frm_Login and returns the main form it opens.</summary>
    Public Function SignIn(Optional pwd As String = Password, Optional save As Boolean = False) As Frm_emfac_hd
        For Each f In Parent().MdiChildren
            If TypeOf f Is Frm_emfac_hd Then f.Close()
        Next
        Application.DoEvents()
        ' File > Start, as a user opens the sign-in window again.
        Parent().ConnectToServerToolStripMenuItem.PerformClick()
        Application.DoEvents()
        Dim login = EMFAC2011_HD.My.MyProject.Forms.frm_Login
        login.Txt_server_name.Text = Server
        login.Txt_user_name.Text = User
        login.txt_password.Text = pwd
        login.Cbox_login_save.Checked = save
        login.btn_login.PerformClick()
        Application.DoEvents()
        Return Parent().MdiChildren.OfType(Of Frm_emfac_hd)().FirstOrDefault()
    End Function

    ' Picks regions and calendar years in the lists as a user does.
    Public Sub Choose(main As Frm_emfac_hd, gais As Integer(), years As Integer())
        main.Tab_emfac_hd.SelectedTab = main.Tab_run_model
        Application.DoEvents()
        main.LBox_gai.ClearSelected()
        For i = 0 To main.LBox_gai.Items.Count - 1
            If gais.Contains(CInt(main.LBox_gai.GetItemText(main.LBox_gai.Items(i)).Split(","c)(0))) Then main.LBox_gai.SetSelected(i, True)
        Next
        main.LBox_CY.ClearSelected()
        For Each y In years
            main.LBox_CY.SetSelected(main.LBox_CY.Items.IndexOf(CStr(y)), True)
        Next
    End Sub

    ' Chooses an input table in the Input Data tab, which opens it in the Data Viewer.
    Public Sub ChooseTable(main As Frm_emfac_hd, table As String)
        main.Tab_emfac_hd.SelectedTab = main.Tab_input_data
        Application.DoEvents()
        main.CB_table_list.SelectedItem = table
    End Sub

    ' Sets the Season boxes. Each box is clicked twice, so its handler runs even when the box
    ' already shows the wanted state (a new main form does not reset the season fragments).
    Public Sub Seasons(main As Frm_emfac_hd, wanted As String)
        For Each box In {main.CKbox_annual, main.CKBox_summer, main.CKBox_winter}
            box.Checked = Not wanted.Contains(box.Text.ToLower()(0))
            box.Checked = wanted.Contains(box.Text.ToLower()(0))
        Next
    End Sub

    ' Ticks "Save outputs on MySQL server", presses Run, answers its prompts and waits for the
    ' workers.
    Public Sub RunToServer(main As Frm_emfac_hd)
        Answer("Results of previous runs", "Yes")
        main.CKbox_save2server.Checked = True
        Answer("Allocating", "OK")
        Answer("Please consider", "Yes")
        main.btn_run.PerformClick()
        WaitFor(Function() Not main.bw_vmt_ab2gai.IsBusy AndAlso Not main.bw_running_er.IsBusy AndAlso main.Tab_emfac_hd.Enabled)
    End Sub

    ''' <summary>Runs a query on the server with the README's account and returns its rows.</summary>
    Public Function Query(sql As String, ParamArray values() As Object) As DataTable
        Using conn As New MySqlConnection("server=" & Server & ";user id=" & User & ";password=" & Password & ";database=hd_inputs")
            Dim cmd As New MySqlCommand(sql, conn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim table As New DataTable
            conn.Open()
            table.Load(cmd.ExecuteReader())
            Return table
        End Using
    End Function
End Module
