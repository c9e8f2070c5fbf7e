''' <summary>
''' The Run Model job: the inventory run started from the Run Model tab, and the rules it rests on
''' (season fragments, category choice, summary levels, the checks before a run).
''' </summary>
Public Class RunModelTests

    Private Shared Function Summary(gai As Integer, where As String, ParamArray values() As Object) As DataTable
        Return Query("SELECT * FROM hd_outputs.emfac_hd_ei_output_summary_gai_" & gai & " WHERE " & where, values)
    End Function

    <Test>
    Public Sub RunWritesTheFourProcessesForEachRegionYearAndSeason()
        ' Without the allocated table the run starts with the allocation from basins to regions.
        Query("DROP TABLE IF EXISTS hd_outputs.vmt_pop_w_rule_recession_040511_gai")
        Dim main = SignIn()
        Choose(main, {1, 12}, {2005, 2010})
        Seasons(main, "asw")
        main.RB_emfac2011.Checked = True
        main.CKbox_process.Checked = True
        main.CKbox_my.Checked = True
        RunToServer(main)

        For Each g In {1, 12}
            Dim kinds = Query("SELECT DISTINCT Process, CalYr, Season FROM hd_outputs.emfac_hd_ei_output_summary_gai_" & g)
            Assert.That(kinds.Rows.Count, [Is].EqualTo(4 * 2 * 3), "region " & g)
            Dim bins = Query("SELECT DISTINCT CalYr, Speed_bin FROM hd_outputs.emfac_hd_ei_output_by_spd_gai_" & g)
            Assert.That(bins.Rows.Count, [Is].EqualTo(2 * 3), "region " & g)
        Next
        ' Fleet T6_instate in region 1, 2005, model year 2000: 1000 trucks in basin SFBAB (read as
        ' SFAB), 60 % of them in region 1, all in the state.
        Dim runex = Summary(1, "Process = 'RUNEX' AND Veh = 'T6_instate' AND CalYr = 2005 AND Season = 'a' AND MdlYr = '2000'")
        Assert.That(runex.Rows(0)("pop_CA"), [Is].EqualTo(600).Within(0.000001))
        Assert.That(runex.Rows(0)("VMT"), [Is].EqualTo(30000).Within(0.0001))
        ' Idle CO2: 4000 g/hr, summer factor 1.1 and winter 1.0 in the annual mix, 1.5 hours a
        ' day, and 2 % more because pm_control is 0.15.
        Dim idlex = Summary(1, "Process = 'IDLEX' AND Veh = 'T6_instate' AND CalYr = 2005 AND Season = 'a' AND MdlYr = '2000'")
        Dim rate = 4000 * (0.61 + 0.39 * (0.58 * 1.1 + 0.42 * 1.0)) * 1.02
        Assert.That(idlex.Rows(0)("CO2"), [Is].EqualTo(600 * rate * 1.5 / 907184.74).Within(0.0000001))
    End Sub

    <Test>
    Public Sub SeasonBoxesBuildOneCondition()
        Dim main = SignIn()
        Seasons(main, "a")
        Dim condition = Function() season_sql_annual & season_sql_summer & season_sql_winter
        Assert.That(condition(), [Is].EqualTo(" season = 'a'"))
        main.CKBox_winter.Checked = True
        Assert.That(condition(), [Is].EqualTo(" season = 'a' or season = 'w'"))
        main.CKBox_summer.Checked = True
        main.CKbox_annual.Checked = False
        Assert.That(condition(), [Is].EqualTo(" season = 's' or season = 'w'"))
        main.CKBox_summer.Checked = False
        Assert.That(condition(), [Is].EqualTo(" season = 'w'"))
        main.CKbox_annual.Checked = True
        Assert.That(condition(), [Is].EqualTo(" season = 'a' or season = 'w'"))
        main.CKBox_winter.Checked = False
        main.CKbox_annual.Checked = False
        Assert.That(condition(), [Is].Empty)
    End Sub

    <Test>
    Public Sub CategoryAndSummaryLevelsShapeTheSummary()
        Dim main = SignIn()
        Choose(main, {1}, {2010})
        Seasons(main, "w")
        main.RB_emfac2007.Checked = True
        main.CKbox_process.Checked = False
        main.CKbox_my.Checked = False
        RunToServer(main)

        Dim rows = Summary(1, "TRUE ORDER BY Veh")
        Assert.That(rows.Rows.Cast(Of DataRow).Select(Function(r) r("Veh")), [Is].EqualTo({"HHDT", "MHDT"}))
        Assert.That(rows.Rows.Cast(Of DataRow).All(Function(r) r("Process").Equals("All") AndAlso r("MdlYr").Equals("All") AndAlso r("Season").Equals("w")))
        ' MHDT holds both T6 fleets and both model years: population 1100 + 880 of T6_instate and
        ' 220 + 176 of T6_CAIRP (half in the state), 60 % in region 1. Each of the four processes
        ' adds the population and three of them the miles; the export divides them back.
        Assert.That(rows.Rows(1)("pop_CA"), [Is].EqualTo((1100 + 880 + 0.5 * (220 + 176)) * 0.6).Within(0.0001))
        Assert.That(rows.Rows(1)("VMT"), [Is].EqualTo(((1100 + 880) * 50 + (220 + 176) * 80) * 0.6).Within(0.001))
    End Sub

    <Test>
    Public Sub RunStopsWhenAChoiceIsMissing()
        Dim main = SignIn()
        main.CKbox_save2server.Checked = False
        main.Ckbox_save2folder.Checked = False
        Seasons(main, "")
        Choose(main, {}, {})
        Messages.Clear()
        main.btn_run.PerformClick()
        Choose(main, {7}, {})
        main.btn_run.PerformClick()
        Choose(main, {7}, {2005})
        main.btn_run.PerformClick()
        main.CKBox_summer.Checked = True
        main.btn_run.PerformClick()
        Assert.That(Messages, [Is].EqualTo({"Please select region", "Please select calendar year", "Please select season", "Please select where to save outputs"}))
        ' Answering No to either save prompt clears its box again.
        Answer("Results of previous runs", "No")
        main.CKbox_save2server.Checked = True
        Answer("Outputs can only be saved", "No")
        main.Ckbox_save2folder.Checked = True
        main.btn_run.PerformClick()
        Assert.That(Messages.Last(), [Is].EqualTo("Please select where to save outputs"))
        Assert.That(main.Tab_emfac_hd.Enabled And Not main.bw_running_er.IsBusy)
    End Sub
End Class
