''' <summary>
''' The Input Data viewer, the Output tab lists, and the File and Windows menus of the main window.
''' </summary>
Public Class WindowTests

    ''' <summary>
    ''' My.Forms gives the default Frm_datagrid instance, which is the viewer the program itself
    ''' opens and fills.
    ''' </summary>
    Private Shared Function Viewer() As Frm_datagrid
        Return EMFAC2011_HD.My.MyProject.Forms.Frm_datagrid
    End Function

    ''' <summary>
    ''' GetItemText turns each item into the text the list shows, so list contents can be compared
    ''' as plain strings.
    ''' </summary>
    Private Shared Function Texts(list As ListControl, items As IList) As String()
        Return items.Cast(Of Object).Select(Function(i) list.GetItemText(i)).ToArray()
    End Function

    <Test>
    Public Sub DataViewerShowsTheChosenTablePageByPage()
        Dim main = SignIn()
        ' With a limit of 10 and the records box ticked, the viewer loads the table ten rows at a
        ' time.
        main.CB_records_limit.Text = "10"
        main.CK_table_records.Checked = True
        Messages.Clear()
        ChooseTable(main, "temperature")
        Assert.That(Viewer().Visible AndAlso Viewer().MdiParent Is Parent())
        Assert.That(Viewer().Text, [Is].EqualTo("temperature"))
        Assert.That(Viewer().DataGridView.RowCount, [Is].EqualTo(10))
        ' Txt_records shows the table's full row count, 84, not the size of the page.
        Assert.That(main.Txt_records.Text, [Is].EqualTo("84"))
        ' 3 regions x 14 months x 2 hours; two rows a month, so page 2 starts at month 6.
        main.btn_next_page.PerformClick()
        Assert.That(Viewer().DataGridView.Rows(0).Cells("Month").Value, [Is].EqualTo(6))
        ' Seven more clicks reach page 9: eight full pages hold 80 rows, leaving 4 of the 84 on
        ' the last page.
        For page = 3 To 9
            main.btn_next_page.PerformClick()
        Next
        Assert.That(Viewer().DataGridView.RowCount, [Is].EqualTo(4))
        ' At the end Next Page is disabled and the end message is shown once.
        Assert.That(main.btn_next_page.Enabled, [Is].False)
        Assert.That(Messages, [Is].EqualTo({"Reached the end of the table." & vbCrLf & "Reopen the table to go to the first page."}))
        ' Choosing an empty name makes the Input Data tab report the table as missing.
        main.CB_table_list.SelectedItem = ""
        Assert.That(Messages.Last(), [Is].EqualTo("Table does not exist"))
    End Sub

    <Test>
    Public Sub CopyPutsTheSelectedCellsWithHeadersOnTheClipboard()
        Dim main = SignIn()
        ChooseTable(main, "speed_bin")
        Viewer().DataGridView.SelectAll()
        ' The copy item puts the selected cells on the clipboard as tab-separated text, header row
        ' included.
        Viewer().DataGrid_menu_item_copy.PerformClick()
        Assert.That(Clipboard.GetText(), Does.Contain("Speed_Bin" & vbTab & "Speed" & vbTab & "Speed_bin_mp").And.Contain("3" & vbTab & "HIGH" & vbTab & "55"))
    End Sub

    <Test>
    Public Sub OutputTabListsTheRegionsWithResultsAndTheirYears()
        Dim main = SignIn()
        Choose(main, {12}, {2005, 2010})
        Seasons(main, "a")
        RunToServer(main)
        main.Tab_emfac_hd.SelectedTab = main.Tab_output
        Application.DoEvents()
        ' The region list shows entries as number and name separated by a comma.
        Assert.That(Texts(main.LBox_gai_output, main.LBox_gai_output.Items), [Is].EqualTo({"12, Charlie"}))
        ' Each click moves the focus to the control clicked.
        main.LBox_gai_output.Focus()
        ' Selecting a region fills the year list with the years that region has output for, here
        ' both years run.
        main.LBox_gai_output.SelectedIndex = 0
        Assert.That(Texts(main.LBox_CY_output, main.LBox_CY_output.Items), [Is].EqualTo({"2005", "2010"}))
        main.CKBox_all_cy_output.Focus()
        ' Clearing and then ticking the box makes its handler run, which selects every listed
        ' year.
        main.CKBox_all_cy_output.Checked = False
        main.CKBox_all_cy_output.Checked = True
        Assert.That(Texts(main.LBox_CY_output, main.LBox_CY_output.SelectedItems), [Is].EqualTo({"2005", "2010"}))
    End Sub

    <Test>
    Public Sub WindowsMenuArrangesAndClosesTheOpenWindows()
        Dim main = SignIn()
        ChooseTable(main, "speed_bin")
        Dim p = Parent()
        p.TileVerticalToolStripMenuItem.PerformClick()
        Application.DoEvents()
        ' Tile Vertical places the windows side by side: same top, different left.
        Assert.That(main.Top = Viewer().Top AndAlso main.Left <> Viewer().Left)
        p.TileHorizontalToolStripMenuItem.PerformClick()
        Application.DoEvents()
        Assert.That(main.Left = Viewer().Left AndAlso main.Top <> Viewer().Top)
        p.CascadeToolStripMenuItem.PerformClick()
        Application.DoEvents()
        Assert.That(main.Left <> Viewer().Left AndAlso main.Top <> Viewer().Top)
        ' Minimised windows become icons; one dragged away goes back to its place. Under Mono
        ' Bounds keeps the normal bounds, so the icon is found where X shows it.
        main.WindowState = FormWindowState.Minimized
        Viewer().WindowState = FormWindowState.Minimized
        Application.DoEvents()
        Dim icon = Viewer().PointToScreen(Drawing.Point.Empty)
        ' The viewer is dragged away from where it was placed as an icon.
        Viewer().Location = New Drawing.Point(100, 100)
        Application.DoEvents()
        Assert.That(Viewer().PointToScreen(Drawing.Point.Empty), [Is].Not.EqualTo(icon))
        p.ArrangeIconsToolStripMenuItem.PerformClick()
        Application.DoEvents()
        ' Arrange Icons puts the minimised viewer back at its earlier icon position.
        Assert.That(Viewer().PointToScreen(Drawing.Point.Empty), [Is].EqualTo(icon))
        Viewer().Close()
        Application.DoEvents()
        Assert.That(p.MdiChildren, [Is].EqualTo({main}))
        main.CB_table_list.SelectedItem = "speed_bin"
        ' Close All closes every MDI child, main form included, after which Connect to Server is
        ' enabled again.
        p.CloseAllToolStripMenuItem.PerformClick()
        Application.DoEvents()
        Assert.That(p.MdiChildren, [Is].Empty)
        Assert.That(p.ConnectToServerToolStripMenuItem.Enabled)
    End Sub

    <Test>
    Public Sub FileMenuStartsTheSignInOnlyWithoutAMainFormAndExitCloses()
        Dim main = SignIn()
        Dim p = Parent()
        ' While a main form is open, Connect to Server stays disabled, so a second sign-in cannot
        ' be started.
        Assert.That(p.ConnectToServerToolStripMenuItem.Enabled, [Is].False)
        main.Close()
        Application.DoEvents()
        Assert.That(p.ConnectToServerToolStripMenuItem.Enabled)
        p.ConnectToServerToolStripMenuItem.PerformClick()
        Application.DoEvents()
        Assert.That(EMFAC2011_HD.My.MyProject.Forms.frm_Login.Visible)
        p.ExitToolStripMenuItem.PerformClick()
        Application.DoEvents()
        ' Exit disposes the main window, which ends the program.
        Assert.That(p.IsDisposed)
    End Sub
End Class
