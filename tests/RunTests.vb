Imports Prioritization

''' <summary>The Configuration and Advanced Options tabs: Check data, Prioritize... and the small jobs beside them.</summary>
<Collection("UI")>
Public Class RunTests
    Inherits UiTest

    <Fact>
    Public Sub CheckDataListsPurTablesOrSaysNone()
        NewFolder()
        ' Dialogs records each message box shown; d.Messages(0) holds the first Check data report
        ' and d.Messages(1) the one after the tables are dropped.
        Using d As New Dialogs()
            Dim main = ShowMain()
            main.btnCheckData.PerformClick()
            ' The first report lists the PUR years in one message with bracketed numbers, 2012 as
            ' [1] and 2014 as [3].
            Assert.Contains("[1] PUR data for year 2012, downloaded on ", d.Messages(0))
            Assert.Contains("[3] PUR data for year 2014, downloaded on ", d.Messages(0))
            ' Dropping all three PUR tables leaves none, so the second click must report that no
            ' datasets are available.
            Query("drop table pPUR2012") : Query("drop table pPUR2013") : Query("drop table pPUR2014")
            main.btnCheckData.PerformClick()
            Assert.StartsWith("No PUR datasets are available.", d.Messages(1))
        End Using
    End Sub

    <Fact>
    Public Sub PrioritizeWritesRankedReport()
        ' Prioritize runs the whole prioritization on the default settings and returns the
        ' messages it raised; the default run raises none.
        Dim messages = Prioritize()
        Assert.Empty(messages)
        Dim rows = Query("select chem_code, use, usescore, benchmark, toxscore, finalscore, toxflag, recom from usetox1")
        ' The rows come in report order; the final scores checked here and in Scores.csv, 25 for
        ' 101, 14 for 102 and 4 for 104, fall in that order.
        Assert.Equal({"101", "102", "105", "104", "103", "106", "110"}, rows.Select(Function(r) CStr(r(0))))
        ' The final score is the use score times the toxicity score: 101 has 5 times 5 = 25 and
        ' 104 has 1 times 4 = 4; 101's null toxflag comes back as DBNull.
        Assert.Equal(New Object() {101L, 3900.0, 5L, 1.0, 5L, 25L, DBNull.Value, True}, rows(0))
        Assert.Equal(New Object() {104L, 300.0, 1L, 10.0, 4L, 4L, "P", True}, rows(3))
        Dim scores = File.ReadAllLines("Scores.csv")
        ' Scores.csv is tab separated with text columns quoted, and only the first three header
        ' columns are compared.
        Assert.Equal("""chem_code""" & vbTab & """CHEMNAME""" & vbTab & """use""", String.Join(vbTab, scores(0).Split(CChar(vbTab)).Take(3)))
        Assert.Equal(8, scores.Length)
        Assert.StartsWith("102" & vbTab & """BETATHION""" & vbTab & "1500" & vbTab & "2" & vbTab & "0.01" & vbTab & "7" & vbTab & "14", scores(2))
        Dim page = File.ReadAllText("Prioritization.htm")
        Assert.Contains("Monitoring Prioritization, Version 4", page)
        Assert.Contains("<th>ALPHAZINE</th>", page)
        Assert.Contains("Chemical name: GAMMACARB", File.ReadAllText("notes.txt"))
        ' The run opens Prioritization.htm, so the address read back from Browser ends with that
        ' file name.
        Assert.EndsWith("/Prioritization.htm", Browser.Opened().Trim())
    End Sub

    <Fact>
    Public Sub CountyButtonPutsCheckedCountiesInTheBox()
        NewFolder()
        Dim pick = Sub(f As Form)
                       Dim county = CType(f, County)
                       ' Items 9 and 53 of the county list come back in the box as 10 and 54, each
                       ' one more than its index, joined by a comma.
                       county.chklsbCounty.SetItemChecked(9, True)
                       county.chklsbCounty.SetItemChecked(53, True)
                       Dialogs.Click(f, "OK")
                   End Sub
        Using d As New Dialogs(other:=pick)
            Dim main = ShowMain()
            main.TabControl1.SelectedTab = main.TabPage2
            main.btnCounty.PerformClick()
            Assert.Equal("10,54", main.txtPURCounty.Text)
            ' The main form must be enabled after the County form closes with OK.
            Assert.True(main.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateMonitoringDataIsForDevelopmentOnly()
        NewFolder()
        Using d As New Dialogs()
            Dim item = ShowMain().UpdateSURFToolStripMenuItem
            item.Enabled = True ' the designer leaves it disabled
            ' The click shows just its one message and no other box.
            item.PerformClick()
            Assert.Equal({"For development only."}, d.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub HelpMenuOpensManualAndHomepage()
        NewFolder()
        Using d As New Dialogs()
            Dim main = ShowMain()
            ' Each help item hands its address to Browser, and Opened gives it back, trimmed here
            ' before comparing.
            main.ViewHelpToolStripMenuItem.PerformClick()
            Assert.Equal("http://www.docs.example/swpp/priority_manual30.pdf", Browser.Opened().Trim())
            main.ProjectHomepageToolStripMenuItem.PerformClick()
            Assert.Equal("http://www.agency.example/docs/emon/surfwtr/monitoring_methods.htm", Browser.Opened().Trim())
        End Using
    End Sub

    ' ---- the rules the run rests on ----

    <Fact>
    Public Sub UseRanksFollowPercentileCuts()
        Dim main As frmMain = Nothing
        ' The action keeps the main form so UseCutValues can be read after the run; with the seven
        ' sorted uses a cut at p sits at position p times 6 and is interpolated, so 0.7 gives 4.2,
        ' between 700 and 1500, and 700 + 0.2 times 800 = 860.
        Prioritize(Sub(m) main = m)
        ' Annual uses 30, 60, 150, 300, 700, 1500, 3900 cut at 0.7, 0.86, 0.94 and 0.98.
        Assert.Equal({860.0, 1884.0, 3036.0, 3612.0}, main.UseCutValues.Skip(1).Select(Function(v) Math.Round(v, 6)))
        Dim ranks = Keyed("select chem_code, annualuserank from AGCA")
        ' Four cuts give ranks 1 to 5: 101's 3900 is above 3612 for rank 5, 102's 1500 lies
        ' between 860 and 1884 for rank 2, and 103 and 110 fall below 860 for rank 1.
        Assert.Equal({5L, 2L, 1L, 1L}, {"101", "102", "103", "110"}.Select(Function(c) ranks(c)(1)))
        ' Shares 10,10,10,20,50 become cuts at 0.5, 0.7, 0.8 and 0.9: 102 moves to rank 4.
        Prioritize(Sub(m)
                       m.chkProbability4UseRanking.Checked = True
                       m.txtProbability4UseRanking.Text = "10,10,10,20,50"
                   End Sub)
        ranks = Keyed("select chem_code, annualuserank from AGCA")
        ' The same interpolation gives cuts 300, 860, 1340 and 2460, and 102's 1500 lies between
        ' the last two, hence rank 4 where the default cuts gave 2.
        Assert.Equal({5L, 4L, 2L, 2L, 1L}, {"101", "102", "103", "104", "105"}.Select(Function(c) ranks(c)(1)))
    End Sub

    <Fact>
    Public Sub ToxicityRankAndFlagComeFromTheLowestChosenBenchmark()
        Prioritize()
        Dim tox = Keyed("select PPDBID, toxTemp, rankTemp, flagTemp from PUR_PPDB_IDmap")
        ' With the default settings, chemical 2's lowest benchmark 0.01 ranks 7 and 4's benchmark
        ' 10 ranks 4, while 10, with no benchmark, gets 0, rank 0 and no flag.
        Assert.Equal(New Object() {2L, 0.01, 7L, "<"}, tox("2"))
        Assert.Equal(New Object() {4L, 10.0, 4L, "P"}, tox("4"))
        Assert.Equal(New Object() {10L, 0.0, 0L, DBNull.Value}, tox("10"))
        Assert.Equal(8L, tox("9003")(2))
        Assert.Equal(1L, tox("9004")(2))
        ' Chronic benchmarks with the two extra databases change the chosen lowest values: 3 takes
        ' 8, 4 takes 2 and 11 takes 0.5, ranked 4, 4 and 5 and flagged H, P and D.
        Prioritize(Sub(m)
                       m.obnChronic.Checked = True
                       m.chkDWS.Checked = True
                       m.chkHH.Checked = True
                   End Sub)
        tox = Keyed("select PPDBID, toxTemp, rankTemp, flagTemp from PUR_PPDB_IDmap")
        Assert.Equal(New Object() {3L, 8.0, 4L, "H"}, tox("3"))
        Assert.Equal(New Object() {4L, 2.0, 4L, "P"}, tox("4"))
        Assert.Equal(New Object() {11L, 0.5, 5L, "D"}, tox("11"))
        ' With obnBoth, chemical 2's benchmark falls from 0.01 to 0.005 and carries the * flag,
        ' while 5's 0.5 carries no flag.
        Prioritize(Sub(m) m.obnBoth.Checked = True)
        tox = Keyed("select PPDBID, toxTemp, flagTemp from PUR_PPDB_IDmap")
        Assert.Equal(New Object() {2L, 0.005, "*"}, tox("2"))
        Assert.Equal(New Object() {5L, 0.5, DBNull.Value}, tox("5"))
    End Sub

    <Fact>
    Public Sub DominantProductsSetWaterAndLowRiskFlags()
        Prioritize()
        ' Only map rows with a chemical code are read, keyed by that code: 102 gets the water
        ' flag, 106 the low-risk flag and 101 neither.
        Dim flags = Keyed("select CHEM_CODE, APMD_WATR, APMD_LRSK from PUR_PPDB_IDmap where CHEM_CODE is not null")
        Assert.Equal(New Object() {101L, False, False}, flags("101"))
        Assert.Equal(New Object() {102L, True, False}, flags("102"))
        Assert.Equal(New Object() {106L, False, True}, flags("106"))
        ' Without the exclusion, chemicals with no map row (and so no benchmark) stay in the run
        ' and leave the other chemicals' flags and recommendations as they were.
        Dim recom = Keyed("select chem_code, recom from usetox1")
        Prioritize(Sub(m) Query("delete from PUR_PPDB_IDmap where CHEM_CODE in (105,106)"))
        Dim after = Keyed("select CHEM_CODE, APMD_WATR, APMD_LRSK from PUR_PPDB_IDmap where CHEM_CODE is not null")
        Assert.Equal(flags.Values.Where(Function(r) after.ContainsKey(CStr(r(0)))), after.Values)
        Assert.Equal(recom.Values.Where(Function(r) CLng(r(0)) < 105 OrElse CLng(r(0)) > 106), Keyed("select chem_code, recom from usetox1").Values)
    End Sub

    <Fact>
    Public Sub PhaseTwoScreensDecideRecommendation()
        Prioritize(Sub(m)
                       m.chkUrban.Checked = True
                       m.chkROW.Checked = True
                   End Sub)
        ' With chkUrban and chkROW on, four of the nine chemicals checked stay recommended: 101,
        ' 102, 104 and 110.
        Dim recom = Keyed("select chem_code, recom from usetox1")
        Assert.Equal({True, True, False, True, False, False, True, False, False},
                     {"101", "102", "103", "104", "105", "106", "110", "109", "111"}.Select(Function(c) CBool(recom(c)(1))))
        ' notes.txt holds the screening reasons checked below; BETATHION, which Scores.csv shows
        ' is 102 and which stays recommended, is not named there.
        Dim notes = File.ReadAllText("notes.txt")
        Assert.Contains("Low soil runoff potentials, based on field dissipation, KOC, and solubility", notes)
        Assert.Contains("Low bio-availability in water-sediment system", notes)
        Assert.Contains("All dominant products are registered with low-risk use patterns", notes)
        Assert.Contains("Short persistence in water, based on hydrolysis or other degradation processes", notes)
        Assert.Contains("Low soil runoff potentials, based on vapor pressure", notes)
        Assert.DoesNotContain("BETATHION", notes)
    End Sub

    <Fact>
    Public Sub DegradatesBelowTheParentBenchmarkAreKept()
        Prioritize(Sub(m) m.chkDegradateTox.Checked = True)
        ' 101 keeps a degradate and 102 none; the degradate in the notes, alphazine-desethyl at
        ' 0.5, is below 101's own benchmark of 1, and alphazine-hydroxy is not listed.
        Dim deg = Keyed("select chem_code, deg from usetox1")
        Assert.True(CBool(deg("101")(1)))
        Assert.False(CBool(deg("102")(1)))
        Dim notes = File.ReadAllText("notes.txt")
        Assert.Contains("alphazine-desethyl (the lowest benchmark =0.5)", notes)
        Assert.DoesNotContain("alphazine-hydroxy", notes)
        ' Quickly degrading parents compare with 100 instead of their own benchmark; a degradate
        ' without a benchmark row is left out.
        Prioritize(Sub(m)
                       Query("update PPDBsimple set QuickDeg=-1 where CHEM_CODE=101")
                       Query("delete from PUR_PPDB_IDmap where PPDBID=9001")
                       m.chkDegradateTox.Checked = True
                   End Sub)
        ' Against 100, alphazine-hydroxy's benchmark of 50 is below the parent's and so is kept.
        Assert.Contains("alphazine-hydroxy (the lowest benchmark =50)", File.ReadAllText("notes.txt"))
        Assert.DoesNotContain("alphazine-desethyl", File.ReadAllText("notes.txt"))
        ' IOTANIL has no PPDBsimple row, so no degradates, whatever row was read before it.
        Prioritize(Sub(m)
                       Query("update PPDBsimple set MetN=1, MetID1=9001 where CHEM_CODE=106")
                       Query("update PPDBsimple set MetN=1, MetID1=9002, QuickDeg=-1 where PPDBID=9001")
                       m.chkDegradateTox.Checked = True
                   End Sub)
        Assert.False(CBool(Keyed("select chem_code, deg from usetox1")("110")(1)))
    End Sub

    <Fact>
    Public Sub SiteSpecificAnalysisCountsDetectionsAndExceedances()
        Prioritize(Sub(m)
                       m.chkMONICOUNTY.Checked = True
                       m.txtMONICOUNTY.Text = "10"
                   End Sub)
        Dim local = Keyed("select chem_code, DFlocal, BElocal from usetox1")
        ' DFlocal and BElocal are count/total strings: with county 10, 101 has 3 of 5 and 2 of 5,
        ' 102 has 1 of 1 and 0 of 1, and 105 has NoData in both.
        Assert.Equal(New Object() {101L, "3/5", "2/5"}, local("101"))
        Assert.Equal(New Object() {102L, "1/1", "0/1"}, local("102"))
        Assert.Equal(New Object() {105L, "NoData", "NoData"}, local("105"))
        ' Site 10_7 with chkAllSURF narrows 101 to 2 of 2 on both counts, and the report page
        ' names the site.
        Prioritize(Sub(m)
                       m.chkMONICOUNTY.Checked = True
                       m.txtMONISITE.Text = "10_7"
                       m.chkAllSURF.Checked = True
                   End Sub)
        local = Keyed("select chem_code, DFlocal, BElocal from usetox1")
        Assert.Equal(New Object() {101L, "2/2", "2/2"}, local("101"))
        Assert.Contains("for the site of 10_7", File.ReadAllText("Prioritization.htm"))
    End Sub

    <Fact>
    Public Sub UseFiltersAndCodeListsShapeAnnualUse()
        ' use reads AGCA afresh after each run, as annual use in doubles keyed by chemical code.
        Dim use = Function() Keyed("select chem_code, annualuse from AGCA").ToDictionary(Function(p) p.Key, Function(p) CDbl(p.Value(1)))
        Prioritize()
        ' 107 is reported as 101, and 108 is on the screening list.
        Assert.Equal(3900.0, use()("101"))
        Assert.False(use().ContainsKey("108"))
        ' Bypassing the screen lets 108 in with 5000.
        Prioritize(Sub(m) m.chkBypassScreen.Checked = True)
        Assert.Equal(5000.0, use()("108"))
        Prioritize(Sub(m)
                       m.chkPURbyCounty.Checked = True
                       m.txtPURCounty.Text = "10"
                   End Sub)
        ' County 10 alone leaves 101 with 3100 of its 3900 and removes 102.
        Assert.Equal(3100.0, use()("101"))
        Assert.False(use().ContainsKey("102"))
        ' The county filter applies to agricultural and urban uses alike.
        Prioritize(Sub(m)
                       m.chkUrban.Checked = True
                       m.chkPURbyCounty.Checked = True
                       m.txtPURCounty.Text = "10"
                   End Sub)
        Assert.Equal(3100.0, use()("101"))
        Assert.False(use().ContainsKey("102"))
        Prioritize(Sub(m)
                       ' Months 4 and 5 leave 101 with 2900 and remove 103.
                       m.chkPURbyMonth.Checked = True
                       m.txtPURMonth.Text = "4,5"
                   End Sub)
        Assert.Equal(2900.0, use()("101"))
        Assert.False(use().ContainsKey("103"))
        ' Starting the years at 2014 brings 103 in with 600.
        Prioritize(Sub(m) m.txtYearPURfrom.Text = "2014")
        Assert.Equal(600.0, use()("103"))
        Prioritize(Sub(m)
                       ' Without chkAg, only the chkUrban and chkROW uses remain, which leaves
                       ' just 109 and 111.
                       m.chkAg.Checked = False
                       m.chkUrban.Checked = True
                       m.chkROW.Checked = True
                   End Sub)
        Assert.Equal({"109", "111"}, use().Keys.OrderBy(Function(k) k))
        Prioritize(Sub(m)
                       ' Site codes 2006 and 10 keep only 103 and 109, with 103 at 700.
                       m.chkSiteCodes.Checked = True
                       m.txtSiteCodes.Text = "2006,10"
                   End Sub)
        Assert.Equal({"103", "109"}, use().Keys.OrderBy(Function(k) k))
        Assert.Equal(700.0, use()("103"))
    End Sub

    <Fact>
    Public Sub ReportOptionsLimitTheList()
        ' A reporting number of 3 cuts usetox1 to three rows.
        Prioritize(Sub(m) m.txtReportingNumber.Text = "3")
        Assert.Equal(3, Query("select * from usetox1").Count)
        ' With the final list and cutoffs of 4 and 1, three chemicals remain, 101, 102 and 104,
        ' whose final scores in the default run are 25, 14 and 4.
        Prioritize(Sub(m)
                       m.chkFinalList.Checked = True
                       m.txtFinalScore_ReportingCutoff.Text = "4"
                       m.txtUseScore_ReportingCutoff.Text = "1"
                   End Sub)
        Assert.Equal({"101", "102", "104"}, Query("select chem_code from usetox1").Select(Function(r) CStr(r(0))))
        ' With the final list chosen, Scores.csv has no recom column.
        Assert.DoesNotContain("recom", File.ReadAllLines("Scores.csv")(0))
        ' chkExcludeNoTOX drops 110 from the report.
        Prioritize(Sub(m) m.chkExcludeNoTOX.Checked = True)
        Assert.Empty(Query("select * from usetox1 where chem_code=110"))
        ' A run that fails gives the Run button back.
        Dim main As frmMain = Nothing
        ' The text ten cannot be converted to a number, so the run throws InvalidCastException;
        ' the action keeps the form so its Run button can be checked afterwards.
        Assert.ThrowsAny(Of InvalidCastException)(Sub() Prioritize(Sub(m)
                                                                       main = m
                                                                       m.txtReportingNumber.Text = "ten"
                                                                   End Sub))
        Assert.True(main.btnRun.Enabled)
    End Sub

    <Fact>
    Public Sub EachSettingsCheckShowsItsMessageAndStops()
        ' Each case changes one setting from the defaults, and that change alone must stop the run
        ' with a single message that starts with the case's key.
        Dim cases As New Dictionary(Of String, Action(Of frmMain)) From {
            {"Please select at least one of the toxicity databases", Sub(m) m.chkBM.Checked = False},
            {"Please specify pesticide use pattern(s) for prioritization.", Sub(m) m.chkAg.Checked = False},
            {"PUR data in the model database are not sufficient for prioritization.", Sub(m) m.txtYearPURfrom.Text = "2010"},
            {"For site-specific analysis, please specify a site or a county.", Sub(m) m.chkMONICOUNTY.Checked = True},
            {"Probabilities for pesticide use ranking are not in an appropriate format.", Sub(m)
                                                                                                m.chkProbability4UseRanking.Checked = True
                                                                                                ' Three shares, where the working case gives five.
                                                                                                m.txtProbability4UseRanking.Text = "10,20,70"
                                                                                            End Sub},
            {"Probabilities do not retrun to unit (100%).", Sub(m)
                                                              m.chkProbability4UseRanking.Checked = True
                                                              ' Five shares of 10 add up to 50, not 100.
                                                              m.txtProbability4UseRanking.Text = "10,10,10,10,10"
                                                          End Sub},
            {"User-specified site_code is out of valid range", Sub(m)
                                                                 m.chkSiteCodes.Checked = True
                                                                 ' A trailing comma follows the two codes that pass
                                                                 ' elsewhere.
                                                                 m.txtSiteCodes.Text = "2006,10,"
                                                             End Sub},
            {"Degradate prioritization is enabled", Sub(m)
                                                      m.chkDegradateTox.Checked = True
                                                      ' Degradate prioritization together with
                                                      ' chkFinalList is refused.
                                                      m.chkFinalList.Checked = True
                                                  End Sub}}
        For Each c In cases
            Dim messages = Prioritize(c.Value)
            Assert.Single(messages)
            Assert.StartsWith(c.Key, messages(0))
            ' A stopped run writes no Scores.csv and leaves no usetox1 table.
            Assert.False(File.Exists("Scores.csv"))
            Assert.Empty(Query("select name from sqlite_master where name='usetox1'"))
        Next
    End Sub
End Class
