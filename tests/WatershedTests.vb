Imports Prioritization

''' <summary>The Watershed tab: HUC12-based prioritization, customized watersheds and mapping.</summary>
<Collection("UI")>
Public Class WatershedTests
    Inherits UiTest

    ''' <summary>Prioritize... on the Watershed tab; beta prompts are answered Yes.</summary>
    Private Shared Function RunWatershed(ByVal setup As Action(Of frmMain), Optional ByVal respond As Func(Of String, String) = Nothing) As List(Of String)
        ' Each call goes through Prioritize, so it starts in a fresh working folder, and queries
        ' made afterwards read that run's data.mdb and report. By default only prompts containing
        ' [Yes] to continue get Yes; other messages get OK and file dialogs are cancelled.
        Return Prioritize(Sub(m)
                              m.TabControl1.SelectedTab = m.TabPage3
                              m.chkWatershed.Checked = True
                              setup(m)
                          End Sub, If(respond, Function(t) If(t.Contains("[Yes] to continue"), "Yes", Nothing)))
    End Function

    Private Shared Function Region() As String
        ' Reads the report in the working folder and returns the text from Region of interest up
        ' to the next <br>, trailing spaces trimmed. This is the sentence naming the region and
        ' its drainage area.
        Dim page = File.ReadAllText("Prioritization.htm")
        Dim start = page.IndexOf("Region of interest")
        Return page.Substring(start, page.IndexOf("<br>", start) - start).TrimEnd()
    End Function

    Private Shared Function Use(ByVal chem As Integer) As Double
        ' Takes the first row's use for that chem_code, so the run must have left at least one row
        ' for it in usetox1.
        Return CDbl(Query("select use from usetox1 where chem_code=" & chem)(0)(0))
    End Function

    ''' <summary>A unit's value from the HUC12 table.</summary>
    Private Shared Function Unit(ByVal field As String, ByVal node As Integer) As Double
        ' Looks a unit up by FROM_NODE and returns the first matching row's field as a Double.
        Return CDbl(Query("select " & field & " from HUC12 where FROM_NODE=" & node)(0)(0))
    End Function

    <Fact>
    Public Sub SiteOnMainstemTracesUpstreamUnitsAndDecaysUse()
        ' Assert.Empty turns any message shown during the run into a failure.
        Assert.Empty(RunWatershed(Sub(m)
                                      m.obnWatershed.Checked = True
                                      m.obnPredefinedSite.Checked = True
                                      m.cbxSite.SelectedIndex = 0
                                  End Sub))
        ' 180600051509 is unit 1283; the 400 units of its basin from 884 up to it drain into it.
        Assert.Equal(Enumerable.Range(884, 400).Select(Function(n) CLng(n)), Query("select FROM_NODE from fig order by FROM_NODE").Select(Function(r) CLng(r(0))))
        ' The drainage area in the region text is the summed area of the 400 traced units, rounded
        ' by CInt to whole km2.
        Dim area = CInt(Query("select sum(AREAkm2) from HUC12 where FROM_NODE between 884 and 1283")(0)(0))
        Assert.Equal("Region of interest (by county codes, sampling site, or hydro-unit): Salinas River at Del Monte Rd, with estimated drainage area of " & area & " km2 (by HUC12)", Region())
        ' Section E01 lies in unit 886, whose water passes the main stem units 887, 889, ... 1281.
        Dim hours = Unit("maxTravelHr", 886) + Enumerable.Range(0, 198).Sum(Function(k) Unit("maxTravelHr", 887 + 2 * k))
        ' hours adds 886's own travel time to that of 198 main stem units: k = 0 to 197 gives 887,
        ' 889, ... 887 + 2 × 197 = 1281. fig must store that sum for 886 to three decimals. The
        ' same hours, divided by 24 into days, drive the decay below: exp(-0.693 / 60 × days)
        ' halves E01's 2200 lb every 60 days, while E02's 800 lb are added without decay.
        Assert.Equal(hours, CDbl(Query("select maxTravelHr from fig where FROM_NODE=886")(0)(0)), 3)
        ' 101 has 2200 lb a year in E01 and 800 in E02 (unit 1283 itself), half-life 60 days.
        Assert.Equal(Math.Round(2200 * Math.Exp(-0.693 / 60 * hours / 24) + 800, 1), Use(101), 1)
        ' The program passes the report to xdg-open; Browser.Opened returns the logged argument,
        ' and Trim drops the newline that echo adds.
        Assert.Equal(Path.Combine(Environment.CurrentDirectory, "Prioritization.htm"), Browser.Opened().Trim())
    End Sub

    <Fact>
    Public Sub UnitsOffTheMainstemOrListedAreTakenAsTheyAre()
        RunWatershed(Sub(m)
                         m.obnWatershed.Checked = True
                         m.obnPredefinedSite.Checked = True
                         m.cbxSite.SelectedIndex = 4
                     End Sub)
        ' With site 4, fig holds unit 1283 alone, the area is its 70 km2, and only the 800 lb of
        ' 101 in that unit count.
        Assert.Equal({1283L}, Query("select FROM_NODE from fig").Select(Function(r) CLng(r(0))))
        Assert.EndsWith("with estimated drainage area of 70 km2 (by HUC12)", Region())
        Assert.Equal(800.0, Use(101))
        ' A traced unit that is not in the network drains nothing, so no use is found.
        Assert.Equal({"No PUR data within the user-defiend domain (use pattern, PUR year/month, county, watershed, etc.)!"}, RunWatershed(Sub(m)
                                                                                                                                                  m.obnWatershed.Checked = True
                                                                                                                                                  m.obnManualSite.Checked = True
                                                                                                                                                  m.txtHUC12.Text = "180699999999"
                                                                                                                                                  m.chkMainstream.Checked = True
                                                                                                                                              End Sub))
        Assert.Empty(Query("select FROM_NODE from fig"))
        ' Without the travel-time adjustment the whole mainstem use counts.
        RunWatershed(Sub(m)
                         m.obnWatershed.Checked = True
                         m.obnPredefinedSite.Checked = True
                         m.cbxSite.SelectedIndex = 0
                         m.chkUseAdjust.Checked = False
                     End Sub)
        Assert.Equal(3900.0, Use(101))
        ' A list, with a HUC8 prefix, takes each unit alone; mainstem tracing is refused for it.
        Dim messages = RunWatershed(Sub(m)
                                        m.obnWatershed.Checked = True
                                        m.obnManualSite.Checked = True
                                        m.txtHUC12.Text = "180600051509,18050001"
                                        m.chkMainstream.Checked = True
                                    End Sub)
        ' Single requires the refusal to be the only message, yet the run goes on and fills fig
        ' from the list with 61 rows.
        Assert.StartsWith("Mainstem analysis is not allowed for mulitple HUC12's.", messages.Single())
        Assert.Equal(61, Query("select * from fig").Count)
        Assert.Equal({"Please specify a HUC12 for [watershed prioritization]."}, RunWatershed(Sub(m)
                                                                                                  m.obnWatershed.Checked = True
                                                                                                  m.obnManualSite.Checked = True
                                                                                              End Sub))
    End Sub

    <Fact>
    Public Sub CustomizedWatershedComesFromCatchmentsOrASectionFile()
        RunWatershed(Sub(m)
                         m.obnCatchment.Checked = True
                         m.cbxCatchment.SelectedIndex = 0
                     End Sub)
        ' Catchment 0 is measured by sections rather than HUC12s; within it 101 totals 3100 lb,
        ' and 102 has no row at all.
        Assert.EndsWith("Orestimba Creek at River Road (11274538), with estimated drainage area of 5 km2 (by Sections)", Region())
        Assert.Equal(3100.0, Use(101))
        Assert.Empty(Query("select * from usetox1 where chem_code=102"))
        Dim sections = Path.Combine(Environment.CurrentDirectory, "sections.txt")
        ' The first line becomes the region's name in the report, as the region text checked below
        ' shows.
        File.WriteAllText(sections, "Hartnell creek" & vbLf & "M15S20E02" & vbLf)
        RunWatershed(Sub(m)
                         m.obnCatchment.Checked = True
                         ' The button opens a file dialog titled List of Sections, which respond
                         ' answers with the file's path. Loading the file selects the manual
                         ' catchment option, and this is checked before Prioritize... is clicked.
                         m.btnOpenCatchment.PerformClick()
                         Assert.True(m.obnManualCatchment.Checked)
                     End Sub, Function(t) If(t = "List of Sections", sections, Nothing))
        Assert.EndsWith("Hartnell creek, with estimated drainage area of 3 km2 (by Sections)", Region())
        Assert.Equal(1500.0, Use(102))
    End Sub

    <Fact>
    Public Sub MappingWritesAnIndexForEveryUnit()
        Assert.Empty(RunWatershed(Sub(m)
                                      m.obnMapping.Checked = True
                                      m.txtChemCode.Text = "101,102"
                                      m.chkPMI_JSON.Checked = True
                                  End Sub))
        ' RQ has one row for each of the 4415 units, with a local and an accumulated column per
        ' chemical.
        Assert.Equal(4415, Query("select * from RQ").Count)
        ' Unit 887 gets 886's 2200 lb after 886's travel time, over the area of 887, 886, 885 and 884.
        Dim area = Unit("AREAkm2", 887) + Unit("AREAkm2", 886) + Unit("AREAkm2", 885) + Unit("AREAkm2", 884)
        ' Worked value: 886's 2200 lb, decayed over 886's travel time as in the site test, divided
        ' by the four units' summed area over 2.56 and then by 1.0.
        Dim expected = 2200 * Math.Exp(-0.693 / 60 * Unit("maxTravelHr", 886) / 24) / (area / 2.56) / 1.0
        Dim rq = Query("select c101, c101acc, c102 from RQ where FROM_NODE=887")(0)
        ' 887 has no use of its own, so its local c101 is 0, while c101acc carries the load from
        ' upstream.
        Assert.Equal(0.0, CDbl(rq(0)))
        Assert.Equal(expected, CDbl(rq(1)), 3)
        Dim pmi = File.ReadAllLines("PMI.csv")
        ' PMI.csv is tab-separated with quoted names: FROM_NODE, HUC, then a local and an
        ' accumulated column for each code in the order typed.
        Assert.Equal("""FROM_NODE""" & vbTab & """HUC""" & vbTab & """c101""" & vbTab & """c101acc""" & vbTab & """c102""" & vbTab & """c102acc""", pmi(0))
        ' The 4416 lines are the header plus one line for each of the 4415 RQ rows; the JSON file
        ' likewise has 4415 name entries.
        Assert.Equal(4416, pmi.Length)
        Dim json = File.ReadAllLines("priority_index.json")
        Assert.Equal(4415, json.Count(Function(l) l.StartsWith("{""name"": ")))
        Assert.Contains("priority_index.json", File.ReadAllText("Prioritization.htm"))
    End Sub

    <Fact>
    Public Sub MappingNormalizesByFlowOrAreaWithOrWithoutDecay()
        Dim messages = RunWatershed(Sub(m)
                                        m.obnMapping.Checked = True
                                        m.txtChemCode.Text = "101"
                                        m.chkUseAdjust.Checked = False
                                        m.obnNormalizeByFlow.Checked = True
                                    End Sub)
        ' Flow normalization must show exactly one beta notice.
        Assert.StartsWith("The beta option of normalizing PMI by flow is checked.", messages.Single())
        Dim rq = Query("select c101, c101acc from RQ where FROM_NODE=887")(0)
        ' Without decay, the accumulated value at 887 is the raw 2200 lb over 887's accumulated
        ' runoff, while 886's local value divides by 886's own runoff and is checked to two
        ' decimals.
        Assert.Equal(2200 / Unit("RUNOFFaccinch", 887), CDbl(rq(1)), 3)
        Assert.Equal(2200 / Unit("RUNOFFinch", 886), CDbl(Query("select c101 from RQ where FROM_NODE=886")(0)(0)), 2)
        RunWatershed(Sub(m)
                         m.obnMapping.Checked = True
                         m.txtChemCode.Text = "101"
                         m.chkUseAdjust.Checked = False
                     End Sub)
        ' Area normalization applies here: the same four-unit area as in the decayed mapping test,
        ' but the 2200 lb are not decayed.
        Dim area = Unit("AREAkm2", 887) + Unit("AREAkm2", 886) + Unit("AREAkm2", 885) + Unit("AREAkm2", 884)
        Assert.Equal(2200 / (area / 2.56), CDbl(Query("select c101acc from RQ where FROM_NODE=887")(0)(0)), 3)
        ' An unknown chem code stops the run with a single message.
        Assert.Equal({"pesticide with chem_code of 999 is not find in the AGCAannual table!"}, RunWatershed(Sub(m)
                                                                                                                  m.obnMapping.Checked = True
                                                                                                                  m.txtChemCode.Text = "999"
                                                                                                              End Sub))
    End Sub

    <Fact>
    Public Sub SubHucResolutionUsesTheCatchmentDatabase()
        Dim messages = RunWatershed(Sub(m)
                                        ' On Unix, Path.Combine with D: yields the relative path
                                        ' D:/OBVAREN/..., so the copy lands inside the working
                                        ' folder before Prioritize... is clicked.
                                        Dim folder = Path.Combine("D:", "OBVAREN", "prioritization", "data")
                                        Directory.CreateDirectory(folder)
                                        File.Copy("data.mdb", Path.Combine(folder, "data14.mdb"))
                                        m.chkHUC14.Checked = True
                                        m.obnWatershed.Checked = True
                                        m.obnManualSite.Checked = True
                                        m.txtHUC12.Text = "180600051505"
                                    End Sub)
        Assert.StartsWith("The beta option of using catchments", messages.Single())
        Dim sub14 = Path.Combine("D:", "OBVAREN", "prioritization", "data", "data14.mdb")
        ' The model ran on the copied catchment database: fig, with 200 rows, is in data14.mdb and
        ' absent from data.mdb.
        Assert.Equal(200, Query("select * from fig", sub14).Count)
        Assert.Empty(Query("select name from sqlite_master where name='fig'"))
        ' The 101 total there is 2200 lb plus 900 lb, compared exactly.
        Assert.Equal(2200.0 + 900, CDbl(Query("select use from usetox1 where chem_code=101", sub14)(0)(0)))
    End Sub
End Class
