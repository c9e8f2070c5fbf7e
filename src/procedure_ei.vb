' Builds emission-rate and emission-inventory tables in MySQL by chaining CREATE TABLE ... AS
' SELECT statements. Each step joins the previous intermediate table to an input lookup table, and
' the intermediates are dropped at the end. Activity data flows from the scenario's vmt_pop table
' to vmt_pop_<scene>_gai (vmt_pop_ab2gai_avg_scenario), then to the speed-bin table
' vmt_pop_<scene>_gai_spd (vmt_pop2_spd), while running rates flow from base factors to
' er_running_by_spd (running_er_by_spd); running_ei_by_spd multiplies the two, so those three must
' run for the same year and gai before it. idle_er builds er_idle, which idle_ei combines with
' vmt_pop_<scene>_gai, and brake_wear_ei and tire_wear_ei read that same table. The inventory
' methods append to emfac_hd_ei_output_summary, which ei_sum_export_gai_cy aggregates and exports,
' and all methods share the module-level sql string, database_outputs and the output and grouping
' flags.
Imports MySql.Data.MySqlClient
Imports System.ComponentModel
''' <summary>
''' The class holds no fields of its own. Most methods create their own procedure_gui helper, and
''' the methods pass data to one another only through tables in database_outputs and the shared
''' module-level variables.
''' </summary>
Public Class procedure_ei

    ''' <summary>
    ''' Turns the per-air-basin activity table vmt_pop_&lt;scene&gt; into vmt_pop_&lt;scene&gt;_gai,
    ''' with one row per gai, an in-state population column pop_ca and an er_my column. It works
    ''' through three intermediate tables that are dropped at the end. Progress is reported to the
    ''' BackgroundWorker as fractions of 110 steps. The e argument is never read, and cancellation
    ''' is not checked.
    ''' </summary>
    Public Sub vmt_pop_ab2gai_avg_scenario(scene As String, worker As BackgroundWorker, e As DoWorkEventArgs)
        Dim sql_gui2 As procedure_gui = New procedure_gui
        Dim percent As Integer

        ' vmt_pop is left unqualified, so it resolves against the connection's default database.
        ' The other four names are prefixed with database_outputs, so the derived tables land in
        ' the outputs schema.
        Dim vmt_pop As String = "vmt_pop_" & scene
        Dim vmt_pop_ab2gai_temp As String = database_outputs & ".vmt_pop_" & scene & "_temp"
        Dim vmt_pop_ab2gai As String = database_outputs & ".vmt_pop_" & scene & "_gai"
        Dim vmt_pop_ab2gai_head As String = database_outputs & ".vmt_pop_" & scene & "_gai_temp"
        Dim vmt_pop_ab2gai_temp1 As String = database_outputs & ".vmt_pop_" & scene & "_gai_temp1"

        ' update sfbay to sfab to be consistant with er2ab
        If Not sql_gui2.index_exist("vmt_spatial_allocation_within_ab_avg", "ab2gai") Then
            sql = "ALTER TABLE `vmt_spatial_allocation_within_ab_avg` ADD INDEX `ab2gai` (`vehicle_class` ASC, `AB` ASC);"
            sql_gui2.MySQL_Docmd(sql)
        End If

        If Not sql_gui2.index_exist("time_in_ca", "fleet_CY") Then
            sql = "ALTER TABLE `time_in_ca` ADD INDEX `fleet_cy` (`fleet` ASC, `CY` ASC);"
            sql_gui2.MySQL_Docmd(sql)
        End If
        ' Progress values come from step*100/110, truncated by Int. For example, step 10 gives
        ' Int(9.09) = 9, step 50 gives 45 and step 110 gives 100. Several reports sit inside If
        ' blocks, so when an index already exists the bar jumps over that step.
        percent = Int(((10 * 100) / 110))
        worker.ReportProgress(percent)
        ' This rewrites the input table in place. Rows coded SFBAB become SFAB before the later
        ' join on AB with vmt_spatial_allocation_within_ab_avg, so those rows can match it.
        ' Running the update twice does nothing extra.
        sql = "UPDATE `" & vmt_pop & "` SET air_basin = 'SFAB' WHERE air_basin = 'SFBAB';"
        sql_gui2.MySQL_Docmd(sql)
        percent = Int(((20 * 100) / 110))
        worker.ReportProgress(percent)
        If Not sql_gui2.index_exist(vmt_pop, "Fleet") Then
            sql = "ALTER TABLE `" & vmt_pop & "` ADD INDEX `Fleet` ( `Fleet` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
            percent = Int(((30 * 100) / 110))
            worker.ReportProgress(percent)
        End If

        ' The temporary table is dropped first so that CREATE TABLE ... AS SELECT does not fail on
        ' a copy left by an earlier or interrupted run.
        sql = "DROP Table IF EXISTS " & vmt_pop_ab2gai_temp & ";"
        sql_gui2.MySQL_Docmd(sql)
        percent = Int(((40 * 100) / 110))
        worker.ReportProgress(percent)

        ' This adds inventory_category_ab2gai to every activity row. Because it is an INNER JOIN,
        ' rows whose Fleet has no vehicle_fleet_category entry are dropped, and a Fleet with
        ' several category rows is repeated once per row.
        sql = "Create Table " & vmt_pop_ab2gai_temp & " ENGINE = MYISAM as " &
            "SELECT v.*, f.inventory_category_ab2gai FROM " & vmt_pop & " v " &
            "INNER JOIN vehicle_fleet_category f ON v.Fleet = f.Inventory_Category;"
        sql_gui2.MySQL_Docmd(sql)
        percent = Int(((50 * 100) / 110))
        worker.ReportProgress(percent)

        ' The existence check runs against information_schema.statistics using the concatenated
        ' table name and database_outputs. The index is created only when that query returns no
        ' rows.
        sql = "select * from information_schema.statistics where table_name = '" & vmt_pop_ab2gai_temp & "' and index_name = 'ab_fleet' and table_schema = '" & database_outputs & "';"
        If Not sql_gui2.component_exist(sql) Then
            sql = "ALTER TABLE " & vmt_pop_ab2gai_temp & "  ADD INDEX `ab_fleet` (`air_basin` ASC, `inventory_category_ab2gai` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
            percent = Int(((60 * 100) / 110))
            worker.ReportProgress(percent)
        End If

        sql = "DROP Table IF EXISTS " & vmt_pop_ab2gai_temp1 & ";"
        sql_gui2.MySQL_Docmd(sql)

        ' Splits each air-basin row across gai areas by Fraction_AB, matched on vehicle class and
        ' basin. For example, pop 100 and VMT 5000 in a basin whose gai has Fraction_AB 0.3 give
        ' pop 30 and VMT 1500 for that gai. If the fractions for a class and basin sum to 1, the
        ' totals are preserved.
        sql = "Create Table " & vmt_pop_ab2gai_temp1 & " ENGINE = MYISAM as " &
            "SELECT v.CY, v.Fleet, v.Air_Basin, s.gai, v.MY, v.Age, pm_control, v.pop*s.Fraction_AB as pop, v.VMT*s.Fraction_AB as vmt " &
            "FROM " & vmt_pop_ab2gai_temp & " v INNER JOIN vmt_spatial_allocation_within_ab_avg s ON (v.inventory_category_ab2gai = s.Vehicle_class) AND (v.Air_Basin = s.AB);"
        sql_gui2.MySQL_Docmd(sql)
        ' The fleet_cy index matches the join keys of the next statement against time_in_ca, which
        ' was indexed the same way above.
        sql = "ALTER TABLE " & vmt_pop_ab2gai_temp1 & " ADD INDEX `fleet_cy` (`fleet` ASC, `CY` ASC);"
        sql_gui2.MySQL_Docmd(sql)

        sql = "DROP Table IF EXISTS " & vmt_pop_ab2gai_head & ";"
        sql_gui2.MySQL_Docmd(sql)

        ' pop_ca is the population scaled by fraction_in_ca for the same fleet and calendar year,
        ' while pop is kept unchanged. For example, pop 30 with fraction_in_ca 0.8 gives pop_ca
        ' 24. Fleet and CY pairs that are missing from time_in_ca drop out.
        sql = "Create Table " & vmt_pop_ab2gai_head & " ENGINE = MYISAM as " &
                "SELECT e.*, e.pop*t.fraction_in_ca as pop_ca from " & vmt_pop_ab2gai_temp1 & " e" &
                " INNER JOIN time_in_ca t ON (e.fleet = t.Fleet) AND (e.CY = t.CY); "
        sql_gui2.MySQL_Docmd(sql)

        percent = Int(((70 * 100) / 110))
        worker.ReportProgress(percent)

        sql = "select * from information_schema.statistics where table_name = '" & vmt_pop_ab2gai_head & "' and index_name = 'my' and table_schema = '" & database_outputs & "';"
        If Not sql_gui2.component_exist(sql) Then
            sql = "ALTER TABLE " & vmt_pop_ab2gai_head & " ADD INDEX `MY` (`MY` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
            percent = Int(((80 * 100) / 110))
            worker.ReportProgress(percent)
        End If

        ' year_range gets an index on Year because the final join looks up each row's model year
        ' there.
        If Not sql_gui2.index_exist("year_range", "my") Then
            sql = "ALTER TABLE `year_range` ADD INDEX `my` (`Year` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
        End If


        sql = "DROP Table IF EXISTS " & vmt_pop_ab2gai & ";"
        sql_gui2.MySQL_Docmd(sql)
        ' This is the only table the method keeps. It adds er_my, the rate model year that
        ' year_range assigns to each MY, and the later rate joins match on er_my rather than MY.
        ' Model years that are absent from year_range are dropped.
        sql = "Create Table " & vmt_pop_ab2gai & " ENGINE = MYISAM as " &
            "SELECT v.*, y.er_my FROM " & vmt_pop_ab2gai_head & " v INNER JOIN year_range y ON v.MY = y.Year;"
        sql_gui2.MySQL_Docmd(sql)

        percent = Int(((90 * 100) / 110))
        worker.ReportProgress(percent)

        sql = "select * from information_schema.statistics where table_name = '" & vmt_pop_ab2gai & "' and index_name = 'emission_index' and table_schema = '" & database_outputs & "';"
        If Not sql_gui2.component_exist(sql) Then

            ' The five-column index follows the keys that running, idle and wear inventories
            ' filter and join on: CY, fleet, gai, model year and age.
            sql = "ALTER TABLE " & vmt_pop_ab2gai & "  ADD INDEX `emission_index` (`CY` ASC, `fleet` ASC, `gai` ASC, `er_MY` ASC, `Age` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
            percent = Int(((100 * 100) / 110))

            worker.ReportProgress(percent)
        End If

        ' All three intermediates are removed, so only vmt_pop_<scene>_gai remains, together with
        ' the altered input table and the indexes added to input tables.
        sql = "DROP Table IF EXISTS " & vmt_pop_ab2gai_temp & ";"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & vmt_pop_ab2gai_head & ";"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & vmt_pop_ab2gai_temp1 & ";"
        sql_gui2.MySQL_Docmd(sql)
        percent = Int(((110 * 100) / 110))
        worker.ReportProgress(percent)

    End Sub


    ''' <summary>
    ''' Builds er_running_by_spd, the running emission rates for one calendar year (year) and one
    ''' gai (g). Each rate is broken down by inventory category, model year, age, season and speed
    ''' bin. It chains deterioration, reflash, fuel correction, a humidity correction on NOx,
    ''' monthly and seasonal averaging, hourly weighting and speed correction. All intermediates are
    ''' dropped at the end. running_ei_by_spd later reads the result.
    ''' </summary>
    Public Sub running_er_by_spd(year As Integer, g As Integer)
        Dim vmt_pop As String
        Dim vmt_hr As String
        Dim vmt_pop_aps As String

        Dim vmt_hd_avg_speed_er As String
        Dim er_ab2er_ab As String
        Dim er_running_by_spd As String
        Dim er_running As String
        Dim er_running_spd As String
        Dim append_file As String

        Dim sql_gui2 As procedure_gui = New procedure_gui ' create a new insance of the gui procedure class
        Dim RHD As Double
        Dim RHL As Double
        Dim RHQ As Double
        Dim RHC As Double
        Dim temp As Integer
        Dim RHUM_CF As Double
        Dim no_scenario As String

        ' dropping all temp tables
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates1_ODO;"
        ' Every intermediate name is dropped before any create, so a run that failed halfway does
        ' not leave tables that make the CREATE TABLE statements below fail. Several of these
        ' names are never created in this method; dropping them is harmless because of IF EXISTS.
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates2_Deterioration;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates3_Reflash;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".vehicle_fleet_spd;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates4_fcf;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates4_fcf1;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates6_speed_correction;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates7_speed_correction;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".speed_cy_hr;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates12_speed_correction;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates9_speed_correction;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates10_Humidity;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates11_Humidity_Factor;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates_w;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates_w2;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates_Month;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates_month_hr;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".emission_rates_hr;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".er_running_by_hr;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".er_running_by_month;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".er_running12;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".er_running_by_spd;"
        sql_gui2.MySQL_Docmd(sql)

        ' creating temp tables
        ' no need to extrapolate ODO (do you need to verify this ?)
        sql = "Create Table " & database_outputs & ".EmissionRates1_ODO ENGINE = MYISAM as " &
                "SELECT " & year & " as CY, Fleet_deter, If((" & year & "-age)>=1965, " & year & "-age, 1965) as MY, Age, vehicle_class_er, ODO FROM accrual_rate_deter;"
        ' The model year is year minus age, clamped at 1965. For year 2010, age 5 gives MY 2005,
        ' and age 50 gives 1960, which becomes 1965. Older vehicles therefore share the 1965 base
        ' factors.
        sql_gui2.MySQL_Docmd(sql)

        sql = "ALTER TABLE " & database_outputs & ".EmissionRates1_ODO ADD INDEX `Vehicle_MY` (`vehicle_class_er` ASC, `MY` ASC); "
        sql_gui2.MySQL_Docmd(sql)

        ' Each pollutant rate is a zero-mile value plus the odometer in units of 10000 times a
        ' deterioration rate. For example, HC_ZM 2, HC_DR 0.1 and ODO 50000 give 2 + 5*0.1 = 2.5.
        ' Rows with no base_emission_factor entry for the class and MY drop out.
        sql = "Create Table " & database_outputs & ".EmissionRates2_Deterioration ENGINE = MYISAM as " &
                "SELECT e.CY, e.MY, e.Age, e.Fleet_deter, b.vehicle_class, b.HC_ZM+e.ODO/10000*b.HC_DR AS HC_det, b.CO_ZM+e.ODO/10000*b.CO_DR AS CO_det, b.NOX_ZM+e.ODO/10000*b.NOX_DR AS NOX_det, " &
                "b.PM_ZM+e.ODO/10000*b.PM_DR AS PM_det, b.CO2_ZM+e.ODO/10000*b.CO2_DR AS CO2_det FROM " & database_outputs & ".EmissionRates1_ODO e " &
                "INNER JOIN base_emission_factor b ON (e.vehicle_class_er = b.vehicle_class) AND (e.MY = b.MY);"
        sql_gui2.MySQL_Docmd(sql)

        sql = "ALTER TABLE " & database_outputs & ".EmissionRates2_Deterioration ADD INDEX `Vehicle_CY_MY` (`vehicle_class` ASC, `CY` ASC, `MY` ASC); "
        sql_gui2.MySQL_Docmd(sql)

        ' Applies per-pollutant adjustment factors (the *_AF columns) keyed on class, calendar
        ' year and model year. Rows with no reflash entry are lost, so reflash must cover every
        ' class, CY and MY combination that is needed.
        sql = "Create Table " & database_outputs & ".EmissionRates3_Reflash ENGINE = MYISAM as " &
                "SELECT e.CY, e.MY, e.Age, e.Fleet_deter, e.vehicle_class, " &
                "HC_det*HC_AF AS HC_reflash, CO_det*CO_AF AS CO_reflash, PM_det*PM_AF AS PM_reflash, " &
                "NOx_det*NOx_AF AS NOx_reflash, CO2_det*CO2_AF AS CO2_reflash FROM " & database_outputs & ".EmissionRates2_Deterioration e " &
                "INNER JOIN reflash f ON (e.vehicle_class = f.vehicle_class) AND (e.CY = f.Calendar_Year) AND (e.MY = f.Model_Year);"
        sql_gui2.MySQL_Docmd(sql)

        sql = "ALTER TABLE " & database_outputs & ".EmissionRates3_Reflash ADD INDEX `Vehicle_CY_MY` (`vehicle_class` ASC, `CY` ASC, `MY` ASC); "
        sql_gui2.MySQL_Docmd(sql)

        ' Fuel correction factors are keyed by area, and geographic_regions maps the gai to its
        ' fcf_area. The WHERE clause keeps only gai g, so every later table in this method holds a
        ' single gai. Model_Year comes from the fuel table, and it equals the rate MY through the
        ' join.
        sql = "Create Table " & database_outputs & ".EmissionRates4_fcf1 ENGINE = MYISAM as " &
               "SELECT e.CY, g.gai, e.Fleet_deter, e.vehicle_class, f.Model_Year, e.Age, " &
               "HC_reflash*HC_fcf AS HC_fcfed, CO_reflash*CO_fcf AS CO_fcfed, NOX_reflash*NOX_fcf AS NOX_fcfed, " &
                    "PM_reflash*PM_fcf AS PM_fcfed, CO2_reflash*CO2_fcf AS CO2_fcfed " &
               "FROM " & database_outputs & ".EmissionRates3_Reflash e " &
               "INNER JOIN (fuel_correction_factor f INNER JOIN geographic_regions g ON f.Area = g.fcf_area) " &
                    "ON (e.vehicle_class = f.vehicle_class) AND (e.CY = f.Calendar_Year) AND (e.MY = f.Model_Year) " &
               "WHERE (((g.gai)= " & g & "));"
        sql_gui2.MySQL_Docmd(sql)

        sql = "ALTER TABLE " & database_outputs & ".EmissionRates4_fcf1 ADD INDEX `fleet_deter` (`Fleet_deter` ASC); "
        sql_gui2.MySQL_Docmd(sql)

        ' Attaches Inventory_Category through fleet_deter. One fleet_deter shared by several
        ' inventory categories copies its rate rows once per category.
        sql = "Create Table " & database_outputs & ".EmissionRates4_fcf ENGINE = MYISAM as " &
                "SELECT f.*, v.Inventory_Category " &
                "FROM " & database_outputs & ".EmissionRates4_fcf1 f " &
                "INNER JOIN vehicle_fleet_category v ON f.Fleet_deter = v.fleet_deter;"
        sql_gui2.MySQL_Docmd(sql)

        Dim RHA1 As Double
        Dim RHA2 As Double
        Dim RHA3 As Double
        Dim RHA4 As Double

        ' These four coefficients form the cubic in temperature that the humidity statement below
        ' applies for temperatures of 40 and above. Their values are written into the SQL text as
        ' literals.
        RHA1 = -0.09132
        RHA2 = 0.01594
        RHA3 = -0.00029
        RHA4 = 0.00000437

        ' For temperatures of 40 or more, Humidity1 is the humidity times the cubic. Below 40 it
        ' is the humidity times the fixed 0.36196. At temperature 60 the cubic is -0.09132 +
        ' 0.9564 - 1.044 + 0.94392 ≈ 0.765, so humidity 50 gives about 38.25. The join requires
        ' matching gai, month and hour rows in both the temperature and humidity tables.
        sql = "Create Table " & database_outputs & ".EmissionRates10_Humidity ENGINE = MYISAM as " & _
            "SELECT t.gai, t.Month, t.Hour, if(temperature >=40, Humidity*(" & RHA1 & " + " & RHA2 & "*temperature + " & RHA3 & "*power(temperature, 2) + " & RHA4 & "*power(temperature, 3)), humidity*0.36196) As Humidity1 " & _
            "FROM temperature t INNER JOIN humidity_relative h ON (t.gai = h.gai) AND (t.Month = h.Month) AND (t.Hour = h.Hour) " & _
            "WHERE t.gai = " & g & ";"
        sql_gui2.MySQL_Docmd(sql)

        ' Humidity1 is capped at 200, so the correction factor computed next cannot go below 1 -
        ' 0.0026*125 = 0.675.
        sql = "UPDATE " & database_outputs & ".EmissionRates10_Humidity SET Humidity1 = 200 WHERE (((" & database_outputs & ".EmissionRates10_Humidity.Humidity1)>200));"
        sql_gui2.MySQL_Docmd(sql)

        ' With temp fixed at 75, the (temp-75) terms in the next formula are zero. The factor then
        ' reduces to 1 + RHD*(Humidity1 - 75).
        RHD = -0.0026
        temp = 75

        ' RHUM_CF per gai, month and hour. For example, Humidity1 38.25 gives 1 - 0.0026*(38.25 -
        ' 75) ≈ 1.0956, and Humidity1 200 gives 0.675.
        sql = "Create Table " & database_outputs & ".EmissionRates11_Humidity_Factor ENGINE = MYISAM as " & _
            "SELECT gai, Month, Hour, ((1+(-0.0047)*( " & temp & "-75))*(1+" & RHD & "*(Humidity1-75)))/(1+" & RHD & "*( " & temp & "-75)) As RHUM_CF FROM " & database_outputs & ".EmissionRates10_Humidity;"
        sql_gui2.MySQL_Docmd(sql)

        ' original query program: month and hr 
        sql = "Create Table " & database_outputs & ".EmissionRates_month_hr  ENGINE = MYISAM as " _
            & "SELECT s.CY, Inventory_Category, s.gai, s.Model_Year, s.Age, Month, h.hour as Hr, s.speed_bin," _
            & " NOX_speed_correctioned*RHUM_CF as NOx," _
            & "HC_speed_correctioned as HC, CO_speed_correctioned as CO, " _
            & "PM_speed_correctioned as PM, CO2_speed_correctioned as CO2 " _
                   & "FROM " & database_outputs & ".EmissionRates9_speed_correction s " _
                   & "INNER JOIN " & database_outputs & ".EmissionRates11_Humidity_Factor h ON (s.gai = h.gai);"

        ' The join is on gai alone, so each fuel-corrected rate row is repeated for every month
        ' and hour of that gai. Only NOx is multiplied by RHUM_CF. HC, CO, PM and CO2 pass through
        ' unchanged.
        sql = "Create Table " & database_outputs & ".EmissionRates_month_hr  ENGINE = MYISAM as " &
                "SELECT s.CY, s.gai, vehicle_class, s.Model_Year, s.Age, s.Inventory_Category, month, h.hour as Hr, " &
                " NOX_fcfed*RHUM_CF as NOx," &
                "HC_fcfed as HC, CO_fcfed as CO, PM_fcfed as PM, " &
                "CO2_fcfed as CO2 " &
               "FROM " & database_outputs & ".EmissionRates4_fcf s " &
               "INNER JOIN " & database_outputs & ".EmissionRates11_Humidity_Factor h ON (s.gai = h.gai);"
        sql_gui2.MySQL_Docmd(sql)

        sql = "ALTER TABLE " & database_outputs & ".EmissionRates_month_hr ADD INDEX `Fleet_hr` (`Inventory_Category` ASC, `Hr` ASC) ;"
        sql = "ALTER TABLE " & database_outputs & ".EmissionRates_month_hr ADD INDEX `month` (`Month` ASC) ;"

        ' er_running_by_hr is filled in three passes with seasons 'a', 's' and 'w'. The season
        ' column is created from the literal 'a' in the first statement.
        er_running = database_outputs & ".er_running_by_hr"

        ' The annual season averages months 1 to 12 by summing and dividing by 12. If every month
        ' has a factor of 1.05, the result is 12*1.05/12 = 1.05. A missing month lowers the
        ' average, because the divisor stays 12.
        sql = "Create Table " & er_running & " ENGINE = MYISAM as " _
                                & " SELECT e.CY, Inventory_Category, vehicle_class, e.gai, e.Model_Year, e.Age, e.Hr, 'a' as Season," _
                                & " Sum(e.NOx)/12 AS NOx," _
                                & " Sum(e.HC)/12 AS HC," _
                                & " Sum(e.CO)/12 AS CO," _
                                & " Sum(e.PM)/12 AS PM," _
                                & " Sum(e.CO2)/12 AS CO2" _
                                & " FROM " & database_outputs & ".EmissionRates_month_hr e" _
                                & " where e.month<13" _
                                & " GROUP BY e.CY, e.Inventory_Category, vehicle_class, e.gai, e.Model_Year, e.Age, e.Hr, Season;"
        sql_gui2.MySQL_Docmd(sql)

        ' summer season
        sql = "Insert into " & er_running _
            & " (CY, Inventory_Category, vehicle_class, gai,  Model_Year, Age, Hr, season, NOx, HC, CO, PM, CO2)" _
                                & " SELECT e.CY, Inventory_Category, vehicle_class, e.gai, e.Model_Year, e.Age, e.Hr, 's' as Season," _
                                & " Sum(e.NOx) AS NOx," _
                                & " Sum(e.HC) AS HC," _
                                & " Sum(e.CO) AS CO," _
                                & " Sum(e.PM) AS PM," _
                                & " Sum(e.CO2) AS CO2" _
                                & " FROM " & database_outputs & ".EmissionRates_month_hr e" _
                                & " where (e.Month=13)" _
                                & " GROUP BY e.CY, e.Inventory_Category, vehicle_class, e.gai, e.Model_Year, e.Age, e.Hr, season;"
        ' Summer rows come from month 13 only. There is a single month row per key and hour, so
        ' the sum is not divided.
        sql_gui2.MySQL_Docmd(sql)

        ' winter season
        sql = "Insert into " & er_running _
            & " (CY, Inventory_Category, vehicle_class, gai,  Model_Year, Age, Hr, season, NOx, HC, CO, PM, CO2)" _
                                & " SELECT e.CY, Inventory_Category, vehicle_class, e.gai, e.Model_Year, e.Age, e.Hr, 'w' as Season," _
                                & " Sum(e.NOx) AS NOx," _
                                & " Sum(e.HC) AS HC," _
                                & " Sum(e.CO) AS CO," _
                                & " Sum(e.PM) AS PM," _
                                & " Sum(e.CO2) AS CO2" _
                                & " FROM " & database_outputs & ".EmissionRates_month_hr e" _
                                & " where (e.Month=14)" _
                                & " GROUP BY e.CY, e.Inventory_Category, vehicle_class, e.gai, e.Model_Year, e.Age, e.Hr, season;"
        ' Winter rows come from month 14 only and are handled the same way as summer. Months 13
        ' and 14 are kept out of the annual average by the month<13 filter above.
        sql_gui2.MySQL_Docmd(sql)

        ' multiply by hourly temporal fractions
        sql = "Create Table " & database_outputs & ".er_running12  ENGINE = MYISAM as" _
                                & " SELECT e.CY, t.inventory_category, vehicle_class, e.gai, e.Model_Year, e.Age, season," _
                                & " Sum(e.NOx*t.Percentage)/100  AS NOx," _
                                & " Sum(e.PM*t.Percentage)/100  AS PM," _
                                & " Sum(e.CO*t.Percentage)/100  AS CO," _
                                & " Sum(e.HC*t.Percentage)/100  AS HC," _
                                & " Sum(e.CO2*t.Percentage)/100  AS CO2" _
                                & " FROM " & database_outputs & ".er_running_by_hr e" _
                                & " INNER JOIN temporal_hr_d_truck t ON (e.Hr = t.Hour) AND (e.Inventory_Category = t.Inventory_Category)" _
                                & " GROUP BY e.CY, t.inventory_category, vehicle_class, e.gai, e.Model_Year, e.Age, season;"
        ' Collapses the hour dimension with weights from temporal_hr_d_truck. For each key, the
        ' sum of rate times Percentage is divided by 100. With two hours at 60% and 40% and NOx
        ' rates 2 and 3, the result is (120 + 120)/100 = 2.4. If the percentages do not total 100,
        ' the result is scaled accordingly.
        sql_gui2.MySQL_Docmd(sql)

        sql = "ALTER TABLE " & database_outputs & ".er_running12  ADD INDEX `veh_MY` (`Model_Year` ASC, `vehicle_class` ASC) ;"
        sql_gui2.MySQL_Docmd(sql)

        ' The speed correction for each speed bin is a quadratic in Speed_bin_mp: spd2*s² - spd*s
        ' + CON. For example, spd2 0.001, spd 0.05, CON 2 and s 30 give 0.9 - 1.5 + 2 = 1.4. This
        ' table does not depend on year or g.
        sql = "Create Table " & database_outputs & ".EmissionRates6_speed_correction ENGINE = MYISAM as " &
                "SELECT speed_correction.vehicle_class_er, speed_bin.Speed_Bin, speed_bin.Speed, speed_correction.Model_Year, " &
                "HC_spd2*power(Speed_bin_mp, 2)-HC_spd*Speed_bin_mp+HC_CON AS HC_speed_correction, " &
                "CO_spd2*power(Speed_bin_mp, 2)-CO_spd*Speed_bin_mp+CO_CON AS CO_speed_correction, " &
                "NOX_spd2*power(Speed_bin_mp, 2)-NOX_spd*Speed_bin_mp+NOX_CON AS NOX_speed_correction, " &
                "PM_spd2*power(Speed_bin_mp, 2)-PM_spd*Speed_bin_mp+PM_CON AS PM_speed_correction, " &
                "CO2_spd2*power(Speed_bin_mp, 2)-CO2_spd*Speed_bin_mp+CO2_CON AS CO2_speed_correction " &
                "FROM speed_correction INNER JOIN speed_bin ON speed_correction.SPEED=speed_bin.Speed;"
        sql_gui2.MySQL_Docmd(sql)

        sql = "ALTER TABLE " & database_outputs & ".EmissionRates6_speed_correction ADD INDEX `Vehicle_MY` (`vehicle_class_er` ASC, Model_Year ASC); "
        sql_gui2.MySQL_Docmd(sql)


        er_running_by_spd = database_outputs & ".er_running_by_spd"

        ' Each seasonal rate row is repeated once per speed bin for its model year and vehicle
        ' class and multiplied by that bin's correction. The result is the rate table that
        ' running_ei_by_spd joins with the speed-binned activity.
        sql = "Create Table " & er_running_by_spd & " ENGINE = MYISAM as " &
               "SELECT e.CY, e.gai, Inventory_Category, e.Model_Year, e.Age, s.Speed_Bin, season, " &
               "HC*HC_speed_correction as HC, CO*CO_speed_correction as CO, NOX*NOX_speed_correction as NOX, " &
               "PM*PM_speed_correction as PM, CO2*CO2_speed_correction as CO2 " &
               "FROM " & database_outputs & ".er_running12 e INNER JOIN " & database_outputs & ".EmissionRates6_speed_correction s " &
               "ON (e.Model_Year = s.Model_Year) AND (e.vehicle_class = s.vehicle_class_er);"
        sql_gui2.MySQL_Docmd(sql)

        ' The ei_running index lists the same columns that running_ei_by_spd uses to join with the
        ' activity table.
        sql = "ALTER TABLE " & database_outputs & ".er_running_by_spd ADD INDEX `ei_running` (`CY` ASC, `gai` ASC, `Inventory_Category` ASC, `Model_Year` ASC, `Age` ASC, `Speed_Bin` ASC) ;"
        sql_gui2.MySQL_Docmd(sql)


        ' Every intermediate is dropped again. er_running_by_spd is not in this list and so
        ' survives for running_ei_by_spd.
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates1_ODO;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates2_Deterioration;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates3_Reflash;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".vehicle_fleet_spd;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates4_fcf;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates4_fcf1;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates6_speed_correction;"
        sql_gui2.MySQL_Docmd(sql)

        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates7_speed_correction;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".speed_cy_hr;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates12_speed_correction;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates9_speed_correction;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates10_Humidity;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates11_Humidity_Factor;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates_w;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates_w2;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates_Month;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".EmissionRates_month_hr;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".emission_rates_hr;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".er_running_by_hr;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".er_running_by_month;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".er_running12;"
        sql_gui2.MySQL_Docmd(sql)

    End Sub
    ''' <summary>
    ''' Builds vmt_pop_&lt;scene&gt;_gai_spd for calendar year i and gai g. It spreads VMT and
    ''' pop_ca from vmt_pop_&lt;scene&gt;_gai first over hours and then over speed bins.
    ''' vmt_pop_ab2gai_avg_scenario must have created the _gai table first. running_ei_by_spd reads
    ''' the result with matching keys.
    ''' </summary>
    Public Sub vmt_pop2_spd(scene As String, i As Integer, g As Integer)
        Dim sql_gui2 As procedure_gui = New procedure_gui
        Dim vmt_pop_aps As String

        Dim vmt_pop_ab2gai As String = database_outputs & ".vmt_pop_" & scene & "_gai"
        Dim vmt_pop_ab2gai_temp As String = database_outputs & ".vmt_pop_" & scene & "_gai_spd"
        Dim vmt_pop_ab2gai_hr As String
        vmt_pop_ab2gai_hr = database_outputs & ".vmt_pop_" & scene & "_gai_hr"

        ' Each input lookup table is indexed on its join columns only when that index is missing,
        ' so repeated calls do not fail.
        If Not sql_gui2.index_exist("temporal_hr_d_truck", "fleet") Then
            sql = "ALTER TABLE `temporal_hr_d_truck` ADD INDEX `fleet` (`inventory_category` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
        End If
        If Not sql_gui2.index_exist("speed_cy", "index") Then
            sql = "ALTER TABLE `speed_cy` ADD INDEX `index` (`GAI` ASC, `speed_cy` ASC, `vehicle_class_spd` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
        End If
        If Not sql_gui2.index_exist("speed_cy_gai_hr", "index") Then
            sql = "ALTER TABLE `speed_cy_gai_hr` ADD INDEX `index` (`gai` ASC, `cy` ASC, `vehicle_class_spd` ASC, `period_code` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
        End If

        If Not sql_gui2.index_exist("speed_profile", "index") Then
            sql = "ALTER TABLE `speed_profile` ADD INDEX `index` (`GAI` ASC, `vehicle_class_spd` ASC, `calendar_year` ASC, `period_code` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
        End If

        ' speed_cy_hr is rebuilt on every call because it is filtered to a single year and gai.
        sql = "DROP Table IF EXISTS " & database_outputs & ".speed_cy_hr;"
        sql_gui2.MySQL_Docmd(sql)

        ' Gives the speed-bin distribution for each vehicle speed class and hour in year i.
        ' speed_cy maps calendar year i to the profile year speed_cy, and speed_cy_gai_hr maps
        ' each hour to a period code whose profile supplies the bin percentages.
        sql = "Create Table " & database_outputs & ".speed_cy_hr ENGINE = MYISAM as " &
               "SELECT s.gai, s.Vehicle_Class_spd, c.CY, h.Hr,s.Speed_Bin, s.Percentage " &
               "FROM speed_cy_gai_hr h INNER JOIN (speed_profile s INNER JOIN speed_cy c " &
               "ON (s.gai = c.gai) AND (s.Vehicle_Class_spd = c.Vehicle_Class_spd) AND (s.Calendar_Year = c.speed_cy)) " &
               "ON (h.gai = s.gai) AND (h.cy = s.Calendar_Year) AND (h.Period_Code = s.Period_Code) AND (h.Vehicle_Class_spd = c.Vehicle_Class_spd) " &
                "Where c.cy = " & i & " and s.gai = " & g & ";"
        sql_gui2.MySQL_Docmd(sql)

        sql = "select * from information_schema.statistics where table_name = 'speed_cy_hr' and index_name = 'index' and table_schema = '" & database_outputs & "';"
        If Not sql_gui2.component_exist(sql) Then
            sql = "ALTER TABLE " & database_outputs & ".speed_cy_hr ADD INDEX `index` (`vehicle_class_spd` ASC, `gai` ASC, `cy` ASC, `hr` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)

        End If

        ' vmt and population will not be affected by speed bin
        sql = "DROP Table IF EXISTS " & database_outputs & ".vmt_pop_temp;"
        sql_gui2.MySQL_Docmd(sql)
        ' Splits each activity row into hours using the fleet's hourly percentages. For example,
        ' VMT 1000 with 5% in hour 8 gives 50 for that hour, and pop_ca is split the same way.
        ' Only rows for year i and gai g are kept.
        sql = " Create Table " & database_outputs & ".vmt_pop_temp ENGINE = MYISAM as " &
               "SELECT v.CY, v.Fleet, v.Air_Basin, v.gai, v.MY, v.er_my, v.Age, h.Hour, " &
               "v.pm_control, v.pop_ca*h.percentage/100 pop_ca, v.vmt*h.percentage/100 vmt  FROM " & vmt_pop_ab2gai & " v " &
               "INNER JOIN temporal_hr_d_truck h ON v.Fleet = h.inventory_category " &
               "Where  v.cy = " & i & " and v.gai = " & g & ";"
        sql_gui2.MySQL_Docmd(sql)

        sql = "DROP Table IF EXISTS " & vmt_pop_ab2gai_hr & ";"
        sql_gui2.MySQL_Docmd(sql)
        ' Adds vehicle_class_spd, which is the key into the speed distributions built above.
        ' Fleets that are missing from vehicle_fleet_category drop out.
        sql = "Create Table " & vmt_pop_ab2gai_hr & " ENGINE = MYISAM as " &
                      "SELECT v.*, f.vehicle_class_spd  FROM " & database_outputs & ".vmt_pop_temp v " &
                     "INNER JOIN vehicle_fleet_category f ON  v.Fleet = f.Inventory_Category;"
        sql_gui2.MySQL_Docmd(sql)

        ' The existence check uses the bare table name vmt_pop_<scene>_gai_hr with
        ' database_outputs as the schema, which is how information_schema stores it.
        sql = "select * from information_schema.statistics where table_name = 'vmt_pop_" & scene & "_gai_hr' and index_name = 'index' and table_schema = '" & database_outputs & "';"
        If Not sql_gui2.component_exist(sql) Then
            sql = "ALTER TABLE " & vmt_pop_ab2gai_hr & " ADD INDEX `index` (`vehicle_class_spd` ASC, `gai` ASC, `cy` ASC, `hour` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
        End If


        sql = "DROP Table IF EXISTS " & vmt_pop_ab2gai_temp & ";"
        sql_gui2.MySQL_Docmd(sql)
        ' Weights each hourly row by its hour's speed-bin Percentage divided by 100, then sums
        ' over hours. For example, hour 8 VMT 50 with bin 30 at 20% adds 10 to that bin. Because
        ' hour is not in the GROUP BY, each output row is a daily total per speed bin.
        sql = " Create Table " & vmt_pop_ab2gai_temp & " ENGINE = MYISAM as " & "SELECT v.CY, v.Fleet, v.Air_Basin, v.gai, v.MY, v.er_my, v.Age," &
        " v.pm_control, s.speed_bin, sum(vmt*Percentage)/100 vmt, sum(pop_ca*Percentage)/100 pop_ca " &
        "FROM " & vmt_pop_ab2gai_hr & " v INNER JOIN " & database_outputs &
        ".speed_cy_hr s ON (v.vehicle_class_spd = s.Vehicle_Class_spd) and (v.CY = s.CY) " &
        "AND (v.gai = s.gai) AND (v.hour = s.hr) group by v.CY, v.Fleet, v.Air_Basin, v.gai, v.MY, v.er_my, v.Age, v.pm_control, s.speed_bin;"
        sql_gui2.MySQL_Docmd(sql)


        ' The index ei_running lists the join keys used by running_ei_by_spd: CY, fleet, gai,
        ' er_my, age and speed bin.
        sql = "ALTER TABLE " & vmt_pop_ab2gai_temp & " ADD INDEX `ei_running` (`CY` ASC, `Fleet` ASC, `gai` ASC, `er_my` ASC, `Age` ASC, `speed_bin` ASC) ;"
        sql_gui2.MySQL_Docmd(sql)
        ' The hourly intermediates and speed_cy_hr are dropped after the speed-binned table has
        ' been built from them.
        sql = "DROP Table IF EXISTS " & database_outputs & ".speed_cy_hr;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & database_outputs & ".vmt_pop_temp;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & vmt_pop_ab2gai_hr & ";"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & vmt_pop_ab2gai_temp & ";"
    End Sub
    ''' <summary>
    ''' Combines er_running_by_spd with vmt_pop_&lt;scene&gt;_gai_spd into the running inventory
    ''' ei_running_by_spd. It can write that table to a CSV file and to a per-gai server table, and
    ''' it appends summary rows to emfac_hd_ei_output_summary. cy and gai are used only in output
    ''' file and table names, because both input tables already hold a single year and gai.
    ''' </summary>
    Sub running_ei_by_spd(scene As String, cy As Integer, gai As Integer)
        Dim sql_gui2 As procedure_gui = New procedure_gui
        Dim append_file As String
        Dim save_sql As String
        Dim ei_running_by_spd As String
        Dim ei_running_by_spd_temp1 As String
        Dim ei_running_by_spd_temp2 As String
        Dim ei_running_by_spd_temp3 As String
        Dim ei_running_by_spd_water As String
        Dim er_ab2er_ab As String
        Dim vmt_pop_ab2gai As String
        Dim no_scenario As String
        Dim veh_subset_sql As String
        Dim veh_subset_tbl As String
        Dim my_sql As String
        Dim er_running_by_spd As String
        Dim index_col As String
        Dim sql_column_next_header As String
        Dim oper_day As String
        Dim my_header As String = ""


        ei_running_by_spd = database_outputs & ".ei_running_by_spd"
        ei_running_by_spd_temp1 = database_outputs & ".ei_running_by_spd_temp1"
        ei_running_by_spd_temp2 = database_outputs & ".ei_running_by_spd_temp2"
        ei_running_by_spd_temp3 = database_outputs & ".ei_running_by_spd_temp3"
        er_running_by_spd = database_outputs & ".er_running_by_spd"

        ' This is the speed-binned activity that vmt_pop2_spd builds. It must exist for the same
        ' scene, cy and gai.
        vmt_pop_ab2gai = database_outputs & ".vmt_pop_" & scene & "_gai_spd"

        sql = "DROP Table IF EXISTS " & ei_running_by_spd_temp1 & ";"
        sql_gui2.MySQL_Docmd(sql) 'Execute

        ' Mass is VMT times the rate divided by 907184.74, then divided by operation_day, and vmt
        ' is divided the same way while pop_ca is not. pm_control multiplies PM, CO and HC but not
        ' NOx or CO2. For example, VMT 1,000,000, NOx rate 9.0718474 and operation_day 10 give
        ' 10/10 = 1. The shared strings season_sql_annual, season_sql_summer and season_sql_winter
        ' are appended after "where" and together must form its condition.
        sql = "Create Table " & ei_running_by_spd_temp1 & " ENGINE = MYISAM as " _
            & "SELECT e.CY, e.gai, v.fleet, v.MY, v.er_MY, e.speed_bin, season, pm_control, " _
            & "pop_ca, v.vmt/operation_day vmt, v.VMT*e.Nox/907184.74/operation_day as NOx," _
            & " v.VMT*e.PM/907184.74*pm_control/operation_day as PM," _
            & " v.VMT*e.CO/907184.74*pm_control/operation_day as CO, v.VMT*e.HC/907184.74" _
            & "*pm_control/operation_day as HC, v.VMT*e.CO2/907184.74/operation_day as CO2 " _
             & "FROM (" & er_running_by_spd & " e INNER JOIN operation_day O ON e.inventory_category = O.fleet) " _
           & "INNER JOIN " & vmt_pop_ab2gai & " v ON (e.Age = v.Age) AND " _
           & "(e.Model_Year = v.er_MY) AND (e.gai = v.gai) AND (e.inventory_category = v.Fleet) " _
            & "AND (e.CY = v.CY) AND (e.speed_bin = v.speed_bin) where" _
            & season_sql_annual _
            & season_sql_summer _
            & season_sql_winter & ";"
        sql_gui2.MySQL_Docmd(sql)
        ' CO2 is raised by 2% on rows whose pm_control is exactly 0.15. The same rule is applied
        ' to idle rows in idle_ei.
        sql = "UPDATE " & ei_running_by_spd_temp1 & "  SET CO2= CO2*1.02 where pm_control = 0.15;"
        sql_gui2.MySQL_Docmd(sql)
        ' Handles pending window messages between the long queries, so the interface stays
        ' responsive when this runs on the UI thread.
        Application.DoEvents()

        sql = "DROP Table IF EXISTS " & ei_running_by_spd_temp2 & ";"
        sql_gui2.MySQL_Docmd(sql)

        ' Adds area and SOx. The sulfur ppm is found through the gai's fcf_area and the cy_sulfur
        ' that year_range assigns to CY. For CO2 3.1445 and 15 ppm, SOx = 1*15/1000000*2 =
        ' 0.00003. Rows whose gai or year has no sulfur match are dropped.
        sql = "Create Table " & ei_running_by_spd_temp2 & " ENGINE = MYISAM as " &
            "SELECT g.area, e.*, e.CO2/3.1445*s.sulfur_ppm/1000000*2 SOx" &
            " from ((sulfur_content s INNER JOIN geographic_regions g ON s.fcf_area = g.FCF_area)" &
            " INNER JOIN  " & ei_running_by_spd_temp1 & " e ON g.gai = e.gai) INNER JOIN year_range" &
            " ON (year_range.Year = e.CY)  And (s.CY_sulfur = year_range.cy_sulfur);"
        sql_gui2.MySQL_Docmd(sql)

        sql = "DROP Table IF EXISTS " & ei_running_by_spd_temp3 & ";"
        sql_gui2.MySQL_Docmd(sql)
        ' Derives output species from the base pollutants with fixed factors: PM2_5 is PM*0.92,
        ' TOG is HC*1.4417, ROG is HC*1.2664 and Fuel_DSL is CO2*0.09. It also labels fuel as
        ' 'DSL' and attaches the EMFAC2007_category of each fleet.
        sql = "Create Table " & ei_running_by_spd_temp3 & " ENGINE = MYISAM as" &
            " SELECT e.area, e.gai, e.CY CalYr, e.fleet Veh2011, v.EMFAC2007_category Veh2007, " &
            " e.season, e.speed_bin, 'DSL' fuel, e.er_MY MdlYr, e.pop_ca, e.vmt, e.NOx, e.PM PM10," &
            " e.PM*0.92 PM2_5, e.HC*1.4417 TOG, e.HC*1.2664 ROG, e.CO, e.CO2, e.SOx, e.CO2*0.09" &
            " Fuel_DSL from vehicle_fleet_category v INNER JOIN  " & ei_running_by_spd_temp2 & " e" &
            " ON (v.inventory_category = e.fleet);"
        sql_gui2.MySQL_Docmd(sql)

        sql = "DROP Table IF EXISTS " & ei_running_by_spd & ";"
        sql_gui2.MySQL_Docmd(sql)
        ' emfac_cat is pasted in as both the Veh column and a GROUP BY term. It must therefore be
        ' an expression that is valid against the temp3 columns, and it decides whether fleets are
        ' merged. Speed bins stay separate here.
        sql = "Create Table " & ei_running_by_spd & " ENGINE = MYISAM as SELECT 'RUNEX'" _
                                  & " as Process, e.area, e.gai, e.CalYr, e.season, " & emfac_cat & " Veh, " _
                                  & " e.fuel, e.MdlYr, e.speed_bin, sum(e.pop_ca) pop_CA, sum(e.vmt) vmt, sum(e.NOx) NOx, sum(e.PM10) PM10, " _
                                  & "sum(e.PM2_5) PM2_5, sum(e.TOG) TOG, sum(e.ROG) ROG, sum(e.CO) CO, sum(e.CO2) CO2," _
                                  & " sum(e.SOx) SOx, sum(e.Fuel_DSL) Fuel_DSL from " & ei_running_by_spd_temp3 & " e" _
                                  & " group by e.area, e.gai,  e.CalYr, " _
                                  & emfac_cat _
                                  & ", e.season, e.speed_bin, e.fuel, e.MdlYr;"

        sql_gui2.MySQL_Docmd(sql) 'Execute

        If save2folder Then
            If output_by_spd Then
                ' The file name carries gai and cy, for example
                ' emfac_hd_output_gai_5_cy_2012_by_spd.csv.
                no_scenario = "emfac_hd_output_gai_" & gai.ToString & "_cy_" & cy.ToString & "_by_spd.csv"
                save_sql = savepath & "\" & no_scenario
                ' Backslashes and single quotes are doubled so that the path survives as a MySQL
                ' string literal. INTO OUTFILE writes the file on the database server's file
                ' system and fails if the file already exists.
                save_sql = Replace(save_sql, "\", "\\")
                save_sql = Replace(save_sql, "'", "''")
                ' The literal header row is joined to the data with UNION. Its 20 names must match
                ' the 20 columns of ei_running_by_spd in order.
                sql = "SELECT 'Process', 'Area', 'GAI', 'CalYr', 'Season', 'Veh', 'Fuel', " _
                                  & "'MdlYr', 'Speed_bin', 'Pop_CA', 'VMT', 'NOx', 'PM10', 'PM2_5', 'TOG', 'ROG', 'CO', 'CO2', " _
                                  & "'SOx', 'Fuel_DSL' UNION SELECT * FROM " & ei_running_by_spd & " INTO OUTFILE '" & save_sql & "' " _
                                  & "FIELDS TERMINATED BY ',';"
                sql_gui2.MySQL_Docmd(sql) 'Execute
            End If
        End If

        If save2server Then
            ' Rows are appended to a per-gai table. That table must already exist with the same
            ' column order as ei_running_by_spd, because SELECT * is used.
            tablename = database_outputs & ".emfac_hd_ei_output_by_spd_gai_" & gai.ToString
            sql = "Insert into " & tablename & "  SELECT * from " & ei_running_by_spd & " ;" ' save to individual running table , first time
            sql_gui2.MySQL_Docmd(sql)

        End If

        ' The process label is 'RUNEX' when ei_by_process is set and 'All' otherwise. When
        ' ei_by_my is off, MdlYr becomes the literal 'All' and model year is left out of the
        ' grouping.
        veh_subset_sql = ""
        my_sql = ""
        my_header = ""
        If ei_by_process = True Then
            veh_subset_sql = "'RUNEX'"
        Else
            veh_subset_sql = "'All'"
        End If
        If ei_by_my = True Then
            my_sql = "e.MdlYr"
            my_header = ", e.MdlYr"
        Else
            my_sql = "'All' as MdlYr"
            my_header = ""
        End If
        tablename = database_outputs & ".emfac_hd_ei_output_summary"

        ' Speed bins are summed away here. With the 'All' label, these rows later merge with the
        ' idle and wear rows in ei_sum_export_gai_cy.
        sql = "Insert into " & tablename _
         & " (Process, Area, GAI, CalYr, Season, Veh, Fuel, " _
         & " MdlYr, pop_CA, VMT, NOx, PM10, PM2_5, TOG, ROG, CO, CO2, SOx, " _
         & "Fuel_DSL) SELECT " & veh_subset_sql & " as Process, e.area, e.gai, e.CalYr," _
         & " e.season, e.Veh, e.fuel, " & my_sql & ", sum(pop_CA) Pop_CA, sum(e.vmt) vmt," _
         & " sum(e.NOx) NOx, sum(e.PM10) PM10, sum(e.PM2_5) PM2_5, sum(e.TOG) TOG, sum(e.ROG) ROG," _
         & " sum(e.CO) CO, sum(e.CO2) CO2, sum(e.SOx) SOx, sum(e.Fuel_DSL) Fuel_DSL from " & ei_running_by_spd & " e" _
         & " group by e.area, e.gai,  e.CalYr, e.season, e.fuel, Veh" & my_header & ";"
        sql_gui2.MySQL_Docmd(sql)

        ' Only the three temp tables are dropped. ei_running_by_spd is kept until the next call
        ' rebuilds it.
        sql = "DROP Table IF EXISTS " & ei_running_by_spd_temp1 & ";"
        sql_gui2.MySQL_Docmd(sql) 'Execute
        sql = "DROP Table IF EXISTS " & ei_running_by_spd_temp2 & ";"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP Table IF EXISTS " & ei_running_by_spd_temp3 & ";"
        sql_gui2.MySQL_Docmd(sql)
    End Sub

    ''' <summary>
    ''' Builds er_idle, the idle emission rates per vehicle class, model year and season,
    ''' fuel-corrected for calendar year cy and gai gai. idle_ei reads it.
    ''' </summary>
    Sub idle_er(cy As Integer, gai As Integer)
        Dim sql_gui2 As procedure_gui = New procedure_gui
        Dim idle_ef As String = "idle_emission_factor"

        ' The intermediates and er_idle are all dropped first, because each is recreated with
        ' CREATE TABLE below.
        sql = "DROP TABLE IF EXISTS " & database_outputs & ".EmissionRatesHighIdle_winter;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP TABLE IF EXISTS " & database_outputs & ".EmissionRatesHighIdle_summer;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP TABLE IF EXISTS " & database_outputs & ".er_idle_1;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP TABLE IF EXISTS " & database_outputs & ".er_idle;"
        sql_gui2.MySQL_Docmd(sql)

        ' Winter rates are the base idle rates times the winter correction factors (*_ICF) for
        ' each vehicle class. Classes that have no Winter row in idle_factor drop out.
        sql = "Create Table " & database_outputs & ".EmissionRatesHighIdle_winter ENGINE = MYISAM as " & _
            " SELECT f.Season, e.vehicle_class_Abb, e.Model_Year, e.MY_Range, HC_IDLE*HC_ICF as HC_winter, " & _
            "CO_IDLE*CO_ICF as CO_winter, NOX_IDLE*NOX_ICF as NOX_winter, PM_IDLE*PM_ICF as PM_winter, " & _
            "CO2_IDLE*CO2_ICF as CO2_winter FROM " & idle_ef & " e INNER JOIN idle_factor f " & _
            "ON e.vehicle_class_Abb = f.vehicle_class_Abb WHERE (((f.Season)='Winter'));"
        sql_gui2.MySQL_Docmd(sql)

        ' Summer rates are computed the same way as winter, using the factors from idle_factor's
        ' Summer rows.
        sql = "Create Table " & database_outputs & ".EmissionRatesHighIdle_summer ENGINE = MYISAM  as " & _
         "SELECT f.Season, e.vehicle_class_Abb, e.Model_Year, e.MY_Range, HC_IDLE*HC_ICF as HC_summer, " & _
            "CO_IDLE*CO_ICF as CO_summer, NOX_IDLE*NOX_ICF as NOX_summer, PM_IDLE*PM_ICF as PM_summer, " & _
            "CO2_IDLE*CO2_ICF as CO2_summer FROM " & idle_ef & " e INNER JOIN idle_factor f " & _
            "ON e.vehicle_class_Abb = f.vehicle_class_Abb WHERE (((f.Season)='Summer'));"
        sql_gui2.MySQL_Docmd(sql)

        ' The annual rate weights the base rate by 0.61 and the seasonal rates by 0.39, split 0.58
        ' summer and 0.42 winter. For example, base 10, summer 12 and winter 8 give 6.1 +
        ' 0.39*(6.96 + 3.36) = 10.1248. trim('a') simply yields the text 'a'.
        sql = "Create Table " & database_outputs & ".er_idle_1 ENGINE = MYISAM  as " & _
         "SELECT e.vehicle_class_Abb, e.Fuel_Type, e.Model_Year, e.MY_Range, trim('a') as season," & _
         " HC_IDLE*0.61+0.39*(0.58*HC_Summer+0.42*HC_winter) As HC," & _
         " CO_IDLE*0.61+0.39*(0.58*CO_Summer+0.42*CO_winter) as CO," & _
         " NOX_IDLE*0.61+0.39*(0.58*NOX_Summer+0.42*NOX_winter) as NOx," & _
         " PM_IDLE*0.61+0.39*(0.58*PM_Summer+0.42*PM_winter) as PM," & _
         " CO2_IDLE*0.61+0.39*(0.58*CO2_Summer+0.42*CO2_winter) as CO2 FROM (" & idle_ef & " e INNER JOIN " & database_outputs & ".EmissionRatesHighIdle_summer s" & _
         " ON (e.Model_Year = s.Model_Year) AND (e.vehicle_class_Abb = s.vehicle_class_Abb))" & _
         " INNER JOIN " & database_outputs & ".EmissionRatesHighIdle_winter w" & _
         " ON (s.Model_Year = w.Model_Year) AND (s.vehicle_class_Abb = w.vehicle_class_Abb);"
        sql_gui2.MySQL_Docmd(sql)

        ' Summer rows use 0.61 times the base rate plus 0.39 times the summer rate. For base 10
        ' and summer 12 this gives 10.78.
        sql = "INSERT INTO " & database_outputs & ".er_idle_1 ( vehicle_class_Abb, Fuel_Type," & _
            " Model_Year, MY_Range, season, HC, CO, NOx, PM, CO2 ) " & _
        "SELECT e.vehicle_class_Abb, e.Fuel_Type, e.Model_Year, e.MY_Range," & _
        " trim('s') as season, HC_IDLE*0.61+0.39*HC_Summer As HC," & _
         " CO_IDLE*0.61+0.39*CO_Summer as CO," & _
         " NOX_IDLE*0.61+0.39*NOX_Summer as NOx," & _
         " PM_IDLE*0.61+0.39*PM_Summer as PM," & _
         " CO2_IDLE*0.61+0.39*CO2_Summer as CO2 FROM (" & idle_ef & " e INNER JOIN " & database_outputs & ".EmissionRatesHighIdle_summer s" & _
         " ON (e.Model_Year = s.Model_Year) AND (e.vehicle_class_Abb = s.vehicle_class_Abb));"
        sql_gui2.MySQL_Docmd(sql)

        ' Winter rows use the winter rate in the same weighting. For base 10 and winter 8 this
        ' gives 9.22.
        sql = "INSERT INTO " & database_outputs & ".er_idle_1 ( vehicle_class_Abb, Fuel_Type," & _
            " Model_Year, MY_Range, season, HC, CO, NOx, PM, CO2 ) " & _
        "SELECT e.vehicle_class_Abb, e.Fuel_Type, e.Model_Year, e.MY_Range," & _
        " trim('w') as season, HC_IDLE*0.61+0.39*HC_winter As HC," & _
         " CO_IDLE*0.61+0.39*CO_winter as CO," & _
         " NOX_IDLE*0.61+0.39*NOX_winter as NOx," & _
         " PM_IDLE*0.61+0.39*PM_winter as PM," & _
         " CO2_IDLE*0.61+0.39*CO2_winter as CO2 FROM (" & idle_ef & " e INNER JOIN " & database_outputs & ".EmissionRatesHighIdle_winter w" & _
         " ON (e.Model_Year = w.Model_Year) AND (e.vehicle_class_Abb = w.vehicle_class_Abb));"
        sql_gui2.MySQL_Docmd(sql)

        ' Fuel correction is matched on class and model year and filtered to calendar year cy and
        ' gai gai. After this step every er_idle row carries that single CY and gai.
        sql = "Create Table " & database_outputs & ".er_idle ENGINE = MYISAM as SELECT " _
            & "f.calendar_year CY, g.gai, e.vehicle_class_Abb, e.Fuel_Type, e.Model_Year, e.MY_Range, e.season," _
            & " HC*HC_fcf AS HC, CO*CO_fcf AS CO, NOX*NOX_fcf AS NOX," _
            & " PM*PM_fcf AS PM, CO2*CO2_fcf AS CO2" _
            & " FROM " & database_outputs & ".er_idle_1 e" _
            & " INNER JOIN (fuel_correction_factor f INNER JOIN geographic_regions g" _
               & " ON f.Area = g.fcf_area) ON (e.vehicle_class_abb = f.vehicle_class)" _
                & " AND (e.Model_Year = f.Model_Year) " _
             & " Where f.calendar_year = " & cy & " and g.gai = " & gai & ";"

        sql_gui2.MySQL_Docmd(sql)

        sql = "ALTER TABLE " & database_outputs & ".er_idle ADD INDEX `idel_index` (`vehicle_class_Abb` ASC, `Model_Year` ASC, `CY` ASC, `gai` ASC ) ;"
        sql_gui2.MySQL_Docmd(sql)


        ' The seasonal intermediates are dropped, and er_idle is kept for idle_ei.
        sql = "DROP TABLE IF EXISTS " & database_outputs & ".EmissionRatesHighIdle_winter;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP TABLE IF EXISTS " & database_outputs & ".EmissionRatesHighIdle_summer;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "DROP TABLE IF EXISTS " & database_outputs & ".er_idle_1;"
        sql_gui2.MySQL_Docmd(sql)

    End Sub
    ''' <summary>
    ''' Builds ei_idle, the idle inventory for one cy and gai, from vmt_pop_&lt;scenario&gt;_gai and
    ''' er_idle. It combines three sources: idle-hour rows for classes other than T7, port rows, and
    ''' T7 rows looked up by year ranges. From 2008 on it adds rows from sleeper population. It
    ''' finishes by appending a summary row set to emfac_hd_ei_output_summary.
    ''' </summary>
    Public Sub idle_ei(scenario As String, cy As Integer, gai As Integer)
        Dim sql_gui2 As procedure_gui = New procedure_gui
        Dim no_scenario As String
        Dim append_file As String
        Dim ei_idle_pop_er As String
        Dim ei_idle_tmp1 As String
        Dim ei_idle_tmp2 As String
        Dim ei_idle_tmp3 As String
        Dim ei_idle As String
        Dim ei_idle_aps As String
        Dim idle_er As String
        Dim idle_ef As String
        Dim my_header As String
        Dim veh_subset_sql As String
        Dim veh_subset_tbl As String
        Dim season_sql As String
        Dim season_sql_sum As String
        Dim season_sql_win As String
        Dim my_sql As String
        Dim sql_column_next_header As String

        ' Indexes year_range on Year when needed, because several joins below look up CY and model
        ' year there.
        If Not sql_gui2.index_exist("year_range", "cy") Then
            sql = "ALTER TABLE `year_range` ADD INDEX `cy` (`Year` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
        End If


        ei_idle_pop_er = database_outputs & ".ei_idle_pop_er"
        ei_idle = database_outputs & ".ei_idle"
        ei_idle_aps = database_outputs & ".ei_idle_aps"

        ' Empties an existing ei_idle before it is dropped and rebuilt.
        If sql_gui2.Table_exist(ei_idle) Then
            sql = "Truncate table " & ei_idle & ";"
            sql_gui2.MySQL_Docmd(sql)
        End If

        sql = "DROP Table IF EXISTS " & ei_idle_pop_er & ";"
        sql_gui2.MySQL_Docmd(sql)
        ' Pairs each population row with its idle rates on er_MY, CY and gai, and matches the rate
        ' class to the fleet through vehicle_fleet_category. pm_control scales HC, CO and pm but
        ' not NOx or CO2. Because er_idle holds only the requested cy and gai, the join also
        ' limits the activity to them.
        sql = "Create Table " & ei_idle_pop_er & " ENGINE = MYISAM as SELECT v.CY, v.Fleet Veh2011, " _
                    & "f.EMFAC2007_category Veh2007, v.gai, v.er_MY MdlYr, e.season, v.pop_ca, pm_control," _
                    & " e.HC*pm_control as HC, e.CO*pm_control as CO, e.NOx, e.pm *pm_control as pm, e.CO2 " _
                    & "FROM vehicle_fleet_category f INNER JOIN (" _
                    & database_outputs & ".vmt_pop_" & scenario & "_gai v" _
                    & " INNER JOIN " & database_outputs & ".er_idle e ON v.er_MY = e.Model_Year and" _
                & " v.CY = e.CY  and v.GAI = e.GAI) ON (e.vehicle_class_Abb = f.Vehicle_class_ER) AND" _
                & " (f.Inventory_Category = v.Fleet);"
        sql_gui2.MySQL_Docmd(sql)

        ' CO2 gets the same 2% increase for pm_control 0.15 that running_ei_by_spd applies to
        ' running rows.
        sql = "UPDATE " & ei_idle_pop_er & "  SET CO2= CO2*1.02 where pm_control = 0.15;"
        sql_gui2.MySQL_Docmd(sql)

        sql = "ALTER TABLE " & ei_idle_pop_er & " ADD INDEX `fleet` (`Veh2011` ASC) ;"
        sql_gui2.MySQL_Docmd(sql)

        sql = "DROP Table IF EXISTS " & ei_idle & ";"
        sql_gui2.MySQL_Docmd(sql)
        ' Idle mass is population times the rate times idle hours divided by 907184.74. For
        ' example, pop_ca 100, HC 9.0718474 and hr 2 give 0.002. T7 idle classes are excluded here
        ' and are added separately below. sox briefly holds the CO2 rate until the sulfur update
        ' replaces it.
        sql = "Create Table " & ei_idle & " ENGINE = MYISAM as " _
                              & " SELECT p.CY, Veh2011, Veh2007, p.gai, p.MdlYr, p.season, p.pop_ca, p.pop_ca*p.HC*h.hr/907184.74 HC, " _
                              & " p.pop_ca*p.CO*h.hr/907184.74 CO, p.pop_ca*p.NOx*h.hr/907184.74 NOx, p.pop_ca*p.pm*h.hr/907184.74 PM, p.pop_ca*p.CO2*h.hr/907184.74 CO2, p.CO2 as sox " _
                              & "FROM (vehicle_fleet_category v" _
                              & " INNER JOIN " & ei_idle_pop_er & " p  ON v.Inventory_Category = p.Veh2011)" _
                              & " INNER JOIN idle_hour h  ON v.inventory_category_idle = h.vehicle_class" _
                              & " WHERE (((h.vehicle_class) <> 'T7')); "
        sql_gui2.MySQL_Docmd(sql)

        sql = "ALTER TABLE " & ei_idle_pop_er & " ADD INDEX `idle_port` (`Veh2011` ASC, `CY` ASC) ;"
        sql_gui2.MySQL_Docmd(sql)


        ' Adds port idle for fleets that are listed in idle_time_port. The year is mapped through
        ' year_range.idle_port_cy, and Veh2007 is forced to 'HHDT'. These rows are added on top of
        ' the non-T7 rows above.
        sql = "INSERT INTO " & ei_idle & " ( CY, Veh2011, Veh2007, gai, MdlYr, season," _
            & " pop_ca, HC, CO, NOx, PM, CO2, sox ) SELECT p.CY, p.Veh2011, 'HHDT'" _
            & " as Veh2007, p.gai, p.MdlYr, p.season, p.pop_ca, p.pop_ca*p.HC*h.hr/907184.74 HC, " _
                        & " p.pop_ca*p.CO*h.hr/907184.74 CO, p.pop_ca*p.NOx*h.hr/907184.74 NOx," _
                        & " p.pop_ca*p.pm*h.hr/907184.74 PM, p.pop_ca*p.CO2*h.hr/907184.74 CO2, p.CO2 as sox" _
                    & " FROM (" & ei_idle_pop_er & " p INNER JOIN idle_time_port h" _
                    & " ON (p.Veh2011 = h.Inventory_Category)) INNER JOIN year_range y" _
                    & " ON (y.idle_port_cy = h.CY) AND (p.CY = y.Year);"
        sql_gui2.MySQL_Docmd(sql)


        ' Adds three text columns that hold range labels instead of raw years. ei_idle_pop_er is
        ' rebuilt on every call, so adding the columns never collides with an earlier run.
        sql = "ALTER TABLE " & ei_idle_pop_er & " ADD COLUMN `fleet_idle` VARCHAR(45) NULL  AFTER `CO2` , " _
                & "ADD COLUMN `my_idle` VARCHAR(45) NULL  AFTER `fleet_idle` , " _
                & "ADD COLUMN `cy_idle` VARCHAR(45) NULL  AFTER `my_idle` ;"
        sql_gui2.MySQL_Docmd(sql)


        sql = "ALTER TABLE " & ei_idle_pop_er & " ADD INDEX `cy` (`CY` ASC) , " _
                & "ADD INDEX `my` (`MdlYr` ASC) ;"
        sql_gui2.MySQL_Docmd(sql)

        ' The three updates fill in fleet_idle, cy_idle and my_idle from the idle lookups. Rows
        ' without a match keep NULL, so they drop out of the T7 and sleeper joins that key on
        ' these labels.
        sql = "UPDATE " & ei_idle_pop_er & " INNER JOIN vehicle_fleet_category ON " _
                    & ei_idle_pop_er & ".Veh2011 = vehicle_fleet_category.Inventory_Category SET " _
                    & ei_idle_pop_er & ".fleet_idle = vehicle_fleet_category.Inventory_Category_idle;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "UPDATE " & ei_idle_pop_er & " INNER JOIN year_range ON " _
                    & ei_idle_pop_er & ".CY = year_range.Year SET " _
                    & ei_idle_pop_er & ".cy_idle = year_range.idle_t7_cy;"
        sql_gui2.MySQL_Docmd(sql)
        sql = "UPDATE " & ei_idle_pop_er & " INNER JOIN year_range ON " _
                & ei_idle_pop_er & ".MdlYr = year_range.Year SET " _
                    & ei_idle_pop_er & ".my_idle = year_range.idle_t7_my;"

        sql_gui2.MySQL_Docmd(sql)

        sql = "ALTER TABLE " & ei_idle_pop_er & " ADD INDEX `idle_t7` (`fleet_idle` ASC, `CY_idle` ASC, `MY_idle` ASC) ;"
        sql_gui2.MySQL_Docmd(sql)


        ' T7 rows use hr_avg from idle_t7_hr_avg, found by calendar-year range, model-year range
        ' and idle class.
        sql = "INSERT INTO " & ei_idle & " ( CY, Veh2011, Veh2007, gai, MdlYr, season," _
            & " pop_ca, HC, CO, NOx, PM, CO2, sox ) SELECT p.CY, Veh2011, Veh2007, p.gai, p.MdlYr, p.season, p.pop_ca, p.pop_ca*p.HC*h.hr_avg/907184.74 HC, " _
                        & " p.pop_ca*p.CO*h.hr_avg/907184.74 CO, p.pop_ca*p.NOx*h.hr_avg/907184.74 NOx," _
                        & " p.pop_ca*p.pm*h.hr_avg/907184.74 PM, p.pop_ca*p.CO2*h.hr_avg/907184.74 CO2, p.CO2" _
                        & " as sox" _
                    & " FROM " & ei_idle_pop_er & " p INNER JOIN idle_t7_hr_avg h ON (p.cy_idle = h.Calendar_year_range) AND (p.my_idle = h.Model_year_range) AND (p.fleet_idle = h.Inventory_Category_idle);"
        sql_gui2.MySQL_Docmd(sql)

        ' The sox column and its index are added only when missing. ei_idle is rebuilt above, and
        ' it already receives a sox column from the SELECT.
        sql = "select * from information_schema.columns where table_name = 'ei_idle' and column_name = 'sox' and table_schema = '" & database_outputs & "';"
        If Not sql_gui2.component_exist(sql) Then
            sql = "ALTER TABLE " & ei_idle & " ADD COLUMN `sox` DOUBLE NULL  AFTER `CO2` ;"
            sql_gui2.MySQL_Docmd(sql)
        End If
        sql = "select * from information_schema.statistics where table_name = 'ei_idle' and index_name = 'sox_index' and table_schema = '" & database_outputs & "';"
        If Not sql_gui2.component_exist(sql) Then
            sql = "ALTER TABLE " & ei_idle & " ADD INDEX `sox_index` (`CY` ASC, `gai` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
        End If

        sql = "select * from information_schema.statistics where table_name = 'sulfur_content' and index_name = 'index' and table_schema = '" & database_inputs & "';"
        If Not sql_gui2.index_exist("sulfur_content", "index") Then
            sql = "ALTER TABLE `sulfur_content` ADD INDEX `index` (`CY_sulfur` ASC, `fcf_area` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
        End If

        ' Replaces each sox value with CO2/3.1445 times the gai's sulfur ppm divided by 1,000,000
        ' times 2. This is the same formula the running inventory uses.
        sql = "UPDATE ((sulfur_content s INNER JOIN geographic_regions g" _
                    & " ON s.fcf_area = g.FCF_area) INNER JOIN " & ei_idle & " e" _
                    & " ON g.gai = e.gai) INNER JOIN year_range" _
                        & " ON (year_range.Year = e.CY) AND (s.CY_sulfur = year_range.cy_sulfur) SET e.sox = e.CO2/3.1445*s.sulfur_ppm/1000000*2;"
        sql_gui2.MySQL_Docmd(sql)

        ' The sleeper block runs only for calendar year 2008 and later. It adds rows for sleeper
        ' population on top of the idle rows already inserted.
        If cy >= 2008 Then

            sql = "ALTER TABLE " & ei_idle_pop_er & " ADD COLUMN `sleeper_pop` DOUBLE NULL  AFTER `cy_idle` ;"
            sql_gui2.MySQL_Docmd(sql)

            sql = "ALTER TABLE " & ei_idle_pop_er & " ADD INDEX `aps` (`fleet_idle` ASC, `cy_idle` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)


            ' sleeper_pop is pop_ca times sleeper times sleeper_compliance, set only where cy_idle
            ' is '2008+'. For example, 100*0.5*0.8 = 40. All other rows keep NULL.
            sql = "UPDATE " & ei_idle_pop_er & " p INNER JOIN idle_t7_sleeper s ON" _
                    & " (p.cy_idle = s.Calendar_year_range) AND (p.fleet_idle =" _
                    & " s.Inventory_Category_idle) SET p.sleeper_pop = p.pop_ca*s.sleeper*s.sleeper_compliance where cy_idle = '2008+';"
            sql_gui2.MySQL_Docmd(sql)

            sql = "ALTER TABLE " & ei_idle_pop_er & " ADD COLUMN `my_aps` VARCHAR(45) NULL  AFTER `sleeper_pop` ;"
            sql_gui2.MySQL_Docmd(sql)

            ' my_aps is filled only where sleeper_pop > 0. NULL values fail that test, so rows
            ' skipped above stay unmatched.
            sql = "UPDATE " & ei_idle_pop_er & " p INNER JOIN year_range y ON p.MdlYr = y.Year SET p.my_aps = y.idle_aps_my WHERE p.sleeper_pop >0;;"
            sql_gui2.MySQL_Docmd(sql)

            sql = "DROP Table IF EXISTS " & ei_idle_aps & ";"
            sql_gui2.MySQL_Docmd(sql)
            ' The rows cover only 'pre 2008' model-year ranges that have a sleeper population.
            ' Each rate is multiplied by 6 and divided by 907184.74, and pm_control is applied to
            ' HC, CO and PM.
            sql = "Create Table " & ei_idle_aps & " ENGINE = MYISAM as " _
                        & " SELECT p.CY, Veh2011, Veh2007, p.fleet_idle, p.gai, p.MdlYr, p.season, p.pop_ca, p.sleeper_pop, pm_control," _
                        & " p.sleeper_pop*e.HC*6/907184.74*pm_control HC,  p.sleeper_pop*e.CO*6/907184.74*pm_control CO," _
                        & " p.sleeper_pop*e.NOx*6/907184.74 NOx, p.sleeper_pop*e.pm*6/907184.74*pm_control PM," _
                        & " p.sleeper_pop*e.CO2*6/907184.74 CO2, e.CO2 as sox" _
                    & " FROM " & ei_idle_pop_er & " p INNER JOIN idle_aps_emission_rates e" _
                    & " ON p.my_aps = e.MY WHERE p.sleeper_pop >0 and my_idle = 'pre 2008';"
            sql_gui2.MySQL_Docmd(sql)

            sql = "UPDATE " & ei_idle_aps & "  SET CO2= CO2*1.02 where pm_control = 0.15 and cy = " & cy & ";"
            sql_gui2.MySQL_Docmd(sql)

            ei_idle_aps = database_outputs & ".ei_idle_aps"

            sql = "select * from information_schema.columns where table_name = 'ei_idle_aps' and column_name = 'sox' and table_schema = '" & database_outputs & "';"
            If Not sql_gui2.component_exist(sql) Then
                sql = "ALTER TABLE " & ei_idle_aps & " ADD COLUMN `sox` DOUBLE NULL  AFTER `CO2` ;"
                sql_gui2.MySQL_Docmd(sql)
            End If
            sql = "select * from information_schema.statistics where table_name = 'ei_idle_aps' and index_name = 'sox_index' and table_schema = '" & database_outputs & "';"
            If Not sql_gui2.component_exist(sql) Then
                sql = "ALTER TABLE " & ei_idle_aps & " ADD INDEX `sox_index` (`CY` ASC, `gai` ASC) ;"
                sql_gui2.MySQL_Docmd(sql)
            End If

            sql = "select * from information_schema.statistics where table_name = 'sulfur_content' and index_name = 'index' and table_schema = '" & database_inputs & "';"
            If Not sql_gui2.component_exist(sql) Then
                sql = "ALTER TABLE `sulfur_content` ADD INDEX `index` (`CY_sulfur` ASC, `fcf_area` ASC) ;"
                sql_gui2.MySQL_Docmd(sql)
            End If

            sql = "UPDATE ((sulfur_content s INNER JOIN geographic_regions g" _
                    & " ON s.fcf_area = g.FCF_area) INNER JOIN " & ei_idle_aps & " e" _
                    & " ON g.gai = e.gai) INNER JOIN year_range" _
                        & " ON (year_range.Year = e.CY) AND (s.CY_sulfur = year_range.cy_sulfur) SET e.sox = e.CO2/3.1445*s.sulfur_ppm/1000000*2;"
            sql_gui2.MySQL_Docmd(sql)

            ' These rows are inserted with pop_ca 0. That adds their emissions to ei_idle without
            ' counting their population a second time.
            sql = "INSERT INTO " & ei_idle & " ( CY, Veh2011, Veh2007, gai, MdlYr, season, pop_ca, HC, CO, NOx, PM, CO2, sox ) " _
                & "SELECT CY, Veh2011, Veh2007, gai, MdlYr, season, 0 as pop_ca, HC, CO, NOx, PM, CO2, sox from " & ei_idle_aps & ";"
            sql_gui2.MySQL_Docmd(sql)
        End If


        ' The flags work as in running_ei_by_spd, with 'IDLEX' as the process label.
        veh_subset_sql = ""
        my_sql = ""
        my_header = ""
        If ei_by_process = True Then
            veh_subset_sql = "'IDLEX'"
        Else
            veh_subset_sql = "'All'"
        End If
        If ei_by_my = True Then
            my_sql = "e.MdlYr"
            my_header = ", e.MdlYr"
        Else
            my_sql = "'All' as MdlYr"
            my_header = ""
        End If
        tablename = database_outputs & ".emfac_hd_ei_output_summary"
        ' Idle rows write 0 as VMT and derive PM2_5, TOG, ROG and Fuel_DSL with the same factors
        ' as running rows, applied to the summed values. The shared season_sql_* strings form the
        ' WHERE condition, and the gai is mapped to area through geographic_regions.
        sql = "Insert into " & tablename _
         & " (Process, Area, GAI, CalYr, Season, Fuel, Veh, MdlYr, pop_CA, VMT, NOx, PM10, PM2_5, TOG, ROG, CO, CO2, SOx, " _
         & "Fuel_DSL) SELECT " & veh_subset_sql & " as Process, g.area, e.gai, e.CY, e.season, 'DSL' as fuel, " & emfac_cat & " as Veh," _
         & " " & my_sql & ", sum(e.pop_ca) pop_CA, 0 as vmt, sum(e.NOx) NOx," _
         & " sum(e.PM) PM10, sum(e.PM)*0.92 PM2_5, sum(e.HC)*1.4417 TOG," _
         & " sum(e.HC)*1.2664 ROG, sum(e.CO) CO, sum(e.CO2) CO2, sum(e.SOx) SOx, sum(e.CO2)*0.09" _
         & " Fuel_DSL from " & ei_idle & " e" _
         & " INNER JOIN geographic_regions g ON e.gai = g.gai" _
         & " where" _
         & season_sql_annual _
         & season_sql_summer _
         & season_sql_winter _
         & " group by g.area, e.gai, e.cy, e.season, fuel, Veh" & my_header & ";"
        sql_gui2.MySQL_Docmd(sql)
    End Sub

    ''' <summary>
    ''' Builds the brake-wear PM inventory ei_bw for one cy and gai from
    ''' vmt_pop_&lt;scenario&gt;_gai. It then appends one set of summary rows for each enabled
    ''' season, with every non-PM pollutant set to 0.
    ''' </summary>
    Public Sub brake_wear_ei(scenario As String, cy As Integer, gai As Integer)
        Dim sql_gui2 As procedure_gui = New procedure_gui
        Dim no_scenario As String
        Dim append_file As String
        Dim save_sql As String
        Dim vmt_pop As String
        Dim vmt_pop_aps As String
        Dim vmt_pop_ab2gai As String

        Dim ei_bw As String
        Dim emission_rates_brakewear As String
        Dim vmt_pop_in As String
        Dim veh_subset_sql As String
        Dim veh_subset_tbl As String
        Dim season_sql As String
        Dim season_sql_sum As String
        Dim season_sql_win As String
        Dim my_sql As String
        Dim my_header As String
        Dim veh_subset_header As String
        Dim sql_column_next_header As String


        vmt_pop_ab2gai = database_outputs & ".vmt_pop_" & scenario & "_gai"

        ' The index check uses the bare table name in information_schema. The fleet index is added
        ' to the _gai table only once.
        sql = "select * from information_schema.statistics where table_name = 'vmt_pop_" _
            & scenario & "_gai' and index_name = 'fleet' and table_schema = '" & database_outputs & "';"
        If Not sql_gui2.component_exist(sql) Then
            sql = "ALTER TABLE " & vmt_pop_ab2gai & " ADD INDEX `fleet` (`fleet` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
        End If


        ei_bw = database_outputs & ".ei_bw"

        sql = "DROP table IF EXISTS " & ei_bw & ";"
        sql_gui2.MySQL_Docmd(sql)
        ' PM is VMT times the brake-wear rate of the fleet's class divided by 907184.74, summed
        ' per fleet, gai and er_my. PM10 and PM2_5 are that sum times the shared bwpm10ratio and
        ' bwpm25ratio values, which are pasted into the SQL as text.
        sql = "Create Table " & ei_bw & " ENGINE = MYISAM  as " _
             & " SELECT v.CY, v.Fleet Veh2011, f.EMFAC2007_category veh2007," _
             & " v.gai, v.er_my MdlYr, sum(vmt) vmt, sum(pop_ca) pop_ca, sum(v.vmt*e.PM/907184.74) as PM," _
              & " sum(v.vmt*e.PM/907184.74)*" & bwpm10ratio & " PM10, sum(v.vmt*e.PM/907184.74)*" _
             & bwpm25ratio _
             & " PM2_5 FROM" _
             & " emission_rates_brakewear e" _
             & " INNER JOIN (" & vmt_pop_ab2gai _
             & " v INNER JOIN vehicle_fleet_category f ON v.Fleet = f.Inventory_Category) ON e.Vehicle_Class = f.Vehicle_class_brakewear" _
            & " Where v.cy = " & cy & " and v.gai = " & gai & " group by cy, Veh2011, veh2007, gai, v.er_my;"
        sql_gui2.MySQL_Docmd(sql)


        sql = "select * from information_schema.statistics where table_name = 'ei_bw' and index_name = 'fleet' and table_schema = '" & database_outputs & "';"
        If Not sql_gui2.component_exist(sql) Then
            sql = "ALTER TABLE " & ei_bw & " ADD INDEX `fleet` (`Veh2011` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
        End If

        ' operation_day lives in database_inputs, so its index check is made against that schema.
        sql = "select * from information_schema.statistics where table_name = 'operation_day' and index_name = 'fleet' and table_schema = '" & database_inputs & "';"
        If Not sql_gui2.component_exist(sql) Then
            sql = "ALTER TABLE operation_day ADD INDEX `fleet` (`Fleet` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
        End If

        ' VMT and each PM column are divided by the fleet's operation_day. In MySQL's multi-table
        ' UPDATE, rows with no operation_day entry are left unchanged.
        sql = "UPDATE " & ei_bw & " e INNER JOIN operation_day O ON e.Veh2011 = O.fleet SET vmt = vmt/operation_day, PM = PM/operation_day, PM10 = PM10/operation_day, PM2_5 = PM2_5/operation_day;"
        sql_gui2.MySQL_Docmd(sql)


        veh_subset_sql = ""
        my_sql = ""
        my_header = ""
        If ei_by_process = True Then
            veh_subset_sql = "'PMBW'"
        Else
            veh_subset_sql = "'All'"
        End If
        If ei_by_my = True Then
            my_sql = "e.MdlYr"
            my_header = ", e.MdlYr"
        Else
            my_sql = "'All' as MdlYr"
            my_header = ""
        End If
        tablename = "emfac_hd_ei_output_summary"
        ' Each season whose shared season_sql_* string is non-empty gets its own inserts, labelled
        ' 'a', 'w' or 's'. Every season receives the same daily totals, because ei_bw has no
        ' season dimension. Fuel_DSL is not in the column list.
        If season_sql_annual <> "" Then
            sql = "Insert into " & database_outputs & "." & tablename _
                 & " (Process, Area, GAI, CalYr, Season, Fuel, Veh, MdlYr, pop_ca, VMT, NOx, PM10, PM2_5," _
                 & " TOG, ROG, CO, CO2, SOx) SELECT " & veh_subset_sql & " as Process, g.area, e.gai, e.CY, 'a' as season, 'DSL' as fuel, " & emfac_cat & " as Veh, " _
                 & my_sql _
                 & ", sum(pop_ca) pop_ca, sum(vmt) as vmt, 0 NOx," _
                 & " sum(e.PM10) PM10, sum(e.PM2_5) PM2_5," _
                 & " 0 TOG, 0 ROG, 0 CO, 0 CO2, 0 SOx from " & ei_bw _
                 & " e INNER JOIN geographic_regions g ON e.gai = g.gai" _
                & " group by g.area, e.gai, e.cy, season, fuel, Veh" & my_header & ";"
            sql_gui2.MySQL_Docmd(sql)
        End If
        If season_sql_winter <> "" Then
            sql = "Insert into " & database_outputs & "." & tablename _
             & " (Process, Area, GAI, CalYr, Season, Fuel," & vbTab & "Veh, MdlYr, pop_ca, VMT, NOx, PM10, PM2_5," _
             & " TOG, ROG, CO, CO2, SOx) SELECT " & veh_subset_sql & " as Process, g.area, e.gai, e.CY, 'w' as season, 'DSL' as fuel, " & emfac_cat & " as Veh, " _
             & my_sql _
             & ", sum(pop_ca) pop_ca, sum(vmt) as vmt, 0 NOx," _
             & " sum(e.PM10) PM10, sum(e.PM2_5) PM2_5," _
             & " 0 TOG, 0 ROG, 0 CO, 0 CO2, 0 SOx from " & ei_bw _
             & " e INNER JOIN geographic_regions g ON e.gai = g.gai" _
             & " group by g.area, e.gai, e.cy, season, fuel, Veh" & my_header & ";"
            sql_gui2.MySQL_Docmd(sql)
        End If
        If season_sql_summer <> "" Then
            sql = "Insert into " & database_outputs & "." & tablename _
             & " (Process, Area, GAI, CalYr, Season, Fuel," & vbTab & "Veh, MdlYr, pop_ca, VMT, NOx, PM10, PM2_5," _
             & " TOG, ROG, CO, CO2, SOx) SELECT " & veh_subset_sql & " as Process, g.area, e.gai, e.CY, 's' as season, 'DSL' as fuel, " & emfac_cat & " as Veh, " _
             & my_sql _
             & ", sum(pop_ca) pop_ca, sum(vmt) as vmt, 0 NOx," _
             & " sum(e.PM10) PM10, sum(e.PM2_5) PM2_5," _
             & " 0 TOG, 0 ROG, 0 CO, 0 CO2, 0 SOx from " & ei_bw _
             & " e INNER JOIN geographic_regions g ON e.gai = g.gai" _
             & " group by g.area, e.gai, e.cy, season, fuel, Veh" & my_header & ";"
            sql_gui2.MySQL_Docmd(sql)
        End If
    End Sub

    ''' <summary>
    ''' Builds the tire-wear PM inventory ei_tw in the same way brake_wear_ei builds ei_bw. It uses
    ''' the tire-wear rate table and vehicle class, the twpm10ratio and twpm25ratio values, and the
    ''' process label 'PMTW'.
    ''' </summary>
    Public Sub tire_wear_ei(scenario As String, cy As Integer, gai As Integer)
        Dim sql_gui2 As procedure_gui = New procedure_gui
        Dim no_scenario As String
        Dim append_file As String
        Dim save_sql As String
        Dim vmt_pop As String
        Dim vmt_pop_aps As String
        Dim vmt_pop_ab2gai As String
        Dim ei_tw As String
        Dim emission_rates_tirewear As String
        Dim vmt_pop_in As String
        Dim veh_subset_sql As String
        Dim veh_subset_tbl As String
        Dim season_sql As String
        Dim season_sql_sum As String
        Dim season_sql_win As String
        Dim my_sql As String
        Dim my_header As String
        Dim veh_subset_header As String
        Dim sql_column_next_header As String

        vmt_pop_ab2gai = database_outputs & ".vmt_pop_" & scenario & "_gai"


        vmt_pop_in = "vmt_pop_" & scenario


        ' The fleet index on the _gai table is created only when information_schema does not
        ' already list it.
        sql = "select * from information_schema.statistics where table_name = 'vmt_pop_" _
            & scenario & "_gai' and index_name = 'fleet' and table_schema = '" & database_outputs & "';"
        If Not sql_gui2.component_exist(sql) Then
            sql = "ALTER TABLE " & vmt_pop_ab2gai & " ADD INDEX `fleet` (`fleet` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
        End If

        ei_tw = database_outputs & ".ei_tw"

        sql = "DROP table IF EXISTS " & ei_tw & ";"
        sql_gui2.MySQL_Docmd(sql)
        ' PM is the sum of VMT times the tire-wear rate divided by 907184.74, per fleet, gai and
        ' er_my. PM10 and PM2_5 scale that sum by the tire ratios.
        sql = "Create Table " & ei_tw & " ENGINE = MYISAM  as " _
             & " SELECT v.CY, v.Fleet Veh2011, f.EMFAC2007_category veh2007," _
             & " v.gai, v.er_my MdlYr, sum(vmt) vmt, sum(pop_ca) pop_ca, sum(v.vmt*e.PM/907184.74) as PM," _
              & " sum(v.vmt*e.PM/907184.74)*" & twpm10ratio & " PM10, sum(v.vmt*e.PM/907184.74)*" _
             & twpm25ratio _
             & " PM2_5 FROM" _
             & " emission_rates_tirewear e" _
             & " INNER JOIN (" & vmt_pop_ab2gai _
             & " v INNER JOIN vehicle_fleet_category f ON v.Fleet = f.Inventory_Category) ON e.Vehicle_Class = f.Vehicle_class_tirewear" _
            & " Where v.cy = " & cy & " and v.gai = " & gai & " group by cy, Veh2011, veh2007, gai, v.er_my;"
        sql_gui2.MySQL_Docmd(sql)

        sql = "select * from information_schema.statistics where table_name = 'ei_tw' and index_name = 'fleet' and table_schema = '" & database_outputs & "';"
        If Not sql_gui2.component_exist(sql) Then
            sql = "ALTER TABLE " & ei_tw & " ADD INDEX `fleet` (`Veh2011` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
        End If
        sql = "select * from information_schema.statistics where table_name = 'operation_day' and index_name = 'fleet' and table_schema = '" & database_inputs & "';"
        If Not sql_gui2.component_exist(sql) Then
            sql = "ALTER TABLE operation_day ADD INDEX `fleet` (`Fleet` ASC) ;"
            sql_gui2.MySQL_Docmd(sql)
        End If
        ' The values are per-day figures, as with brake wear. Fleets without an operation_day row
        ' keep their totals undivided.
        sql = "UPDATE " & ei_tw & " e INNER JOIN operation_day O ON e.Veh2011 = O.fleet SET vmt = vmt/operation_day, PM = PM/operation_day, PM10 = PM10/operation_day, PM2_5 = PM2_5/operation_day;"
        sql_gui2.MySQL_Docmd(sql)


        veh_subset_sql = ""
        my_sql = ""
        my_header = ""
        If ei_by_process = True Then
            veh_subset_sql = "'PMTW'"
        Else
            veh_subset_sql = "'All'"
        End If
        If ei_by_my = True Then
            my_sql = "e.MdlYr"
            my_header = ", e.MdlYr"
        Else
            my_sql = "'All' as MdlYr"
            my_header = ""
        End If
        tablename = "emfac_hd_ei_output_summary"
        ' One set of inserts is made per enabled season, each with the same values and with the
        ' non-PM pollutants set to 0.
        If season_sql_annual <> "" Then
            sql = "Insert into " & database_outputs & "." & tablename _
                 & " (Process, Area, GAI, CalYr, Season, Fuel, Veh, MdlYr, pop_ca, VMT, NOx, PM10, PM2_5," _
                 & " TOG, ROG, CO, CO2, SOx) SELECT " & veh_subset_sql & " as Process, g.area, e.gai, e.CY, 'a' as season, 'DSL' as fuel, " & emfac_cat & " as Veh, " _
                 & my_sql _
                 & ", sum(pop_ca) pop_ca, sum(vmt) as vmt, 0 NOx," _
                 & " sum(e.PM10) PM10, sum(e.PM2_5) PM2_5," _
                 & " 0 TOG, 0 ROG, 0 CO, 0 CO2, 0 SOx from " & ei_tw _
                 & " e INNER JOIN geographic_regions g ON e.gai = g.gai" _
                & " group by g.area, e.gai, e.cy, season, fuel, Veh" & my_header & ";"
            sql_gui2.MySQL_Docmd(sql)
        End If
        If season_sql_winter <> "" Then
            sql = "Insert into " & database_outputs & "." & tablename _
             & " (Process, Area, GAI, CalYr, Season, Fuel," & vbTab & "Veh, MdlYr, pop_ca, VMT, NOx, PM10, PM2_5," _
             & " TOG, ROG, CO, CO2, SOx) SELECT " & veh_subset_sql & " as Process, g.area, e.gai, e.CY, 'w' as season, 'DSL' as fuel, " & emfac_cat & " as Veh, " _
             & my_sql _
             & ", sum(pop_ca) pop_ca, sum(vmt) as vmt, 0 NOx," _
             & " sum(e.PM10) PM10, sum(e.PM2_5) PM2_5," _
             & " 0 TOG, 0 ROG, 0 CO, 0 CO2, 0 SOx from " & ei_tw _
             & " e INNER JOIN geographic_regions g ON e.gai = g.gai" _
             & " group by g.area, e.gai, e.cy, season, fuel, Veh" & my_header & ";"
            sql_gui2.MySQL_Docmd(sql)
        End If
        If season_sql_summer <> "" Then
            sql = "Insert into " & database_outputs & "." & tablename _
             & " (Process, Area, GAI, CalYr, Season, Fuel," & vbTab & "Veh, MdlYr, pop_ca, VMT, NOx, PM10, PM2_5," _
             & " TOG, ROG, CO, CO2, SOx) SELECT " & veh_subset_sql & " as Process, g.area, e.gai, e.CY, 's' as season, 'DSL' as fuel, " & emfac_cat & " as Veh, " _
             & my_sql _
             & ", sum(pop_ca) pop_ca, sum(vmt) as vmt, 0 NOx," _
             & " sum(e.PM10) PM10, sum(e.PM2_5) PM2_5," _
             & " 0 TOG, 0 ROG, 0 CO, 0 CO2, 0 SOx from " & ei_tw _
             & " e INNER JOIN geographic_regions g ON e.gai = g.gai" _
             & " group by g.area, e.gai, e.cy, season, fuel, Veh" & my_header & ";"
            sql_gui2.MySQL_Docmd(sql)
        End If
    End Sub

    ''' <summary>
    ''' Aggregates emfac_hd_ei_output_summary into emfac_hd_ei_output_summary_export, with Speed_bin
    ''' set to 'All'. It can then copy the result to a per-gai server table and write it as a CSV
    ''' file on the server. It runs after the inventory methods have appended their rows for cy and
    ''' gai.
    ''' </summary>
    Public Sub ei_sum_export_gai_cy(cy As Integer, gai As Integer)
        Dim save_sql As String
        Dim ei_out_sum As String
        Dim ei_out_sum_export As String
        Dim idle_whr As String
        Dim idle_cybymy As String
        Dim sql_column_process As String
        Dim sql_column_mdlyr As String
        Dim sql_column_next_header As String
        Dim sql_column_process_summary As String
        Dim sql_column_mdlyr_summary As String
        Dim pop_ca_divider As Integer
        Dim vmt_divider As Integer
        Dim pop_ca_divider_summary As Integer
        Dim vmt_divider_summary As Integer
        Dim no_scenario As String

        ei_out_sum = "emfac_hd_ei_output_summary"
        ei_out_sum_export = "emfac_hd_ei_output_summary_export"

        ' This method uses the shared sql_db object instead of creating its own procedure_gui.
        sql = "DROP Table IF EXISTS " & database_outputs & "." & ei_out_sum_export & ";"
        sql_db.MySQL_Docmd(sql)

        ' With ei_by_process off, every process is labelled 'All' and merges into one group. The
        ' divisors 4 and 3 equal the number of processes in this class that insert population
        ' (running, idle, brake wear and tire wear) and non-zero VMT (all except idle). With
        ' ei_by_process on, each process keeps its own group and nothing is divided.
        If ei_by_process = True Then
            pop_ca_divider = 1
            vmt_divider = 1
        Else
            pop_ca_divider = 4
            vmt_divider = 3
        End If

        ' The grouping keys leave out Speed_bin, so any per-bin detail is summed. The sum of
        ' population divided by 4 uses integer divisors, but MySQL's / operator still returns a
        ' fractional result.
        sql = "Create Table " & database_outputs & "." & ei_out_sum_export & " ENGINE = MYISAM as " _
                & "SELECT Process, Area, GAI, CalYr, Season, Veh, Fuel, " _
                & "MdlYr, 'All' Speed_bin, sum(pop_ca)/" & pop_ca_divider & " as pop_ca, sum(e.vmt)/" & vmt_divider & " as vmt," _
                & " sum(e.NOx) NOx, sum(e.PM10) PM10, sum(e.PM2_5) PM2_5, sum(e.TOG) TOG, sum(e.ROG) ROG," _
                & " sum(e.CO) CO, sum(e.CO2) CO2, sum(e.SOx) SOx, sum(Fuel_DSL) Fuel_DSL from " & database_outputs & "." & ei_out_sum & " e" _
                & " group by Process, Area, GAI, CalYr, Season, Fuel, Veh, MdlYr;"

        sql_db.MySQL_Docmd(sql)

        If save2server Then
            ' The per-gai server table must already exist with the 20 columns of the export table
            ' in the same order.
            tablename = database_outputs & ".emfac_hd_ei_output_summary_gai_" & gai.ToString
            sql = "Insert into " & tablename & "  SELECT * from " & database_outputs & "." & ei_out_sum_export & " ;" ' save to individual running table , first time
            sql_db.MySQL_Docmd(sql)

        End If
        If save2folder Then
            no_scenario = "emfac_hd_output_gai_" & gai.ToString & "_cy_" & cy.ToString & "_summary.csv"
            save_sql = savepath & "\" & no_scenario
            ' The path is escaped in the same way as the running CSV export. The file is written
            ' on the database server and must not already exist.
            save_sql = Replace(save_sql, "\", "\\")
            save_sql = Replace(save_sql, "'", "''")
            sql = "SELECT 'Process', 'Area', 'GAI', 'CalYr', 'Season', 'Veh', 'Fuel', " _
                              & "'MdlYr', 'Speed_bin', 'Pop_CA', 'VMT', 'NOx', 'PM10', 'PM2_5', 'TOG', 'ROG', 'CO', 'CO2', " _
                              & "'SOx', 'Fuel_DSL' UNION SELECT * FROM " & database_outputs & "." & ei_out_sum_export & " INTO OUTFILE '" & save_sql & "' " _
                              & "FIELDS TERMINATED BY ',';"
            sql_db.MySQL_Docmd(sql) 'Execute
        End If
    End Sub
    ''' <summary>
    ''' Appends a Speed_bin 'All' aggregation of emfac_hd_ei_summary for gai g to
    ''' emfac_hd_ei_summary_output. Both table names are unqualified, so they resolve in the
    ''' connection's default database.
    ''' </summary>
    Public Sub ei_sum_export_postprocess(g As Integer)
        Dim ei_out_sum As String
        Dim ei_out_sum_export As String
        Dim sql_column_next_header As String
        Dim sql_column_mdlyr As String
        Dim sql_column_process As String
        Dim pop_ca_divider As Integer
        Dim vmt_divider As Integer
        ei_out_sum = "emfac_hd_ei_summary_output"

        ' This sets the shared ei_by_process flag to True, which forces both divisors to 1 here.
        ' The flag stays True for any code that reads it after this call.
        ei_by_process = True
        If ei_by_process = True Then
            pop_ca_divider = 1
            vmt_divider = 1
        Else
            pop_ca_divider = 4
            vmt_divider = 3
        End If

        ' This column list has no Fuel_DSL. The target table's column count and order must
        ' therefore match these 19 selected columns.
        sql = "insert into " & ei_out_sum & " " _
                  & "SELECT Process, Area, GAI, CalYr, Season, Veh, Fuel, " _
                  & "MdlYr, 'All' Speed_bin, sum(pop_ca)/" & pop_ca_divider & " as pop_ca, sum(e.vmt)/" & vmt_divider & " as vmt," _
                  & " sum(e.NOx) NOx, sum(e.PM10) PM10, sum(e.PM2_5) PM2_5, sum(e.TOG) TOG, sum(e.ROG) ROG," _
                  & " sum(e.CO) CO, sum(e.CO2) CO2, sum(e.SOx) SOx from emfac_hd_ei_summary e" _
                  & " where gai = " & g & " group by Process, Area, GAI, CalYr, Season, Fuel, Veh, MdlYr;"
        sql_db.MySQL_Docmd(sql)

    End Sub

End Class
