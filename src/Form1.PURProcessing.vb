' Turns yearly pesticide use tables into either a ranked use-and-toxicity report or per-reach
' mapping columns. PURProcessing filters each pPUR<year> table by area, month, county and use
' pattern into AGCAannual<year>, stacks the years in AGCAannualmy, then averages them into
' AGCAannual. Phase2County joins that average with toxicity data into AGCA, then usetox and
' usetox1, and exports the result. Mapping passes a chem_code filter to PURProcessing, routes each
' chemical's use downstream along Reach, and writes the results to RQ. FillINDICATOR_APMD2 reads
' usetox and AGCAannualmy, so it only works after PURProcessing and the usetox query have run.
Imports DAO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Drives the county/watershed report: PURProcessing first leaves AGCAannual (chem_code,
    ''' annualuse, and annualuserank holding a copy of chem_code), and each later query builds on
    ''' the table made by the step before it.
    ''' </summary>
    Private Sub Phase2County(ByVal dbase As DAO.Database, ByVal strUsePattern_AG As String, ByVal strUsePattern_UB As String)
        Dim strSQL As String

        'Summary USE of pesticides in each HUC/watershed
        PURProcessing(dbase, strUsePattern_AG, strUsePattern_UB)

        ' When checked, the inner join with rankTemp>0 keeps only chemicals that have a map row
        ' and a positive toxicity score; otherwise the left join keeps every used chemical, with
        ' empty benchmark, score and flag where no map row exists.
        If chkChemNoTox.Checked = True Then
            strSQL = "select AGCAannual.chem_code,annualuse,annualuserank,toxTemp as benchmark,rankTemp as toxscore,flagTemp as toxflag into temp"
            strSQL = strSQL & " from AGCAannual inner join PUR_PPDB_IDmap on (AGCAannual.chem_code=PUR_PPDB_IDmap.chem_code and rankTemp>0)"
        Else
            strSQL = "select AGCAannual.chem_code,annualuse,annualuserank,toxTemp as benchmark,rankTemp as toxscore,flagTemp as toxflag into temp"
            strSQL = strSQL & " from AGCAannual left join PUR_PPDB_IDmap on (AGCAannual.chem_code=PUR_PPDB_IDmap.chem_code)"
        End If
        dbase.Execute(strSQL)

        ' AGCAannual is no longer needed once its rows are copied into temp.
        dbase.Execute("drop table AGCAannual")

        ' Refreshing lets the TableDefs collection see the table that SQL just created, so the
        ' rename further down can find "temp".
        dbase.TableDefs.Refresh()
        dbase.CreateTableDef()
        If TableFun.IsTableExist(dbase, "AGCA") = True Then
            dbase.Execute("drop table AGCA")
        End If
        ' Any old AGCA is dropped first so that the rename has no name clash.
        dbase.TableDefs("temp").Name = "AGCA"

        UseClassification(dbase, "AGCA") 'summary use for the whole watershed
        ' Unless element 5 of p is 1, the run stops after the whole-area classification, with no
        ' ranking or report.
        If p(5) <> 1 Then Exit Sub
        ' Until this call, annualuserank still holds the chem_code copy that PURProcessing put
        ' there.
        FillRank(dbase, "AGCA", "annualuse", "annualuserank", "USEAGCA", 12)
        ' Both tables are dropped because the SELECT INTO statements below create them anew.
        If TableFun.IsTableExist(dbase, "usetox") = True Then dbase.Execute("drop table usetox")
        If TableFun.IsTableExist(dbase, "usetox1") = True Then dbase.Execute("drop table usetox1")

        'Combine use with toxicity information
        strSQL = "SELECT top " & txtReportingNumber.Text & " AGCA.chem_code, Chemical_local.CHEMNAME, Round(annualuse,1) as use,annualuserank as usescore, benchmark,toxscore, annualuserank*toxscore AS finalscore, toxflag into usetox FROM AGCA INNER JOIN Chemical_local ON AGCA.chem_code = Chemical_local.CHEM_CODE "
        ' The cutoffs work on finalscore, the product of the two scores: for example, use score 3
        ' and toxicity score 4 give 12, which passes a final cutoff of 10 and a use cutoff of 3.
        If chkFinalList.Checked = True Then
            strSQL = strSQL & " where annualuserank*toxscore>=" & txtFinalScore_ReportingCutoff.Text & " and annualuserank>=" & txtUseScore_ReportingCutoff.Text & " "
        End If
        ' The highest final score comes first and ties go to the larger use, so the TOP limit
        ' keeps those rows.
        strSQL = strSQL & "order by annualuserank*toxscore DESC,annualuse DESC"
        dbase.Execute(strSQL)

        'Get MONI_COUNTY and insect_lrsk2 through infile
        If chkMONICOUNTY.Checked = True Then
            ' This runs before the usetox1 query, which reads DFlocal and BElocal from the map
            ' table when the same box is checked.
            FillINDICATOR_local(dbase, "PUR_PPDB_IDmap")
        End If

        'Get APMD_WATR, APMD_LRSK
        FillINDICATOR_APMD2(dbase, "PUR_PPDB_IDmap")

        'Get CODE for ECO-SSL
        FillINDICATOR_CODE(dbase, "PUR_PPDB_IDmap")

        ' The WHERE join drops any usetox chemical without a map row. With the final-list option
        ' only rows with Phase2 = -1 (Jet's true) are kept; without it, Phase2 is reported as the
        ' recom column instead.
        strSQL = "select usetox.*"
        If chkFinalList.Checked = False Then strSQL = strSQL & ",Phase2 as recom"
        If chkDegradateTox.Checked = True Then strSQL = strSQL & ",Degradate as deg"
        If chkMONICOUNTY.Checked = True Then strSQL = strSQL & ",DFlocal, BElocal"
        strSQL = strSQL & " into usetox1 from usetox, PUR_PPDB_IDmap where usetox.chem_code=PUR_PPDB_IDmap.chem_code"
        If chkFinalList.Checked = True Then strSQL = strSQL & " and Phase2=-1"
        ' Within the same final score, the lower benchmark is listed first.
        strSQL = strSQL & " order by finalscore DESC,benchmark ASC"
        dbase.Execute(strSQL)

        ExportReport2(dbase, "usetox1")
    End Sub

    'Will check that the entries in the site named field are valid
    Private Function getSite_Codes() As String()
        ' Holds two entries: index 0 is the agricultural WHERE fragment and index 1 the urban one.
        ' Either entry can be Nothing when that group is not chosen; both are Nothing after a bad
        ' entry.
        Dim siteCodes = New String(1) {}

        ' Creates a string to be used in the 'where' clause for site codes to be selected
        'by the user. Also does validity checking for sites. Changes string to null if error.
        '------------------------------------------
        Dim siteCodesArray() As String, aCode As String
        Dim aCode_Int As Integer

        Dim agCount As String = Nothing 'string for entries in ag range
        Dim urbCount As String = Nothing 'string for entries in urban range

        If (chkSiteCodes.Checked = True) Then ' Begin User Entry Site Codes
            ' Entries are not trimmed. For example, "10,200,40008" gives urbCount "10," and
            ' agCount "200,40008,", which become " site_code in (10)" and " site_code in
            ' (200,40008)".
            siteCodesArray = txtSiteCodes.Text.Split(",")

            For Each aCode In siteCodesArray
                ' An empty or non-numeric entry counts as 0, which is out of range.
                If IsNumeric(aCode) Then aCode_Int = aCode Else aCode_Int = 0
                ' Urban codes are exactly 10, 30 and 40; agricultural codes are 150 to 40000 and
                ' also 40008.
                If (aCode_Int = 10 Or aCode_Int = 30 Or aCode_Int = 40) Then 'check for urban sites
                    urbCount = urbCount + aCode + ","

                ElseIf (aCode_Int = 40008 Or (aCode_Int >= 150 And aCode_Int <= 40000)) Then
                    agCount = agCount + aCode + ","

                Else ' Site code out of range error
                    ' The first bad entry ends the whole check, so no partial list is returned.
                    MsgBox("User-specified site_code is out of valid range (for agricutlural uses: 150~40000 and 40008; for urban uses: 10,30,40).")
                    siteCodes(0) = Nothing 'null return value flags issue
                    siteCodes(1) = Nothing
                    Return siteCodes
                End If
            Next

            ' Each code was appended with a trailing comma, and Substring removes the last one.
            If (Not agCount = Nothing) Then
                agCount = " site_code in (" + agCount.Substring(0, agCount.Length - 1) + ")"
            End If

        Else ' Start Checkbox Site Codes
            If (chkAg.Checked = True) Then
                ' This fragment is an OR of two conditions with no brackets, so a caller that
                ' joins it to other filters must bracket it, as the general branch of
                ' PURProcessing does.
                agCount = " site_code=40008 or (site_code between 150 and 40000)"
            End If
            If (chkUrban.Checked = True) Then
                ' The urban box adds codes 10 and 30 and the right-of-way box adds 40; the shared
                ' trailing-comma cleanup below turns the list into an IN clause.
                urbCount = urbCount + "10,30,"
            End If
            If (chkROW.Checked = True) Then
                urbCount = urbCount + "40,"
            End If

        End If

        If (Not urbCount = Nothing) Then
            urbCount = " site_code in (" + urbCount.Substring(0, urbCount.Length - 1) + ")"
        End If

        siteCodes(0) = agCount
        siteCodes(1) = urbCount

        Return siteCodes
    End Function

    'Will calculate lbs of each chem_code uses in the area of interest
    Private Sub PURProcessing(ByVal dbase As DAO.Database, ByVal strUsePattern_AG As String, ByVal strUsePattern_UB As String, Optional ByVal strChem_Codes As String = Nothing)
        ' Use patterns are SQL condition fragments without a leading "and"; Nothing means that
        ' group is skipped. The result is AGCAannual, and AGCAannualmy is kept for
        ' FillINDICATOR_APMD2.
        Dim i As Integer
        Dim strSQL, strYear, strPUR As String
        Dim strPesticideUsePattern As String = Nothing
        Dim strMonthPart, strCOUNTY As String
        strMonthPart = Nothing
        strCOUNTY = Nothing
        strPUR = Nothing
        ' The month text goes into the SQL as typed; for example, "4,5,6" becomes " and month1 in
        ' (4,5,6)".
        If chkPURbyMonth.Checked = True Then strMonthPart = " and month1 in (" & txtPURMonth.Text & ")"
        ' The county list also becomes the area name for the report. Codes are compared as
        ' integers, and this filter is only used in the general query, the one that is neither
        ' catchment nor watershed.
        If chkPURbyCounty.Checked = True And txtPURCounty.Text.Length > 0 Then
            strAOI = txtPURCounty.Text
            strCOUNTY = " and cint(county_cd) in (" & strAOI & ")"
        End If

        If obnWatershed.Checked = True Then
            ' This is called before totDrainArea is read and before the yearly queries that join
            ' fig.
            Prepare_Upstream2(dbase)
            If obnPredefinedSite.Checked = True Then
                strAOI = cbxSite.Text
            Else
                strAOI = txtHUC12.Text
            End If
            strAOI = strAOI & ", with estimated drainage area of " & CType(totDrainArea, Integer) & " km2 (by HUC12)"
        End If

        If obnCatchment.Checked = True Then
            Dim r As Recordset
            If obnPredefinedCatchment.Checked = True Then
                ' fig_section is rebuilt from the Catchments rows for the chosen site, with quotes
                ' doubled for the SQL literal. MoveLast is needed so that DAO's RecordCount counts
                ' every row. Each section counts as 2.56 km2, so 25 sections report 64 km2.
                If TableFun.IsTableExist(dbase, "fig_section") Then dbase.TableDefs.Delete("fig_section")
                strAOI = cbxCatchment.SelectedItem.ToString
                dbase.Execute("select MTRS into fig_section from Catchments where Site='" & strAOI.Replace("'", "''") & "'")
                r = dbase.OpenRecordset("fig_section")
                r.MoveLast()

                strAOI = strAOI & ", with estimated drainage area of " & CType(2.56 * r.RecordCount, Integer) & " km2 (by Sections)"

                r.Close()
                r = Nothing
            End If
            If obnManualCatchment.Checked = True Then
                ' The file's first line is the catchment name and every later line is one MTRS.
                ' fig_section is emptied rather than dropped, so the table must already exist.
                Dim sr As System.IO.StreamReader = New System.IO.StreamReader(txtCatchmentFilePathName.Text)
                dbase.Execute("delete * from fig_section")
                r = dbase.OpenRecordset("fig_section", RecordsetTypeEnum.dbOpenDynaset)
                strAOI = sr.ReadLine 'get Catchment/Site Name from description line
                Do While Not sr.EndOfStream
                    r.AddNew()
                    r.Fields("MTRS").Value = sr.ReadLine
                    r.Update()
                Loop
                strAOI = strAOI & ", with estimated drainage area of " & CType(2.56 * r.RecordCount, Integer) & " km2 (by Sections)"
                r.Close()
                r = Nothing
                sr.Close()
                sr = Nothing
            End If
        End If

        'Obtain lbs of chemicals in the under the area of interest
        If TableFun.IsTableExist(dbase, "AGCAannualmy") = True Then dbase.Execute("drop table AGCAannualmy")
        ' The loop walks back from YearPUR, one table per year, and stops before 1990. For
        ' example, YearPUR 2015 and Years 3 give 2015, 2014 and 2013.
        For i = YearPUR To YearPUR - (Years - 1) Step -1
            If i < 1990 Then Exit For
            If TableFun.IsTableExist(dbase, "AGCAannual" & i) = True Then dbase.Execute("drop table AGCAannual" & i)
            strYear = "pPUR" & i

            If obnWatershed.Checked = False And obnMapping.Checked = False Then  'area of interest is other than watershed and sub-watershed
                If obnCatchment.Checked = True Then
                    ' With the agricultural box checked, no use-pattern condition is added, so
                    ' every use within the catchment sections is summed.
                    If chkAg.Checked = True Then ' Check to see if ag use checkbox is checked
                        strPUR = Nothing
                    Else
                        strPUR = " and " & strUsePattern_AG
                    End If

                    ' The join to fig_section limits the use to the catchment's sections; use is
                    ' summed per chemical and product.
                    strSQL = "select chem_code,prodno,sum(totlbs) as use into AGCAannual" & i
                    strSQL = strSQL & " from fig_section," & strYear
                    strSQL = strSQL & " where " & strYear & ".mtrs=fig_section.mtrs "
                    strSQL = strSQL & strPUR & strMonthPart & " group by chem_code,prodno"
                    dbase.Execute(strSQL)
                Else
                    ' Combine the ag and urban use patterns that are given
                    If (strUsePattern_AG Is Nothing) Then
                        strPUR = strUsePattern_UB
                    ElseIf (strUsePattern_UB Is Nothing) Then
                        strPUR = strUsePattern_AG
                    Else
                        strPUR = strUsePattern_AG & " or " & strUsePattern_UB
                    End If

                    strSQL = "select chem_code,prodno,sum(totlbs) as use into AGCAannual" & i
                    strSQL = strSQL & " from " & strYear
                    ' The patterns are bracketed, so the county and month filters apply to both
                    ' halves of an "or".
                    strSQL = strSQL & " where (" & strPUR & ")" & strCOUNTY & strMonthPart
                    strSQL = strSQL & " group by chem_code,prodno"
                    dbase.Execute(strSQL)
                End If
            Else  'area of interest is watershed or sub-watershed
                ' Agricultural use is only queried when an agricultural pattern is given; the
                ' urban block below then either inserts into this year's table or creates it.
                If strUsePattern_AG IsNot Nothing Then
                    'Using of ag chem and other isomer
                    If chkAg.Checked = True Then ' Check to see if ag use checkbox is checked
                        strPesticideUsePattern = Nothing
                    Else
                        strPesticideUsePattern = " and " & strUsePattern_AG
                    End If

                    ' Mapping groups by from_node instead of prodno, so Mapping can place the use
                    ' on each reach; only this branch uses the chem_code filter for agricultural
                    ' use.
                    If obnMapping.Checked = True Then
                        strSQL = "select chem_code,from_node,sum(totlbs) as use into AGCAannual" & i
                        strSQL = strSQL & " from SpatialData," & strYear
                        strSQL = strSQL & " where " & strYear & ".mtrs=SpatialData.mtrs " & strChem_Codes
                        strSQL = strSQL & strPesticideUsePattern & strMonthPart & " group by chem_code,from_node"
                    ElseIf chkUseAdjust.Checked = True Then
                        ' First-order decay over the travel time: hlwd is in days and maxtravelhr
                        ' is divided by 24. For example, a 10-day half-life and 48 hours give
                        ' exp(-0.0693*2) ≈ 0.87. The inner join drops chemicals that have no
                        ' PPDBsimple row.
                        strSQL = "select PPDBsimple.chem_code,prodno,sum(totlbs*exp(-0.693/ppdbsimple.hlwd*maxtravelhr/24)) as use into AGCAannual" & i
                        strSQL = strSQL & " from spatialdata,fig,PPDBsimple," & strYear
                        strSQL = strSQL & " where " & strYear & ".mtrs=SpatialData.mtrs and " & strYear & ".chem_code=ppdbsimple.chem_code and SpatialData.from_node=fig.from_node"
                        strSQL = strSQL & strPesticideUsePattern & strMonthPart & " group by PPDBsimple.chem_code,prodno"
                    Else
                        strSQL = "select chem_code,prodno,sum(totlbs) as use into AGCAannual" & i
                        strSQL = strSQL & " from spatialdata,fig," & strYear
                        strSQL = strSQL & " where " & strYear & ".mtrs=SpatialData.mtrs and SpatialData.from_node=fig.from_node"
                        strSQL = strSQL & strPesticideUsePattern & strMonthPart & " group by chem_code,prodno"
                    End If
                    dbase.Execute(strSQL)
                End If

                'Use for residential purpose
                If strUsePattern_UB <> Nothing Then
                    If obnMapping.Checked = True Then
                        If strUsePattern_AG <> Nothing Then
                            strSQL = "insert into AGCAannual" & i & " select chem_code,from_node,sum(totlbs*POPPCT) as use"
                        Else
                            strSQL = "select chem_code,from_node,sum(totlbs*POPPCT) as use into AGCAannual" & i
                        End If
                        strSQL = strSQL & " from SpatialData_Urban," & strYear
                        strSQL = strSQL & " where int(" & strYear & ".county_cd)=SpatialData_Urban.county_cd and" & strUsePattern_UB & strChem_Codes & strMonthPart
                        strSQL = strSQL & " group by chem_code,from_node"
                    ElseIf chkUseAdjust.Checked = True Then
                        If strUsePattern_AG <> Nothing Then
                            strSQL = "insert into AGCAannual" & i & " select PPDBsimple.chem_code,prodno,sum(totlbs*POPPCT*exp(-0.693/ppdbsimple.hlwd*maxtravelhr/24)) as use"
                        Else
                            strSQL = "select PPDBsimple.chem_code,prodno,sum(totlbs*POPPCT*exp(-0.693/ppdbsimple.hlwd*maxtravelhr/24)) as use into AGCAannual" & i
                        End If
                        strSQL = strSQL & " from SpatialData_Urban,fig,PPDBsimple," & strYear
                        strSQL = strSQL & " where int(" & strYear & ".county_cd)=SpatialData_Urban.county_cd and " & strYear & ".chem_code=ppdbsimple.chem_code and SpatialData_urban.from_node=fig.from_node and " & strUsePattern_UB & strMonthPart
                        strSQL = strSQL & " group by PPDBsimple.chem_code,prodno"
                    Else
                        If strUsePattern_AG <> Nothing Then
                            strSQL = "insert into AGCAannual" & i & " select chem_code,prodno,sum(totlbs*POPPCT) as use"
                        Else
                            strSQL = "select chem_code,prodno,sum(totlbs*POPPCT) as use into AGCAannual" & i
                        End If
                        strSQL = strSQL & " from SpatialData_Urban,fig," & strYear
                        strSQL = strSQL & " where int(" & strYear & ".county_cd)=SpatialData_Urban.county_cd and SpatialData_urban.from_node=fig.from_node and " & strUsePattern_UB & strMonthPart
                        strSQL = strSQL & " group by chem_code,prodno"
                    End If
                    dbase.Execute(strSQL)
                End If
            End If

            ' Replace chemcode of lumping or isomer with that of the original chemical
            ' for all chemicals lumping
            '----------------------------------------------------------------------------
            TableFun.ReplaceValue(dbase, "AGCAannual" & i, "CHEM_CODE", "CHEM_CODE", "lumping_or", "CHEM_CODE", "CHEM_CODE2")
            ' After both code mappings, several rows can share one chem_code; the GROUP BY after
            ' the loop sums them.
            TableFun.ReplaceValue(dbase, "AGCAannual" & i, "CHEM_CODE", "CHEM_CODE", "lumping", "CHEM_CODE", "CHEM_CODE2")

            If chkChemGrpScreen.Checked = True Then
                TableFun.DeleteRecordbyLink(dbase, "AGCAannual" & i, "CHEM_CODE", "screening", "CHEM_CODE")
            End If

            ' Because the loop starts at YearPUR, its first pass creates AGCAannualmy (dropped
            ' before the loop) and the later years are appended to it.
            If i = YearPUR Then
                strSQL = "select * into AGCAannualmy from AGCAannual" & i
            Else
                strSQL = "insert into AGCAannualmy select * from AGCAannual" & i
            End If
            dbase.Execute(strSQL)
        Next

        If TableFun.IsTableExist(dbase, "AGCAannual") Then dbase.Execute("drop table AGCAannual")
        'Get average annual use
        If obnMapping.Checked = True Then
            ' The summed use is divided by Years; for example, 300, 200 and 100 lbs over 3 years
            ' give 200. Outside mapping, annualuserank is created as a copy of chem_code only so
            ' that the column exists for later ranking.
            strSQL = "select chem_code,from_node,sum(use)/" & Years & " as annualuse into AGCAannual from AGCAannualmy group by chem_code,from_node"
        Else
            strSQL = "select chem_code,sum(use)/" & Years & " as annualuse,chem_code as annualuserank into AGCAannual from AGCAannualmy group by chem_code"
        End If
        dbase.Execute(strSQL)
    End Sub

    Private Sub Mapping(ByVal dbase As DAO.Database, ByVal strUsePattern_AG As String, ByVal strUsePattern_UB As String)
        ' For each chemical in the list, use is accumulated downstream in flow-sequence order,
        ' each reach's local and accumulated use is scaled per section and by toxicity, and the
        ' results are written to RQ.
        Dim strTemp As String
        Dim chem_codes() As String
        Dim i, j, k As Integer
        Dim rec, recRQ, recNew As DAO.Recordset
        Dim FieldAdd As TableDef
        Dim sFieldName As String
        Dim sngUse(), sngUseAcc() As Single
        Dim sngArea(), sngAreaAcc() As Single
        Dim sngTraveTime() As Single
        Dim chem_code As Integer
        Dim Rchem_code, strTemp2 As String
        Dim HLWD As Single
        Dim toxic As Single

        strTemp = txtChemCode.Text
        ' Each entry is converted to an integer and builds both the " and chem_code in (...)"
        ' filter and two RQ columns per chemical: c<code> and c<code>acc.
        chem_codes = strTemp.Split(",")
        Rchem_code = " and chem_code in ("
        If TableFun.IsTableExist(dbase, "RQ") Then dbase.Execute("drop table RQ")
        ' RQ is rebuilt from Reach on every run, so the columns added below never already exist.
        dbase.Execute("Select FROM_NODE,HUC,HUCNAME into RQ from Reach")

        For Each strTemp2 In chem_codes
            chem_code = strTemp2
            Rchem_code = Rchem_code & chem_code & ","
            sFieldName = "c" & chem_code
            FieldAdd = dbase.TableDefs("RQ")
            TableFun.myAddField(FieldAdd, sFieldName, DataTypeEnum.dbSingle, 0, False, False, Nothing)

            FieldAdd = dbase.TableDefs("RQ")
            TableFun.myAddField(FieldAdd, sFieldName & "acc", DataTypeEnum.dbSingle, 0, False, False, Nothing)
        Next
        Rchem_code = Rchem_code.Substring(0, Rchem_code.Length - 1) & ")"

        Dim strMonthPart As String = Nothing
        If chkPURbyMonth.Checked = True Then strMonthPart = " and month1 in (" & txtPURMonth.Text & ")"

        ' The filter reaches only the mapping branches of PURProcessing, which group by from_node,
        ' so each AGCAannual row is one chemical on one reach.
        PURProcessing(dbase, strUsePattern_AG, strUsePattern_UB, Rchem_code)

        ' The node arrays are indexed by FROM_NODE/TO_NODE and nodeLinks by FLOWSEQ, so all of
        ' these values must lie between 0 and totHUCs.
        ReDim sngArea(totHUCs), sngAreaAcc(totHUCs)
        ReDim sngUse(totHUCs), sngUseAcc(totHUCs), sngTraveTime(totHUCs)

        Dim nodeLinks(totHUCs, 1) As Integer
        'Get flow sequence, flow area and travel time of each HUC/reach
        recNew = dbase.OpenRecordset("Reach", RecordsetTypeEnum.dbOpenDynaset)
        recNew.MoveFirst()
        While recNew.EOF() <> True
            ' FLOWSEQ is the position in which each reach is processed; each position maps one
            ' from_node to its to_node.
            i = recNew.Fields("FLOWSEQ").Value
            j = recNew.Fields("FROM_NODE").Value
            nodeLinks(i, 0) = j
            k = recNew.Fields("TO_NODE").Value
            nodeLinks(i, 1) = k
            sngArea(j) = recNew.Fields("AREAkm2").Value
            sngAreaAcc(j) = recNew.Fields("AREAACCkm2").Value
            sngTraveTime(j) = recNew.Fields("maxTravelHr").Value
            recNew.MoveNext()
        End While
        recNew.Close()
        recNew = Nothing

        recRQ = dbase.OpenRecordset("RQ", RecordsetTypeEnum.dbOpenDynaset)
        For Each strTemp2 In chem_codes
            chem_code = CType(strTemp2, Integer)
            rec = dbase.OpenRecordset("select * from AGCAannual where chem_code=" & chem_code)

            ' One missing chemical ends the whole run, with no export.
            If rec.EOF Then
                MsgBox("pesticide with chem_code of " & chem_code & " is not find in the AGCAannual table!")
                rec.Close()
                recRQ.Close()
                Exit Sub
            End If
            sFieldName = "c" & chem_code

            'Get HLWD and toxicity for the chemical of interest
            toxic = TableFun.myGetMDBValue(dbase, "PUR_PPDB_IDmap", "toxTemp", "CHEM_CODE=" & chem_code)
            HLWD = TableFun.myGetMDBValue(dbase, "PPDBsimple", "HLWD", "CHEM_CODE=" & chem_code)

            ' The arrays are reused for each chemical, so they are cleared first; a reach without
            ' a use row keeps 0.
            Array.Clear(sngUse, 0, sngUse.Length)
            Array.Clear(sngUseAcc, 0, sngUseAcc.Length)
            While rec.EOF() <> True
                i = rec.Fields("FROM_NODE").Value
                sngUse(i) = rec.Fields("annualuse").Value
                sngUseAcc(i) = sngUse(i)
                rec.MoveNext()
            End While
            rec.Close()
            rec = Nothing

            ' In FLOWSEQ order, each reach's accumulated use is added to its downstream node. This
            ' is only right if FLOWSEQ puts upstream reaches first. Example: node 1 has 10 and
            ' flows to node 2, which has 5; with no decay, node 2 ends at 15.
            For i = 1 To totHUCs
                j = nodeLinks(i, 0) 'from_node
                k = nodeLinks(i, 1) 'to_node
                Dim ReductionRate As Single = 1
                If chkUseAdjust.Checked = True Then ReductionRate = Math.Exp(-0.693 / HLWD * sngTraveTime(j) / 24)
                sngUseAcc(k) += sngUseAcc(j) * ReductionRate
            Next

            ' Area is turned into sections at 2.56 km2 each, then use per section is divided by
            ' toxicity. For example, 100 lbs on 25.6 km2 gives 10 lbs per section, and with
            ' toxTemp 2 the value is 5.
            For i = 1 To totHUCs
                j = nodeLinks(i, 0)
                k = nodeLinks(i, 1)
                sngUse(j) = sngUse(j) / (sngArea(j) / 2.56) / toxic

                sngUseAcc(j) = sngUseAcc(j) / (sngAreaAcc(j) / 2.56) / toxic
            Next

            ' Writes the local and accumulated values for the current chemical into its two RQ
            ' columns, row by row through FROM_NODE.
            recRQ.MoveFirst()
            While recRQ.EOF() <> True
                j = recRQ.Fields("FROM_NODE").Value
                recRQ.Edit()
                recRQ.Fields(sFieldName).Value = sngUse(j)
                recRQ.Fields(sFieldName & "acc").Value = sngUseAcc(j)
                recRQ.Update(DAO.UpdateTypeEnum.dbUpdateRegular)
                recRQ.MoveNext()
            End While

        Next

        recRQ.Close()
        recRQ = Nothing

        ' After the loop, chem_code and the arrays hold the last chemical in the list, so this
        ' block and the export use only that chemical.
        If chem_code = 253 Then
            Dim mainstream As Boolean
            recNew = dbase.OpenRecordset("RQtest")
            mainstream = False
            While recNew.EOF() <> True
                j = recNew.Fields("FROM_NODE").Value
                mainstream = recNew.Fields("Mainstream").Value
                recNew.Edit()
                ' Rows marked mainstream get the accumulated value and area; the others get local
                ' ones.
                If mainstream = True Then
                    recNew.Fields("RQ").Value = sngUseAcc(j)
                    recNew.Fields("AREAkm2").Value = sngAreaAcc(j)
                Else
                    recNew.Fields("RQ").Value = sngUse(j)
                    recNew.Fields("AREAkm2").Value = sngArea(j)
                End If
                recNew.Update()
                recNew.MoveNext()
            End While
            recNew.Close()
            recNew = Nothing
        End If
        ExportReportMapping(dbase, chem_code)
    End Sub

    'Get APMD_WATR and APMD_LRSK from prod_apmd_lrsk2
    Private Sub FillINDICATOR_APMD2(ByVal dbase As DAO.Database, ByVal TableName As String)
        ' For each chemical in usetox, the products that make up most of its use are found, their
        ' water-application and label-risk flags are combined, and the result is written to the
        ' map table.
        Dim chemset As DAO.Recordset
        Dim APMD_LRSK, SITE_LRSK, APMD_WATR As Boolean
        Dim chem_code As String
        Dim prodno_Amt_Sum, Total_Amt_Sum As Double
        Dim ChemRecordset As DAO.Recordset
        Dim prodnoSet As String
        Dim fieldSet As DAO.Recordset

        ChemRecordset = dbase.OpenRecordset("usetox", RecordsetTypeEnum.dbOpenDynaset)
        fieldSet = dbase.OpenRecordset(TableName, RecordsetTypeEnum.dbOpenDynaset)

        While ChemRecordset.EOF() <> True
            chem_code = ChemRecordset.Fields("chem_code").Value

            ' The total covers every year and product in AGCAannualmy, after the chem_code
            ' remapping.
            chemset = dbase.OpenRecordset("select sum(use) as totuse from AGCAannualmy where chem_code=" & chem_code)
            Total_Amt_Sum = chemset.Fields(0).Value
            chemset.Close()
            chemset = Nothing

            ' Products are taken in falling use until their share passes 80%. For example, uses of
            ' 50, 30, 15 and 5 reach 0.5, then 0.8, which does not pass, then 0.95, so the first
            ' three are kept.
            chemset = dbase.OpenRecordset("select prodno,sum(use) as totuse from AGCAannualmy where chem_code=" & chem_code & " group by prodno order by sum(use) DESC")
            prodno_Amt_Sum = 0
            prodnoSet = "prodno in ("
            While chemset.EOF = False
                'collect the products that make up most of the use in the area
                If chemset.Fields("totuse").Value Is DBNull.Value Then
                    chemset.MoveNext()
                    Continue While
                End If
                prodnoSet = prodnoSet & chemset.Fields("prodno").Value & ","
                prodno_Amt_Sum = prodno_Amt_Sum + chemset.Fields("totuse").Value
                If prodno_Amt_Sum / Total_Amt_Sum > 0.8 Then
                    Exit While
                End If

                chemset.MoveNext()
            End While
            chemset.Close()
            prodnoSet = prodnoSet.Substring(0, prodnoSet.Length - 1) & ")"

            ' Both risk flags start true and are cleared by any selected product that has them
            ' false; water application starts false.
            APMD_LRSK = True
            SITE_LRSK = True
            APMD_WATR = False

            ' The first product with water application sets APMD_WATR and stops the scan.
            chemset = dbase.OpenRecordset("select * from prod_apmd_lrsk2 where " & prodnoSet)
            While chemset.EOF() <> True
                If chemset.Fields("WATERAPP").Value = True Then
                    APMD_WATR = True
                    Exit While
                End If

                If chemset.Fields("SITE_LRSK").Value = False Then SITE_LRSK = False
                If chemset.Fields("APMD_LRSK").Value = False Then APMD_LRSK = False

                chemset.MoveNext()
            End While

            ' Water application forces APMD_LRSK false; otherwise it is true if every product
            ' scanned had SITE_LRSK true or every one had APMD_LRSK true, which also holds when no
            ' product rows match.
            If APMD_WATR = True Then
                APMD_LRSK = False
            ElseIf SITE_LRSK = True Or APMD_LRSK = True Then
                APMD_LRSK = True
            Else
                APMD_LRSK = False
            End If

            chemset.Close()

            fieldSet.FindFirst("CHEM_CODE=" & chem_code)
            ' A chemical without a row in the map table has nowhere to keep its flags.
            If Not fieldSet.NoMatch Then
                fieldSet.Edit()

                fieldSet.Fields("APMD_WATR").Value = APMD_WATR
                fieldSet.Fields("APMD_LRSK").Value = APMD_LRSK
                fieldSet.Update()
            End If
            ChemRecordset.MoveNext()
        End While
        ChemRecordset.Close()
        ChemRecordset = Nothing
        fieldSet.Close()
        fieldSet = Nothing
    End Sub

End Class
