Imports MySql.Data.MySqlClient
''' <summary>
''' Values shared by the forms and the two work classes. procedure_gui names some of them as
''' Globals.sql, Globals.myCommand, Globals.myAdapter and Globals.mySQLconn.
''' </summary>
Public Module Globals

    ' Database access: the SQL text of the current step and the shared connection objects.
    Public sql As String
    Public mySQLconn As MySqlConnection
    Public myCommand As New MySqlCommand
    Public myAdapter As New MySqlDataAdapter
    Public sql_db As New procedure_gui
    Public mysql_server As String
    Public connstring As String
    Public tablename As String

    ' The input tables live in database_inputs, the connection's default schema. The program
    ' creates database_outputs and its own tables there.
    Public database_inputs As String = "hd_inputs"
    Public database_outputs As String = "hd_outputs"
    ' The activity table is vmt_pop_<scenario> in the input schema.
    Public scenario As String = "w_rule_recession_040511"

    ' Run options set by the Run Model tab.
    Public season_sql_annual As String
    Public season_sql_summer As String
    Public season_sql_winter As String
    Public emfac_cat As String
    Public save2folder As Boolean
    Public save2server As Boolean
    Public output_by_spd As Boolean
    Public savepath As String
    Public ei_by_process As Boolean
    Public ei_by_my As Boolean
    Public reflash_adj As Boolean
    Public mile_cap As Boolean

    ' Shares of brake-wear and tire-wear PM that are PM10 and PM2.5.
    Public bwpm10ratio As Double = 0.98
    Public bwpm25ratio As Double = 0.42
    Public twpm10ratio As Double = 1.0
    Public twpm25ratio As Double = 0.25

    ' The region and calendar year being worked on, and how many of each were chosen.
    Public CY As Integer
    Public gai As Integer
    Public CY_count As Integer
    Public gai_count As Integer
    Public startTime As Date
    Public runLength As TimeSpan
    Public task_cancelled As Boolean

    ' Data viewer paging and the Output tab's region list.
    Public dataviewer_open As Boolean
    Public number_records As Integer
    Public click_count As Integer
    Public starting_record As Integer
    Public LBox_gai_output_select As Boolean

End Module
