''' <summary>
''' The sign-in job: frm_Login opens Frm_emfac_hd inside the main window, and Help reaches the
''' web-address stand-in without closing the program.
''' </summary>
Public Class LoginTests

    ''' <summary>
    ''' SignIn closes any open Frm_emfac_hd, signs in through frm_Login and returns the first
    ''' Frm_emfac_hd among the parent's MDI children, so a successful sign-in must open that form
    ''' inside the main window.
    ''' </summary>
    <Test>
    Public Sub SignInOpensMainFormWithRegionsAndTables()
        Dim main = SignIn()
        Assert.That(main, [Is].Not.Null)
        Assert.That(main.Text, Does.Contain(Server))
        Assert.That(main.LBox_gai.Items.Count, [Is].EqualTo(3))
        Assert.That(main.CB_table_list.Items, Has.Member("temperature"))
        ' SHOW DATABASES LIKE returns one row only when the output schema exists, so signing in
        ' must have created hd_outputs.
        Assert.That(Query("SHOW DATABASES LIKE 'hd_outputs'").Rows.Count, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub WrongPasswordLeavesSignInOpen()
        Messages.Clear()
        ' SignIn returns Nothing here because the failed sign-in opens no Frm_emfac_hd.
        Assert.That(SignIn("wrong"), [Is].Null)
        Assert.That(Messages.Last(), Does.StartWith("Error Connecting to Database"))
        Assert.That(EMFAC2011_HD.My.MyProject.Forms.frm_Login.Visible)
    End Sub

    <Test>
    Public Sub SavedSignInIsFilledInAtTheNextStart()
        SignIn(save:=True)
        ' The stored setting must not hold the password text, yet the sign-in window shown below
        ' must display the password again.
        Assert.That(EMFAC2011_HD.My.Settings.passwordsave, Does.Not.Contain(Password))
        ' What closing the program and starting it again does with the settings.
        EMFAC2011_HD.My.Settings.Save()
        EMFAC2011_HD.My.Settings.Reload()
        ' Closing the main form is what enables Connect to Server again, so the menu click below
        ' can reopen the sign-in window.
        Parent().MdiChildren.OfType(Of Frm_emfac_hd)().Single().Close()
        Application.DoEvents()
        Parent().ConnectToServerToolStripMenuItem.PerformClick()
        Application.DoEvents()
        Dim login = EMFAC2011_HD.My.MyProject.Forms.frm_Login
        Assert.That(login.Txt_server_name.Text, [Is].EqualTo(Server))
        Assert.That(login.Txt_user_name.Text, [Is].EqualTo(User))
        Assert.That(login.txt_password.Text, [Is].EqualTo(Password))
        Assert.That(login.Cbox_login_save.Checked)
        login.Close()
        Application.DoEvents()
    End Sub

    <Test>
    Public Sub UsersGuideReachesTheOpenerAndTheProgramStaysOpen()
        Parent().UsersGuideToolStripMenuItem.PerformClick()
        Application.DoEvents()
        ' The only check is that the main window is still shown after the guide is opened.
        Assert.That(Parent().Visible)
    End Sub
End Class
