' Turns configuration-tab choices into Access queries that total pesticide use (PUR) per chemical,
' and also holds several form event handlers and maintenance commands. The option-button and
' checkbox handlers keep the area choices consistent: watershed, catchment or mapping, predefined
' or manual catchment, site codes versus use categories. PURProcessing reads those controls while
' it runs. It first fixes the area of interest and the month and county filters. It then builds
' one AGCAannual table per PUR year, stacks them into AGCAannualmy, and averages that stack into
' AGCAannual. The form-level fields strAOI, YearPUR, Years and blnUseAdjust are shared with code
' outside this file.
Imports System.Data.OleDb
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub obnWatershed_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles obnWatershed.CheckedChanged
        ' The watershed options are usable only while watershed is chosen; leaving it does not
        ' disable the adjust checkbox, but choosing catchment does.
        grpWatershedInfo.Enabled = obnWatershed.Checked
        If obnWatershed.Checked Then chkUseAdjust.Enabled = True
    End Sub

    Private Sub obnCatchment_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles obnCatchment.CheckedChanged
        grpCatchment.Enabled = obnCatchment.Checked
        ' Catchment runs never apply the adjustment, so the box is cleared as well as locked, and
        ' a stale tick cannot reach PURProcessing.
        If obnCatchment.Checked Then
            chkUseAdjust.Checked = False
            chkUseAdjust.Enabled = False
        End If
    End Sub

    Private Sub btnOpenCatchment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenCatchment.Click
        Dim strFile As String
        strFile = DialogOpenFile("Text file (*.txt)|*.txt", "List of Sections")
        ' An empty result means the dialog was cancelled, so the path and the catchment mode stay
        ' as they were.
        If strFile = "" Then Exit Sub
        txtCatchmentFilePathName.Text = strFile
        ' Picking a file implies the manual catchment source, which PURProcessing reads line by
        ' line.
        obnManualCatchment.Checked = True
    End Sub

    Private Sub cbxCatchment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxCatchment.SelectedIndexChanged
        ' Choosing a listed catchment switches to the predefined source, so the selection is the
        ' one PURProcessing uses.
        obnPredefinedCatchment.Checked = True
    End Sub

    Private Sub chkWatershed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWatershed.CheckedChanged
        If chkWatershed.Checked = True Then
            obnWatershed.Enabled = True
            obnCatchment.Enabled = True
            obnMapping.Enabled = True
        Else
            obnWatershed.Enabled = False
            obnCatchment.Enabled = False
            obnMapping.Enabled = False
            obnWatershed.Checked = False
            obnCatchment.Checked = False
            obnMapping.Checked = False
        End If
    End Sub

    Private Sub btnCheckData_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckData.Click
        Dim strMsg As String
        Dim blnLocal As Boolean
        strMsg = Nothing
        blnLocal = False
        ' PURsummary gets an empty message and False, and whatever is in strMsg afterwards is
        ' shown.
        PURsummary(strMsg, blnLocal)
        MsgBox(strMsg)
    End Sub

    Private Sub chkBM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBM.CheckedChanged
        ' chkBE follows chkBM in both enabled state and value, so turning chkBM off also clears
        ' chkBE.
        chkBE.Enabled = chkBM.Checked
        chkBE.Checked = chkBM.Checked
    End Sub

    Private Sub chkSiteCodes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSiteCodes.CheckedChanged
        ' Site codes and the Ag, Urban and ROW categories exclude each other; ticking site codes
        ' clears and locks the three categories.
        txtSiteCodes.Enabled = chkSiteCodes.Checked
        chkAg.Enabled = Not chkSiteCodes.Checked
        chkUrban.Enabled = Not chkSiteCodes.Checked
        chkROW.Enabled = Not chkSiteCodes.Checked
        If chkSiteCodes.Checked Then
            chkAg.Checked = False
            chkUrban.Checked = False
            chkROW.Checked = False
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim dbase As DAO.Database
        dbase = myGetMDB("D:\OBVAREN\prioritization\data\data.mdb")
        Dim tblppdbsimple As DAO.Recordset
        Dim tblppdb_map As DAO.Recordset
        Dim chemname As String
        Dim BEA As Single
        Dim BEC As Single
        Dim intCHEM_CODE As Integer
        Dim i As Integer
        Dim intMetN As Integer
        Dim intMetID As Integer
        Dim metname As String
        ' Both recordsets are dynasets, because the mapping table is searched with FindFirst and
        ' edited or appended in place.
        tblppdbsimple = dbase.OpenRecordset("ppdbsimple", DAO.RecordsetTypeEnum.dbOpenDynaset)
        tblppdb_map = dbase.OpenRecordset("pur_ppdb_IDmap", DAO.RecordsetTypeEnum.dbOpenDynaset)

        Do While Not tblppdbsimple.EOF
            chemname = tblppdbsimple.Fields("PPDBNAME").Value
            BEA = tblppdbsimple.Fields("BEA").Value
            BEC = tblppdbsimple.Fields("BEC").Value
            ' -1 goes to GetPROPvalue as its fallback for a missing CHEM_CODE, and FindFirst is
            ' then run with that value.
            intCHEM_CODE = GetPROPvalue(tblppdbsimple, "CHEM_CODE", -1)
            tblppdb_map.FindFirst("CHEM_CODE=" & intCHEM_CODE)
            ' A chemical with no mapping row is skipped entirely, including its degradates; only
            ' matched chemicals get BEA/BEC copied and their metabolites checked.
            If tblppdb_map.NoMatch Then
                tblppdbsimple.MoveNext()

            Else
                tblppdb_map.Edit()
                tblppdb_map.Fields("PPDBBEA").Value = BEA
                tblppdb_map.Fields("PPDBBEC").Value = BEC
                tblppdb_map.Update()

                intMetN = tblppdbsimple.Fields("MetN").Value
                ' MetN gives how many numbered column sets (MetID1, MetName1, MetBEA1, MetBEC1, …)
                ' hold data; with MetN = 2 only the first two sets are read.
                If intMetN = 0 Then
                    tblppdbsimple.MoveNext()
                Else
                    For i = 1 To intMetN
                        intMetID = tblppdbsimple.Fields("MetID" & i).Value
                        metname = tblppdbsimple.Fields("MetName" & i).Value
                        BEA = tblppdbsimple.Fields("MetBEA" & i).Value
                        BEC = tblppdbsimple.Fields("MetBEC" & i).Value

                        ' Degradates are matched on PPDBID, not CHEM_CODE. One already mapped is
                        ' left untouched; only missing ones are added, with a note naming the
                        ' parent chemical.
                        tblppdb_map.FindFirst("PPDBID=" & intMetID)
                        If tblppdb_map.NoMatch Then

                            tblppdb_map.AddNew()
                            tblppdb_map.Fields("PPDBID").Value = intMetID
                            tblppdb_map.Fields("PPDBNAME").Value = metname
                            tblppdb_map.Fields("notes").Value = "degradate of " & chemname
                            tblppdb_map.Fields("PPDBBEA").Value = BEA
                            tblppdb_map.Fields("PPDBBEC").Value = BEC
                            tblppdb_map.Update()
                        End If
                    Next i
                    ' Every branch advances tblppdbsimple exactly once, which is what lets the Do
                    ' While loop reach EOF.
                    tblppdbsimple.MoveNext()
                End If
            End If
        Loop
        tblppdbsimple.Close()
        tblppdb_map.Close()
        dbase.Close()
    End Sub

    Private Sub ProjectHomepageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectHomepageToolStripMenuItem.Click
        ShellOpen("http://www.agency.example/docs/emon/surfwtr/monitoring_methods.htm")
    End Sub

    Private Sub chkProbability4UseRanking_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProbability4UseRanking.CheckedChanged
        txtProbability4UseRanking.Enabled = chkProbability4UseRanking.Checked
    End Sub

    Private Sub chkFinalList_CheckedChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFinalList.CheckedChanged
        txtFinalScore_ReportingCutoff.Enabled = chkFinalList.Checked
        txtUseScore_ReportingCutoff.Enabled = chkFinalList.Checked
    End Sub

    Private Sub UpdateSURFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateSURFToolStripMenuItem.Click
        MsgBox("For development only.")
    End Sub

    Private Sub UpdateSURF()
        Dim dbe As New DAO.DBEngine
        Dim dBase As DAO.Database
        ' Reads the whole SURF monitoring table and rebuilds SURFtmp from it after a Yes/No
        ' confirmation.
        dBase = dbe.OpenDatabase(PathNameDatabase)
        Dim msg As String
        msg = "Updating of the monitoring data is only needed for each major update of SURF. "
        If IsTableExist(dBase, "SURFtmp") Then _
            msg = msg & "The current data in the model were updated at " & ReturnDateCreated(dBase, "SURFtmp") & "."
        msg = msg & vbCr & vbCr & "[Yes] to continue updating." & vbCr
        msg = msg & "[No] to exit without changes."

        ' On No the database is closed before leaving, so the DAO connection is not left open.
        If MsgBox(msg, vbYesNo) = vbNo Then dBase.Close() : Exit Sub
        ' The new data goes to SURFtmp1 first, so the existing SURFtmp is kept until the select
        ' has run. SITE_CODE joins county and location with an underscore, e.g. county 10 and
        ' location 5 give "10_5". Rows whose county code is not numeric are left out.
        msg = "select year(SAMP_DATE) as year1,month(SAMP_DATE) as month1,COUNTY_CD,COUNTY_CD&""_""&LOC_CD as SITE_CODE,"
        msg = msg & "CHEM_CD as CHEM_CODE,CONC as CONC_PPB into SURFtmp1 from SURF_WAT_SURF "
        msg = msg & "where IsNumeric(COUNTY_CD)"
        dBase.Execute(msg)
        ' The old SURFtmp must be dropped before the rename; otherwise the new table could not
        ' take that name.
        If IsTableExist(dBase, "SURFtmp") Then dBase.Execute("drop table SURFtmp")
        ' The TableDefs refresh makes the table created by the SQL statement visible before it is
        ' looked up by name for renaming.
        dBase.TableDefs.Refresh()
        dBase.CreateTableDef()
        dBase.TableDefs("SURFtmp1").Name = "SURFtmp"
        msg = "SURF data was updated at " & ReturnDateCreated(dBase, "SURFtmp") & ". "
        msg = msg & "Since the built-in database has been changed, it's suggested to close and restart the model program."
        dBase.Close()
        MsgBox(msg)
    End Sub

    Private Sub TraversalOfHUC12sToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TraversalOfHUC12sToolStripMenuItem.Click
        frmTraversal.ShowDialog()
    End Sub

    Private Sub UpdateFlowSequenceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateFlowSequenceToolStripMenuItem.Click
        FillFLOWSEQ()
    End Sub

    Private Sub PURQueryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PURQueryToolStripMenuItem.Click
        PURQuery.Show()
    End Sub

    Private Sub AOIPOIDeterminationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AOIPOIDeterminationToolStripMenuItem.Click
        Dim msg As String
        If chkSiteCodes.Checked Then
            msg = "AOI/POI determination is only for agricultural or urban use patterns, not supporting user-specified site_code(s)."
            MsgBox(msg)
            Exit Sub
        End If
        Dim blnsys_ini As Boolean
        ' Sys_Ini returning False ends the command before any prompt is shown.
        blnsys_ini = Sys_Ini()
        If blnsys_ini = False Then Exit Sub
        msg = "Your specified settings in the [configuration] tab will be used in the AOI/POI determination, "
        msg = msg & "including use pattern, PUR years, and toxicity data." & vbCr & vbCr
        msg = msg & "[Yes] to continue with the current settings, or [No] to edit them."
        If MsgBox(msg, vbYesNo) = vbYes Then
            ' The main form is minimized while frmAOI1.pLoad runs and restored when it returns.
            Me.WindowState = FormWindowState.Minimized
            'call frmAOI1 and do the proper setting
            frmAOI1.pLoad()
            Me.WindowState = FormWindowState.Normal
        Else
            Exit Sub
        End If
    End Sub

    Private Sub ViewDBProvidersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewDBProvidersToolStripMenuItem.Click
        frmDBProvider.ShowDialog()
    End Sub

    ''' <summary>
    ''' Optional strChem_Codes is concatenated directly after a join condition in the mapping SQL,
    ''' so it has to be empty or begin with " and ". The AG and UB patterns are SQL predicates;
    ''' Nothing means that use type is not wanted.
    ''' </summary>
    Private Sub PURProcessing(ByVal dbase As DAO.Database, ByVal strUsePattern_AG As String, ByVal strUsePattern_UB As String, Optional ByVal strChem_Codes As String = Nothing, Optional ByVal HUC4 As Integer = 0)
        Dim strWhere_County As String = Nothing
        Dim strMonths As String
        strMonths = Nothing
        Dim strPURtmp, strSQL As String
        Dim strUse_Where As String = Nothing

        ' The regex drops everything except digits, commas and spaces before the text goes into
        ' the IN list, e.g. "4, 5a;6" becomes "4, 56".
        If chkPURbyMonth.Checked = True Then strMonths = " and month1 in (" & System.Text.RegularExpressions.Regex.Replace(txtPURMonth.Text, "[^0-9, ]", "") & ")"
        ' Only the whole-area branch later uses strWhere_County, but strAOI is set here whenever
        ' county filtering is on, and the area branches below may overwrite it.
        If chkPURbyCounty.Checked = True And txtPURCounty.Text.Length > 0 Then
            strAOI = txtPURCounty.Text
            strWhere_County = " and cint(county_cd) in (" & System.Text.RegularExpressions.Regex.Replace(strAOI, "[^0-9, ]", "") & ")"
        End If

        Dim i As Integer
        If obnWatershed.Checked = True Then
            Call Prepare_HUC12(dbase)
            If obnPredefinedSite.Checked = True Then
                strAOI = cbxSite.Text
            Else
                strAOI = txtHUC12.Text
            End If
            ' strAOI becomes a label with the area appended. The area is totDrainArea rounded by
            ' CInt after Prepare_HUC12 has run.
            strAOI = strAOI & ", with estimated drainage area of " & CInt(totDrainArea) & " km2 (by HUC12)"
        End If
        If obnCatchment.Checked = True Then
            Dim rstFig As DAO.Recordset
            Dim stm As System.IO.StreamReader
            If obnPredefinedCatchment.Checked = True Then
                ' fig_section is dropped and re-created by SELECT INTO, so it only holds the
                ' sections of the chosen catchment; quotes in the name are doubled to keep the SQL
                ' literal intact.
                If IsTableExist(dbase, "fig_section") Then dbase.TableDefs.Delete("fig_section")
                strAOI = cbxCatchment.SelectedItem.ToString
                dbase.Execute("select MTRS into fig_section from Catchments where Site='" & Replace(strAOI, "'", "''") & "'")
                rstFig = dbase.OpenRecordset("fig_section")
                ' MoveLast makes the DAO RecordCount cover all rows. The area is 2.56 per section,
                ' so 10 sections give CInt(25.6) = 26 km2.
                rstFig.MoveLast()
                strAOI = strAOI & ", with estimated drainage area of " & CInt(2.56 * rstFig.RecordCount) & " km2 (by Sections)"
                rstFig.Close()
                rstFig = Nothing
            End If
            If obnManualCatchment.Checked = True Then
                ' The file's first line is the catchment label and each later line is one MTRS
                ' section; existing fig_section rows are deleted first, so only this file's
                ' sections count.
                stm = New System.IO.StreamReader(txtCatchmentFilePathName.Text)
                dbase.Execute("delete * from fig_section")
                rstFig = dbase.OpenRecordset("fig_section", DAO.RecordsetTypeEnum.dbOpenDynaset)
                strAOI = stm.ReadLine
                While stm.EndOfStream = False
                    rstFig.AddNew()
                    rstFig.Fields("MTRS").Value = stm.ReadLine
                    rstFig.Update()
                End While
                strAOI = strAOI & ", with estimated drainage area of " & CInt(2.56 * rstFig.RecordCount) & " km2 (by Sections)"
                rstFig.Close()
                rstFig = Nothing
                stm.Close()
                stm = Nothing
            End If
        End If

        If IsTableExist(dbase, "AGCAannualmy") Then dbase.Execute("drop table AGCAannualmy")
        ' Years are processed newest first, e.g. YearPUR = 2005 and Years = 3 give 2005, 2004,
        ' 2003; the loop stops once it would go below 1990.
        For i = YearPUR To YearPUR - (Years - 1) Step -1
            If i < 1990 Then Exit For
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''Extract data from PUR. There are four conditions: 
            ''Watershed vs. entire area;
            ''Chemical class vs. individual active ingredients.
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If IsTableExist(dbase, "AGCAannual" & i) Then dbase.Execute("drop table AGCAannual" & i)
            strPURtmp = "pPUR" & i
            ' Mapping and watershed both join PUR sections to SpatialData. Mapping keeps from_node
            ' and applies strChem_Codes. Watershed keeps prodno and is limited to the from_nodes
            ' in fig.
            If obnWatershed.Checked Or obnMapping.Checked Then
                If strUsePattern_AG Is Nothing = False Then
                    ' A ticked Ag box means all agricultural use, so the AG pattern is not added
                    ' to the filter.
                    If chkAg.Checked = True Then
                        strUse_Where = Nothing
                    Else
                        strUse_Where = " and " & strUsePattern_AG
                    End If

                    If obnMapping.Checked Then
                        strSQL = "select chem_code,from_node,sum(totlbs) as use into AGCAannual" & i
                        strSQL = strSQL & " from SpatialData," & strPURtmp
                        strSQL = strSQL & " where " & strPURtmp & ".mtrs=SpatialData.MTRS " & strChem_Codes
                        strSQL = strSQL & strUse_Where & strMonths
                        strSQL = strSQL & " group by chem_code,from_node"
                    Else
                        If blnUseAdjust Then
                            ' With the adjustment each use is multiplied by exp(-0.693 ×
                            ' (maxtravelhr/24) / hlwd). When maxtravelhr/24 equals hlwd the factor
                            ' is about 0.5; with a travel time of zero the pounds are unchanged.
                            strSQL = "select PPDBsimple.chem_code,prodno,sum(totlbs*exp(-0.693/ppdbsimple.hlwd*maxtravelhr/24)) as use into AGCAannual" & i
                            strSQL = strSQL & " from spatialdata,fig,PPDBsimple," & strPURtmp
                            strSQL = strSQL & " where " & strPURtmp & ".mtrs=SpatialData.mtrs and " & strPURtmp & ".chem_code=ppdbsimple.chem_code" & " and SpatialData.from_node=fig.from_node"
                            strSQL = strSQL & strUse_Where & strMonths
                            strSQL = strSQL & " group by PPDBsimple.chem_code,prodno"
                        Else
                            strSQL = "select chem_code,prodno,sum(totlbs) as use into AGCAannual" & i
                            strSQL = strSQL & " from spatialdata,fig," & strPURtmp
                            strSQL = strSQL & " where " & strPURtmp & ".mtrs=SpatialData.mtrs" & " and SpatialData.from_node=fig.from_node"
                            strSQL = strSQL & strUse_Where & strMonths
                            strSQL = strSQL & " group by chem_code,prodno"
                        End If
                    End If
                    dbase.Execute(strSQL)
                End If
                ' Comparing with <> Nothing treats an empty string as Nothing in VB, so an empty
                ' urban pattern also skips this block.
                If strUsePattern_UB <> Nothing Then
                    If obnMapping.Checked = True Then
                        ' If the agricultural query above already created this year's table, urban
                        ' rows are appended with INSERT; otherwise the same query creates it with
                        ' SELECT INTO. Urban pounds are weighted by POPPCT per county.
                        If strUsePattern_AG <> Nothing Then
                            strSQL = "insert into AGCAannual" & i & " select chem_code,from_node,sum(totlbs*POPPCT) as use"
                        Else
                            strSQL = "select chem_code,from_node,sum(totlbs*POPPCT) as use into AGCAannual" & i
                        End If
                        strSQL = strSQL & " from SpatialData_Urban," & strPURtmp
                        strSQL = strSQL & " where int(" & strPURtmp & ".county_cd)=SpatialData_Urban.county_cd and" & strUsePattern_UB & strChem_Codes & strMonths
                        strSQL = strSQL & " group by chem_code,from_node"
                    Else
                        If blnUseAdjust = True Then
                            If strUsePattern_AG <> Nothing Then
                                strSQL = "insert into AGCAannual" & i & " select PPDBsimple.chem_code,prodno,sum(totlbs*POPPCT*exp(-0.693/ppdbsimple.hlwd*maxtravelhr/24)) as use"
                            Else
                                strSQL = "select PPDBsimple.chem_code,prodno,sum(totlbs*POPPCT*exp(-0.693/ppdbsimple.hlwd*maxtravelhr/24)) as use into AGCAannual" & i
                            End If
                            strSQL = strSQL & " from SpatialData_Urban,fig,PPDBsimple," & strPURtmp
                            strSQL = strSQL & " where int(" & strPURtmp & ".county_cd)=SpatialData_Urban.county_cd and " & strPURtmp & ".chem_code=ppdbsimple.chem_code and SpatialData_urban.from_node=fig.from_node and "
                            strSQL = strSQL & strUsePattern_UB & strMonths
                            strSQL = strSQL & " group by PPDBsimple.chem_code,prodno"
                        Else
                            If strUsePattern_AG <> Nothing Then
                                strSQL = "insert into AGCAannual" & i & " select chem_code,prodno,sum(totlbs*POPPCT) as use"
                            Else
                                strSQL = "select chem_code,prodno,sum(totlbs*POPPCT) as use into AGCAannual" & i
                            End If
                            strSQL = strSQL & " from SpatialData_Urban,fig," & strPURtmp
                            strSQL = strSQL & " where int(" & strPURtmp & ".county_cd)=SpatialData_Urban.county_cd and SpatialData_urban.from_node=fig.from_node and " & strUsePattern_UB & strMonths
                            strSQL = strSQL & " group by chem_code,prodno"
                        End If
                    End If
                    dbase.Execute(strSQL)
                End If
            ElseIf obnCatchment.Checked = True Then
                ' Catchment mode uses only the sections in fig_section and the agricultural
                ' pattern; the urban pattern and strChem_Codes are not applied here.
                If chkAg.Checked = True Then
                    strUse_Where = Nothing
                Else
                    strUse_Where = " and " & strUsePattern_AG
                End If

                strSQL = "select chem_code,prodno,sum(totlbs) as use into AGCAannual" & i
                strSQL = strSQL & " from fig_section," & strPURtmp
                strSQL = strSQL & " where " & strPURtmp & ".mtrs=fig_section.mtrs "
                strSQL = strSQL & strUse_Where & strMonths
                strSQL = strSQL & " group by chem_code,prodno"
                dbase.Execute(strSQL)
            Else
                ' For the whole area, the two patterns are joined with OR when both are given, so
                ' rows matching either use type are totalled once.
                If strUsePattern_AG Is Nothing Then
                    strUse_Where = strUsePattern_UB
                ElseIf strUsePattern_UB Is Nothing Then
                    strUse_Where = strUsePattern_AG
                Else
                    strUse_Where = strUsePattern_AG & " or " & strUsePattern_UB
                End If
                strSQL = "select chem_code,prodno,sum(totlbs) as use into AGCAannual" & i
                strSQL = strSQL & " from " & strPURtmp
                ' The patterns are bracketed, so the county and month filters apply to both halves
                ' of an "or".
                strSQL = strSQL & " where (" & strUse_Where & ")" & strWhere_County & strMonths
                strSQL = strSQL & " group by chem_code,prodno"
                dbase.Execute(strSQL)
            End If

            ' lumping_or is applied before lumping, and both run before screening, so the
            ' deletions and the yearly stack see the replaced codes.
            ReplaceValue(dbase, "AGCAannual" & i, "CHEM_CODE", "CHEM_CODE", "lumping_or", "CHEM_CODE", "CHEM_CODE2")
            ReplaceValue(dbase, "AGCAannual" & i, "CHEM_CODE", "CHEM_CODE", "lumping", "CHEM_CODE", "CHEM_CODE2")

            ' Screening deletion runs unless the bypass box is ticked.
            If chkBypassScreen.Checked = False Then DeleteRecordbyLink(dbase, "AGCAannual" & i, "CHEM_CODE", "screening", "CHEM_CODE")
            ' The newest year creates AGCAannualmy and each older year is appended, so every run
            ' starts from a fresh stack.
            If i = YearPUR Then
                strSQL = "select * into AGCAannualmy from AGCAannual" & i
            Else
                strSQL = "insert into AGCAannualmy select * from AGCAannual" & i
            End If
            dbase.Execute(strSQL)
        Next i
        If IsTableExist(dbase, "AGCAannual") Then dbase.Execute("drop table AGCAannual")
        If obnMapping.Checked Then
            ' The average divides the summed use by Years, e.g. 300 lb over Years = 3 gives 100 in
            ' annualuse.
            strSQL = "select chem_code,from_node,sum(use)/" & Years & " as annualuse into AGCAannual " & _
        "from AGCAannualmy group by chem_code,from_node"
        Else
            ' annualuserank is filled with chem_code here, so the output table has that column;
            ' its values are the codes until other code changes them.
            strSQL = "select chem_code,sum(use)/" & Years & " as annualuse,chem_code as annualuserank into AGCAannual " & _
                    "from AGCAannualmy group by chem_code"

        End If
        dbase.Execute(strSQL)
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Form dispose even if disposing the component container
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
