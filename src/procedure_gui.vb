' Wraps one shared MySQL connection, command and data adapter, all reached through Globals, in
' helpers that run SQL text or parameterized metadata queries and return DataSets or Booleans. It
' also writes a DataGridView out as comma-separated text. Each database helper opens the shared
' connection, points the shared command at it, sets its text and parameters, then fills a fresh
' DataSet or executes, and closes the connection again in a Finally block. Calls therefore leave
' the connection closed and must not overlap. MySQL errors are shown in a message box rather than
' thrown, so the caller gets an empty DataSet or False. Lookups scoped to a schema compare
' table_schema with database_inputs.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.IO

''' <summary>
''' The connection, command and adapter live in Globals, so every instance of this class shares them
''' and sees what the previous call left on the command.
''' </summary>
Public Class procedure_gui

    Public Delegate Sub frmClose()
    Public Delegate Sub RefreshForm(ByVal txt As String, ByVal per As Integer)
    Public Delegate Sub progress(ByVal progressmax As Integer, ByVal progressValue As Integer)

#Region "     Functions to  Access Database   "

    ' DataSet

    Function function_sql(ByVal sql As String) As DataSet
        ' Created before the Try, so a failed open or query still returns a DataSet. It then has
        ' no tables, and callers can tell failure from success only by Tables.Count.
        Dim myDataSet As New DataSet
        Try
            ' Open on a connection that is already open throws InvalidOperationException, which
            ' neither Catch handles. The helpers keep the connection closed between calls by
            ' closing it in Finally.
            mySQLconn.Open()
            Try

                ' Only the connection and text of the shared command are replaced here; anything
                ' else set by an earlier call stays on it.
                myCommand.Connection = mySQLconn
                Globals.myCommand.CommandText = sql
                Globals.myAdapter.SelectCommand = Globals.myCommand
                myDataSet = New DataSet
                ' Fill puts the result rows in a table named list, which becomes Tables(0) of the
                ' fresh DataSet.
                Globals.myAdapter.Fill(myDataSet, "list")

            Catch MyException As MySqlException
                ' Reached when the connection opened but the SQL failed. The message box blocks
                ' until it is dismissed, and nothing is rethrown.
                MsgBox("There was an error reading from the database: " & MyException.Message)
            End Try
        Catch MyException As MySqlException
            ' Reached only when Open raises a MySqlException. Other exception types propagate to
            ' the caller after Finally has run.
            MessageBox.Show("Error connecting to the database: " & MyException.Message)

        Finally
            ' Runs on success and failure alike, so the connection is closed before returning. The
            ' state check skips Close when the open itself failed.
            If mySQLconn.State <> ConnectionState.Closed Then

                mySQLconn.Close()
            End If
        End Try
        Return myDataSet
    End Function

    ' No Data Set. Answers True when the statement ran, False when it failed.
    Function MySQL_Docmd(ByVal query As String) As Boolean

        Try
            ' Opens only when closed, so an open connection is accepted here. Finally still closes
            ' it, so a caller that opened it beforehand finds it closed afterwards.
            If mySQLconn.State = ConnectionState.Closed Then

                'code in here to open connection to mysql.
                mySQLconn.Open()
            End If
            Try

                myCommand.Connection = mySQLconn
                myCommand.CommandText = query
                ' The timeout is in seconds, so a statement gets up to ten minutes. The value
                ' stays on the shared command for later calls from the other helpers, which never
                ' reset it.
                myCommand.CommandTimeout = 600
                myCommand.ExecuteNonQuery()
                ' Set only after ExecuteNonQuery returns. On any caught error the function falls
                ' through with its default False, and the affected-row count is discarded.
                MySQL_Docmd = True
            Catch MyException As MySqlException
                MsgBox("There was an error reading from the database: " & MyException.Message)
            End Try
        Catch MyException As MySqlException
            MessageBox.Show("Error connecting to the database: " & MyException.Message)

        Finally
            If mySQLconn.State <> ConnectionState.Closed Then

                mySQLconn.Close()
            End If
        End Try

    End Function

    ' Check component exists
    Function component_exist(ByVal sql As String) As Boolean
        ' Existence means the caller's query returns at least one row. For example, a query
        ' matching 3 rows gives ResultCount 3 and True.
        Dim myDataSet As New DataSet
        Dim ResultCount As Integer

        Try
            mySQLconn.Open()
            Try

                myCommand.Connection = Globals.mySQLconn
                myCommand.CommandText = sql
                myAdapter.SelectCommand = myCommand
                myDataSet = New DataSet
                myAdapter.Fill(myDataSet, "table")

            Catch MyException As MySqlException
                MsgBox("There was an error reading from the database: " & MyException.Message)
            End Try
        Catch MyException As MySqlException
            MessageBox.Show("Error connecting to the database: " & MyException.Message)

        Finally
            If mySQLconn.State <> ConnectionState.Closed Then

                mySQLconn.Close()
            End If
        End Try

        ' A query that succeeds but matches nothing still gets its table from Fill, with zero
        ' rows, so the result is False. A failed query leaves no table, and the result is False too.
        If myDataSet.Tables.Count > 0 Then ResultCount = myDataSet.Tables(0).Rows.Count

        If ResultCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ' Column Exist
    Function Column_exist(ByVal tablename As String, ByVal columnname As String) As Boolean
        Dim myDataSet As New DataSet
        Dim sql_column As String
        Dim ResultCount As Integer

        ' Table name, column name and schema are bound as parameters, so a name containing a quote
        ' needs no escaping. The schema filter means a table of the same name in another schema
        ' does not count.
        sql_column = "select * from information_schema.columns where table_name = @tablename and column_name = @columnname and table_schema = @schema;"
        Try
            mySQLconn.Open()
            Try

                myCommand.Connection = Globals.mySQLconn
                myCommand.CommandText = sql_column
                ' Clears parameters left on the shared command by the previous helper, so each of
                ' the three names below is added to an empty collection.
                myCommand.Parameters.Clear()
                myCommand.Parameters.AddWithValue("@tablename", tablename)
                myCommand.Parameters.AddWithValue("@columnname", columnname)
                myCommand.Parameters.AddWithValue("@schema", database_inputs)
                myAdapter.SelectCommand = myCommand
                myDataSet = New DataSet
                myAdapter.Fill(myDataSet, "column")

            Catch MyException As MySqlException
                MsgBox("There was an error reading from the database: " & MyException.Message)
            End Try
        Catch MyException As MySqlException
            MessageBox.Show("Error connecting to the database: " & MyException.Message)

        Finally
            If mySQLconn.State <> ConnectionState.Closed Then

                mySQLconn.Close()
            End If
        End Try

        ' A failed query leaves no table, so ResultCount stays 0 and an error reads the same as
        ' not found.
        If myDataSet.Tables.Count > 0 Then ResultCount = myDataSet.Tables(0).Rows.Count

        If ResultCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ' Check if Index exists
    Function index_exist(ByVal tablename As String, ByVal indexname As String) As Boolean
        Dim myDataSet As New DataSet
        Dim ResultCount As Integer
        Dim sql_column As String

        ' information_schema.statistics has one row per column of each index, so a two-column
        ' index gives two rows. Any count above zero means the index exists.
        sql_column = "select * from information_schema.statistics where table_name = @tablename and index_name = @indexname and table_schema = @schema;"
        Try
            mySQLconn.Open()
            Try

                myCommand.Connection = Globals.mySQLconn
                myCommand.CommandText = sql_column
                myCommand.Parameters.Clear()
                myCommand.Parameters.AddWithValue("@tablename", tablename)
                myCommand.Parameters.AddWithValue("@indexname", indexname)
                myCommand.Parameters.AddWithValue("@schema", database_inputs)
                myAdapter.SelectCommand = myCommand
                myDataSet = New DataSet
                myAdapter.Fill(myDataSet, "index")

            Catch MyException As MySqlException
                MsgBox("There was an error reading from the database: " & MyException.Message)
            End Try
        Catch MyException As MySqlException
            MessageBox.Show("Error connecting to the database: " & MyException.Message)

        Finally
            If mySQLconn.State <> ConnectionState.Closed Then

                mySQLconn.Close()
            End If
        End Try

        If myDataSet.Tables.Count > 0 Then ResultCount = myDataSet.Tables(0).Rows.Count

        If ResultCount > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ' Check table exists
    Function Table_exist(ByVal tablename As String) As Boolean
        Dim myDataSet As New DataSet
        Dim sql_table As String
        Dim ResultCount As Integer

        ' Views also have rows in information_schema.tables, so a view with this name in
        ' database_inputs also gives True.
        sql_table = "select * from information_schema.tables where table_name = @tablename and table_schema = @schema;"

        Try
            mySQLconn.Open()
            Try

                myCommand.Connection = Globals.mySQLconn
                myCommand.CommandText = sql_table
                myCommand.Parameters.Clear()
                myCommand.Parameters.AddWithValue("@tablename", tablename)
                myCommand.Parameters.AddWithValue("@schema", database_inputs)
                myAdapter.SelectCommand = myCommand
                myDataSet = New DataSet
                myAdapter.Fill(myDataSet, "table")

            Catch MyException As MySqlException
                MsgBox("There was an error reading from the database: " & MyException.Message)
            End Try
        Catch MyException As MySqlException
            MessageBox.Show("Error connecting to the database: " & MyException.Message)

        Finally
            If mySQLconn.State <> ConnectionState.Closed Then

                mySQLconn.Close()
            End If
        End Try

        If myDataSet.Tables.Count > 0 Then ResultCount = myDataSet.Tables(0).Rows.Count

        If ResultCount > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ' Getting table descriptions
    Function Table_description(ByVal tablename As String) As DataSet
        Dim myDataSet As New DataSet
        Dim sql As String

        ' Reads description, sources and memo from mysql_tables in the connected database rather
        ' than from information_schema. A name with no row gives a table with zero rows, not an
        ' error.
        sql = "SELECT Table_description, sources, memo FROM mysql_tables where Table_name = @tablename;"
        Try
            mySQLconn.Open()
            Try

                myCommand.Connection = Globals.mySQLconn
                myCommand.CommandText = sql
                myCommand.Parameters.Clear()
                myCommand.Parameters.AddWithValue("@tablename", tablename)
                myAdapter.SelectCommand = myCommand
                myDataSet = New DataSet
                myAdapter.Fill(myDataSet, "Table_description")

            Catch MyException As MySqlException
                MsgBox("There was an error reading from the database: " & MyException.Message)
            End Try
        Catch MyException As MySqlException
            MessageBox.Show("Error connecting to the database: " & MyException.Message)

        Finally
            If mySQLconn.State <> ConnectionState.Closed Then

                mySQLconn.Close()
            End If
        End Try
        Return myDataSet

    End Function

    ' Getting column names
    Function Filter_column_Source(ByVal table_name As String) As DataSet
        Dim myDataSet As New DataSet
        Dim sql As String

        ' Unlike the existence checks, this query has no table_schema condition. Every schema the
        ' connection can see that has a table of this name adds its columns, so two such tables
        ' give both column lists.
        sql = "select column_name, data_type from information_schema.columns where table_name= @tablename;"

        Try
            mySQLconn.Open()
            Try

                myCommand.Connection = Globals.mySQLconn
                myCommand.CommandText = sql
                myCommand.Parameters.Clear()
                myCommand.Parameters.AddWithValue("@tablename", table_name)
                myAdapter.SelectCommand = myCommand
                myDataSet = New DataSet
                myAdapter.Fill(myDataSet, "column")

            Catch MyException As MySqlException
                MsgBox("There was an error reading from the database: " & MyException.Message)
            End Try
        Catch MyException As MySqlException
            MessageBox.Show("Error connecting to the database: " & MyException.Message)

        Finally
            If mySQLconn.State <> ConnectionState.Closed Then

                mySQLconn.Close()
            End If
        End Try

        Return myDataSet

    End Function
    ' Getting column data type
    Function Filter_data_type(ByVal table_name As String, ByVal column As String) As DataSet
        Dim myDataSet As New DataSet
        Dim sql As String
        ' With no schema condition, this can return several rows when the table name exists in
        ' more than one schema.
        sql = "select data_type from information_schema.columns where table_name= @tablename and column_name = @columnname;"

        Try
            mySQLconn.Open()
            Try
                myCommand.Connection = Globals.mySQLconn
                myCommand.CommandText = sql
                myCommand.Parameters.Clear()
                myCommand.Parameters.AddWithValue("@tablename", table_name)
                myCommand.Parameters.AddWithValue("@columnname", column)
                myAdapter.SelectCommand = myCommand
                myDataSet = New DataSet
                myAdapter.Fill(myDataSet, "data_type")

            Catch MyException As MySqlException
                MsgBox("There was an error reading from the database: " & MyException.Message)
            End Try
        Catch MyException As MySqlException
            MessageBox.Show("Error connecting to the database: " & MyException.Message)

        Finally
            If mySQLconn.State <> ConnectionState.Closed Then

                mySQLconn.Close()
            End If
        End Try

        Return myDataSet
    End Function
    ' Getting list box source
    Function Lbox_Source(ByVal table As String, ByVal column As String) As DataSet
        Dim myDataSet As New DataSet
        Dim sql As String
        ' The table name goes through QuoteIdentifier, so db.items becomes `db`.`items`. The
        ' column argument is not used in the SQL; it only names the DataTable that Fill creates.
        sql = "SELECT * from " & QuoteIdentifier(table) & ";"

        Try
            mySQLconn.Open()
            Try
                myCommand.Connection = Globals.mySQLconn
                myCommand.CommandText = sql
                myAdapter.SelectCommand = myCommand
                myDataSet = New DataSet
                myAdapter.Fill(myDataSet, column)

            Catch MyException As MySqlException
                MsgBox("There was an error reading from the database: " & MyException.Message)
            End Try
        Catch MyException As MySqlException
            MessageBox.Show("Error connecting to the database: " & MyException.Message)

        Finally
            If mySQLconn.State <> ConnectionState.Closed Then

                mySQLconn.Close()
            End If
        End Try

        Return myDataSet
    End Function

    ' Based on selected value, populate text box
    Function Txtbox_Source(ByVal table As String, ByVal column As String, ByVal selected As String) As DataSet
        Dim myDataSet As New DataSet
        Dim sql As String
        ' Identifiers cannot be passed as parameters, so the table and column are quoted into the
        ' text. The compared value goes through @selected.
        sql = "SELECT * from " & QuoteIdentifier(table) & " where " & QuoteIdentifier(column) & " = @selected;"

        Try

            mySQLconn.Open()
            Try
                myCommand.Connection = Globals.mySQLconn
                myCommand.CommandText = sql
                myCommand.Parameters.Clear()
                myCommand.Parameters.AddWithValue("@selected", selected)
                myAdapter.SelectCommand = myCommand
                myDataSet = New DataSet
                ' The DataTable is named after the column, so callers can read it through
                ' Tables(column) as well as Tables(0).
                myAdapter.Fill(myDataSet, column)

            Catch MyException As MySqlException
                MsgBox("There was an error reading from the database: " & MyException.Message)
            End Try
        Catch MyException As MySqlException
            MessageBox.Show("Error connecting to the database: " & MyException.Message)

        Finally
            If mySQLconn.State <> ConnectionState.Closed Then

                mySQLconn.Close()
            End If
        End Try

        Return myDataSet
    End Function

    ' Quote a (possibly qualified) MySQL identifier
    Private Function QuoteIdentifier(ByVal name As String) As String
        ' Every dot splits the name, so each part is quoted as a separate identifier, and one
        ' identifier that itself contains a dot cannot be passed through here.
        Dim parts As String() = name.Split("."c)
        For k As Integer = 0 To parts.Length - 1
            ' Backticks inside a part are doubled, which is MySQL's escape inside a quoted
            ' identifier: db.my`t becomes `db`.`my``t`. An empty name gives one empty part and
            ' returns a pair of backticks.
            parts(k) = "`" & parts(k).Replace("`", "``") & "`"
        Next
        Return String.Join(".", parts)
    End Function

    ' Use this function when insert, delete ....
    Function Dataset_results(ByVal sql As String) As DataSet

        Dim myDataSet As New DataSet
        Try
            mySQLconn.Open()
            Try

                myCommand.Connection = Globals.mySQLconn
                Globals.myCommand.CommandText = sql
                Globals.myAdapter.SelectCommand = myCommand
                myDataSet = New DataSet
                ' Fill still executes statements that return no result set, such as inserts and
                ' deletes. The DataSet then comes back with no tables.
                Globals.myAdapter.Fill(myDataSet, "results")

            Catch MyException As MySqlException
                MsgBox("There was an error reading from the database: " & MyException.Message)
            End Try
        Catch MyException As MySqlException
            MessageBox.Show("Error connecting to the database: " & MyException.Message)

        Finally
            If mySQLconn.State <> ConnectionState.Closed Then
                mySQLconn.Close()
            End If
        End Try
        Return myDataSet
    End Function
    ' Function Get table names
    Function Lbox_all_table() As DataSet
        Dim myDataSet As New DataSet
        Dim sql As String
        ' Lists every table and view name in the database_inputs schema. The rows go into a
        ' DataTable named table_name.
        sql = "select table_name from information_schema.tables where table_schema = @schema;"

        Try
            mySQLconn.Open()
            Try

                myCommand.Connection = Globals.mySQLconn
                myCommand.CommandText = sql
                myCommand.Parameters.Clear()
                myCommand.Parameters.AddWithValue("@schema", database_inputs)
                myAdapter.SelectCommand = myCommand
                myDataSet = New DataSet
                myAdapter.Fill(myDataSet, "table_name")

            Catch MyException As MySqlException
                MsgBox("There was an error reading from the database: " & MyException.Message)
            End Try
        Catch MyException As MySqlException
            MessageBox.Show("Error connecting to the database: " & MyException.Message)

        Finally
            If mySQLconn.State <> ConnectionState.Closed Then

                mySQLconn.Close()
            End If
        End Try
        Return myDataSet
    End Function

    ' Function Grid Columns
    Function Grid_columns(ByVal table As String) As DataSet
        Dim myDataSet As New DataSet
        Dim sql As String
        ' Leaves one fixed column name out of the result, so a grid built from it never shows that
        ' column, even when the table has it.
        sql = "select column_name, data_type " & _
                            " from information_schema.columns where table_name = @tablename and column_name <>  'inventory_category_ab2gai' and table_schema = @schema;"

        Try
            mySQLconn.Open()
            Try

                myCommand.Connection = Globals.mySQLconn
                myCommand.CommandText = sql
                myCommand.Parameters.Clear()
                myCommand.Parameters.AddWithValue("@tablename", table)
                myCommand.Parameters.AddWithValue("@schema", database_inputs)
                myAdapter.SelectCommand = myCommand
                myDataSet = New DataSet
                myAdapter.Fill(myDataSet, "columns")

            Catch MyException As MySqlException
                MsgBox("There was an error reading from the database: " & MyException.Message)
            End Try
        Catch MyException As MySqlException
            MessageBox.Show("Error connecting to the database: " & MyException.Message)

        Finally
            If mySQLconn.State <> ConnectionState.Closed Then

                mySQLconn.Close()

            End If
        End Try
        Return myDataSet
    End Function

