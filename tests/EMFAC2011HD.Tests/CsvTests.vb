Imports System.IO

''' <summary>
''' The three jobs that write CSV files through the server: the run with "Save outputs to folder",
''' the Output tab's "Save output to..." and the Input Data tab's "Export Full Table". On Linux
''' the server writes the program's "folder\file.csv" as a file of that name beside the folder.
''' </summary>
Public Class CsvTests
    Private Const Header As String = "Process,Area,GAI,CalYr,Season,Veh,Fuel,MdlYr,Speed_bin,Pop_CA,VMT,NOx,PM10,PM2_5,TOG,ROG,CO,CO2,SOx,Fuel_DSL"

    ' A new folder for each job, as the server does not write over a file.
    Private Shared Function NewFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "hd-csv-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    <OneTimeTearDown>
    Public Sub RemoveFiles()
        For Each entry In Directory.GetFileSystemEntries(Path.GetTempPath(), "hd-csv-*")
            If Directory.Exists(entry) Then Directory.Delete(entry) Else File.Delete(entry)
        Next
    End Sub

    Private Shared Function ReadCsv(folder As String, name As String) As String()
        Return File.ReadAllLines(folder & "\" & name)
    End Function

    ' The file holds the header and, for each row of the table, a line with the same fields.
    Private Shared Sub AssertMatches(lines As String(), table As DataTable)
        Assert.That(lines(0), [Is].EqualTo(Header))
        Assert.That(lines.Length - 1, [Is].EqualTo(table.Rows.Count))
        Dim row = table.Rows(0)
        Dim line = lines.Skip(1).Select(Function(l) l.Split(","c)).First(Function(f) f(5) = CStr(row("Veh")) AndAlso f(7) = CStr(row("MdlYr")) AndAlso f(4) = CStr(row("Season")) AndAlso f(8) = CStr(row("Speed_bin")) AndAlso f(0) = CStr(row("Process")))
        Assert.That(Double.Parse(line(9)), [Is].EqualTo(CDbl(row("pop_CA"))).Within(0.000001))
        Assert.That(Double.Parse(line(17)), [Is].EqualTo(CDbl(row("CO2"))).Within(0.000001))
    End Sub

    ' Runs region 1, 2005, annual, saved both to the folder (by speed too) and on the server.
    Private Shared Function RunToFolder(folder As String) As Frm_emfac_hd
        Dim main = SignIn()
        Choose(main, {1}, {2005})
        main.CKbox_annual.Checked = False
        main.CKbox_annual.Checked = True
        main.CKbox_spd.Checked = True
        Answer("Outputs can only be saved to local folder", "Yes")
        AnswerFolder(main.FBD_folder_save, folder)
        main.Ckbox_save2folder.Checked = True
        RunToServer(main)
        main.Ckbox_save2folder.Checked = False
        Return main
    End Function

    <Test>
    Public Sub RunSavesBySpeedAndSummaryFiles()
        Dim folder = NewFolder()
        RunToFolder(folder)
        AssertMatches(ReadCsv(folder, "emfac_hd_output_gai_1_cy_2005_by_spd.csv"),
                      Query("SELECT * FROM hd_outputs.emfac_hd_ei_output_by_spd_gai_1"))
        AssertMatches(ReadCsv(folder, "emfac_hd_output_gai_1_cy_2005_summary.csv"),
                      Query("SELECT * FROM hd_outputs.emfac_hd_ei_output_summary_gai_1"))
    End Sub

    <Test>
    Public Sub OutputTabExportsTheChosenRegionAndYears()
        Dim main = RunToFolder(NewFolder())
        main.Tab_emfac_hd.SelectedTab = main.Tab_output
        Application.DoEvents()
        main.LBox_gai_output.SelectedIndex = main.LBox_gai_output.Items.IndexOf("1, Alpha")
        main.LBox_CY_output.SelectedIndex = 0
        Dim folder = NewFolder()
        Messages.Clear()
        Answer("Do you want to export selected tables?", "Yes")
        AnswerFolder(main.FBD_folder_save, folder)
        main.Btn_save_output.PerformClick()
        WaitFor(Function() Not main.bw_export_output.IsBusy AndAlso Messages.Any(Function(m) m.StartsWith("Finished")))
        Assert.That(Messages, Has.Member("Selected tables exported."))
        AssertMatches(ReadCsv(folder, "emfac_hd_output_gai_1_cy_2005_by_spd.csv"),
                      Query("SELECT * FROM hd_outputs.emfac_hd_ei_output_by_spd_gai_1 WHERE CalYr = @p0", 2005))
        AssertMatches(ReadCsv(folder, "emfac_hd_output_gai_1_cy_2005_summary.csv"),
                      Query("SELECT * FROM hd_outputs.emfac_hd_ei_output_summary_gai_1 WHERE CalYr = @p0", 2005))
        ' Again to the same folder: the server refuses to write over the files, and the export is
        ' not reported as done.
        Messages.Clear()
        Answer("Do you want to export selected tables?", "Yes")
        AnswerFolder(main.FBD_folder_save, folder)
        main.Btn_save_output.PerformClick()
        WaitFor(Function() Not main.bw_export_output.IsBusy)
        Assert.That(Messages, Has.Some.StartsWith("There was an error"))
        Assert.That(Messages, Has.No.Member("Selected tables exported."))
    End Sub

    <Test>
    Public Sub ExportFullTableWritesTheInputTableWithItsHeader()
        Dim main = SignIn()
        ChooseTable(main, "speed_bin")
        Dim folder = NewFolder()
        Messages.Clear()
        Answer("Do you want to export selected table?", "Yes")
        AnswerFolder(main.FBD_folder_save, folder)
        main.Btn_export_full_table.PerformClick()
        Assert.That(Messages.Last(), [Is].EqualTo("Table exported."))
        Dim lines = ReadCsv(folder, "speed_bin.csv")
        Assert.That(lines, [Is].EqualTo({"Speed_Bin,Speed,Speed_bin_mp", "1,LOW,5", "2,LOW,15", "3,HIGH,55"}))
        Messages.Clear()
        Answer("Do you want to export selected table?", "Yes")
        AnswerFolder(main.FBD_folder_save, folder)
        main.Btn_export_full_table.PerformClick()
        Assert.That(Messages.Last(), Does.StartWith("There was an error"))
    End Sub
End Class
