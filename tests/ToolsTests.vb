Imports Prioritization

''' <summary>The Tools menu: traversal of HUC12s, the flow sequence and the AOI/POI wizard.</summary>
<Collection("UI")>
Public Class ToolsTests
    Inherits UiTest

    ''' <summary>
    ''' Each code is typed and traversed in turn inside the traversal window: an invalid code must
    ''' raise a message, a unit with nothing upstream lists only itself, and a basin outlet lists
    ''' its whole basin.
    ''' </summary>
    <Fact>
    Public Sub TraversalListsTheUnitsUpstreamItselfFirst()
        NewFolder()
        Dim lists As New List(Of String())
        ' Dialogs hands this to the traversal window once, through BeginInvoke, so it runs on that
        ' window's message loop while the menu click is still waiting.
        Dim traverse = Sub(f As Form)
                           Dim t = CType(f, frmTraversal)
                           ' The first code has eleven digits, so it brings up the one message
                           ' asserted below; what it adds to lists is never checked.
                           For Each huc In {"18060001088", "180600010884", "180600151766"}
                               t.txtHUClocal.Text = huc
                               t.btnTraverse.PerformClick()
                               ' Blank lines in the result box are dropped before the list is
                               ' kept.
                               lists.Add(t.txtHUC12s.Lines.Where(Function(l) l <> "").ToArray())
                           Next
                           t.Close()
                       End Sub
        Using d As New Dialogs(other:=traverse)
            ShowMain().TraversalOfHUC12sToolStripMenuItem.PerformClick()
            Assert.Equal({"Not a valid 12-digit unit code!"}, d.Messages)
        End Using
        Assert.Equal({"180600010884"}, lists(1))
        ' The outlet of the second basin: all its 883 units, the outlet first.
        Assert.Equal(883, lists(2).Length)
        Assert.Equal("180600151766", lists(2)(0))
        Assert.Contains("180600051509", lists(2))
    End Sub

    <Fact>
    Public Sub FlowSequenceNumbersUpstreamUnitsFirst()
        Dim dir = NewFolder()
        ' Only the file dialog titled SWMP database gets a path, the working folder's data.mdb;
        ' any other dialog gets Nothing, so it is cancelled or answered OK.
        Using d As New Dialogs(Function(t) If(t = "SWMP database", Path.Combine(dir, "data.mdb"), Nothing))
            Dim item = ShowMain().UpdateFlowSequenceToolStripMenuItem
            item.Enabled = True ' the designer leaves it disabled
            item.PerformClick()
            ' Besides the single Done! message, the rows checked below give each unit a lower
            ' FLOWSEQ than the unit it drains into: 17 gets 6 and 16 gets 7. TO_NODE 0 marks 15
            ' and 16 as outlets.
            Assert.Equal({"Done!"}, d.Messages)
        End Using
        ' 11 and 12 drain into 13, 13 and 14 into 15, 17 into 16.
        Assert.Equal({"11 1 3 1", "12 2 3 2", "13 3 5 3", "14 4 5 4", "15 5 0 5", "16 6 0 7", "17 7 6 6"},
                     Query("select HUC, FROM_NODE, TO_NODE, FLOWSEQ from HUC14").Select(Function(r) String.Join(" ", r)))
    End Sub

    ''' <summary>Answers the wizard's pages: each gets its step, from its own message loop.</summary>
    Private Shared Function Wizard(ByVal steps As Dictionary(Of Type, Action(Of Form))) As Action(Of Form)
        ' Pages whose type has no step are left untouched, and each page instance gets its step
        ' only once, because Dialogs keeps the forms it has already handled.
        Return Sub(f As Form)
                   If steps.ContainsKey(f.GetType()) Then steps(f.GetType())(f)
               End Sub
    End Function

    Private Shared Function Answer(ByVal exportTo As String) As Func(Of String, String)
        ' Prompts asking to continue get Yes and the Save As dialog gets exportTo; other messages
        ' get OK, and other file dialogs are cancelled, as is Save As when exportTo is Nothing.
        Return Function(t) If(t.Contains("Continue") OrElse t.Contains("[Yes] to continue"), "Yes", If(t = "Save As", exportTo, Nothing))
    End Function

    <Fact>
    Public Sub WizardEndsInTheAreasAndPesticidesOfInterest()
        Dim dir = NewFolder()
        Dim exported = Path.Combine(dir, "mine.csv")
        ' The page steps fill these while the wizard runs, and they are checked after both runs;
        ' none of the starting values can pass those checks.
        Dim pois As String() = Nothing, huc8s As Integer = 0, inverted As Integer = -1
        Dim steps As New Dictionary(Of Type, Action(Of Form)) From {
            {GetType(frmAOI1), Sub(f) CType(f, frmAOI1).btnNext.PerformClick()},
            {GetType(frmAOI2), Sub(f)
                                   Dim page = CType(f, frmAOI2)
                                   pois = page.dgvPOI.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()
                                   page.btnInvertPOI.PerformClick() ' the three preselected rows as loaded
                                   ' Counted right after inverting: every loaded row starts
                                   ' checked, so inverting leaves none and inverted must be 0.
                                   inverted = page.dgvPOI.Rows.Cast(Of DataGridViewRow).Count(Function(r) CBool(r.Cells(0).Value))
                                   ' With nothing selected, Next shows the no-POI warning and
                                   ' stays on the page; after All, Next asks to confirm 3 POIs,
                                   ' which Answer accepts with Yes.
                                   page.btnNonePOI.PerformClick()
                                   page.btnNext.PerformClick()
                                   page.btnAllPOI.PerformClick()
                                   page.btnNext.PerformClick()
                               End Sub},
            {GetType(frmAOI3), Sub(f)
                                   Dim page = CType(f, frmAOI3)
                                   huc8s = page.dgvHUC8.Rows.Count
                                   page.txtUserHUC8.Clear() ' the page keeps the first run's text
                                   ' Same pattern as the POI page: Next with no HUC8 shows the
                                   ' warning, then rows 0 to 2 are checked by hand.
                                   page.btnNonePOI.PerformClick()
                                   page.btnNext.PerformClick()
                                   For i = 0 To 2
                                       page.dgvHUC8.Rows(i).Cells(0).Value = True
                                   Next
                                   ' The typed text repeats row 0's code among blanks and empty
                                   ' entries, so the confirmation must still count 3 HUC8s.
                                   page.txtUserHUC8.Text = " " & CStr(page.dgvHUC8.Rows(0).Cells(1).Value) & ", ," ' nothing new
                                   page.btnNext.PerformClick()
                               End Sub},
            {GetType(frmAOI4), Sub(f)
                                   Dim page = CType(f, frmAOI4)
                                   ' Export opens the Save As dialog, which Answer fills with
                                   ' exported; that file is later compared with AOIPOI.csv.
                                   page.btnExport.PerformClick()
                                   page.btnNext.PerformClick()
                               End Sub}}
        Dim main = ShowMain()
        main.chkExcludeNoTOX.Checked = True
        ' The wizard runs twice in one session: each run gives the main window back enabled.
        For run As Integer = 1 To 2
            File.Delete(exported) ' else the save dialog asks before overwriting it
            ' A new Dialogs for each run keeps Messages to that run alone, which the run-dependent
            ' assertion below relies on.
            Using d As New Dialogs(Answer(exported), Wizard(steps))
                main.AOIPOIDeterminationToolStripMenuItem.PerformClick()
                ' These are checked inside the loop, so a window left minimized or disabled fails
                ' on the run that caused it.
                Assert.Equal(FormWindowState.Normal, main.WindowState)
                Assert.True(main.Enabled)
                Assert.Contains("Please select at least one POI!", d.Messages)
                Assert.Contains("In total 3 POIs are selected. Continue for the next step?", d.Messages)
                Assert.Contains("Please select at least one HUC8!", d.Messages)
                Assert.Contains("In total 3 HUC8s are selected. Continue for the next step?", d.Messages)
                ' The second run finds the first run's results and re-runs the model (Yes).
                Assert.Equal(run = 2, d.Messages.Any(Function(m) m.StartsWith("Previous modeling results are found. Model re-run is only needed if you updated the study domain.")))
            End Using
        Next
        ' These are the POI grid's second-column values as loaded on the last run's second page.
        Assert.Equal({"101", "102", "104"}, pois)
        Assert.Equal(0, inverted)
        Assert.Equal(75, huc8s)
        Assert.Equal(4415, Query("select * from RQall").Count)
        Assert.NotEmpty(Query("select * from HUC8 where Ranktemp > 0"))
        Dim lines = File.ReadAllLines("AOIPOI.csv")
        Assert.Equal("""HUC""" & vbTab & """HUCNAME""" & vbTab & """MainTrib""" & vbTab & """CHEMCODE_IRR""", lines(0))
        ' Three HUC8s, each with its top three main stem and top three tributary units.
        Assert.Equal(19, lines.Length)
        ' The 19 lines are the header plus 3 HUC8s times 6 units; 3 HUC8s times 3 main stem units
        ' give the 9 Mainstem lines.
        Assert.Equal(9, lines.Count(Function(l) l.Contains("""Mainstem""")))
        Assert.Equal(lines, File.ReadAllLines(exported))
        Assert.False(Application.OpenForms.Cast(Of Form).Any(Function(f) f.Visible AndAlso f.GetType().Name.StartsWith("frmAOI")))
    End Sub

    ''' <summary>
    ''' Choosing the HUC4 option without picking a HUC4 must warn; with item 5 checked, the domain
    ''' becomes basin 1806 and the HUC8 page shows its HUC8s.
    ''' </summary>
    <Fact>
    Public Sub WizardDomainIsStatewideOrTheChosenHuc4s()
        NewFolder()
        Dim huc8s = -1
        Dim steps As New Dictionary(Of Type, Action(Of Form)) From {
            {GetType(frmAOI1), Sub(f)
                                   Dim page = CType(f, frmAOI1)
                                   page.obnHUC4POI.Checked = True
                                   page.btnNext.PerformClick()
                                   page.clbHUC4.SetItemChecked(5, True)
                                   page.btnNext.PerformClick()
                               End Sub},
            {GetType(frmAOI2), Sub(f)
                                   Dim page = CType(f, frmAOI2)
                                   page.btnNext.PerformClick()
                               End Sub},
            {GetType(frmAOI3), Sub(f)
                                   huc8s = CType(f, frmAOI3).dgvHUC8.Rows.Count
                                   ' Closing the HUC8 page after counting its rows ends the test's
                                   ' walk through the wizard there.
                                   f.Close()
                               End Sub}}
        Using d As New Dialogs(Answer(Nothing), Wizard(steps))
            Dim main = ShowMain()
            main.chkExcludeNoTOX.Checked = True
            main.AOIPOIDeterminationToolStripMenuItem.PerformClick()
            Assert.Contains("You checked the option for HUC4-based domain, but did not select any HUC4.", d.Messages)
            ' The chosen HUC4 is written into txtHUC12, followed by a comma.
            Assert.Equal("1806,", main.txtHUC12.Text)
        End Using
        ' Basin 1806 has uses in sections E01 and E02 only; the HUC8 list is its 15 HUC8s.
        Assert.Empty(Query("select * from usetox1 where chem_code=106"))
        Assert.NotEmpty(Query("select * from usetox1 where chem_code=101"))
        Assert.Equal(15, huc8s)
    End Sub
End Class