#End Region
#Region "       Functions to save results     "
    ' Function save result set to a csv file
    Sub ExportToCSV_bw(ByVal filename As String, ByVal DataGrid As DataGridView, ByVal worker As System.ComponentModel.BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim progressnumber As Integer
        Dim colValue As String
        ' File number 1 is fixed, and export2csv uses the same number. FileOpen throws if that
        ' number is already open, so the two exports cannot overlap.
        FileOpen(1, filename, OpenMode.Output)
        Try
            ' Loop through the rows of the DataGrid.
            Dim i As Integer
            For i = 0 To DataGrid.RowCount - 1
                If DataGrid.RowCount > 1 Then
                    ' Percent done, from the row index over the last index. With 5 rows, i=0 gives
                    ' 0, i=2 gives 50 and i=4 gives 100. With 4 rows, i=1 gives 33.33, which Int
                    ' truncates to 33. A single row skips the division, whose divisor would be
                    ' zero, and reports 100.
                    progressnumber = CInt(Int(i * 100 / (DataGrid.RowCount - 1)))
                Else
                    progressnumber = 100
                End If

                ' ReportProgress raises ProgressChanged on the worker. It throws
                ' InvalidOperationException unless WorkerReportsProgress is set on that
                ' BackgroundWorker.
                worker.ReportProgress(progressnumber)
                ' Loop through the columns of the DataGrid writing each value.

                If i = 0 Then
                    ' The header is written inside the row loop at i = 0, so a grid with no rows
                    ' produces an empty file with no header.
                    For Each col As DataGridViewColumn In DataGrid.Columns
                        colValue = col.HeaderText
                        ' Write quotes string values and separates successive values with commas;
                        ' WriteLine(1) then ends the record.
                        Write(1, colValue)
                    Next
                    WriteLine(1)
                End If

                Dim j As Integer
                For j = 0 To DataGrid.ColumnCount - 1
                    ' Item takes the column index first, then the row index. Each cell becomes
                    ' text through ToString, so numbers and dates follow the current culture's
                    ' format.
                    colValue = DataGrid.Item(j, i).Value.ToString
                    Write(1, colValue)
                Next j
                WriteLine(1)
            Next i
        Finally
            ' FileClose with no argument closes every file opened with FileOpen, not just number
            ' 1. It runs even when a row fails partway through.
            FileClose()
        End Try

    End Sub

    ''' <summary>
    ''' Writes the same header and rows as ExportToCSV_bw, but on the calling thread and with no
    ''' progress reporting.
    ''' </summary>
    Sub export2csv(ByVal filename As String, ByVal DataGrid As DataGridView)
        Dim colValue As String
        FileOpen(1, filename, OpenMode.Output)
        Try
            ' Loop through the rows of the DataGrid.
            Dim i As Integer
            For i = 0 To DataGrid.RowCount - 1
                ' Loop through the columns of the DataGrid writing each value.
                If i = 0 Then
                    For Each col As DataGridViewColumn In DataGrid.Columns
                        colValue = col.HeaderText
                        Write(1, colValue)
                    Next
                    WriteLine(1)
                End If


                Dim j As Integer
                For j = 0 To DataGrid.ColumnCount - 1
                    colValue = DataGrid.Item(j, i).Value.ToString
                    Write(1, colValue)
                Next j
                WriteLine(1)
            Next i
        Finally
            FileClose()
        End Try

    End Sub
    Sub releaseObject(ByVal obj As Object)
        Try
            ' ReleaseComObject decrements the runtime wrapper's reference count on the COM object.
            ' Passing an object that is not COM throws ArgumentException, which the Catch
            ' swallows.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing

        Finally
            ' Forces a full garbage collection on every call, whether or not the release
            ' succeeded, so releasing many objects in a loop pays this cost each time.
            GC.Collect()

        End Try
    End Sub
    Sub Filesize()


        '' print the file size in bytes
        Dim fi As FileInfo = My.Computer.FileSystem.GetFileInfo("test.txt")

        ' test.txt is looked up relative to the current working directory. Reading Length throws
        ' FileNotFoundException when the file is absent, and nothing here catches it.
        Console.WriteLine("Size: " & fi.Length & " byte(s)")
    End Sub
#End Region

End Class
