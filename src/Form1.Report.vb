' Builds yearly pesticide-use tables in an Access database through DAO, ranks chemicals by use and
' toxicity, and publishes the results as an Excel sheet and an HTML page. Sys_Ini checks the form
' and sets class-level state: the cumulative probabilities in p, YearPUR and Years.
' UseClassification turns p into the four use cut points in UseCutValues. FillRank then reads
' those cut points to score each row, and ExportReportHead prints them next to the per-rank
' chemical counts it reads from AGCA. ExportReport2 writes both output files, calls
' ExportReportHead for the summary, and opens the page.
Option Strict Off
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.IO
Imports System.Object
Imports System.EventArgs

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Points arrCounty at the caller's list and shows its items as a comma-joined string. For
    ''' example, a list of 19 and 29 becomes "19,29". An empty list leaves str as Nothing, so the
    ''' text box is cleared. Every item must convert to Integer because the loop variable is typed
    ''' that way.
    ''' </summary>
    Public Sub receivecounty(ByVal newCounty As System.Collections.ArrayList)

        arrCounty = New System.Collections.ArrayList
        arrCounty = newCounty

        Dim str As String = Nothing
        If arrCounty.Count > 0 Then

            For Each i As Integer In arrCounty
                str = str & i & ","
            Next
            ' Drops the trailing comma added after the last item.
            str = str.Substring(0, str.Length - 1)
        End If
        txtPURCounty.Text = str

    End Sub

    ''' <summary>
    ''' Stores the caller's array itself, not a copy, because arrays are reference types. Sys_Ini
    ''' later writes p(1) to p(5), so those writes also change the caller's array.
    ''' </summary>
    Public Sub receivepercentile(ByVal newp() As Double)
        p = newp
    End Sub

    ''' <summary>
    ''' Walks every row of TableName and writes an integer rank into RankFieldName. For "USEAGCA",
    ''' the use value is divided by months and compared with each annual cut point divided by 12.
    ''' For the toxicity types, the rank comes from the order of magnitude of the value.
    ''' </summary>
    Private Sub FillRank(ByVal dbase As DAO.Database, ByVal TableName As String, ByVal DataFieldName As String, ByVal RankFieldName As String, ByVal DataType As String, Optional ByVal months As Integer = 1)
        Dim rset As DAO.Recordset
        Dim value As Double, itmp As Integer
        rset = dbase.OpenRecordset(TableName, DAO.RecordsetTypeEnum.dbOpenDynaset)
        Do While Not rset.EOF
            Select Case DataType
                Case "USEAGCA"
                    If rset.Fields(DataFieldName).Value Is System.DBNull.Value Then
                        value = 0
                    Else
                        value = rset.Fields(DataFieldName).Value / months
                    End If
                    ' The loop stops at the first cut point the value falls below. If the value is
                    ' below none of them, the loop ends with itmp = 5, so ranks run from 1 to 5.
                    ' For example, with months=1, value=50 and cut/12 values of 10, 40, 100 and
                    ' 500, the value first falls below 100, giving rank 3.
                    For itmp = 1 To 4
                        If value < (UseCutValues(itmp) / 12.0#) Then Exit For
                    Next
                Case "TOXACUTE", "TOXCHRONIC"
                    If rset.Fields(DataFieldName).Value Is System.DBNull.Value Then
                        ' A null toxicity value is written as rank 0, outside the clamped range of
                        ' 1 to 8.
                        itmp = 0
                    Else
                        value = rset.Fields(DataFieldName).Value
                        ' Lower toxicity values give higher ranks. For example, 0.5 gives floor(5
                        ' + 0.301) = 5, and 1000 gives floor(5 - 3) = 2.
                        itmp = Math.Floor(5.0 - Math.Log10(value))
                        itmp = Math.Max(itmp, 1)
                        itmp = Math.Min(itmp, 8)
                    End If
            End Select
            ' Each row is edited and saved on its own before the cursor moves on.
            rset.Edit()
            rset.Fields(RankFieldName).Value = itmp
            rset.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            rset.MoveNext()
        Loop
        rset.Close()
        rset = Nothing
    End Sub

    ''' <summary>
    ''' Creates the table pPUR&lt;year&gt; for the year typed in the form by running one grouped
    ''' SELECT ... INTO against the linked PROD_CHEM and PUR tables in the database at
    ''' PathNameDatabase. The user is asked to confirm before anything is replaced.
    ''' </summary>
    Private Sub QueryPUR()

        Dim dbase As DAO.Database
        Dim engine As DAO.DBEngine   ' oledb, dao, ado
        Dim strSQL As String
        Dim strMessage As String
        Dim yearDownload As Integer
        Dim strTable As String

        ' An empty text box compares equal to Nothing in VB, so a blank year also triggers this
        ' message.
        If txtYearPUR2Download.Text = Nothing OrElse Not IsNumeric(txtYearPUR2Download.Text) Then
            MsgBox("Please specify a year of PUR data for downloading.")
            Exit Sub
        End If

        yearDownload = CInt(txtYearPUR2Download.Text)
        strTable = "pPUR" & yearDownload
        strMessage = "For online PUR data downloading, please make sure that your computer system is appropriately configured for ODBC connection to the Oracle server." & vbCr & _
                     "Please refer to user manual, Appendix 1, for more information." & vbCr & vbCr & _
                     "Continue with data downloading?"
        If MsgBox(strMessage, vbYesNo) = vbNo Then
            ' Clearing chkQueryOnline undoes the user's request to download online.
            chkQueryOnline.Checked = False
            Exit Sub
        End If

        engine = New DAO.DBEngine
        dbase = engine.OpenDatabase(PathNameDatabase)

        If TableFun.IsTableExist(dbase, strTable) Then
            strMessage = "PUR data of year" & yearDownload & " has already existed in the database." & vbCr & _
               "It's downloaded at " & TableFun.ReturnDateCreated(dbase, strTable) & "." & vbCr & _
               "Do you want to update it?"
            If MsgBox(strMessage, vbYesNo) = vbYes Then
                ' SELECT ... INTO creates the table, so the old table is dropped before it is
                ' rebuilt.
                dbase.Execute("drop table " & strTable)
            Else
                ' Declining keeps the existing table and closes the database before returning.
                dbase.Close()
                Exit Sub
            End If
        End If

        MsgBox("It takes up to 5 minutes for PUR query. " & vbCr & "Please wait to be notified when the process is done.")

        ' Pounds of active ingredient are product pounds times the ingredient percentage. For
        ' example, 200 lb of product at 25% gives 50 lb. Rows are grouped by chemical, site,
        ' product, county, month and a location key joined from the six land-survey columns.
        strSQL = "SELECT chem_code, site_code,pur.prodno,county_cd, month(applic_dt) AS month1, " & _
            "sum(cdbl(lbs_prd_used)*cdbl(prodchem_pct)/100) AS totlbs," & _
            "(base_ln_mer & township & tship_dir & range & range_dir & section) AS mtrs"
        ' The filter keeps sites 150 to 40000 and site 40008 only when unit_treated is 'A'. Sites
        ' 10, 30 and 40 are kept whatever their unit. Later lines also drop rows with no chemical
        ' code or no pounds used.
        strSQL = strSQL & " INTO " & strTable & " FROM PROD_CHEM, PUR WHERE PROD_CHEM.PRODNO=PUR.PRODNO" & _
        "  and ((((site_code between 150 and 40000) or site_code=40008) and unit_treated='A') or site_code in (10,30,40)) and PUR.year=" & yearDownload
        strSQL = strSQL & " and chem_code>0 and lbs_prd_used>0 GROUP BY chem_code, site_code, pur.prodno, county_cd, month(applic_dt), " & _
            "(base_ln_mer & township & tship_dir & range & range_dir & section)"
        dbase.Execute(strSQL)

        MsgBox("PUR data of year " & yearDownload & " has been downloaded.")
        dbase.Close()
        dbase = Nothing
        chkQueryOnline.Checked = False

    End Sub

    ''' <summary>
    ''' Builds pPUR&lt;YearPUR&gt; in two passes on the caller's database. The first pass creates
    ''' the table for the agricultural site range and sets site_grp_cat to 1. The second pass
    ''' appends sites 10, 30 and 40, using the site code as site_grp_cat. The database is closed
    ''' here only when the user declines to replace an existing table.
    ''' </summary>
    Private Sub QueryPUR_bk(ByVal dbase As DAO.Database)
        ' Obsolete  - not necessary to use Site_Group_Category of site 10, 30, and 40
        Dim strSQL As String
        Dim strMessage As String
        Dim strTable As String

        strTable = "pPUR" & YearPUR

        If TableFun.IsTableExist(dbase, strTable) Then
            strMessage = "PUR data of year" & YearPUR & " is found in the offline database." & vbCr & _
               "It's downloaded at " & TableFun.ReturnDateCreated(dbase, strTable) & "." & vbCr & _
               "Do you want to update it?"
            If MsgBox(strMessage, vbYesNo) = vbYes Then
                dbase.Execute("drop table " & strTable)
            Else
                dbase.Close()
                Exit Sub
            End If
        End If

        MsgBox("It takes up to 5 minutes for PUR query. " & vbCr & "Please wait to be notified when the process is done.")

        strSQL = "SELECT PROD_CHEM.CHEM_CODE, county_cd, month(applic_dt) AS month1, 1 as site_grp_cat, sum(cdbl(lbs_prd_used)*cdbl(prodchem_pct)/100) AS totlbs"
        strSQL = strSQL & " INTO " & strTable & " FROM PROD_CHEM, PUR"
        strSQL = strSQL & " WHERE PROD_CHEM.PRODNO=PUR.PRODNO and ((site_code between 150 and 40000) or site_code=40008) and unit_treated='A' and PUR.year=" & YearPUR
        strSQL = strSQL & " GROUP BY PROD_CHEM.CHEM_CODE, county_cd, month(applic_dt)"
        dbase.Execute(strSQL)
        ' INSERT INTO needs the table made by the first pass, so these two statements must run in
        ' this order.
        strSQL = "INSERT INTO " & strTable & " SELECT PROD_CHEM.CHEM_CODE, county_cd, month(applic_dt) AS month1, site_code as site_grp_cat, sum(cdbl(lbs_prd_used)*cdbl(prodchem_pct)/100) AS totlbs"
        strSQL = strSQL & " FROM PROD_CHEM, PUR"
        strSQL = strSQL & " WHERE PROD_CHEM.PRODNO=PUR.PRODNO and  site_code in (10,30,40) and PUR.year=" & YearPUR
        strSQL = strSQL & " GROUP BY PROD_CHEM.CHEM_CODE, county_cd, month(applic_dt),site_code"
        dbase.Execute(strSQL)

        MsgBox("PUR data of year " & YearPUR & " has been downloaded.")

    End Sub

    ''' <summary>
    ''' Runs the checks in order and stops at the first failure, showing its message and returning
    ''' False. Only when every check passes does it set p, YearPUR and Years.
    ''' </summary>
    Private Function Sys_Ini() As Boolean
        Sys_Ini = True
        If chkBM.Checked = False And chkHH.Checked = False And chkDWS.Checked = False Then
            MsgBox("Please select at least one of the toxicity databases (Aquatic Life Benchmark, Drinking Water Standard, and/or Human Health Benchmark).")
            Sys_Ini = False
        ElseIf (chkMONICOUNTY.Checked = True) AndAlso (txtMONICOUNTY.Text = "" And txtMONISITE.Text = "") Then
            MsgBox("For site-specific analysis, please specify a site or a county.")
            Sys_Ini = False
        ElseIf chkAg.Checked = False And chkUrban.Checked = False And chkSiteCodes.Checked = False Then
            MsgBox("Please specify pesticide use pattern(s) for prioritization.")
            Sys_Ini = False
        ElseIf obnWatershed.Checked = True And txtHUC12.Text = Nothing Then
            MsgBox("Please specify a HUC12 for [watershed prioritization].")
            Sys_Ini = False
        Else

            If obnCatchment.Checked Then
                ' In catchment mode, the user must either pick a predefined catchment or give a
                ' file that lists the sections.
                If obnPredefinedCatchment.Checked = True And cbxCatchment.SelectedIndex = -1 Then
                    MsgBox("Please select a site for sub-HUC12 analysis.")
                    Sys_Ini = False
                    Exit Function
                ElseIf obnManualCatchment.Checked = True And txtCatchmentFilePathName.Text = Nothing Then
                    MsgBox("Please provide a list of Sections to define a sub-HUC12 catchment.")
                    Sys_Ini = False
                    Exit Function
                End If
            End If

            If obnWatershed.Checked = True And chkPURbyCounty.Checked = True Then
                ' Whichever button is pressed, watershed mode is switched off and validation
                ' fails.
                MsgBox("You checked county-based prioritization in advanced options. Please unchecked that before performing watershed-based analysis.", MsgBoxStyle.OkCancel)
                obnWatershed.Checked = False
                Sys_Ini = False
                Exit Function
            End If

            If chkProbability4UseRanking.Checked Then
                Dim strTextValue As String = txtProbability4UseRanking.Text
                ' The text must hold exactly five comma-separated percentages. CSng raises an
                ' error if any part is not a number.
                Dim arrValue() As String = strTextValue.Split(","c)
                If arrValue.Length <> 5 Then
                    MsgBox("Probabilities for pesticide use ranking are not in an appropriate format.", MsgBoxStyle.Critical)
                    Sys_Ini = False
                    Exit Function
                End If
                ' The text order is reversed into p. For example, "2,4,8,16,70" gives p(1)=0.70,
                ' p(2)=0.16, p(3)=0.08, p(4)=0.04 and p(5)=0.02.
                p(1) = CSng(arrValue(4)) / 100
                p(2) = CSng(arrValue(3)) / 100
                p(3) = CSng(arrValue(2)) / 100
                p(4) = CSng(arrValue(1)) / 100
                p(5) = CSng(arrValue(0)) / 100
                ' The five percentages must add up to 100; the tolerance absorbs Single rounding.
                If Math.Abs(p(1) + p(2) + p(3) + p(4) + p(5) - 1) > 0.0001 Then
                    MsgBox("Probabilities do not retrun to unit (100%).", MsgBoxStyle.Critical)
                    Sys_Ini = False
                    Exit Function
                End If
                ' Turns the shares into cumulative probabilities. The example above becomes 0.70,
                ' 0.86, 0.94, 0.98 and 1, which equal the default values below. UseClassification
                ' uses p(1) to p(4) as percentile levels.
                p(2) = p(1) + p(2)
                p(3) = p(2) + p(3)
                p(4) = p(3) + p(4)
                ' p(0) and p(5) bound the cumulative scale at 0 and 1.
                p(0) = 0
                p(5) = 1
            Else
                p(1) = 0.7
                p(2) = 0.86
                p(3) = 0.94
                p(4) = 0.98
                p(5) = 1.0
            End If
            YearPUR = CInt(txtYearPUR.Text)
            ' Years counts the years in the range, ends included. For example, 2010 to 2015 gives
            ' 6. The cap stops the range from starting before 1990, so an end year of 1992 allows
            ' at most 3 years.
            Years = YearPUR - CInt(txtYearPURfrom.Text) + 1
            Years = Math.Min(Years, YearPUR - 1990 + 1)
        End If
    End Function

    ''' <summary>
    ''' Writes the HTML summary block from the current form settings, class fields and the AGCA
    ''' table. It adds lines to pWriter, which the caller has opened and will close.
    ''' </summary>
    Private Sub ExportReportHead(ByVal dbase As DAO.Database, ByVal ReportTableName As String, ByVal pWriter As System.IO.StreamWriter)

        Dim sSQL As String, totAIs As Integer, strTmp As String
        Dim AIsInRank() As Integer
        Dim rset As DAO.Recordset, ItemCount As Integer
        Dim rank As Integer, i As Integer

        pWriter.WriteLine("<br>" & "-------------------------------------------------")
        pWriter.WriteLine("<b><br>" & "Monitoring Prioritization, Version " & Version & ", Report Summary:<br>")

        strTmp = Nothing
        If chkSiteCodes.Checked Then
            strTmp = "user-specified site_code(s)=" & txtSiteCodes.Text
        Else
            If chkAg.Checked Then strTmp = "Agriculture"
            If chkUrban.Checked Then
                ' Joins the two patterns when both are checked, giving "Agriculture and Urban".
                If strTmp Is Nothing = False Then strTmp = strTmp & " and "
                strTmp = strTmp & "Urban "
            End If
            If chkROW.Checked Then
                strTmp = strTmp & " (including the rights-of-way applications)"
            Else
                strTmp = strTmp & " (excluding the rights-of-way applications)"
            End If
        End If


        pWriter.WriteLine("<br>" & "Use pattern: " & strTmp)

        strTmp = "<br>Year(s) of PUR data: "
        ' For example, Years=3 and YearPUR=2015 print "2013 ~ 2015".
        If Years = 1 Then
            strTmp = strTmp & YearPUR
        Else
            strTmp = strTmp & YearPUR - (Years - 1) & " ~ " & YearPUR
        End If
        pWriter.WriteLine(strTmp)
        pWriter.WriteLine("<br>PUR data version:")
        Dim sTable As String, yr As Integer
        Dim strDate As String
        ' Lists the creation date of each pPUR table, newest year first, and stops before any year
        ' below 1990.
        For yr = YearPUR To YearPUR - (Years - 1) Step -1
            If yr < 1990 Then Exit For
            sTable = "pPUR" & yr
            strDate = TableFun.ReturnDateCreated(dbase, sTable)
            strTmp = "Year" & yr & " (" & strDate & ");  "
            pWriter.WriteLine(strTmp)
        Next

        If obnAcute.Checked Then
            strTmp = "Acute toxicity data"
        ElseIf obnChronic.Checked Then
            strTmp = "Chronic toxicity data"
        Else
            strTmp = "Acute and chronic toxicity data, whichever is lower"
        End If
        pWriter.WriteLine("<br>" & "Toxicity data type: " & strTmp)

        strTmp = Nothing
        ' Concatenating onto Nothing gives just the appended text. If no source is checked, the
        ' line ends empty.
        If chkBM.Checked Then strTmp = strTmp & "USEPA Aquatic Life Benchmark; "
        If chkBE.Checked Then strTmp = strTmp & "Benchmark Equivalent (P); "
        If chkDWS.Checked Then strTmp = strTmp & "USEPA Drinking Water Standards (D); "
        If chkHH.Checked Then strTmp = strTmp & "USEPA Human Health Benchmark (H)"
        pWriter.WriteLine("<br>" & "Toxicity data sources: " & strTmp)

        strTmp = "Off"
        If chkDegradateTox.Checked Then strTmp = "On"
        pWriter.WriteLine("<br>" & "Prioritization for pesticide degradates: " & strTmp)

        ' This counts chemicals per use rank. The rank indexes AIsInRank directly, so it must lie
        ' in 0..5. totAIs is the total used for the percentages.
        rset = dbase.OpenRecordset("select annualuserank,count(annualuserank) as AIsInRank from AGCA group by annualuserank")
        ReDim AIsInRank(5)
        totAIs = 0
        Do While Not rset.EOF
            rank = rset.Fields("annualuserank").Value
            AIsInRank(rank) = rset.Fields("AIsInRank").Value
            totAIs = totAIs + AIsInRank(rank)
            rset.MoveNext()
        Loop
        rset.Close()
        rset = Nothing

        pWriter.WriteLine("<br>Method for use ranking: ")
        pWriter.WriteLine("Probabilistic method")
        pWriter.WriteLine("<ul>")
        ' Prints scores 5 down to 2. Score i+1 covers use at or above UseCutValues(i), matching
        ' the bands FillRank assigns. Percentages are rounded by CInt.
        For i = 4 To 1 Step -1
            strTmp = "<li>use rate > " & SysFun.FS(UseCutValues(i), 10, 3, 2, False) & " lb[AI]/year (or selected months), score=" & i + 1
            strTmp = strTmp & ", with " & AIsInRank(i + 1) & " chemicals (" & CInt(AIsInRank(i + 1) / totAIs * 100) & "%)</li>"
            pWriter.WriteLine(strTmp)
        Next
        ' Score 1 covers use below the first cut point.
        strTmp = "<li>use rate < " & SysFun.FS(UseCutValues(1), 10, 3, 2, False) & " lb[AI]/year (or selected months), score=" & 1
        strTmp = strTmp & ", with " & AIsInRank(1) & " chemicals (" & CInt(AIsInRank(1) / totAIs * 100) & "%)</li>"
        pWriter.WriteLine(strTmp)
        pWriter.WriteLine("</ul>")
        ' strAOI is a class field and is printed as it stands.
        pWriter.WriteLine("<br>Region of interest (by county codes, sampling site, or hydro-unit): " & strAOI)

        strTmp = "Annual"
        If chkPURbyMonth.Checked Then strTmp = txtPURMonth.Text
        pWriter.WriteLine("<br>Months of interest: " & strTmp)

        If chkMONICOUNTY.Checked Then
            strTmp = "Historical monitoring data analysis "
            If txtMONISITE.Text = "" Then
                strTmp = strTmp & " for the county of " & txtMONICOUNTY.Text
            Else
                strTmp = strTmp & "for the site of " & txtMONISITE.Text
            End If
            strTmp = strTmp & ", reported as detection freqency (DFlocal) and benchmark exceedance (BElocal)."
            pWriter.WriteLine("<br>" & strTmp & "</br>")
        End If

        ' The note is shown only when watershed analysis and use adjustment are both on.
        If chkWatershed.Checked And chkUseAdjust.Checked Then
            strTmp = "<br><font color=red>" & _
                "Note for watershed-based prioritization: use data reported in the following table have been adjusted by pesticide dissipations in the stream network." & _
                "</font></br>"
            pWriter.WriteLine(strTmp)
        End If
    End Sub

    ''' <summary>
    ''' Exports ReportTableName to Prioritization.xls and Prioritization.htm in the current
    ''' directory, then opens the HTML page with the shell. Both files from any earlier run are
    ''' deleted first.
    ''' </summary>
    Private Sub ExportReport2(ByVal dbase As DAO.Database, ByVal ReportTableName As String)

        Dim strPath As String
        Dim sSQL As String
        Dim Filename As String
        Dim pWriter As System.IO.StreamWriter   'new file
        Dim rset As DAO.Recordset
        Dim i As Integer, k As Integer, ItemCount As Integer, str As String
        Dim proc As System.Diagnostics.Process
        Dim psi As System.Diagnostics.ProcessStartInfo

        strPath = My.Computer.FileSystem.CurrentDirectory & "\"
        If My.Computer.FileSystem.FileExists(strPath & "Prioritization.xls") Then
            My.Computer.FileSystem.DeleteFile(strPath & "Prioritization.xls")
        End If
        ' The table is written as Sheet1 through Jet's Excel 8.0 driver, with a header row.
        ' Deleting the old workbook first lets the sheet be created afresh.
        sSQL = "SELECT * INTO [Excel 8.0;HDR=Yes;DATABASE=Prioritization.xls].[Sheet1] FROM [" & ReportTableName & "]"
        dbase.Execute(sSQL)

        Filename = "Prioritization.htm"
        If My.Computer.FileSystem.FileExists(strPath & Filename) Then
            My.Computer.FileSystem.DeleteFile(strPath & Filename)
        End If
        pWriter = New System.IO.StreamWriter(strPath & Filename)

        rset = dbase.OpenRecordset(ReportTableName, DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' If the table is empty, only the message is shown. The HTML file is still created with no
        ' content and is still opened.
        If rset.EOF Then
            MsgBox("No PUR data within the user-defiend domain (use pattern, PUR year/month, county, watershed, etc.)!")
        Else
            ' A DAO dynaset counts only the records it has visited, so the cursor moves to the end
            ' to get the full RecordCount and then returns to the first row.
            rset.MoveLast(0)
            ItemCount = rset.RecordCount
            rset.MoveFirst()
            Dim FieldCount As Integer = rset.Fields.Count
            pWriter.WriteLine("<html>")
            pWriter.WriteLine("<body>")

            ' The links are relative, so they work only while the page sits beside
            ' Prioritization.xls and notes.txt.
            pWriter.WriteLine("<br>" & "Click <a href='" & "Prioritization.xls" & "'>here</a> to download the priority list in Excel format.")
            pWriter.WriteLine("<br>" & "Click <a href='" & "notes.txt" & "'>here</a> to download notes with supporting information for monitoring recommendations.")

            '------------------------------------
            '   Header

            ExportReportHead(dbase, ReportTableName, pWriter)

            '------------------------------------
            '   Report table

            pWriter.WriteLine("<TABLE WIDTH=100% CELLPADDING=2 CELLSPACING=2 BORDER=1>")

            pWriter.WriteLine("<tr>")
            For k = 0 To FieldCount - 1
                pWriter.WriteLine("<th>" & rset.Fields(k).Name & "</th>")
            Next
            pWriter.WriteLine("</tr>")

            Dim strField As String
            Do While Not rset.EOF
                pWriter.WriteLine("<tr>")
                For k = 0 To FieldCount - 1
                    ' Null fields become empty cells. Other values are turned into text by
                    ' implicit conversion, which Option Strict Off allows.
                    If rset.Fields(k).Value Is System.DBNull.Value Then
                        strField = ""
                    Else
                        strField = rset.Fields(k).Value
                    End If
                    pWriter.WriteLine("<th>" & strField & "</th>")
                Next
                pWriter.WriteLine("</tr>")
                rset.MoveNext()
            Loop

            pWriter.WriteLine("</table>")

            pWriter.WriteLine("</body>")
            pWriter.WriteLine("</html>")

        End If

        pWriter.Close()
        pWriter = Nothing
        rset.Close()
        rset = Nothing

        ' UseShellExecute opens the page in whatever program is registered for .htm files.
        proc = New System.Diagnostics.Process
        Dim startInfo As New System.Diagnostics.ProcessStartInfo(strPath & Filename)
        startInfo.UseShellExecute = True
        startInfo.WindowStyle = ProcessWindowStyle.Normal
        proc.StartInfo = startInfo
        proc.Start()

    End Sub

    ''' <summary>
    ''' Reads the annualuse column of TableName into an array and starts Excel to use its worksheet
    ''' Percentile function. For example, p(1)=0.70 makes UseCutValues(1) the 70th percentile of
    ''' annual use. Sys_Ini must have filled p before this runs.
    ''' </summary>
    Private Sub UseClassification(ByVal dbase As DAO.Database, ByVal TableName As String)
        Dim xl As Excel.Application
        Dim excelfunc As Excel.WorksheetFunction
        Dim useimport() As Double
        Dim percentile As Integer
        useimport = TableFun.FILLbyMDB(dbase, TableName, "annualuse", 1, Nothing)

        xl = New Excel.Application
        excelfunc = xl.WorksheetFunction
        For percentile = 1 To 4
            UseCutValues(percentile) = excelfunc.Percentile(useimport, p(percentile))
        Next

    End Sub

    ''' <summary>
    ''' Splits a toxicity text into its digits and dots, which form the number, and its other
    ''' non-space characters, which are returned in strFlag. For example, "&lt;0.5 ug" returns 0.5
    ''' with the flag "&lt;ug". An empty string returns NaN with the flag left as Nothing.
    ''' </summary>
    Private Function CleanToxixityValue(ByVal x As String, ByRef strFlag As String) As Double
        strFlag = Nothing

        Dim i As Integer, charlen As Integer
        Dim iNumericCount As Integer
        Dim str As String = Nothing
        charlen = x.Length
        iNumericCount = 0
        For i = 0 To charlen - 1
            If IsNumeric(x(i)) Or x(i) = "." Then
                iNumericCount = iNumericCount + 1
                str = str & x(i)
            ElseIf x(i) <> " " Then
                strFlag = strFlag & x(i)
            End If
        Next
        ' NaN marks input in which no number was found.
        If iNumericCount = 0 OrElse Not IsNumeric(str) Then
            CleanToxixityValue = Double.NaN
        Else
            CleanToxixityValue = CDbl(str)
        End If

    End Function

End Class
