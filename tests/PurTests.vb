Imports Prioritization

''' <summary>The PUR data box of Advanced Options: download from the PUR tables and import from text files.</summary>
<Collection("UI")>
Public Class PurTests
    Inherits UiTest

    ''' <summary>Starts the program, chooses download or import for a year and clicks Download; returns the messages.</summary>
    Private Shared Function Fetch(ByVal import As Boolean, ByVal year As String, ByVal respond As Func(Of String, String)) As List(Of String)
        ' Dialogs hands respond the text or title of each box the program raises and gives back
        ' its answer, such as Yes, No or a folder path; d.Messages is read inside the Using block,
        ' before the Dialogs object is disposed.
        Using d As New Dialogs(respond)
            Dim main = ShowMain()
            ' The PUR data box sits on TabPage2, so that tab is selected before its controls are
            ' set and the button clicked.
            main.TabControl1.SelectedTab = main.TabPage2
            main.chkQueryOnline.Checked = True
            main.txtYearPUR2Download.Text = year
            If import Then main.obnImportPUR.Checked = True Else main.obnDownloadPUR.Checked = True
            main.btnDownload.PerformClick()
            Return d.Messages
        End Using
    End Function

    ''' <summary>A pPUR table as lines "chem site prodno county month totlbs mtrs".</summary>
    Private Shared Function Rows(ByVal table As String) As String()
        ' Values print with the invariant culture, so a pound total of 150 reads 150 on any
        ' machine; a null or empty mtrs becomes an empty string, which leaves the trailing space
        ' seen in 103's row of the 2016 import.
        Return Query("select chem_code, site_code, prodno, county_cd, month1, totlbs, mtrs from " & table & " order by chem_code, month1").
            Select(Function(r) String.Join(" ", r.Select(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))).ToArray()
    End Function

    Private Shared ReadOnly PurFolder As String = Path.Combine(Here, "data", "pur")

    <Fact>
    Public Sub DownloadBuildsTheYearFromPurAndProducts()
        NewFolder()
        Dim messages = Fetch(False, "2015", Function(t) If(t.EndsWith("Continue with data downloading?"), "Yes", Nothing))
        Assert.Equal("PUR data of year 2015 has been downloaded.", messages.Last())
        ' Pounds of product times the ingredient's percent, by chemical, site, product, county, month and section.
        Assert.Equal({"101 29143 1001 10 4 150 M15S20E01", "101 29143 1001 10 5 25 M15S20E01",
                      "102 29143 1003 54 5 50 M15S20E02",
                      "105 29143 1001 10 4 60 M15S20E01", "105 29143 1001 10 5 10 M15S20E01",
                      "109 10 1009 10 6 40 M15S20E03"}, Rows("pPUR2015"))
    End Sub

    <Fact>
    Public Sub AnExistingYearIsReplacedOnlyAfterYes()
        NewFolder()
        ' A one-column pPUR2015 makes the year already present, so download asks whether to update
        ' it before replacing anything.
        Query("create table pPUR2015 (chem_code INTEGER)")
        ' Answering No to that update question leaves the table as created, empty; the next call
        ' answers Yes to every box and the year is rebuilt with its six rows.
        Dim messages = Fetch(False, "2015", Function(t) If(t.EndsWith("Continue with data downloading?"), "Yes", "No"))
        Assert.EndsWith("Do you want to update it?", messages.Last())
        Assert.Empty(Query("select * from pPUR2015"))
        messages = Fetch(False, "2015", Function(t) "Yes")
        Assert.Equal(6, Query("select * from pPUR2015").Count)
        ' Import of the now present year, answered No, shows just that one question and keeps the
        ' six downloaded rows.
        messages = Fetch(True, "2015", Function(t) "No")
        Assert.Equal(1, messages.Count)
        Assert.Equal(6, Query("select * from pPUR2015").Count)
        ' An empty year, or 20l5 with a letter l, is turned away with one message by both download
        ' and import.
        Assert.Equal({"Please specify a year of PUR data for downloading."}, Fetch(False, "", Nothing))
        Assert.Equal({"Please specify a year of PUR data for downloading."}, Fetch(True, "", Nothing))
        Assert.Equal({"Please specify a year of PUR data for downloading."}, Fetch(False, "20l5", Nothing))
        Assert.Equal({"Please specify a year of PUR data for downloading."}, Fetch(True, "20l5", Nothing))
    End Sub

    <Fact>
    Public Sub ImportReadsTheYearsTextFiles()
        NewFolder()
        ' The folder box is answered with PurFolder, whose 2015 text files give the three rows
        ' below.
        Dim messages = Fetch(True, "2015", Function(t) If(t = "Browse For Folder", PurFolder, Nothing))
        Assert.Equal("PUR data of year 2015 has been imported.", messages.Last())
        Assert.Equal({"101 29143 1001 10 4 50 M15S20E01", "102 29143 1003 10 5 45 M15S20E02", "109 10 1009 10 6 12 M15S20E01"}, Rows("pPUR2015"))
        Assert.Empty(Query("select name from sqlite_master where name='udc15'"))
    End Sub

    <Fact>
    Public Sub ImportBuildsComtrsOnlyFromElevenCharacters()
        NewFolder()
        Fetch(True, "2016", Function(t) If(t = "Browse For Folder", PurFolder, Nothing))
        ' 103's rows have a "?", an empty range or a one-digit section: no section. County 5 is padded to 05.
        Assert.Equal({"101 29143 1001 10 4 40 M15S20E11", "102 29143 1003 54 5 40 M15S20E14",
                      "103 2006 1004 10 7 18 ", "105 29143 1006 5 8 9 M15S20E14"}, Rows("pPUR2016"))
        ' A folder with no files in it makes the 2017 import stop with a single message.
        Dim empty = Path.Combine(Environment.CurrentDirectory, "empty")
        Directory.CreateDirectory(empty)
        Dim messages = Fetch(True, "2017", Function(t) If(t = "Browse For Folder", empty, Nothing))
        Assert.StartsWith("The located folder does not include valid data files", messages.Single())
    End Sub
End Class
