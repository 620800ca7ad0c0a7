' Collects the user's settings for a pesticide-use prioritization run, checks them, and drives the
' steps that build and report the use ranking. QueryPUR pulls one year of PUR application records
' into a pPUR<year> table, summed to active-ingredient pounds. Sys_Ini validates the form and sets
' the shared YearPUR, Years and cumulative probabilities p. FillUseRank turns p(1)..p(4) into use
' cut points in UseCutValues and writes a rank of 1 to 5 on each row. ExportReport2 writes the
' ranked table to Scores.csv and Prioritization.htm, with ExportReportHead printing those same cut
' points. p must therefore be set before FillUseRank runs, and FillUseRank must run before the
' header is written.
Imports System.IO
Imports DAO
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    ' individual use pattern rank
    Public UseCutValues(4) As Double
    ''' <summary>
    ''' Cumulative probabilities for the five use ranks; indices 1 to 5 are read, p(5) is 1. Sys_Ini
    ''' fills them from the user's text or from defaults, while receivepercentile swaps in a whole
    ''' new array.
    ''' </summary>
    Public p(5) As Double
    Private NoTox As Single = 100001

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Keeps the given county list in arrCounty and shows it comma-separated in txtPURCounty; for
    ''' example, {19, 37} is shown as "19,37".
    ''' </summary>
    Public Sub receivecounty(ByVal newCounty As ArrayList)
        arrCounty = New ArrayList
        arrCounty = newCounty
        Dim strcounty As String = Nothing
        Dim vcounty As Integer
        If arrCounty.Count > 0 Then
            ' Each item is taken as an Integer, so the list is expected to hold county numbers.
            For Each vcounty In arrCounty
                strcounty = strcounty & vcounty & ","
            Next
            ' Drops the trailing comma; an empty list skips this, and the text box is set to
            ' Nothing.
            strcounty = strcounty.Substring(0, strcounty.Length - 1)
        End If
        txtPURCounty.Text = strcounty
    End Sub

    ''' <summary>
    ''' Array assignment shares the caller's array, so later changes the caller makes to it also
    ''' reach FillUseRank through p.
    ''' </summary>
    Public Sub receivepercentile(ByVal newp() As Double)

        p = newp
    End Sub
    ''' <summary>
    ''' Writes a use rank of 1 to 5 into RankFieldName for every row of TableName, using percentile
    ''' cut points of DataFieldName. It also zeroes benchmark and toxscore where benchmark is null.
    ''' </summary>
    Private Sub FillUseRank(ByVal dbase As DAO.Database, ByVal TableName As String, ByVal DataFieldName As String, ByVal RankFieldName As String)
        ' with given dbase, tablename used in use ranking, field name for data to be ranked and receive use rank index, rank upper bounds
        ' find the bounds
        Dim UseValue() As Double = TableFun.FILLbyMDB(dbase, TableName, DataFieldName, 1, Nothing)
        ' An empty table (no use in the domain) has nothing to rank.
        If UseValue Is Nothing Then Exit Sub
        ' to organize the lookup table for the value to use_pattern_rank
        Dim iValue As Integer
        ' Cut point k is the p(k) percentile of all use values; with the defaults, UseCutValues(1)
        ' is the 70th percentile and UseCutValues(4) the 98th.
        For iValue = 1 To 4
            UseCutValues(iValue) = SysFun.percentile(UseValue, p(iValue))
        Next
        Dim rst As DAO.Recordset, rst2 As DAO.Recordset
        Dim rowValue As Double
        Dim frmRowUseRank As Integer
        rst = dbase.OpenRecordset(TableName, DAO.RecordsetTypeEnum.dbOpenDynaset)
        Dim noToxList As String = Nothing
        While Not rst.EOF
            ' A null use counts as 0, so it falls in rank 1 unless the first cut point is 0 or
            ' below.
            If rst.Fields(DataFieldName).Value Is System.DBNull.Value Then
                rowValue = 0
            Else
                rowValue = rst.Fields(DataFieldName).Value
            End If
            ' The rank is the first cut point that the value is below; if none is, the For ends
            ' with the counter at 5. For cuts 10, 50, 200 and 900, a value of 60 gets rank 3 and a
            ' value of 1000 gets rank 5. A value equal to a cut point moves up to the next rank.
            For frmRowUseRank = 1 To 4

                If rowValue < UseCutValues(frmRowUseRank) Then Exit For
            Next

            ' DAO dynaset rows must be put in edit mode before field assignment and saved with
            ' Update before moving on.
            rst.Edit()
            rst.Fields(RankFieldName).Value = frmRowUseRank
            ' Rows without a benchmark get 0 for both benchmark and toxscore, so later steps read
            ' a number instead of null.
            If rst.Fields("benchmark").Value Is System.DBNull.Value Then
                rst.Fields("benchmark").Value = 0
                rst.Fields("toxscore").Value = 0
                noToxList = noToxList & rst.Fields("chem_code").Value & ";"
            End If
            rst.Update()
            rst.MoveNext()
        End While
        rst.Close()
        rst = Nothing
    End Sub
    ''' <summary>
    ''' Downloads one year of PUR data from the database at PathNameDatabase into the table
    ''' pPUR&lt;year&gt;. It asks before replacing an existing copy, and clears chkQueryOnline when
    ''' the user declines the download or when it finishes.
    ''' </summary>
    Private Sub QueryPUR()
        If Me.txtYearPUR2Download.Text = Nothing OrElse Not IsNumeric(Me.txtYearPUR2Download.Text) Then
            MsgBox("Please specify a year of PUR data for downloading.")
            Exit Sub
        End If
        Dim intyear As Integer
        Dim QueryTB As String
        Dim AnsPUR As MsgBoxResult
        Dim msg As String
        Dim dbNPIC As DAO.Database
        intyear = Me.txtYearPUR2Download.Text
        ' For example, a year of 2016 gives the table name pPUR2016.
        QueryTB = "pPUR" & intyear
        msg = "For online PUR data downloading, please make sure that your computer system is appropriately configured for ODBC connection to the Oracle server." + Chr(13)
        msg = msg & "Please refer to user manual, Appendix 1, for more information." + Chr(13) + Chr(13)
        msg = msg & "Continue with data downloading?"
        AnsPUR = MsgBox(msg, MsgBoxStyle.YesNo)
        If AnsPUR = MsgBoxResult.No Then
            'uncheck the query online check box
            Me.chkQueryOnline.Checked = False
            Exit Sub
        End If
        Dim daoEngine As New DAO.DBEngine
        dbNPIC = daoEngine.OpenDatabase(PathNameDatabase)
        If TableFun.IsTableExist(dbNPIC, QueryTB) Then
            msg = "PUR data of year" & intyear & " has already existed in the database." + Chr(13)
            msg = msg & "It's downloaded at " & TableFun.ReturnDateCreated(dbNPIC, QueryTB) & "." + Chr(13)
            msg = msg & "Do you want to update it?"
            AnsPUR = MsgBox(msg, MsgBoxStyle.YesNo)
            If AnsPUR = MsgBoxResult.Yes Then
                ' The make-table query below creates QueryTB, so the old copy is dropped first.
                dbNPIC.Execute("drop table " & QueryTB)
            Else
                ' The database was opened in this method, so it is closed here before leaving on a
                ' decline.
                dbNPIC.Close()
                Exit Sub
            End If
        End If
        MsgBox("It takes up to 5 minutes for PUR query. " + Chr(13) + "Please wait to be notified when the process is done.")
        ' Active-ingredient pounds are product pounds times prodchem_pct / 100, summed per
        ' chemical, site, product, county, application month and mtrs. The mtrs key is the
        ' concatenation of base line meridian, township, range and section fields.
        msg = "SELECT chem_code, site_code,pur.prodno,county_cd, month(applic_dt) AS month1, sum(cdbl(lbs_prd_used)*cdbl(prodchem_pct)/100) AS totlbs,"
        msg = msg & "(base_ln_mer & township & tship_dir & range & range_dir & section) AS mtrs"
        msg = msg & " INTO " & QueryTB & " FROM PROD_CHEM, PUR WHERE PROD_CHEM.PRODNO=PUR.PRODNO"
        ' Site codes in the range, or equal to 40008, need unit_treated 'A'. Codes 10, 30 and 40
        ' are kept whatever their unit; only rows of the chosen year with positive chem_code and
        ' pounds are included.
        msg = msg & "  and ((((site_code between 150 and 40000) or site_code=40008) and unit_treated='A') or site_code in (10,30,40)) and PUR.year=" & intyear
        msg = msg & " and chem_code>0 and lbs_prd_used>0 GROUP BY chem_code, site_code, pur.prodno, county_cd, month(applic_dt), (base_ln_mer & township & tship_dir & range & range_dir & section)"
        dbNPIC.Execute(msg)
        MsgBox("PUR data of year " & intyear & " has been downloaded.")
        dbNPIC.Close()
        dbNPIC = Nothing
        Me.chkQueryOnline.Checked = False
    End Sub
    ''' <summary>
    ''' Builds pPUR&lt;YearPUR&gt; in the given database by month and county only, without product
    ''' or section detail. The caller keeps ownership of dbase, which is not closed here.
    ''' </summary>
    Private Sub QueryPUR_bk(ByVal dbase As DAO.Database)
        ' backup of the original, based on month only
        Dim QueryTB As String
        Dim AnsPUR As MsgBoxResult
        Dim msg As String
        QueryTB = "pPUR" & YearPUR
        If TableFun.IsTableExist(dbase, QueryTB) Then
            msg = "PUR data of year" & YearPUR & " is found in the offline database." + Chr(13)
            msg = msg & "It's downloaded at " & TableFun.ReturnDateCreated(dbase, QueryTB) & "." + Chr(13)
            msg = msg & "Do you want to update it?"
            AnsPUR = MsgBox(msg, MsgBoxStyle.YesNo)
            If AnsPUR = MsgBoxResult.Yes Then
                dbase.Execute("drop table " & QueryTB)
            Else
                Exit Sub
            End If
        End If
        MsgBox("It takes up to 5 minutes for PUR query. " + Chr(13) + "Please wait to be notified when the process is done.")
        'total coverage: agriculture 100,150~30000; ROW 40000, 40008
        'single chem
        msg = "SELECT PROD_CHEM.CHEM_CODE, county_cd, month(applic_dt) AS month1, 1 as site_grp_cat, sum(cdbl(lbs_prd_used)*cdbl(prodchem_pct)/100) AS totlbs"
        ' The first pass creates the table with site_grp_cat fixed at 1 for the site codes covered
        ' by the range.
        msg = msg & " INTO " & QueryTB & " FROM PROD_CHEM, PUR"
        msg = msg & " WHERE PROD_CHEM.PRODNO=PUR.PRODNO and ((site_code between 150 and 40000) or site_code=40008) and unit_treated='A' and PUR.year=" & YearPUR
        msg = msg & " GROUP BY PROD_CHEM.CHEM_CODE, county_cd, month(applic_dt)"
        dbase.Execute(msg)
        'add coverage for dieldrin usage with PMI
        msg = "INSERT INTO " & QueryTB & " SELECT PROD_CHEM.CHEM_CODE, county_cd, month(applic_dt) AS month1, site_code as site_grp_cat, sum(cdbl(lbs_prd_used)*cdbl(prodchem_pct)/100) AS totlbs"
        msg = msg & " FROM PROD_CHEM, PUR"
        msg = msg & " WHERE PROD_CHEM.PRODNO=PUR.PRODNO and  site_code in (10,30,40) and PUR.year=" & YearPUR
        msg = msg & " GROUP BY PROD_CHEM.CHEM_CODE, county_cd, month(applic_dt),site_code"
        dbase.Execute(msg)

        MsgBox("PUR data of year " & YearPUR & " has been downloaded.")
    End Sub
    ''' <summary>
    ''' Returns True only when every check passes. Each failure shows a message and jumps to
    ''' EndSysIni with False. Along the way it sets YearPUR, Years and p, and may uncheck
    ''' chkMainstream, obnWatershed and the watershed sub-options.
    ''' </summary>
    Private Function Sys_Ini() As Boolean
        ' check form select items in intface
        ' use pattern
        Dim tmpmsg As String = Nothing
        Dim blnOK As Boolean
        Dim pratio() As String

        blnOK = True
        If Me.chkHUC14.Checked Then
            tmpmsg = "The beta option of using catchments for watershed delineation is checked. [Yes] to continue; [No] to exit."
            If MsgBox(tmpmsg, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                blnOK = False
                GoTo EndSysIni
            End If
        End If
        If obnNormalizeByFlow.Checked Then
            tmpmsg = "The beta option of normalizing PMI by flow is checked. [Yes] to continue; [No] to exit."
            If MsgBox(tmpmsg, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                blnOK = False
                GoTo EndSysIni
            End If

        End If
        If Me.chkBM.Checked = False And Me.chkHH.Checked = False And Me.chkDWS.Checked = False Then
            MsgBox("Please select at least one of the toxicity databases (Aquatic Life Benchmark, Drinking Water Standard, and/or Human Health Benchmark).")
            blnOK = False
        ElseIf Me.chkAg.Checked = False And Me.chkUrban.Checked = False And Me.chkSiteCodes.Checked = False Then
            MsgBox("Please specify pesticide use pattern(s) for prioritization.")
            blnOK = False
        Else
            ' year of interest
            YearPUR = CInt(Me.txtYearPUR.Text)
            ' Years counts both end years and is capped so the range never starts before 1990. For
            ' example, 2016 from 2012 gives 5, while 2016 from 1980 gives 37, capped to 27.
            Years = YearPUR - CInt(Me.txtYearPURfrom.Text) + 1 'num of years data req.
            Years = Math.Min(Years, YearPUR - 1990 + 1)
            Dim rslt As Boolean = False
            ' If rslt comes back False, the text left in tmpmsg is shown as the details.
            Call PURsummary(tmpmsg, rslt)
            If rslt = False Then
                tmpmsg = "PUR data in the model database are not sufficient for prioritization. More details:" + Chr(13) + Chr(13) + tmpmsg
                MsgBox(tmpmsg)
                blnOK = False
            Else
                ' site-specific analysis check
                If Me.chkMONICOUNTY.Checked Then
                    If Me.txtMONICOUNTY.Text = "" And Me.txtMONISITE.Text = "" Then
                        MsgBox("For site-specific analysis, please specify a site or a county.")
                        blnOK = False
                        GoTo EndSysIni
                    End If
                End If
                'use-pattern ranking
                If Me.chkProbability4UseRanking.Checked Then
                    tmpmsg = Me.txtProbability4UseRanking.Text
                    ' Exactly five comma-separated percentages are needed. They are read in
                    ' reverse, so the last one sets p(1), the share of the lowest rank.
                    pratio = tmpmsg.Split(","c)
                    If Not pratio.Length = 5 Then
                        MsgBox("Probabilities for pesticide use ranking are not in an appropriate format.", MsgBoxStyle.Critical)
                        blnOK = False
                        GoTo EndSysIni
                    End If
                    ' For example, "2,4,8,16,70" gives p(1)=0.70, p(2)=0.16, p(3)=0.08, p(4)=0.04
                    ' and p(5)=0.02.
                    p(1) = CSng(pratio(4)) / 100
                    p(2) = CSng(pratio(3)) / 100
                    p(3) = CSng(pratio(2)) / 100
                    p(4) = CSng(pratio(1)) / 100
                    p(5) = CSng(pratio(0)) / 100
                    ' The 0.0001 tolerance absorbs rounding from CSng and the division by 100.
                    If Math.Abs(p(1) + p(2) + p(3) + p(4) + p(5) - 1) > 0.0001 Then
                        MsgBox("Probabilities do not retrun to unit (100%).", MsgBoxStyle.Critical)
                        blnOK = False
                        GoTo EndSysIni
                    End If

                    ' Turns the shares into cumulative probabilities; the example above becomes
                    ' 0.70, 0.86, 0.94, 0.98 and 1, the same as the defaults.
                    p(2) = p(1) + p(2)
                    p(3) = p(2) + p(3)
                    p(4) = p(3) + p(4)
                    p(0) = 0 : p(5) = 1
                Else
                    p(1) = 0.7
                    p(2) = 0.86
                    p(3) = 0.94
                    p(4) = 0.98
                    p(5) = 1
                End If
                ' degradate check
                If Me.chkDegradateTox.Checked And Me.chkFinalList.Checked Then
                    MsgBox("Degradate prioritization is enabled, so it's not suggested to select the option to only report chemicals recommended for monitoring.")
                    blnOK = False
                    GoTo EndSysIni
                End If
                If chkWatershed.Checked Then
                    If obnWatershed.Checked Then
                        Dim strHUCs() As String
                        If Me.txtHUC12.Text = Nothing Then
                            MsgBox("Please specify a HUC12 for [watershed prioritization].")
                            blnOK = False
                            GoTo EndSysIni
                        End If
                        If Me.chkPURbyCounty.Checked Then
                            ' The user's answer to the box is not read; the watershed option is
                            ' cleared and validation fails either way.
                            MsgBox("You checked county-based prioritization in advanced options. Please unchecked that before performing watershed-based analysis.", MsgBoxStyle.OkCancel)
                            Me.obnWatershed.Checked = False
                            blnOK = False
                            GoTo EndSysIni
                        End If
                        ' A comma in the HUC12 text means several units. Mainstem analysis is
                        ' turned off, but validation still passes.
                        If Me.txtHUC12.Text.IndexOf(",") >= 0 And Me.chkMainstream.Checked Then
                            tmpmsg = "Mainstem analysis is not allowed for mulitple HUC12's. "
                            tmpmsg = tmpmsg & "The program will continue without mainstream analysis."
                            MsgBox(tmpmsg)
                            Me.chkMainstream.Checked = False
                        End If
                    End If


                    If obnCatchment.Checked Then
                        If obnPredefinedCatchment.Checked And cbxCatchment.SelectedIndex = -1 Then
                            MsgBox("Please select a site for sub-HUC12 analysis.")
                            blnOK = False
                            GoTo EndSysIni
                        End If
                        If obnManualCatchment.Checked And Me.txtCatchmentFilePathName.Text = Nothing Then
                            MsgBox("Please provide a list of Sections to define a sub-HUC12 catchment.")
                            blnOK = False
                            GoTo EndSysIni
                        End If
                    End If
                Else
                    ' With watershed analysis off, its sub-options are cleared so later steps do
                    ' not act on them.
                    obnWatershed.Checked = False
                    obnCatchment.Checked = False
                    obnMapping.Checked = False
                End If

            End If
        End If
EndSysIni:
        Return blnOK
    End Function
    ''' <summary>
    ''' Writes the HTML summary block for a run into pWriter. It reads the form and the shared
    ''' YearPUR, Years, UseCutValues, strAOI, blnUseAdjust and Version, and counts chemicals per
    ''' rank from the AGCA table.
    ''' </summary>
    Private Sub ExportReportHead(ByVal dbase As DAO.Database, ByVal ReportTableName As String, ByVal pWriter As StreamWriter)
        'purpose: return the report (htm file) header generally for the analysis
        Dim tmpmsg As String, temp As String
        Dim rst As DAO.Recordset
        Dim v(), i As Integer, rank As Integer
        Dim totAIs As Integer
        Dim AIsInRank() As Integer

        pWriter.WriteLine("<br>-------------------------------------------------")
        pWriter.WriteLine("<b><br>Monitoring Prioritization, Version " & Version & ", Report Summary:<br>")

        ' pur summary
        Dim tmpstr As String = Nothing
        ' Explicit site codes replace the use-pattern wording. Otherwise Agriculture and Urban
        ' with rights-of-way give "Agriculture and Urban  (including the rights-of-way
        ' applications)".
        If Me.chkSiteCodes.Checked = True Then
            tmpstr = "user-specified site_code(s)=" & txtSiteCodes.Text
        Else
            If Me.chkAg.Checked Then tmpstr = "Agriculture"
            If Me.chkUrban.Checked Then
                If tmpstr IsNot Nothing Then tmpstr = tmpstr & " and "
                tmpstr = tmpstr & "Urban "
            End If
            If chkROW.Checked Then
                tmpstr = tmpstr & " (including the rights-of-way applications)"
            Else
                tmpstr = tmpstr & " (excluding the rights-of-way applications)"
            End If
        End If
        pWriter.WriteLine("<br>Use pattern: " & tmpstr)
        tmpstr = "<br>Year(s) of PUR data: "
        If Years = 1 Then
            tmpstr = tmpstr & YearPUR
        Else
            tmpstr = tmpstr & YearPUR - (Years - 1) & " ~ " & YearPUR
        End If
        pWriter.WriteLine(tmpstr)
        pWriter.WriteLine("<br>PUR data version:")

        Dim QueryTB As String
        ' Lists the creation date of each yearly pPUR table from YearPUR back through Years years,
        ' stopping below 1990.
        For i = YearPUR To YearPUR - (Years - 1) Step -1
            If i < 1990 Then Exit For
            QueryTB = "pPUR" & i
            tmpstr = "Year" & i & " (" & TableFun.ReturnDateCreated(dbase, QueryTB) & ");  "
            pWriter.WriteLine(tmpstr)
        Next
        If obnAcute.Checked Then
            tmpstr = "Acute toxicity data"
        ElseIf obnChronic.Checked Then
            tmpstr = "Chronic toxicity data"
        Else
            tmpstr = "Acute and chronic toxicity data, whichever is lower"
        End If
        pWriter.WriteLine("<br>Toxicity data type: " & tmpstr)

        ' add tox database info
        tmpstr = Nothing
        If chkBM.Checked Then tmpstr = tmpstr & "USEPA Aquatic Life Benchmark; "
        If chkBE.Checked Then tmpstr = tmpstr & "Benchmark Equivalent (P); "
        If chkDWS.Checked Then tmpstr = tmpstr & "USEPA Drinking Water Standards (D); "
        If chkHH.Checked Then tmpstr = tmpstr & "USEPA Human Health Benchmark (H)"
        pWriter.WriteLine("<br>Toxicity data sources: " & tmpstr)

        tmpstr = "Off"
        If Me.chkDegradateTox.Checked Then tmpstr = "On"
        pWriter.WriteLine("<br>Prioritization for pesticide degradates: " & tmpstr)

        rst = dbase.OpenRecordset("select annualuserank,count(annualuserank) as AIsInRank from AGCA group by annualuserank")
        ' Ranks index the array directly, so annualuserank values must lie between 0 and 5.
        ReDim AIsInRank(5)
        totAIs = 0
        Do Until rst.EOF
            rank = rst.Fields("annualuserank").Value
            AIsInRank(rank) = rst.Fields("AIsInRank").Value
            totAIs = totAIs + AIsInRank(rank)
            rst.MoveNext()
        Loop
        rst.Close()
        rst = Nothing

        pWriter.WriteLine("<br>Method for use ranking: ")
        pWriter.WriteLine("Probabilistic method")
        pWriter.WriteLine("<ul>")
        ' Rank i+1 covers uses above cut point i. The share is the count over totAIs, rounded by
        ' CInt, so 14 of 200 chemicals prints 7%.
        For i = 4 To 1 Step -1
            tmpstr = "<li>use rate > " & SysFun.FS(UseCutValues(i), 10, 3, 2, False) & " lb[AI]/year (or selected months), score=" & i + 1
            tmpstr = tmpstr & ", with " & AIsInRank(i + 1) & " chemicals (" & CInt(AIsInRank(i + 1) / totAIs * 100) & "%)</li>"
            pWriter.WriteLine(tmpstr)
        Next i

        ' Rank 1 holds everything below the first cut point.
        tmpstr = "<li>use rate < " & SysFun.FS(UseCutValues(1), 10, 3, 2, False) & " lb[AI]/year (or selected months), score=1"
        tmpstr = tmpstr & ", with " & AIsInRank(1) & " chemicals (" & CInt(AIsInRank(1) / totAIs * 100) & "%)</li>"
        pWriter.WriteLine(tmpstr)

        pWriter.WriteLine("</ul>")

        pWriter.WriteLine("<br>Region of interest (by county codes, sampling site, or hydro-unit): " & strAOI)

        tmpstr = "Annual"
        If Me.chkPURbyMonth.Checked Then tmpstr = Me.txtPURMonth.Text
        pWriter.WriteLine("<br>Months of interest: " & tmpstr)
        If Me.chkMONICOUNTY.Checked Then
            tmpstr = "Historical monitoring data analysis "
            If Me.txtMONISITE.Text = "" Then
                tmpstr = tmpstr & " for the county of " & Me.txtMONICOUNTY.Text
            Else
                tmpstr = tmpstr & "for the site of " & Me.txtMONISITE.Text
            End If
            tmpstr = tmpstr & ", reported as detection freqency (DFlocal) and benchmark exceedance (BElocal)."
            pWriter.WriteLine("<br>" & tmpstr & "</br>")
        End If

        If chkWatershed.Checked And blnUseAdjust Then
            tmpstr = "<br><font color=red>"
            tmpstr = tmpstr & "Note for watershed-based prioritization: use data reported in the following table have been adjusted by pesticide dissipations in the stream network."
            tmpstr = tmpstr & "</font></br>"
            pWriter.WriteLine(tmpstr)
        End If
    End Sub
    ''' <summary>
    ''' Writes the report table to Scores.csv as tab-delimited text through the Jet Text driver. It
    ''' then writes Prioritization.htm, with links, the ExportReportHead summary and one HTML row
    ''' per record, and opens the page.
    ''' </summary>
    Private Sub ExportReport2(ByVal dbase As DAO.Database, ByVal ReportTableName As String)
        ' Purpose: export table of summary to HTM file and display on browser 
        Dim pWriter As StreamWriter
        Dim rst As DAO.Recordset
        Dim ColNum As Integer, i As Integer, strRowNum As Integer, RowNum As Integer, strTable As String
        Dim AccessName As String, stext As String, sqlstr As String
        Dim p As String
        Dim htmName As String

        ' This local p is a folder path and hides the probability field p inside this method; both
        ' output files go to the current directory.
        p = My.Computer.FileSystem.CurrentDirectory & "\"
        htmName = "Scores.csv"
        sqlstr = "SELECT * INTO [Text;FMT=TabDelimited;DATABASE=" & p & "].[" & htmName
        sqlstr = sqlstr & "] FROM [" & ReportTableName & "]"
        dbase.Execute(sqlstr)

        htmName = "Prioritization.htm"
        If My.Computer.FileSystem.FileExists(p & htmName) Then My.Computer.FileSystem.DeleteFile(p & htmName)
        pWriter = New StreamWriter(p & htmName)

        rst = dbase.OpenRecordset(ReportTableName, DAO.RecordsetTypeEnum.dbOpenDynaset)
        'this is a slow method, and may have to use other approach if talbe is huge
        If rst.EOF Then
            MsgBox("No PUR data within the user-defiend domain (use pattern, PUR year/month, county, watershed, etc.)!")
        Else
            ' A DAO dynaset's RecordCount counts only the rows visited so far, so MoveLast is
            ' needed first and MoveFirst then rewinds for the row loop.
            rst.MoveLast()
            strRowNum = rst.RecordCount
            rst.MoveFirst()
            ColNum = rst.Fields.Count
            pWriter.WriteLine("<html>")
            pWriter.WriteLine("<body>")
            ' add .csv file for download
            pWriter.WriteLine("<br>Click <a href='Scores.csv'>here</a> to download the priority list.")
            pWriter.WriteLine("<br>Click <a href='notes.txt'>here</a> to download notes with supporting information for monitoring recommendations.")
            ' The summary is written after the download links and before the data table.
            Call ExportReportHead(dbase, ReportTableName, pWriter)

            pWriter.WriteLine("<TABLE WIDTH=100% CELLPADDING=2 CELLSPACING=2 BORDER=1>")
            pWriter.WriteLine("<tr>")
            For i = 0 To ColNum - 1
                pWriter.WriteLine("<th>" & rst.Fields(i).Name & "</th>")
            Next i
            pWriter.WriteLine("</tr>")
            Do While rst.EOF = False
                pWriter.WriteLine("<tr>")
                For i = 0 To ColNum - 1 Step 1
                    ' Null fields become empty cells so every row keeps ColNum cells.
                    If rst.Fields(i).Value Is System.DBNull.Value Then
                        stext = ""
                    Else
                        stext = rst.Fields(i).Value
                    End If
                    pWriter.WriteLine("<th>" & stext & "</th>")
                Next i
                pWriter.WriteLine("</tr>")
                rst.MoveNext()
            Loop

            pWriter.WriteLine("</table>")
            pWriter.WriteLine("</body>")
            pWriter.WriteLine("</html>")
        End If
        pWriter.Close()
        pWriter = Nothing
        rst.Close()
        rst = Nothing


        ShellOpen(p & htmName)
    End Sub

    ''' <summary>
    ''' Splits a toxicity text into its number and its flag characters. Digits and periods form the
    ''' number; every other character except spaces goes into strFlag. For example, "&lt;1.5 J"
    ''' returns 1.5 with flag "&lt;J", "ND" returns NaN with flag "ND", and "1.2.3" returns NaN
    ''' because the joined digits are not numeric.
    ''' </summary>
    Private Function CleanToxixityValue(ByVal x As String, ByRef strFlag As String) As Double
        ' 1)clean toxicity number
        ' 2)seperate the show-stopper, if any, from the toxicity number
        strFlag = Nothing
        Dim u As String = Nothing
        Dim i As Integer
        Dim num As Integer = x.Length
        Dim snum As Integer = 0
        For i = 0 To num - 1
            If IsNumeric(x(i)) = True Or CStr(x(i)) = "." Then
                snum = snum + 1
                u = u & x(i)
            Else
                'index show stoper chr here
                If x(i) <> " " Then  ' " " is to open ">  <", etc 
                    strFlag = strFlag & x(i)
                End If
            End If
        Next
        ' With no number, such as only points, NaN is returned.
        If snum = 0 OrElse Not IsNumeric(u) Then
            ' stop /for other non-numberic things
            Return Double.NaN
        Else
            '  Return noflag , or othe unflagged bmv
            Return CDbl(u)
        End If
    End Function

    ''' <summary>
    ''' For each chemical in PUR_PPDB_IDmap, finds its row in the benchmark master table. It stores
    ''' the lowest acute value in BMA and the lowest chronic value in BMC, each with the flag of the
    ''' value chosen.
    ''' </summary>
    Private Sub DataProcessing_Benchmark()
        Dim dbase As DAO.Database
        Dim AIrst As DAO.Recordset, Mrst As DAO.Recordset
        Dim intChemCode As Integer
        Dim tmp, rowValue1, rowValue2 As Double
        Dim vntField As String
        Dim strFlag1, strFlag2 As String
        Dim strFields1() As String
        Dim strFields2() As String

        Dim MastName As String = "Benchmark20170707"
        Dim curBM, flag As String
        strFields1 = {"Acute1", "Acute3", "Acute5", "Acute6"}
        strFields2 = {"Chronic2", "Chronic4"}

        dbase = TableFun.myGetMDB("D:\OBVAREN\prioritization\data\data.mdb")
        Mrst = dbase.OpenRecordset(MastName, DAO.RecordsetTypeEnum.dbOpenDynaset)
        AIrst = dbase.OpenRecordset("PUR_PPDB_IDmap", DAO.RecordsetTypeEnum.dbOpenDynaset)
        While AIrst.EOF = False
            rowValue1 = Double.NaN
            rowValue2 = Double.NaN
            strFlag1 = Nothing
            strFlag2 = Nothing
            flag = Nothing
            If AIrst.Fields("chem_code").Value Is System.DBNull.Value Then
                AIrst.MoveNext()
                Continue While
            Else
                intChemCode = AIrst.Fields("chem_code").Value
            End If
            ' Only the first master row with this chem_code is used; chemicals with a null code or
            ' no match are skipped and left unedited.
            Mrst.FindFirst("chem_code=" & intChemCode)
            If Mrst.NoMatch Then
                AIrst.MoveNext()
                Continue While
            End If
            '1)
            For Each vntField In strFields1
                If Mrst.Fields(vntField).Value Is System.DBNull.Value Then Continue For
                curBM = Mrst.Fields(vntField).Value
                ' CleanToxixityValue resets flag on each call, so the flag belongs only to
                ' this field.
                tmp = CleanToxixityValue(curBM, flag)
                ' The first non-null field seeds the minimum. A later NaN never replaces a number,
                ' because comparisons with NaN are false, and ties keep the earlier flag. For
                ' example, Acute1 "10", Acute5 "<2.5" and Acute6 "ND" give 2.5 with flag "<".
                If Double.IsNaN(rowValue1) Then
                    rowValue1 = tmp
                    strFlag1 = flag
                Else
                    If tmp < rowValue1 Then
                        rowValue1 = tmp
                        strFlag1 = flag
                    End If
                End If
            Next
            For Each vntField In strFields2
                If Mrst.Fields(vntField).Value Is System.DBNull.Value Then Continue For
                curBM = Mrst.Fields(vntField).Value
                tmp = CleanToxixityValue(curBM, flag)
                If Double.IsNaN(rowValue2) Then
                    rowValue2 = tmp
                    strFlag2 = flag
                Else
                    If tmp < rowValue2 Then
                        rowValue2 = tmp
                        strFlag2 = flag
                    End If
                End If
            Next
            ' -1 marks a chemical with no usable value of that type.
            If Double.IsNaN(rowValue1) Then rowValue1 = -1
            If Double.IsNaN(rowValue2) Then rowValue2 = -1
            AIrst.Edit()
            AIrst.Fields("BMA").Value = rowValue1
            AIrst.Fields("BMC").Value = rowValue2
            AIrst.Fields("BMAflag").Value = strFlag1
            AIrst.Fields("BMCflag").Value = strFlag2
            AIrst.Update()
            AIrst.MoveNext()
        End While
        Mrst.Close()
        Mrst = Nothing
        AIrst.Close()
        AIrst = Nothing
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs)
        AboutBox2.Show()
    End Sub

    Private Sub chkPURbyCounty_CheckedChanged(sender As Object, e As EventArgs) Handles chkPURbyCounty.CheckedChanged
        ' The county box can be edited only while county-based selection is checked.
        Me.txtPURCounty.Enabled = chkPURbyCounty.Checked
    End Sub

    Private Sub chkPURbyMonth_CheckedChanged(sender As Object, e As EventArgs) Handles chkPURbyMonth.CheckedChanged
        ' The month box can be edited only while month-based selection is checked.
        Me.txtPURMonth.Enabled = chkPURbyMonth.Checked
    End Sub

End Class
