Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography
Imports System.Text
Public Class frm_Login


    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_login.Click


        ' Settings are written before the connection is tried, so the saved values change whether
        ' or not the login then succeeds.
        If Cbox_login_save.Checked = True Then

            ' The password is kept encrypted for the current user of this machine, not as plain text.
            My.Settings.passwordsave = Convert.ToBase64String(ProtectedData.Protect(Encoding.UTF8.GetBytes(txt_password.Text), Nothing, DataProtectionScope.CurrentUser))
            My.Settings.servernamesave = Txt_server_name.Text
            My.Settings.usernamesave = Txt_user_name.Text
            My.Settings.loginsave = True

        ElseIf Cbox_login_save.Checked = False Then

            ' Unticking the box clears every saved field, including the encrypted password.
            My.Settings.passwordsave = ""
            My.Settings.servernamesave = ""
            My.Settings.usernamesave = ""
            My.Settings.loginsave = False

        End If

        mySQLconn = New MySqlConnection
        mysql_server = Txt_server_name.Text
        Dim mysql_user As String = Txt_user_name.Text
        Dim mysql_pwd As String = txt_password.Text
        ' The builder assembles the connection string from the typed values and the
        ' database_inputs name, and the result is also kept in connstring, which is declared
        ' outside this class.
        connstring = New MySqlConnectionStringBuilder With {.Server = mysql_server, .UserID = mysql_user, .Password = mysql_pwd, .Database = database_inputs}.ConnectionString

        mySQLconn.ConnectionString = connstring

        ' Opening and closing at once only checks that the server accepts these credentials, and
        ' the next form is shown only when Open succeeds.
        Try
            mySQLconn.Open()
            mySQLconn.Close()
            Dim Frm_emfac_hd As Frm_emfac_hd
            Frm_emfac_hd = New Frm_emfac_hd
            Frm_emfac_hd.MdiParent = Frm_parent
            Frm_emfac_hd.Show()
            ' Closing this form does not end the method, so the menu item below is still disabled.
            Me.Close()
            Frm_parent.ConnectToServerToolStripMenuItem.Enabled = False
        Catch myerror As MySqlException
            ' Only MySqlException is caught here, and the login form stays open so the user can
            ' try again.
            MsgBox("Error Connecting to Database: " & myerror.Message, MsgBoxStyle.Critical, "EMFAC Heavy Duty")
        Finally
            ' This runs on success and on failure, so the test connection object is released
            ' either way.
            mySQLconn.Dispose()
        End Try
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_cancel.Click
        Dim result As MsgBoxResult
        result = MsgBox("Do you want to quit the program?", MsgBoxStyle.YesNo, "EMFAC Heavy Duty")
        If result = MsgBoxResult.Yes Then
            Application.Exit()
        End If
    End Sub

    Private Sub frm_Login_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.MdiParent = Frm_parent
        Me.StartPosition = FormStartPosition.CenterScreen
        '-----------------------------------------------------------------------
        If My.Settings.passwordsave <> "" Then
            Try
                txt_password.Text = Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(My.Settings.passwordsave), Nothing, DataProtectionScope.CurrentUser))
            Catch ex As Exception
                ' A password that an earlier version saved as plain text is not filled in.
            End Try
        End If
        ' Filling the password box above and these boxes raises their TextChanged handlers, which
        ' untick the save box, so the box is set last from the saved flag.
        Txt_server_name.Text = My.Settings.servernamesave
        Txt_user_name.Text = My.Settings.usernamesave
        Cbox_login_save.Checked = My.Settings.loginsave

    End Sub

    Private Sub Cbox_show_password_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbox_show_password.CheckedChanged

        ' Showing the password clears the mask character, and hiding it restores the asterisk.
        If Cbox_show_password.Checked = True Then

            txt_password.PasswordChar = ""

        ElseIf Cbox_show_password.Checked = False Then

            txt_password.PasswordChar = "*"
        End If

    End Sub

    Private Sub Txt_server_name_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Txt_server_name.TextChanged
        ' Any edit to the server, user or password unticks saving, so changed credentials are
        ' stored only if the user ticks the box again.
        Cbox_login_save.Checked = False
    End Sub

    Private Sub txt_password_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_password.TextChanged
        Cbox_login_save.Checked = False
    End Sub

    Private Sub Txt_user_name_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Txt_user_name.TextChanged
        Cbox_login_save.Checked = False
    End Sub
End Class
