Imports System.IO

''' <summary>
''' The database and file helpers of procedure_gui that the jobs rest on: the existence checks
''' and the two CSV writers.
''' </summary>
Public Class ProcedureGuiTests

    <Test>
    Public Sub ExistenceChecksAnswerFromTheInputSchema()
        SignIn()
        Dim gui As New procedure_gui
        ' component_exist is true when the query returns at least one row, so WHERE FALSE gives
        ' False even though the table exists.
        Assert.That(gui.component_exist("SELECT * FROM speed_bin"))
        Assert.That(gui.component_exist("SELECT * FROM speed_bin WHERE FALSE"), [Is].False)
        ' Table and column names are looked up in hd_inputs, the connection's default schema.
        Assert.That(gui.Table_exist("speed_bin"))
        Assert.That(gui.Table_exist("no_such_table"), [Is].False)
        Assert.That(gui.Column_exist("speed_bin", "Speed_bin_mp"))
        Assert.That(gui.Column_exist("speed_bin", "pm_control"), [Is].False)
        ' index_exist matches the index name: input_table_list has a PRIMARY index but none named
        ' table_name.
        Assert.That(gui.index_exist("input_table_list", "PRIMARY"))
        Assert.That(gui.index_exist("input_table_list", "table_name"), [Is].False)
    End Sub

    <Test>
    Public Sub ExistenceChecksAnswerFalseWhenTheQueryOrConnectionFails()
        SignIn()
        Dim gui As New procedure_gui
        ' A query on a missing table gives False rather than raising an exception.
        Assert.That(gui.component_exist("SELECT * FROM no_such_table"), [Is].False)
        Dim conn = mySQLconn
        ' The shared connection is swapped for one with a wrong password, so each check fails when
        ' it runs its query.
        mySQLconn = New MySql.Data.MySqlClient.MySqlConnection("server=" & Server & ";user id=" & User & ";password=wrong")
        Try
            Assert.That(gui.Table_exist("speed_bin"), [Is].False)
            Assert.That(gui.Column_exist("speed_bin", "Speed_bin_mp"), [Is].False)
            Assert.That(gui.index_exist("input_table_list", "PRIMARY"), [Is].False)
        Finally
            ' Restoring the connection in Finally keeps later tests on the working account even
            ' when an assertion fails.
            mySQLconn = conn
        End Try
    End Sub

    <Test>
    Public Sub DocmdRunsTheStatementItIsGiven()
        SignIn()
        Query("DROP TABLE IF EXISTS hd_outputs.docmd_check")
        ' Globals.sql is set to other text so the test shows MySQL_Docmd runs the statement passed
        ' to it, not the shared SQL.
        EMFAC2011_HD.Globals.sql = "SELECT 1"
        sql_db.MySQL_Docmd("CREATE TABLE hd_outputs.docmd_check (a INT)")
        Assert.That(Query("SHOW TABLES FROM hd_outputs LIKE 'docmd_check'").Rows.Count, [Is].EqualTo(1))
        Query("DROP TABLE hd_outputs.docmd_check")
    End Sub

    <Test>
    Public Sub CsvWritersWriteTheHeaderAndEachRowOfTheGrid()
        Dim main = SignIn()
        ChooseTable(main, "speed_bin")
        Dim grid = EMFAC2011_HD.My.MyProject.Forms.Frm_datagrid.DataGridView
        ' Both writers must quote every field and end each line with a comma, header line first,
        ' one line per grid row.
        Dim expected = {"""Speed_Bin"",""Speed"",""Speed_bin_mp"",", """1"",""LOW"",""5"",", """2"",""LOW"",""15"",", """3"",""HIGH"",""55"","}
        Dim gui As New procedure_gui
        Dim file = Path.GetTempFileName()
        gui.export2csv(file, grid)
        Assert.That(IO.File.ReadAllLines(file), [Is].EqualTo(expected))

        ' WorkerReportsProgress must be True, as BackgroundWorker.ReportProgress throws otherwise.
        Dim worker As New ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
        Dim progress As New List(Of Integer)
        AddHandler worker.ProgressChanged, Sub(s, e) progress.Add(e.ProgressPercentage)
        gui.ExportToCSV_bw(file, grid, worker, Nothing)
        ' WaitFor pumps the message loop until all three progress reports have been recorded.
        WaitFor(Function() progress.Count = 3)
        Assert.That(IO.File.ReadAllLines(file), [Is].EqualTo(expected))
        ' For this three-row table the expected reports are 0, 50 and 100, in that order.
        Assert.That(progress, [Is].EqualTo({0, 50, 100}))
        IO.File.Delete(file)
    End Sub

    <Test>
    Public Sub CsvWritersCloseTheFileWhenARowFails()
        ' A grid that lets users add rows ends with a placeholder row whose cells hold Nothing.
        Dim bad As New DataGridView
        ' No rows are added, so the grid's only row is the placeholder for new rows.
        bad.Columns.Add("a", "a")
        Dim gui As New procedure_gui
        Dim file = Path.GetTempFileName()
        Dim worker As New ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
        ' Each call fails at the empty cell, not at opening file number 1.
        Assert.Throws(Of NullReferenceException)(Sub() gui.export2csv(file, bad))
        Assert.Throws(Of NullReferenceException)(Sub() gui.ExportToCSV_bw(file, bad, worker, Nothing))
        ' Running export2csv after the worker version shows neither earlier failure left the file
        ' open.
        Assert.Throws(Of NullReferenceException)(Sub() gui.export2csv(file, bad))
        IO.File.Delete(file)
    End Sub
End Class
