' Drives a heavy-duty emissions run against a MySQL server and lets the user browse input tables
' and export results. Loading fills the calendar-year and region lists and the input-table list,
' and creates the output schema if it is missing. The run button checks the selections and starts
' a one-time allocation worker when its result table is absent. It waits for that worker, then
' hands copies of the chosen years and regions to a second BackgroundWorker, which calls the
' procedure_ei steps in a fixed order for each region and year. The checkboxes write shared flags
' and season SQL fragments that the run reads, and a third worker writes chosen years of a
' region's results to CSV files through SELECT ... INTO OUTFILE.
Imports MySql.Data.MySqlClient
Public Class Frm_emfac_hd
    ''' <summary>
    ''' Whenever this form is disposed, the parent's connect-to-server menu item is enabled again,
    ''' however the form was closed.
    ''' </summary>
    Private Sub Frm_emfac_hd_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Frm_parent.ConnectToServerToolStripMenuItem.Enabled = True
    End Sub
    ''' <summary>
    ''' Runs once when the form opens and uses the already open sql_db connection. It fills the home
    ''' tab, sets default option states, fills the selection lists and the data-viewer table list,
    ''' and creates the output schema when it is missing.
    ''' </summary>
    Private Sub Frm_emfac_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim filename As String
        Dim tableindex As Integer, tablecount As Integer


        '-------------- Setup Homepage -------------------------------
        If My.Application.Info.Title <> "" Then
            ApplicationTitle.Text = My.Application.Info.Title
        Else
            ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        ' The label's own text is the format string. For example, "Version {0}.{1}" with assembly
        ' version 1.3 becomes "Version 1.3".
        Version.Text = System.String.Format(Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor)
        Copyright.Text = My.Application.Info.Copyright

        Me.MdiParent = Frm_parent
        Me.Text = "EMFAC2011-HD on Server: " & mysql_server

        Txt_folder_save.Text = My.Settings.foldersave
        ' savepath is the folder that the file-existence checks in the run build their names from.
        ' It starts from the saved setting until the folder checkbox or the table export picks
        ' another folder.
        savepath = My.Settings.foldersave
        reflash_adj = True
        mile_cap = True


        CKBox_Statewide.Checked = False
        CKBox_all_cy.Checked = False
        ' When this changes the box's state it raises CheckedChanged, whose handler writes the
        ' season fragment, so annual is the default season filter.
        CKbox_annual.Checked = True
        CKBox_summer.Checked = False
        CKBox_winter.Checked = False


        ' Through its CheckedChanged handler this sets emfac_cat to "Veh2011" as the default.
        RB_emfac2011.Checked = True


        CKbox_process.Checked = True
        CKbox_my.Checked = True
        ' Both save targets start unchecked, so none of their confirmation prompts or folder
        ' dialogs appear while the form loads.
        Ckbox_save2folder.Checked = False
        CKbox_save2server.Checked = False

        'comboBox setting for Calendar Year
        Dim list_cy As Integer
        Dim last_cy As Integer
        ' Years 1990 to 2035 inclusive give 46 entries. They are stored as strings, and the run
        ' turns them back into numbers with Val.
        list_cy = 1990
        last_cy = 2035
        With LBox_CY
            Do While list_cy <= last_cy

                .Items.Add(CStr(list_cy))
                list_cy += 1
            Loop
        End With
        ' Extended multi-selection is needed because the run reads every entry in SelectedItems,
        ' not just one item.
        LBox_CY.SelectionMode = SelectionMode.MultiExtended
        LBox_gai.SelectionMode = SelectionMode.MultiExtended
        LBox_gai.HorizontalScrollbar = True
        LBox_CY.SelectedItem = Nothing

        ''comboBox for gai datasource db
        Dim r_gai As DataTable = New DataTable()
        ' Each row displays as "gai, area", for example "7, name" or "12, name". Later code reads
        ' the region number back from the first one or two characters, so the number has to stay
        ' first and have at most two digits.
        sql = "SELECT concat(trim(cast(gai as Char)), ', ',  area) gai FROM geographic_regions;"
        r_gai = sql_db.function_sql(sql).Tables(0)
        With LBox_gai
            ' Binding to a DataTable makes each selected item a DataRowView, which is what btn_run
            ' iterates over.
            .DataSource = r_gai
            .DisplayMember = "gai"
        End With
        LBox_gai.SelectedItem = Nothing

        '-- Data Viewer Set up ---------------------------------------------
        CB_records_limit.Text = 100
        ' While the flag is False, the table-list selection handler does nothing, so adding items
        ' below triggers no queries. It is set to True once the list is filled.
        dataviewer_open = False

        Dim table_list As DataTable
        'query for table name that does not have "output" in its name.
        sql = "SELECT * FROM `input_table_list` where table_name not like '%output%';"
        table_list = sql_db.function_sql(sql).Tables(0)

        'begin loop and add combobox what match
        CB_table_list.Items.Add("")
        tableindex = 0
        tablecount = table_list.Rows.Count 'Find out how many rows in the datatable result
        With CB_table_list
            Do While tableindex < tablecount
                ' Column 1, the second column of input_table_list, holds the table name shown in
                ' the list.
                filename = table_list.Rows(tableindex).Item(1).ToString
                CB_table_list.Items.Add(filename)
                tableindex = tableindex + 1
            Loop
        End With
        dataviewer_open = True

        'Create schema if not exist
        sql = "SELECT SCHEMA_NAME FROM INFORMATION_SCHEMA.SCHEMATA WHERE SCHEMA_NAME = '" & database_outputs & "';"
        ' The schema is created only when the lookup reports it missing, so loading the form again
        ' keeps earlier outputs.
        If Not sql_db.component_exist(sql) Then
            sql = "CREATE SCHEMA `" & database_outputs & "`;"
            sql_db.MySQL_Docmd(sql)
        End If


    End Sub

    ''' <summary>
    ''' Checks the selections in order (region, year, season, save target) and locks the tab. It
    ''' starts the allocation worker if needed, turns the selected list entries into year and region
    ''' numbers, and asks before overwriting existing output files. It then waits for allocation and
    ''' starts the run worker. Every early exit after the tab is locked unlocks it again.
    ''' </summary>
    Private Sub btn_run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_run.Click


        Dim procedure_gui As New procedure_gui
        Dim proccedure_ei As New procedure_ei
        Dim CYs1() As Integer
        Dim gais1() As Integer
        Dim CalyrCount As Integer
        Dim choice As String
        Dim filename As String

        Dim args As bw_Args_running_er

        Dim CompId As Boolean
        Dim index As DataRowView
        Dim gaiindex As String
        Dim gai_index As Integer
        Dim CYt As Object


        'check to see that work has not been already done to distribute vmt and population
        Dim table_vmt_pop As String = "vmt_pop_" & scenario
        ' This table in the output schema is the marker for allocation. If it exists, allocation
        ' from air basin to region has already been done for this scenario.
        Dim table_vmt_pop_ab2GAI As String = "vmt_pop_" & scenario & "_gai"
        ' CY_count and gai_count are shared fields, and the run worker uses them as denominators
        ' for its progress, so they have to match the counts passed in args.
        CY_count = LBox_CY.SelectedItems.Count
        gai_count = LBox_gai.SelectedItems.Count

        'Check if both Calyr and gai were selected by the users. Exit sub program
        If gai_count = 0 Then
            MsgBox("Please select region", MsgBoxStyle.OkOnly, "EMFAC Heavy Duty")
            Exit Sub
        End If

        If CY_count = 0 Then
            MsgBox("Please select calendar year", MsgBoxStyle.OkOnly, "EMFAC Heavy Duty")
            Exit Sub
        End If
        'Check to see season is selected
        If season_sql_annual = "" And season_sql_summer = "" And season_sql_winter = "" Then
            MsgBox("Please select season", MsgBoxStyle.OkOnly, "EMFAC2011 Heavy Duty")
            Exit Sub
        End If

        'Check to see destination folder is selected
        If Ckbox_save2folder.Checked = False And CKbox_save2server.Checked = False Then
            MsgBox("Please select where to save outputs", MsgBoxStyle.OkOnly, "EMFAC2011 Heavy Duty")
            Exit Sub
        End If

        'Disable all control in the Tab_emfac_hd
        Tab_emfac_hd.Enabled = False
        'Run population and vmt disaggregaton from AB to GAI.. This run only once after database has been installed
        sql = "select * from information_schema.tables where table_name = '" & table_vmt_pop_ab2GAI & "' and table_schema = '" & database_outputs & "';"
        CompId = procedure_gui.component_exist(sql)

        If Not CompId Then
            MsgBox("Allocating activity spatially will run only the first time after database is installed." & vbCrLf & "It takes several minutes to finish." & vbCrLf & "Click OK to continue", MsgBoxStyle.OkOnly, "EMFAC2011 Heavy Duty")
            startTime = DateAndTime.Now
            Dim args1 As New bw_Args_ab2gai
            args1.scene = scenario
            bw_vmt_ab2gai.WorkerReportsProgress = True
            ' The allocation runs in the background while the dialogs below are answered. The wait
            ' loop further down keeps the run from starting before it ends.
            bw_vmt_ab2gai.RunWorkerAsync(args1)
        End If

        'Setup Calyr and gai arrays

        CalyrCount = 0
        bw_running_er.WorkerReportsProgress = True
        ' ReDim with count - 1 as the upper bound gives exactly count slots. For example, 3
        ' selected years give indices 0 to 2.
        ReDim CYs1(CY_count - 1)
        ReDim gais1(gai_count - 1)

        choice = MsgBox("Please consider time and space needed and limit number of CY, GAI selected." & vbCrLf & "Continue?", MsgBoxStyle.YesNo, "EMFAC2011 Heavy Duty")


        startTime = DateAndTime.Now

        ' Answering No skips all of the work below and only unlocks the tab.
        If choice = MsgBoxResult.Yes Then
            gai_index = 0
            For Each index In LBox_gai.SelectedItems
                gaiindex = index.Row.Item(0).ToString
                ' The region number is read from the text before the comma. For "7, name" the
                ' second character is ",", so one character is taken (7). For "12, name" two
                ' characters are taken (12).
                If Mid(gaiindex, 2, 1) = "," Then
                    gais1(gai_index) = Int(Val(Mid(gaiindex, 1, 1)))
                Else
                    gais1(gai_index) = Int(Val(Mid(gaiindex, 1, 2)))
                End If
                ' gai and CY are shared fields that the file names below use. The progress handler
                ' also shows them.
                gai = gais1(gai_index)

                ' The year counter restarts for each region, so CYs1 is filled again with the same
                ' years on every pass.
                CalyrCount = 0

                For Each CYt In LBox_CY.SelectedItems
                    CYs1(CalyrCount) = Int(Val(CYt))
                    CY = CYs1(CalyrCount)
                    CalyrCount = CalyrCount + 1
                    ''''Delete old output file do not append
                    If save2folder = True Then
                        ' The by-speed file is checked only when by-speed output is on. The
                        ' summary file is always checked.
                        If output_by_spd = True Then
                            filename = "emfac_hd_output_gai_" & gai & "_cy_" & CY & "_by_spd.csv"
                            filename = savepath & "\" & filename
                            ' Each backslash is doubled, so C:\out\f.csv becomes C:\\out\\f.csv,
                            ' which is the same form the export code passes to MySQL.
                            filename = Replace(filename, "\", "\\")

                            If My.Computer.FileSystem.FileExists(filename) Then
                                choice = MsgBox("Output file already exists. Do you want to overwrite?", MsgBoxStyle.YesNo)
                                If choice = MsgBoxResult.Yes Then
                                    If My.Computer.FileSystem.FileExists(filename) Then
                                        My.Computer.FileSystem.DeleteFile(filename, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                                    End If
                                Else
                                    MsgBox("Please select a different folder or make a new folder", MsgBoxStyle.OkOnly, "EMFAC Heavy Duty")
                                    Tab_emfac_hd.Enabled = True
                                    Exit Sub
                                End If
                            End If
                        End If

                        filename = "emfac_hd_output_gai_" & gai & "_cy_" & CY & "_summary.csv"
                        filename = savepath & "\" & filename
                        filename = Replace(filename, "\", "\\")
                        If My.Computer.FileSystem.FileExists(filename) Then
                            choice = MsgBox("Output file already exists. Do you want to overwrite?", MsgBoxStyle.YesNo)
                            If choice = MsgBoxResult.Yes Then
                                If My.Computer.FileSystem.FileExists(filename) Then
                                    My.Computer.FileSystem.DeleteFile(filename, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                                End If
                            Else
                                MsgBox("Please select a different folder or make a new folder", MsgBoxStyle.OkOnly, "EMFAC Heavy Duty")
                                Tab_emfac_hd.Enabled = True
                                Exit Sub
                            End If
                        End If
                    End If
                Next
                gai_index = gai_index + 1
            Next

            'Run EI calculations
            args = New bw_Args_running_er
            ' gai_index is reused here as a plain index into the year array.
            For gai_index = 0 To CY_count - 1
                args.CYs(gai_index) = CYs1(gai_index)
            Next

            For gai_index = 0 To gai_count - 1
                args.gais(gai_index) = gais1(gai_index)
            Next
            ' These counts tell the worker how many array slots are valid.
            args.gaindex_count = gai_count
            args.C_Year_count = CY_count

            ' The allocation worker builds the table that the running steps read, and both
            ' workers share one connection, so the run starts once the allocation is done.
            Do While bw_vmt_ab2gai.IsBusy
                Application.DoEvents()
                System.Threading.Thread.Sleep(50)
            Loop
            bw_running_er.RunWorkerAsync(args)


        Else
            MsgBox("Action concelled", MsgBoxStyle.OkOnly, "EMFAC Heavy Duty")
            Tab_emfac_hd.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Carries copies of the selected years and regions to the run worker, together with how many
    ''' entries of each array are valid.
    ''' </summary>
    Private Class bw_Args_running_er
        Public CYs(100) As Integer
        Public gais(100) As Integer
        Public C_Year_count As Integer
        Public gaindex_count As Integer
    End Class

    ''' <summary>
    ''' Runs on the worker thread. If saving to the server, it drops every per-region result table
    ''' and then creates or empties the tables for the chosen regions. For each region and year it
    ''' runs eight procedure_ei steps in a fixed order, reporting progress between them, and then
    ''' drops the intermediate tables. Each step receives the shared CY and gai that were set just
    ''' before it.
    ''' </summary>
    Private Sub bw_running_er_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bw_running_er.DoWork

        Dim CalyrCount As Integer
        Dim gaiindex As Integer
        Dim step_indv, step_tot, proccedure_step As Integer
        Dim proccedure_ei As New procedure_ei
        Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        Dim args As bw_Args_running_er

        args = e.Argument

        gaiindex = 0
        CalyrCount = 0
        proccedure_step = 0
        step_indv = 0

        worker.ReportProgress(step_indv)
        'create or truncate output table
        If save2server = True Then
            gaiindex = 1
            Do While gaiindex <= 69
                tablename = database_outputs & ".emfac_hd_ei_output_by_spd_gai_" & gaiindex.ToString
                sql = "DROP Table IF EXISTS " & tablename & ";"
                Call sql_db.MySQL_Docmd(sql)

                tablename = database_outputs & ".emfac_hd_ei_output_summary_gai_" & gaiindex.ToString
                sql = "DROP Table IF EXISTS " & tablename & ";"
                Call sql_db.MySQL_Docmd(sql)
                gaiindex = gaiindex + 1
            Loop
        End If

        ' Only the selected regions get result tables, which are rebuilt from the input template
        ' below.
        For gaiindex = 0 To args.gaindex_count - 1
            gai = args.gais(gaiindex)
            If save2server = True Then
                tablename = "emfac_hd_ei_output_by_spd_gai_" & gai.ToString
                sql = "select * from information_schema.tables where table_name = '" & tablename & "' and table_schema = '" & database_outputs & "';"
                If Not sql_db.component_exist(sql) Then
                    ' CREATE TABLE ... LIKE copies the template's column definitions and indexes
                    ' without its rows, so every region table has the template's layout.
                    sql = "Create Table " & database_outputs & "." & tablename & " like " & database_inputs & ".emfac_hd_ei_output_template;"
                    sql_db.MySQL_Docmd(sql)
                Else
                    sql = "Truncate table " & database_outputs & "." & tablename & ";"
                    sql_db.MySQL_Docmd(sql)
                End If

                tablename = "emfac_hd_ei_output_summary_gai_" & gai.ToString
                sql = "select * from information_schema.tables where table_name = '" & tablename & "' and table_schema = '" & database_outputs & "';"
                If Not sql_db.component_exist(sql) Then
                    sql = "Create Table " & database_outputs & "." & tablename & " like " & database_inputs & ".emfac_hd_ei_output_template;"
                    sql_db.MySQL_Docmd(sql)
                Else
                    sql = "Truncate table " & database_outputs & "." & tablename & ";"
                    sql_db.MySQL_Docmd(sql)

                End If
            End If

            For CalyrCount = 0 To args.C_Year_count - 1
                CY = args.CYs(CalyrCount)


                ' The scratch summary table is created if missing and emptied for every region and
                ' year, so each pair starts from no rows. The cleanup below drops it.
                tablename = "emfac_hd_ei_output_summary"
                sql = "select * from information_schema.tables where table_name = '" & tablename & "' and table_schema = '" & database_outputs & "';"
                If Not sql_db.component_exist(sql) Then
                    sql = "Create Table " & database_outputs & "." & tablename & " like " & database_inputs & ".emfac_hd_ei_output_template;"
                    sql_db.MySQL_Docmd(sql)
                End If

                sql = "Truncate table " & database_outputs & "." & tablename & ";"
                sql_db.MySQL_Docmd(sql)

                ' Eight steps make up one region-year pair, and this count is the unit of the
                ' progress formula.
                proccedure_step = 8
                step_indv = 0
                ' The step order matters: speed-binned activity comes first, then running rates
                ' and emissions, idle rates and emissions, brake wear, tire wear, and finally the
                ' summary export for this pair.
                proccedure_ei.vmt_pop2_spd(scenario, CY, gai)

                step_indv = 1
                ' The formula is the number of steps finished before this point divided by all
                ' steps, as a percent, truncated. For example, with 2 regions and 3 years there
                ' are 48 steps. At region index 1, year index 2 and step 3 this gives (24 + 16 +
                ' 3) / 48 * 100 = 89.58, so 89. The last step of the last pair gives exactly 100.
                step_tot = CInt(Int((gaiindex * CY_count * proccedure_step + CalyrCount * proccedure_step + step_indv) / (CY_count * gai_count * proccedure_step) * 100))
                worker.ReportProgress(step_tot)
                proccedure_ei.running_er_by_spd(CY, gai)

                step_indv = 2
                step_tot = CInt(Int((gaiindex * CY_count * proccedure_step + CalyrCount * proccedure_step + step_indv) / (CY_count * gai_count * proccedure_step) * 100))
                worker.ReportProgress(step_tot)
                proccedure_ei.running_ei_by_spd(scenario, CY, gai)

                step_indv = 3
                step_tot = CInt(Int((gaiindex * CY_count * proccedure_step + CalyrCount * proccedure_step + step_indv) / (CY_count * gai_count * proccedure_step) * 100))
                worker.ReportProgress(step_tot)
                proccedure_ei.idle_er(CY, gai)

                step_indv = 4
                step_tot = CInt(Int((gaiindex * CY_count * proccedure_step + CalyrCount * proccedure_step + step_indv) / (CY_count * gai_count * proccedure_step) * 100))
                worker.ReportProgress(step_tot)
                proccedure_ei.idle_ei(scenario, CY, gai)

                step_indv = 5
                step_tot = CInt(Int((gaiindex * CY_count * proccedure_step + CalyrCount * proccedure_step + step_indv) / (CY_count * gai_count * proccedure_step) * 100))
                worker.ReportProgress(step_tot)
                proccedure_ei.brake_wear_ei(scenario, CY, gai)


                step_indv = 6
                step_tot = CInt(Int((gaiindex * CY_count * proccedure_step + CalyrCount * proccedure_step + step_indv) / (CY_count * gai_count * proccedure_step) * 100))
                worker.ReportProgress(step_tot)
                proccedure_ei.tire_wear_ei(scenario, CY, gai)

                step_indv = 7
                step_tot = CInt(Int((gaiindex * CY_count * proccedure_step + CalyrCount * proccedure_step + step_indv) / (CY_count * gai_count * proccedure_step) * 100))
                worker.ReportProgress(step_tot)
                proccedure_ei.ei_sum_export_gai_cy(CY, gai)

                step_indv = 8
                step_tot = CInt(Int((gaiindex * CY_count * proccedure_step + CalyrCount * proccedure_step + step_indv) / (CY_count * gai_count * proccedure_step) * 100))
                worker.ReportProgress(step_tot)

            Next
        Next

        'Clean up work
        sql = "DROP Table IF EXISTS " & database_outputs & ".ei_bw;"
        sql_db.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".ei_idle;"
        sql_db.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".ei_idle_aps;"
        sql_db.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".ei_idle_pop_er;"
        sql_db.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".ei_running_by_spd;"
        sql_db.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".ei_tw;"
        sql_db.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".ei_idle_aps;"
        sql_db.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".emfac_hd_ei_output_summary;"
        sql_db.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".emfac_hd_ei_output_summary_export;"
        sql_db.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".vmt_pop_w_rule_recession_040511_gai_spd;"
        sql_db.MySQL_Docmd(sql)
        ' The final report of 100 makes the progress handler show "Done!".
        step_indv = 100
        worker.ReportProgress(step_indv)
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Runs on the UI thread. The step label reads the shared CY and gai, so it shows whatever pair
    ''' the worker has set by the time the event is handled.
    ''' </summary>
    Private Sub bw_running_er_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bw_running_er.ProgressChanged
        frm_progress.ProgressBar.Value = e.ProgressPercentage
        frm_progress.Lbl_progress.Text = e.ProgressPercentage & "% completed. Please wait..."
        If e.ProgressPercentage = 100 Then
            frm_progress.Lbl_progress.Text = e.ProgressPercentage & "% completed. "
        End If
        frm_progress.lbl_step_progress.Text = "Generating emissions estimation for Calendar Year " & CY & " for GAI " & gai & "."
        If e.ProgressPercentage = 100 Then
            frm_progress.Lbl_progress.Text = e.ProgressPercentage & "% completed. "
            frm_progress.lbl_step_progress.Text = "Done!"
        End If
        frm_progress.Show()
    End Sub

    ''' <summary>
    ''' Unlocks the tab on both outcomes. On success it shows the elapsed time since startTime was
    ''' last set. TimeSpan.Hours is only the hours part, so 90 minutes shows as 1 hours 30 minutes,
    ''' and whole days are not shown.
    ''' </summary>
    Private Sub bw_running_er_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bw_running_er.RunWorkerCompleted
        Dim Ss As String
        Dim Ms As String
        Dim Hs As String
        Dim stopTime As Date

        ' On error the message is shown, and the progress form closes and the tabs unlock so that
        ' another run can start.
        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message)
            frm_progress.Close()
            Tab_emfac_hd.Enabled = True
        Else
            frm_progress.Close()

            stopTime = DateAndTime.Now
            runLength = stopTime.Subtract(startTime)
            Hs = runLength.Hours.ToString
            Ms = runLength.Minutes.ToString
            Ss = runLength.Seconds.ToString

            MsgBox("Finished in " & Hs & " hours " & Ms & " minutes " & Ss & " seconds.", , "EMFAC2011-HD")
            Tab_emfac_hd.Enabled = True
        End If

    End Sub





    ''' <summary>
    ''' Checking selects every region one index at a time. Unchecking clears all selections,
    ''' including ones made by hand.
    ''' </summary>
    Private Sub CKBox_Statewide_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CKBox_Statewide.CheckedChanged
        ' check all geographic areas checkbox for statewide profile.
        If CKBox_Statewide.Checked = True Then
            Dim x = 0

            For x = 0 To LBox_gai.Items.Count - 1
                LBox_gai.SetSelected(x, True)
            Next
        ElseIf CKBox_Statewide.Checked = False Then
            LBox_gai.ClearSelected()
        End If


    End Sub

    ''' <summary>
    ''' Same pattern as the statewide box, applied to the calendar-year list.
    ''' </summary>
    Private Sub CKBox_all_cy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CKBox_all_cy.CheckedChanged
        ' check all calendar years checkbox for statewide profile.
        If CKBox_all_cy.Checked = True Then
            Dim x = 0

            For x = 0 To LBox_CY.Items.Count - 1
                LBox_CY.SetSelected(x, True)
            Next
        Else
            LBox_CY.ClearSelected()
        End If


    End Sub

    ''' <summary>
    ''' Carries the scenario name to the allocation worker.
    ''' </summary>
    Private Class bw_Args_ab2gai
        Public scene As String
    End Class
#Region "Allocating Population and Activity TO GAI"
    ''' <summary>
    ''' The worker and its event args are passed on so that the allocation procedure can report
    ''' progress through this worker. The scenario comes from the shared field.
    ''' </summary>
    Private Sub bw_vmt_ab2gai_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bw_vmt_ab2gai.DoWork
        Dim procedure_ei As New procedure_ei
        Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        Dim args As bw_Args_ab2gai
        args = e.Argument
        procedure_ei.vmt_pop_ab2gai_avg_scenario(scenario, worker, e)
    End Sub

    Private Sub bw_vmt_ab2gai_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bw_vmt_ab2gai.ProgressChanged
        frm_progress.ProgressBar.Value = e.ProgressPercentage
        frm_progress.Lbl_progress.Text = e.ProgressPercentage & "% completed. Please wait until this process is 100% complete"
        frm_progress.lbl_step_progress.Text = "It takes several minutes to allocate population and VMT from air basin to geographic areas."
        frm_progress.Show()

    End Sub

    ''' <summary>
    ''' The error path only shows the message. The run button's wait loop ends when this worker
    ''' stops and goes on to start the run.
    ''' </summary>
    Private Sub bw_vmt_ab2gai_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bw_vmt_ab2gai.RunWorkerCompleted

        Dim Ss As String
        Dim Ms As String
        Dim Hs As String
        Dim stopTime As Date
        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message)
        Else
            frm_progress.Close()
            stopTime = DateAndTime.Now
            runLength = stopTime.Subtract(startTime)
            Hs = runLength.Hours.ToString
            Ms = runLength.Minutes.ToString
            Ss = runLength.Seconds.ToString
            MsgBox("Finished in " & Hs & " hours " & Ms & " minutes " & Ss & " seconds.", , "EMFAC2011-HD")
        End If
    End Sub
#End Region

#Region "Setting - Season (Winter / Summer / Annual)"
    ''' <summary>
    ''' The three season fragments follow one rule: read in the order annual, summer, winter, the
    ''' first non-empty fragment has no leading " or" and every later one does. Each handler
    ''' rewrites the other fragments to keep that rule. For example, with annual and winter checked
    ''' the fragments are " season = 'a'", "" and " or season = 'w'".
    ''' </summary>
    Private Sub CKbox_annual_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CKbox_annual.CheckedChanged
        If CKbox_annual.Checked = True Then
            season_sql_annual = " season = 'a'"
            If Not season_sql_summer = "" Then
                season_sql_summer = " or season = 's'"
            End If
            If Not season_sql_winter = "" Then
                season_sql_winter = " or season = 'w'"
            End If


        Else
            ' When annual is removed, summer becomes the first fragment if it is set. Winter loses
            ' its " or" only when summer is empty. Otherwise it keeps the " or" it already has.
            season_sql_annual = ""
            If Not season_sql_summer = "" Then

                season_sql_summer = " season = 's'"
            End If

            If season_sql_summer = "" And Not season_sql_winter = "" Then
                season_sql_winter = " season = 'w'"
            End If
        End If
    End Sub

    ''' <summary>
    ''' When summer is checked it is first only if annual is off. A set winter fragment always
    ''' follows it, so winter gets " or".
    ''' </summary>
    Private Sub CKBox_summer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CKBox_summer.CheckedChanged
        If CKBox_summer.Checked = True Then
            If season_sql_annual = "" Then
                season_sql_summer = " season = 's'"
            Else
                season_sql_summer = " or season = 's'"
            End If

            If Not season_sql_winter = "" Then
                season_sql_winter = " or season = 'w'"
            End If
        Else
            season_sql_summer = ""
            ' When summer is removed, winter becomes first if annual is also off. For example,
            ' with summer and winter on and annual off, winter changes from " or season = 'w'" to
            ' " season = 'w'".
            If season_sql_annual = "" And Not season_sql_winter = "" Then
                season_sql_winter = " season = 'w'"
            End If
            If Not season_sql_annual = "" And Not season_sql_winter = "" Then
                season_sql_winter = " or season = 'w'"
            End If
        End If
    End Sub

    Private Sub CKBox_winter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CKBox_winter.CheckedChanged
        If CKBox_winter.Checked = True Then
            ' Winter is last in the order, so it has no " or" only when both other fragments are
            ' empty.
            If season_sql_annual = "" And season_sql_summer = "" Then
                season_sql_winter = " season = 'w'"
            Else
                season_sql_winter = " or season = 'w'"

            End If
        Else
            season_sql_winter = ""
        End If
    End Sub
#End Region

    Private Sub RB_emfac2007_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_emfac2007.CheckedChanged
        If RB_emfac2007.Checked = True Then
            emfac_cat = "Veh2007"
        End If

    End Sub

    Private Sub RB_emfac2011_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_emfac2011.CheckedChanged
        If RB_emfac2011.Checked = True Then
            emfac_cat = "Veh2011"
        End If

    End Sub

    Private Sub CKbox_process_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CKbox_process.CheckedChanged
        If CKbox_process.Checked = True Then
            ei_by_process = True
        Else
            ei_by_process = False
        End If
    End Sub

    Private Sub CKbox_my_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CKbox_my.CheckedChanged
        If CKbox_my.Checked = True Then
            ei_by_my = True
        Else
            ei_by_my = False
        End If
    End Sub

    ''' <summary>
    ''' Checking asks for confirmation and then opens the folder dialog, starting at the saved
    ''' folder. The chosen path becomes the saved setting, the text box value and savepath.
    ''' Cancelling the dialog leaves SelectedPath at its preset value, so the saved folder is kept.
    ''' </summary>
    Private Sub Ckbox_save2folder_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ckbox_save2folder.CheckedChanged
        Dim choice As String
        If Ckbox_save2folder.Checked = True Then
            choice = MsgBox("Outputs can only be saved to local folder when model runs on local MySQL server" & vbCrLf & "Continue?", MsgBoxStyle.YesNo, "EMFAC2011 Heavy Duty")
            If choice = MsgBoxResult.Yes Then
                save2folder = True
                If My.Settings.foldersave <> "" Then
                    FBD_folder_save.SelectedPath = My.Settings.foldersave
                End If
                FBD_folder_save.ShowDialog()
                If FBD_folder_save.SelectedPath.ToString() <> "" Then
                    My.Settings.foldersave = FBD_folder_save.SelectedPath
                    Txt_folder_save.Text = FBD_folder_save.SelectedPath.ToString()
                    savepath = FBD_folder_save.SelectedPath.ToString()
                Else
                    MsgBox("Plsease select a valid path to save the output files")
                End If
            Else
                save2folder = False
                ' Unchecking here raises CheckedChanged again with Checked False, and that call
                ' takes the Else branch below.
                Ckbox_save2folder.Checked = False
            End If
        Else
            save2folder = False
        End If

    End Sub

    ''' <summary>
    ''' Answering No unchecks the box, which raises this handler again and clears save2server in the
    ''' Else branch.
    ''' </summary>
    Private Sub CKbox_save2server_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CKbox_save2server.CheckedChanged
        Dim choice As String
        If CKbox_save2server.Checked = True Then
            ' save2server is set only on Yes. Answering No clears the box again.
            choice = MsgBox("Results of previous runs will be deleted." & vbCrLf & "Continue?", MsgBoxStyle.YesNo, "EMFAC2011 Heavy Duty")
            If choice = MsgBoxResult.Yes Then
                save2server = True
            Else
                CKbox_save2server.Checked = False
            End If
        Else
            save2server = False
        End If
    End Sub

    Private Sub CKbox_spd_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CKbox_spd.CheckedChanged
        If CKbox_spd.Checked = True Then
            ' The run checks for an existing by-speed file only when this flag is set.
            output_by_spd = True
        Else
            output_by_spd = False
        End If
    End Sub

#Region "Create Input DataGridView hierachy - Tab dataview"

    ''' <summary>
    ''' Choosing a table resets paging to the first page and loads one page into the shared grid
    ''' form. Row counting happens only when the count box is checked. The blank list entry fails
    ''' the existence check and shows "Table does not exist".
    ''' </summary>
    Private Sub CB_table_list_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_table_list.SelectedValueChanged
        If dataviewer_open Then
            btn_next_page.Enabled = True
            number_records = Val(CB_records_limit.Text)
            click_count = 0
            ' click_count is 0 here, so the offset is 0. With a page size of 100 the query ends in
            ' "Limit 0, 100".
            starting_record = click_count * number_records
            Frm_datagrid.DataGridView.DataSource = Nothing
            Dim table As String = CB_table_list.SelectedItem
            Dim CompId As Boolean
            sql = "select * from information_schema.tables where table_name = '" & table & "' and table_schema = '" & database_inputs & "';"

            CompId = sql_db.component_exist(sql)

            If Not CompId Then
                MsgBox("Table does not exist", MsgBoxStyle.OkOnly, "EMFAC2011 Heavy Duty")
                Exit Sub
            End If

            ' The table is named without a schema, so it resolves against the connection's current
            ' database, while the existence check above looks in database_inputs.
            sql = "SELECT * FROM " & table & " Limit " & starting_record & ", " & number_records & ";"
            Frm_datagrid.DataGridView.DataSource = sql_db.function_sql(sql).Tables(0).DefaultView
            Frm_datagrid.Text = table
            Frm_datagrid.MdiParent = Frm_parent
            Frm_datagrid.Show()


            If CK_table_records.Checked = True Then 'Check if users would like to see number of records
                Dim r_length As DataTable = New DataTable()

                sql = "SELECT count(*) as records FROM " & table & ";"
                r_length = sql_db.function_sql(sql).Tables(0)

                With Txt_records
                    .Text = r_length.Rows(0).Item("records").ToString
                End With
            Else
                Txt_records.Text = ""
            End If

        End If
    End Sub

    ''' <summary>
    ''' Moves one page forward. The offset is click_count times the page size, so with 100 rows per
    ''' page and click_count 2 the query reads rows 201 to 300. The total row count decides when to
    ''' stop.
    ''' </summary>
    Private Sub btn_next_page_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_next_page.Click
        Dim table As String = CB_table_list.SelectedItem
        If table = "" Then
            Exit Sub
        End If

        Dim CompId As Boolean
        sql = "select * from information_schema.tables where table_name = '" & table & "' and table_schema = '" & database_inputs & "';"

        CompId = sql_db.component_exist(sql)

        If Not CompId Then
            MsgBox("Table does not exist", MsgBoxStyle.OkOnly, "EMFAC2011 Heavy Duty")
            Exit Sub
        End If

        Frm_datagrid.Text = table
        Dim r_length As DataTable = New DataTable()
        sql = "SELECT count(*) as records FROM " & table & ";"
        r_length = sql_db.function_sql(sql).Tables(0)

        ' The page size is read again on every click, so changing it between clicks changes the
        ' offset arithmetic.
        number_records = Val(CB_records_limit.Text)
        click_count += 1
        starting_record = click_count * number_records

        Frm_datagrid.DataGridView.DataSource = Nothing
        sql = "SELECT * FROM " & table & " Limit " & starting_record & ", " & number_records & ";"
        Frm_datagrid.DataGridView.DataSource = sql_db.function_sql(sql).Tables(0).DefaultView
        Frm_datagrid.MdiParent = Frm_parent
        Frm_datagrid.Show()
        ' Paging stops once the next page would start at or past the end. With 250 rows and 100
        ' per page, click 1 keeps the button on (200 < 250) and click 2 turns it off (300 >= 250).
        If (click_count + 1) * number_records >= r_length.Rows(0).Item("records") Then
            btn_next_page.Enabled = False
            MsgBox("Reached the end of the table." & vbCrLf & "Reopen the table to go to the first page.")
        End If
    End Sub

    ''' <summary>
    ''' Exports the whole selected input table to a CSV file with a header row. It checks that the
    ''' table exists, asks for confirmation and a folder, and deletes any older file of the same
    ''' name before MySQL writes the new one.
    ''' </summary>
    Private Sub Btn_export_full_table_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_export_full_table.Click
        Dim table As String = CB_table_list.SelectedItem
        Dim CompId As Boolean
        Dim msgvar As String
        If table = "" Then
            Exit Sub
        End If
        sql = "select * from information_schema.tables where table_name = '" & table & "' and table_schema = '" & database_inputs & "';"

        CompId = sql_db.component_exist(sql)

        If Not CompId Then
            MsgBox("Table does not exist", MsgBoxStyle.OkOnly, "EMFAC2011 Heavy Duty")
            Exit Sub
        End If


        msgvar = MsgBox("Do you want to export selected table?", MsgBoxStyle.YesNo, "EMFAC2011 Heavy Duty")

        If msgvar = MsgBoxResult.Yes Then

            ' Input-table exports remember their own folder setting, separate from the output
            ' folder.
            If My.Settings.foldersave_input <> "" Then
                FBD_folder_save.SelectedPath = My.Settings.foldersave_input
            End If
            If FBD_folder_save.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If FBD_folder_save.SelectedPath.ToString() <> "" Then
                    My.Settings.foldersave_input = FBD_folder_save.SelectedPath
                    savepath = FBD_folder_save.SelectedPath.ToString()

                Else
                    MsgBox("Plsease select a valid path.")
                    Exit Sub
                End If
            Else
                MsgBox("Action concelled", MsgBoxStyle.OkOnly, "EMFAC Heavy Duty")
                Exit Sub
            End If

        Else
            MsgBox("Action concelled", MsgBoxStyle.OkOnly, "EMFAC Heavy Duty")
            Exit Sub
        End If


        Dim r_header As DataTable
        Dim n_colum As Integer
        Dim outfile As String
        Dim querystringhead As String
        Dim i As Integer
        outfile = table & ".csv"
        outfile = savepath & "\" & outfile  'Append savepath variable with file name
        outfile = Replace(outfile, "\", "\\")  'Change "\" to "\\" because MySQL treats "\" as escape characters.


        ' INTO OUTFILE refuses to overwrite an existing file, so a confirmed overwrite removes the
        ' old file first.
        If My.Computer.FileSystem.FileExists(outfile) Then

            msgvar = MsgBox("File already exists. Do you want to overwrite?", MsgBoxStyle.YesNo)

            If msgvar = MsgBoxResult.Yes Then
                If My.Computer.FileSystem.FileExists(outfile) Then
                    My.Computer.FileSystem.DeleteFile(outfile, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                End If
            Else
                MsgBox("Plsease delete the file or chose a different folder.")
                Exit Sub
            End If

        End If

        sql = "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE table_name = '" & table & "' and table_schema = '" & database_inputs & "';"
        r_header = sql_db.function_sql(sql).Tables(0)
        n_colum = r_header.Rows.Count
        querystringhead = ""
        ' Builds a quoted, comma-separated list of column names, leaving the trailing comma off
        ' the last one. Columns a, b and c give "'a', 'b', 'c' ". The table was checked to exist
        ' above, so at least one column row is expected.
        For i = 0 To n_colum - 2
            querystringhead = querystringhead & "'" & r_header.Rows(i).Item("COLUMN_NAME").ToString & "', "
        Next
        querystringhead = querystringhead & "'" & r_header.Rows(n_colum - 1).Item("COLUMN_NAME").ToString & "' "
        ' The literal header row is joined with UNION to the data rows, so the number of names has
        ' to equal the table's column count. Plain UNION also removes duplicate rows, including
        ' data rows that are identical to each other.
        sql = "SELECT " & querystringhead & " union select * FROM " & table & " INTO OUTFILE '" & outfile & "' FIELDS TERMINATED BY ',';"
        ' The "exported" message appears only when MySQL_Docmd returns True.
        If sql_db.MySQL_Docmd(sql) Then MsgBox("Table exported.")

    End Sub
#End Region

#Region "Setting -- Save to desh folder"
    ' The lists are filled when the tab is shown. Under Mono, Enter also fires whenever a control
    ' in the tab takes the focus, which emptied the lists while a user chose from them.
    Private Sub Tab_output_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tab_output.VisibleChanged
        Dim r_gai As DataTable = New DataTable()
        Dim gaiindex As Integer
        'disable gai select routien
        LBox_gai_output_select = False
        ' WinForms does not allow Items.Clear while a DataSource is bound, so each binding is
        ' removed first.
        LBox_gai_output.DataSource = Nothing
        LBox_gai_output.Items.Clear()
        LBox_CY_output.DataSource = Nothing
        LBox_CY_output.Items.Clear()
        ' ''comboBox for gai  datasource db
        For gaiindex = 1 To 69
            tablename = "emfac_hd_ei_output_summary_gai_" & gaiindex.ToString
            sql = "select * from information_schema.tables where table_name = '" & tablename & "' and table_schema = '" & database_outputs & "';"
            If sql_db.component_exist(sql) Then
                sql = "SELECT concat(trim(cast(gai as Char)), ', ',  area) gai FROM geographic_regions where gai = " & gaiindex & ";"
                r_gai = sql_db.function_sql(sql).Tables(0)
                With LBox_gai_output
                    .Items.Add(r_gai.Rows(0).Item("gai").ToString)
                End With
            End If
        Next

        LBox_gai_output.SelectedItem = Nothing
        LBox_gai_output_select = True

    End Sub
    Private Sub Lbl_miderex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lbl_miderex.Click
        ' Opens the fixed homepage address with the system's default handler.
        System.Diagnostics.Process.Start("http://www.northbay-emissions.example/homepage.htm")
    End Sub

    ''' <summary>
    ''' Checking shows the row count of the selected input table, after the same existence check the
    ''' viewer uses. Unchecking clears the count.
    ''' </summary>
    Private Sub CK_table_records_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CK_table_records.CheckedChanged

        If CK_table_records.Checked = True Then
            If CB_table_list.SelectedItem <> "" Then
                Dim table As String = CB_table_list.SelectedItem
                Dim CompId As Boolean
                sql = "select * from information_schema.tables where table_name = '" & table & "' and table_schema = '" & database_inputs & "';"

                CompId = sql_db.component_exist(sql)

                If Not CompId Then
                    MsgBox("Table does not exist", MsgBoxStyle.OkOnly, "EMFAC2011 Heavy Duty")
                    Exit Sub
                End If


                Dim r_length As DataTable = New DataTable()
                sql = "SELECT count(*) as records FROM " & table & ";"
                r_length = sql_db.function_sql(sql).Tables(0)

                With Txt_records
                    .Text = r_length.Rows(0).Item("records").ToString

                End With
            End If
        Else
            Txt_records.Text = ""

        End If
    End Sub
#End Region

#Region "Export Output Hierarchy - Tab Output"
    ''' <summary>
    ''' Parses the region number from the "gai, area" text in the same one-or-two-digit way as the
    ''' run. It then lists the distinct calendar years stored in that region's summary table and
    ''' binds them to the year list.
    ''' </summary>
    Private Sub LBox_gai_output_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBox_gai_output.SelectedValueChanged
        Dim r_cy As DataTable
        Dim selectedgai As String
        Dim tempgai As Integer

        If LBox_gai_output_select Then

            selectedgai = LBox_gai_output.SelectedItem.ToString
            If Mid(selectedgai, 2, 1) = "," Then
                tempgai = Int(Val(Mid(selectedgai, 1, 1)))
            Else
                tempgai = Int(Val(Mid(selectedgai, 1, 2)))
            End If

            tablename = database_outputs & ".emfac_hd_ei_output_summary_gai_" & tempgai.ToString
            r_cy = New DataTable()
            sql = "select distinct calyr from " & tablename & ";"
            r_cy = sql_db.function_sql(sql).Tables(0)

            With LBox_CY_output
                .DataSource = r_cy
                .DisplayMember = "Calyr"
            End With
            LBox_CY_output.SelectedItem = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Selects every listed result year, or clears them all when unchecked.
    ''' </summary>
    Private Sub CKBox_all_cy_output_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CKBox_all_cy_output.CheckedChanged
        ' check all calendar years checkbox for statewide profile.
        If CKBox_all_cy_output.Checked = True Then
            Dim x = 0

            For x = 0 To LBox_CY_output.Items.Count - 1
                LBox_CY_output.SetSelected(x, True)
            Next
        Else
            LBox_CY_output.ClearSelected()
        End If

    End Sub

    ''' <summary>
    ''' Checks that a region and at least one year are selected, asks for confirmation and a folder,
    ''' and starts the export worker. Only SelectedItem, the first selected region, is exported,
    ''' even when several are selected. The years come from the bound DataRowView items.
    ''' </summary>
    Private Sub Btn_save_output_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_save_output.Click
        Dim CYs() As Integer
        Dim gais() As Integer
        Dim CalyrCount As Integer
        Dim choice As String
        Dim procedure_gui As New procedure_gui
        Dim proccedure_ei As New procedure_ei
        Dim index As DataRowView
        Dim gaiindex As String
        Dim gai_index As Integer
        Dim args As bw_Args_export_output
        CY_count = LBox_CY_output.SelectedItems.Count
        gai_count = LBox_gai_output.SelectedItems.Count


        'Check if both Calyr and gai were selected by the users. Exit sub program
        If gai_count = 0 Then
            MsgBox("Please select region", MsgBoxStyle.OkOnly, "EMFAC Heavy Duty")
            Exit Sub
        End If

        If CY_count = 0 Then
            MsgBox("Please select calendar year", MsgBoxStyle.OkOnly, "EMFAC Heavy Duty")
            Exit Sub
        End If

        gai_index = 0
        bw_export_output.WorkerReportsProgress = True
        args = New bw_Args_export_output
        ReDim CYs(CY_count - 1)
        ReDim gais(gai_count - 1)

        choice = MsgBox("Do you want to export selected tables?", MsgBoxStyle.YesNo, "EMFAC2011 Heavy Duty")

        ' The timer starts before the confirmation and folder dialogs, so the time they stay open
        ' counts toward the reported run length.
        startTime = DateAndTime.Now

        If choice = MsgBoxResult.Yes Then

            If My.Settings.foldersave <> "" Then
                FBD_folder_save.SelectedPath = My.Settings.foldersave
            End If

            If FBD_folder_save.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                If FBD_folder_save.SelectedPath.ToString() <> "" Then
                    My.Settings.foldersave = FBD_folder_save.SelectedPath
                    args.path = FBD_folder_save.SelectedPath.ToString()
                Else
                    MsgBox("Plsease select a valid path.")
                End If

                CalyrCount = 0
                'list of selected Calendar year
                For Each index In LBox_CY_output.SelectedItems

                    ' Column 0 of each bound row is the calyr value returned by the distinct-year
                    ' query.
                    CYs(CalyrCount) = Int(Val(index.Row.Item(0)))
                    args.CYs(CalyrCount) = CYs(CalyrCount)
                    CalyrCount = CalyrCount + 1

                Next

                'selected GAI
                gaiindex = LBox_gai_output.SelectedItem.ToString
                If Mid(gaiindex, 2, 1) = "," Then
                    args.gai = Int(Val(Mid(gaiindex, 1, 1)))
                Else
                    args.gai = Int(Val(Mid(gaiindex, 1, 2)))
                End If

                args.C_Year_count = CY_count
                bw_export_output.RunWorkerAsync(args)
            Else
                MsgBox("Action concelled", MsgBoxStyle.OkOnly, "EMFAC Heavy Duty")
                Exit Sub
            End If
        Else

            MsgBox("Action concelled", MsgBoxStyle.OkOnly, "EMFAC Heavy Duty")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Carries the export folder, one region and up to 101 year slots, of which the first
    ''' C_Year_count are used.
    ''' </summary>
    Private Class bw_Args_export_output
        Public CYs(100) As Integer
        Public gai As Integer
        Public C_Year_count As Integer
        Public path As String
    End Class

    ''' <summary>
    ''' Runs on the worker thread. For each year it writes a by-speed and a summary CSV for the one
    ''' region, filtered by gai and Calyr, each with the same 20-name header row. Declining an
    ''' overwrite, or a failed write, sets task_cancelled. Declining also stops at once, so files
    ''' already written for earlier years stay on disk.
    ''' </summary>
    Private Sub bw_export_output_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bw_export_output.DoWork

        Dim choice As String
        ' This local gai hides the form's shared gai, so the region number used here comes only
        ' from args.
        Dim gai As Integer
        Dim CalyrCount As Integer
        Dim step_indv, step_tot As Integer
        Dim outfile As String
        Dim proccedure_ei As New procedure_ei
        Dim byspdtablename, summarytable_name As String


        Dim args As bw_Args_export_output
        Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)

        args = e.Argument
        step_tot = 0
        CalyrCount = 0
        step_indv = 0

        worker.ReportProgress(step_indv)
        gai = args.gai
        byspdtablename = "emfac_hd_ei_output_by_spd_gai_" & gai.ToString
        summarytable_name = "emfac_hd_ei_output_summary_gai_" & gai.ToString

        For CalyrCount = 0 To args.C_Year_count - 1
            CY = args.CYs(CalyrCount)
            outfile = "emfac_hd_output_gai_" & gai.ToString & "_cy_" & CY.ToString & "_by_spd.csv"
            outfile = args.path & "\" & outfile
            outfile = Replace(outfile, "\", "\\")
            If My.Computer.FileSystem.FileExists(outfile) Then
                choice = MsgBox("File already exists. Do you want to overwrite?", MsgBoxStyle.YesNo)
                If choice = MsgBoxResult.Yes Then
                    If My.Computer.FileSystem.FileExists(outfile) Then

                        My.Computer.FileSystem.DeleteFile(outfile, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                    End If
                Else
                    MsgBox("Plsease delete the file or chose a different folder.")
                    ' The completed handler reads this flag to skip the timing message, then
                    ' clears it for the next export. A failed export below sets it too.
                    task_cancelled = True
                    Exit Sub
                End If
            End If
            ' The 20 header names have to match the column count of the template the result tables
            ' were created from, or the UNION fails.
            sql = "SELECT 'Process', 'Area', 'GAI', 'CalYr', 'Season', 'Veh', 'Fuel', 'MdlYr', 'Speed_bin', 'Pop_CA', 'VMT', 'NOx', 'PM10', 'PM2_5', 'TOG', 'ROG', 'CO', 'CO2', 'SOx', 'Fuel_DSL' UNION SELECT * FROM  " _
                & database_outputs & "." & byspdtablename & " where gai = " & gai & " and Calyr = " & CY & " INTO OUTFILE '" & outfile & "' FIELDS TERMINATED BY ',';"
            If Not sql_db.MySQL_Docmd(sql) Then task_cancelled = True

            outfile = "emfac_hd_output_gai_" & gai.ToString & "_cy_" & CY.ToString & "_summary.csv"
            outfile = args.path & "\" & outfile
            outfile = Replace(outfile, "\", "\\")
            If My.Computer.FileSystem.FileExists(outfile) Then
                choice = MsgBox("File already exists. Do you want to overwrite?", MsgBoxStyle.YesNo)
                If choice = MsgBoxResult.Yes Then
                    If My.Computer.FileSystem.FileExists(outfile) Then

                        My.Computer.FileSystem.DeleteFile(outfile, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                    End If
                Else
                    MsgBox("Plsease delete the file or chose a different folder.")
                    task_cancelled = True
                    Exit Sub
                End If
            End If
            sql = "SELECT 'Process', 'Area', 'GAI', 'CalYr', 'Season', 'Veh', 'Fuel', 'MdlYr', 'Speed_bin', 'Pop_CA', 'VMT', 'NOx', 'PM10', 'PM2_5', 'TOG', 'ROG', 'CO', 'CO2', 'SOx', 'Fuel_DSL' UNION SELECT * FROM  " _
                & database_outputs & "." & summarytable_name & " where gai = " & gai & " and Calyr = " & CY & " INTO OUTFILE '" & outfile & "' FIELDS TERMINATED BY ',';"
            If Not sql_db.MySQL_Docmd(sql) Then task_cancelled = True

            ' Progress is taken before the year counter moves on. With 4 years the reports are 0,
            ' 25, 50 and 75, followed by the final 100 below. CY_count is the shared count set by
            ' the export button.
            step_indv = CInt(Int(CalyrCount / CY_count * 100))
            worker.ReportProgress(step_indv)
        Next
        step_indv = 100

        worker.ReportProgress(step_indv)
        ' The "exported" message is skipped when any write failed or an overwrite was declined.
        If Not task_cancelled Then MsgBox("Selected tables exported.")
    End Sub

    Private Sub bw_export_output_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bw_export_output.ProgressChanged
        frm_progress.ProgressBar.Value = e.ProgressPercentage
        frm_progress.Lbl_progress.Text = e.ProgressPercentage & "% completed. Please wait."
        ' CY is the shared field that the worker sets for each year. The region shown is the
        ' form's shared gai, not the worker's local one.
        frm_progress.lbl_step_progress.Text = "Exporting results for Calendar Year " & CY & " for GAI " & gai & "."
        If e.ProgressPercentage = 100 Then
            frm_progress.Lbl_progress.Text = e.ProgressPercentage & "% completed. "
            frm_progress.lbl_step_progress.Text = "Done!"
        End If
        frm_progress.Show()

    End Sub

    ''' <summary>
    ''' Shows the elapsed time only when the export was not cancelled or failed, then clears
    ''' task_cancelled so the next export starts clean. On error the message is shown and the flag
    ''' is left as it is.
    ''' </summary>
    Private Sub bw_export_output_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bw_export_output.RunWorkerCompleted

        Dim Ss As String
        Dim Ms As String
        Dim Hs As String
        Dim stopTime As Date
        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message)
        Else
            frm_progress.Close()
            If task_cancelled = False Then
                stopTime = DateAndTime.Now
                runLength = stopTime.Subtract(startTime)
                Hs = runLength.Hours.ToString
                Ms = runLength.Minutes.ToString
                Ss = runLength.Seconds.ToString
                MsgBox("Finished in " & Hs & " hours " & Ms & " minutes " & Ss & " seconds.", , "EMFAC2011-HD")
            End If
            task_cancelled = False
        End If
    End Sub
#End Region

End Class
