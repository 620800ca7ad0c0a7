Imports DAO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub Phase2County(ByVal dbase As DAO.Database, ByVal strUsePattern_AG As String, ByVal strUsePattern_UB As String, ByVal blnReport As Boolean)
        Dim sSQL1, sSQL2 As String

        'Calculate annual use based on crop use data
        'insert toxscore and flag based on toxprob
        'need to join the ranking table with PPDB to find out which chemicals does not have toxprob
        '  if the chem_code has toxscore, but toxprob is NULL, toxscore is set to 5, toxflag is set to 1
        PURProcessing(dbase, strUsePattern_AG, strUsePattern_UB, Nothing, 0)
        ' With the option on, the inner join with rankTemp>0 keeps only chemicals that have a
        ' toxicity rank. Otherwise the left join keeps every chemical, and unmatched ones get null
        ' benchmark, toxscore and toxflag.
        If chkExcludeNoTOX.Checked Then
            sSQL1 = "select AGCAannual.chem_code,annualuse,annualuserank,toxTemp as benchmark,rankTemp as toxscore,flagTemp as toxflag into temp"
            sSQL1 = sSQL1 & " from AGCAannual inner join PUR_PPDB_IDmap on (AGCAannual.chem_code=PUR_PPDB_IDmap.chem_code and rankTemp>0)"
        Else
            sSQL1 = "select AGCAannual.chem_code,annualuse,annualuserank,toxTemp as benchmark,rankTemp as toxscore,flagTemp as toxflag into temp"
            sSQL1 = sSQL1 & " from AGCAannual left join PUR_PPDB_IDmap on (AGCAannual.chem_code=PUR_PPDB_IDmap.chem_code)"
        End If

        'have to delete the table first, dbase.TabelDefs.Delete(temp) does not work
        If IsTableExist(dbase, "temp") Then
            dbase.Execute("drop table temp")
        End If
        ' The new table is built before AGCAannual is dropped. From here on AGCAannual no longer
        ' exists in this database.
        dbase.Execute(sSQL1)
        dbase.Execute("drop table AGCAannual")

        ' Refresh is needed so the TableDefs collection sees the table created by SQL before it is
        ' renamed.
        dbase.TableDefs.Refresh()
        dbase.CreateTableDef()
        If IsTableExist(dbase, "AGCA") Then
            dbase.Execute("drop table AGCA")
        End If
        ' AGCA is dropped first because renaming onto an existing name fails.
        dbase.TableDefs("temp").Name = "AGCA"

        'rank the use
        FillUseRank(dbase, "AGCA", "annualuse", "annualuserank")

        'create usetox1 table for final report
        If IsTableExist(dbase, "usetox") Then
            dbase.Execute("drop table usetox")
        End If
        If IsTableExist(dbase, "usetox1") Then
            dbase.Execute("drop table usetox1")
        End If

        ' finalscore is use rank times toxicity score; for example, rank 8 and score 5 give 40.
        ' The inner join with Chemical_local drops codes that have no name there. CInt throws if
        ' the reporting number is not an integer.
        sSQL1 = "SELECT top " & CInt(txtReportingNumber.Text) & " AGCA.chem_code, Chemical_local.CHEMNAME, Round(annualuse,1) as use,annualuserank as usescore, benchmark,toxscore, annualuserank*toxscore AS finalscore, toxflag into usetox FROM AGCA INNER JOIN Chemical_local ON AGCA.chem_code = Chemical_local.CHEM_CODE "
        If chkFinalList.Checked Then
            ' Val reads up to the first non-numeric character and returns 0 for blank text. The
            ' invariant culture keeps the decimal point a period in the SQL whatever the Windows
            ' locale.
            sSQL1 = sSQL1 & " where annualuserank*toxscore>=" & Val(txtFinalScore_ReportingCutoff.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & " and annualuserank>=" & Val(txtUseScore_ReportingCutoff.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & " "
        End If
        sSQL1 = sSQL1 & "order by annualuserank*toxscore DESC,annualuse DESC"
        dbase.Execute(sSQL1)


        '===================== add more information (5 fields) to the usetox table

        'fill all the indicators (none of them have missing data)
        If chkMONICOUNTY.Checked Then
            ' These run after usetox exists because they iterate its rows. APMD2 must come before
            ' CODE, which reads the APMD_WATR and APMD_LRSK flags that APMD2 writes.
            FillINDICATOR_local(dbase, "PUR_PPDB_IDmap")
        End If
        FillINDICATOR_APMD2(dbase, "PUR_PPDB_IDmap")
        FillINDICATOR_CODE(dbase, "PUR_PPDB_IDmap")

        'usetox1 is the final table to export as final report
        sSQL2 = "select usetox.*"
        ' With the final list, only Phase2=-1 rows are kept, so the recom column would be constant
        ' and is left out.
        If Not chkFinalList.Checked Then sSQL2 = sSQL2 & ",Phase2 as recom"
        If (chkDegradateTox.Checked) Then sSQL2 = sSQL2 & ",Degradate as deg"
        If (chkMONICOUNTY.Checked) Then sSQL2 = sSQL2 & ",DFlocal, BElocal"
        ' This is an inner join, so chemicals without a PUR_PPDB_IDmap row are dropped from
        ' usetox1.
        sSQL2 = sSQL2 & " into usetox1 from usetox, PUR_PPDB_IDmap where usetox.chem_code=PUR_PPDB_IDmap.chem_code"
        If chkFinalList.Checked Then sSQL2 = sSQL2 & " and Phase2=-1"
        sSQL2 = sSQL2 & " order by finalscore DESC,use DESC"
        dbase.Execute(sSQL2)
        If blnReport Then ExportReport2(dbase, "usetox1")
    End Sub

    ''' <summary>
    ''' Returns two WHERE fragments: (0) agricultural and (1) urban. An entry stays Nothing when its
    ''' category is not selected; both are Nothing after an invalid user code.
    ''' </summary>
    Private Function getSite_Codes() As String()
        Dim myArr() As String
        Dim ArrItem As String
        Dim Sitecodes As String
        Dim Sitecodes_ag As String
        Dim Sitecodes_ub As String
        Dim sitecode As Integer

        Dim Codes(1) As String
        Sitecodes_ag = Nothing
        Sitecodes_ub = Nothing

        If chkSiteCodes.Checked Then    'user provide the site-code(s)
            myArr = txtSiteCodes.Text.Split(",")
            For Each ArrItem In myArr
                ' An empty or non-numeric entry counts as 0, which is out of range.
                If IsNumeric(ArrItem) Then sitecode = CInt(ArrItem) Else sitecode = 0
                ' Urban codes are 10, 30 and 40; agricultural codes are 150 to 40000 plus 40008.
                ' Any other value rejects the whole list.
                If sitecode = 10 Or sitecode = 30 Or sitecode = 40 Then        'urban
                    Sitecodes_ub = Sitecodes_ub & ArrItem & ","
                ElseIf sitecode = 40008 Or (sitecode >= 150 And sitecode <= 40000) Then
                    Sitecodes_ag = Sitecodes_ag & ArrItem & ","
                Else
                    MsgBox("User-specified site_code is out of valid range (for agricutlural uses: 150~40000 and 40008; for urban uses: 10,30,40).")
                    Codes(0) = Nothing
                    Codes(1) = Nothing
                    Return Codes
                End If
            Next
            ' Comparing with Nothing treats it as an empty string, so this only runs when a code
            ' was added. The trailing comma is cut, so "150,200," becomes " site_code in
            ' (150,200)".
            If Sitecodes_ag <> Nothing Then Sitecodes_ag = " site_code in (" & Sitecodes_ag.Substring(0, Sitecodes_ag.Length - 1) & ")"
        Else        'checking the check box for -- PUR-Applied Ag and Non-Ag (ROW and Struct) categories 
            If chkAg.Checked Then
                Sitecodes_ag = " site_code=40008 or (site_code between 150 and 40000)"
            End If

            If chkUrban.Checked Then Sitecodes_ub = Sitecodes_ub & "10,30,"
            ' The ROW box adds 40 to the urban list, not the agricultural one.
            If chkROW.Checked Then Sitecodes_ub = Sitecodes_ub & "40,"

        End If

        If Sitecodes_ub <> Nothing Then Sitecodes_ub = " site_code in (" & Sitecodes_ub.Substring(0, Sitecodes_ub.Length - 1) & ")"

        Codes(0) = Sitecodes_ag
        Codes(1) = Sitecodes_ub
        Return Codes
    End Function

    Private Sub Mapping(ByVal dbase As DAO.Database, ByVal strUsePattern_AG As String, ByVal strUsePattern_UB As String, ByVal blnReport As Boolean, ByVal OutTableName As String)
        Dim strChemCodes As String
        Dim intChemCode As Integer
        Dim HUCid_FieldName, PURdate_FieldName As String
        Dim myArr() As String
        Dim ArrItem As String
        Dim sngArea() As Single
        Dim sngAreaAcc() As Single
        Dim sngUse() As Single, toxic As Single
        Dim sngUseAcc() As Single, usetox As Single
        Dim adjustArr(), adjustarr1() As Single
        Dim sngTravelTime() As Single, HLWD As Single
        Dim FlowArr() As Single, AccFlowArr() As Single
        Dim FromArr(,) As Integer, ToArr() As Integer
        Dim sitecodes, chem_code, colname, PURDateSQL As String
        Dim usedataRs, lakeRs, outRs, LakeConSettingRs As DAO.Recordset
        Dim node, tmp, Topnode, nextnode As Integer

        ' txtChemCode holds a comma-separated list of chem codes. CInt throws on an empty or
        ' non-numeric item, such as one left by a trailing comma.
        strChemCodes = txtChemCode.Text
        myArr = strChemCodes.Split(",")

        'Create empty table "OutTable" columns: Node_code+"c"+chem_code
        If IsTableExist(dbase, OutTableName) Then
            dbase.Execute("drop table " & OutTableName)
        End If
        ' One output row per HUC12 record; the per-chemical columns c<code> and c<code>acc are
        ' added below.
        dbase.Execute("Select FROM_NODE,HUC into " & OutTableName & " from HUC12")
        dbase.TableDefs.Refresh()
        Dim OutTableDef As DAO.TableDef

        Dim selstr As String
        selstr = " and chem_code in ("
        For Each chem_code In myArr
            intChemCode = CInt(chem_code)
            selstr = selstr & intChemCode & ","
            colname = "c" & intChemCode
            OutTableDef = dbase.TableDefs(OutTableName)
            myAddField(OutTableDef, colname, DAO.DataTypeEnum.dbSingle, 0, False, False, Nothing)
            'the next one to store the accumulative causing
            myAddField(OutTableDef, colname & "acc", DAO.DataTypeEnum.dbSingle, 0, False, False, Nothing)
        Next
        ' Example: codes 123 and 456 give " and chem_code in (123,456)", which limits
        ' PURProcessing to these chemicals.
        selstr = selstr.Substring(0, selstr.Length - 1) & ")"

        PURDateSQL = Nothing
        If (chkPURbyMonth.Checked) Then
            PURDateSQL = " and month1 in (" & txtPURMonth.Text & ")"
        End If

        PURProcessing(dbase, strUsePattern_AG, strUsePattern_UB, selstr, 0)

        'variables to used to accumulative Causing
        ReDim sngArea(totHUCs), sngAreaAcc(totHUCs), sngUse(totHUCs), sngUseAcc(totHUCs), sngTravelTime(totHUCs), FlowArr(totHUCs), AccFlowArr(totHUCs)
        ReDim FromArr(totHUCs, 1)
        Dim radRs As Recordset
        radRs = dbase.OpenRecordset("HUC12", DAO.RecordsetTypeEnum.dbOpenDynaset)
        radRs.MoveFirst()
        While Not radRs.EOF
            ' FLOWSEQ must number the HUCs so that each HUC comes after every HUC that drains into
            ' it. The accumulation loop below visits them in FLOWSEQ order, so only then is each
            ' upstream total complete before it is passed on.
            tmp = CInt(radRs.Fields("FLOWSEQ").Value)
            Topnode = CInt(radRs.Fields("FROM_NODE").Value)
            FromArr(tmp, 0) = Topnode
            nextnode = CInt(radRs.Fields("TO_NODE").Value)
            FromArr(tmp, 1) = nextnode
            sngArea(Topnode) = CSng(radRs.Fields("AREAkm2").Value)
            sngAreaAcc(Topnode) = sngArea(Topnode)
            sngTravelTime(Topnode) = CSng(radRs.Fields("maxTravelHr").Value)
            If (chkHUC14.Checked) Then
                FlowArr(Topnode) = CSng(radRs.Fields("FLOW").Value)
                AccFlowArr(Topnode) = CSng(radRs.Fields("FLOWACC").Value)
            Else
                FlowArr(Topnode) = CSng(radRs.Fields("RUNOFFinch").Value)
                AccFlowArr(Topnode) = CSng(radRs.Fields("RUNOFFaccinch").Value)
            End If
            radRs.MoveNext()
        End While
        radRs.Close()
        radRs = Nothing

        outRs = dbase.OpenRecordset(OutTableName, DAO.RecordsetTypeEnum.dbOpenDynaset)
        For Each chem_code In myArr
            intChemCode = CInt(chem_code)
            'get "use" from AGCA flat format file (annual base)
            usedataRs = dbase.OpenRecordset("select * from AGCAannual where from_node>0 and chem_code=" & intChemCode)
            ' A missing code ends the whole run: later codes are not filled and no report is
            ' exported.
            If usedataRs.EOF = True Then
                MsgBox("pesticide with chem_code of " & intChemCode & " is not find in the AGCAannual table!")
                usedataRs.Close()
                outRs.Close()
                Exit Sub
            End If
            colname = "c" & intChemCode
            ' Benchmark divisor for both normalizations. A benchmark of 0 makes the Single results
            ' Infinity or NaN rather than raising an error.
            toxic = myGetMDBValue(dbase, "PUR_PPDB_IDmap", "toxTemp", "CHEM_CODE=" & intChemCode)      'in ug/L
            HLWD = myGetMDBValue(dbase, "PPDBsimple", "HLWD", "CHEM_CODE=" & intChemCode)      'in day

            ' The arrays are shared across chemicals, so use and accumulated area are reset before
            ' each one.
            For Topnode = 1 To totHUCs
                sngUse(Topnode) = 0
                sngUseAcc(Topnode) = 0
                sngAreaAcc(Topnode) = sngArea(Topnode)
            Next

            While Not usedataRs.EOF
                Topnode = usedataRs.Fields("FROM_NODE").Value
                ' Use is assigned, not added, so if AGCAannual holds several rows for one
                ' FROM_NODE only the last one read counts.
                sngUse(Topnode) = usedataRs.Fields("annualuse").Value
                sngUseAcc(Topnode) = sngUse(Topnode)
                usedataRs.MoveNext()
            End While
            usedataRs.Close()
            usedataRs = Nothing
            'do accumulative
            For tmp = 1 To totHUCs
                Topnode = FromArr(tmp, 0)
                nextnode = FromArr(tmp, 1)
                Dim ReductionRate As Single
                ReductionRate = 1
                If (blnUseAdjust) Then
                    ' First-order decay over the HUC's travel time: exp(-0.693 / half-life in days
                    ' * hours / 24). Example: a half-life of 2 days and 48 hours of travel give
                    ' exp(-0.693), so about half of the upstream load reaches the next HUC.
                    ReductionRate = Math.Exp(-0.693 / HLWD * sngTravelTime(Topnode) / 24)
                End If
                sngUseAcc(nextnode) = sngUseAcc(nextnode) + sngUseAcc(Topnode) * ReductionRate
                ' Drainage area accumulates the same way as use, so the "acc" column is divided by
                ' total upstream area rather than by the HUC's own area.
                sngAreaAcc(nextnode) = sngAreaAcc(nextnode) + sngAreaAcc(Topnode)
            Next
            '================================================================


            For tmp = 1 To totHUCs
                Topnode = FromArr(tmp, 0)
                nextnode = FromArr(tmp, 1)
                If (obnNormalizeByFlow.Checked) Then
                    If (FlowArr(Topnode) = 0) Then
                        sngUse(Topnode) = 0
                    Else
                        sngUse(Topnode) = sngUse(Topnode) / FlowArr(Topnode) / toxic    'predhuc=ug/L
                    End If
                    If (AccFlowArr(Topnode) = 0) Then
                        sngUseAcc(Topnode) = 0
                    Else
                        sngUseAcc(Topnode) = sngUseAcc(Topnode) / AccFlowArr(Topnode) / toxic
                    End If
                Else
                    ' Area-based normalization. Example: 50 of use in a 256 km2 HUC with a
                    ' benchmark of 0.5 gives 50 / (256 / 2.56) / 0.5 = 1.
                    sngUse(Topnode) = sngUse(Topnode) / (sngArea(Topnode) / 2.56) / toxic    'predhuc=ug/L
                    sngUseAcc(Topnode) = sngUseAcc(Topnode) / (sngAreaAcc(Topnode) / 2.56) / toxic
                End If
            Next
            'save data to the OutTable
            outRs.MoveFirst()
            While Not outRs.EOF
                Topnode = outRs.Fields("FROM_NODE").Value
                outRs.Edit()
                outRs.Fields(colname).Value = sngUse(Topnode)
                outRs.Fields(colname & "acc").Value = sngUseAcc(Topnode)
                outRs.Update()
                outRs.MoveNext()
            End While
        Next
        outRs.Close()
        outRs = Nothing
        ' After the loop intChemCode holds the last code in the list, so only that chemical is
        ' passed to the report.
        If (blnReport = True) Then ExportReportMapping(dbase, intChemCode)
    End Sub

    ''' <summary>
    ''' For each chemical in usetox, sets APMD_WATR and APMD_LRSK in TableName from its dominant
    ''' products.
    ''' </summary>
    Private Sub FillINDICATOR_APMD2(ByVal dbase As DAO.Database, ByVal TableName As String)
        Dim chem_code As String
        Dim selstr As String
        Dim APMD_WATR As Boolean
        Dim APMD_LRSK As Boolean
        Dim SITE_LRSK As Boolean
        Dim APMD_LRSK_FINAL As Boolean
        Dim totuse As Double
        Dim otherrs, prodrs, appl_methodrs As DAO.Recordset

        Dim usetoxrs, OutRs As DAO.Recordset

        usetoxrs = dbase.OpenRecordset("usetox", DAO.RecordsetTypeEnum.dbOpenDynaset)
        OutRs = dbase.OpenRecordset(TableName, DAO.RecordsetTypeEnum.dbOpenDynaset)
        While Not usetoxrs.EOF
            chem_code = usetoxrs.Fields("chem_code").Value
            'use RANK_L1 (sum(use associated with) >80% (sum of use) of a chemical to find out regarding pesticide use patterns the dominant product(s) (prodno))
            otherrs = dbase.OpenRecordset("select sum(use) as totuse from AGCAannualmy where chem_code=" & chem_code)
            totuse = otherrs.Fields(0).Value
            otherrs.Close()
            otherrs = Nothing
            ' Products are taken in descending use until their running share exceeds 80%, and the
            ' product that crosses the line is included. Example: uses of 60, 25 and 15 out of 100
            ' stop after the second product, at 0.85.
            otherrs = dbase.OpenRecordset("select prodno,sum(use) as totuse from AGCAannualmy where chem_code=" & chem_code & " group by prodno order by sum(use) DESC")
            Dim orderedUse As Double = 0
            selstr = "prodno in ("
            While Not otherrs.EOF
                If otherrs.Fields("totuse").Value Is System.DBNull.Value Then       'dbNull should not happen, just in case
                    otherrs.MoveNext()
                Else
                    selstr = selstr & otherrs.Fields("prodno").Value & ","
                    orderedUse = orderedUse + otherrs.Fields("totuse").Value
                    If (orderedUse / totuse > 0.8) Then Exit While
                    otherrs.MoveNext()
                End If
            End While
            otherrs.Close()
            selstr = selstr.Substring(0, selstr.Length - 1) & ")"

            APMD_WATR = False
            APMD_LRSK_FINAL = True
            SITE_LRSK = True
            APMD_LRSK = True

            prodrs = dbase.OpenRecordset("select * from prod_apmd_lrsk2 where " & selstr)
            While Not prodrs.EOF
                ' One water-applied dominant product settles the chemical: APMD_WATR becomes True
                ' and APMD_LRSK False, whatever the other products show.
                If (prodrs.Fields("WATERAPP").Value = True) Then
                    APMD_WATR = True
                    Exit While    ' go to next chemical
                End If
                If (prodrs.Fields("SITE_LRSK").Value = False) Then
                    SITE_LRSK = False
                End If
                If (prodrs.Fields("APMD_LRSK").Value = False) Then
                    APMD_LRSK = False
                End If
                prodrs.MoveNext()
            End While
            If (APMD_WATR = True) Then
                APMD_LRSK_FINAL = False
            Else
                ' The chemical is low risk when every dominant product is site low-risk, or every
                ' one is method low-risk. A mix of one of each does not qualify.
                If (SITE_LRSK Or APMD_LRSK) Then
                    APMD_LRSK_FINAL = True
                Else
                    APMD_LRSK_FINAL = False
                End If
            End If
            prodrs.Close()
            ' chem_code is spliced in unquoted, so the criterion needs a numeric code. A chemical
            ' without a row in TableName has nowhere to keep its flags.
            OutRs.FindFirst("CHEM_CODE=" & chem_code)
            If Not OutRs.NoMatch Then
                OutRs.Edit()
                OutRs.Fields("APMD_WATR").Value = APMD_WATR
                OutRs.Fields("APMD_LRSK").Value = APMD_LRSK_FINAL
                OutRs.Update()
            End If

            usetoxrs.MoveNext()
        End While
        usetoxrs.Close()
        usetoxrs = Nothing
        OutRs.Close()
        OutRs = Nothing
    End Sub

    Private Sub FillINDICATOR_APMD(ByVal dbase As DAO.Database, ByVal TableName As String)
        Dim chem_code As String
        Dim selstr As String
        Dim APMD_WATR As Boolean
        Dim APMD_LRSK As Boolean
        Dim APPLMETH_CD As String
        Dim totuse As Double
        Dim otherrs, prodrs, appl_methodrs As DAO.Recordset

        Dim usetoxrs, OutRs As DAO.Recordset

        usetoxrs = dbase.OpenRecordset("usetox", DAO.RecordsetTypeEnum.dbOpenDynaset)
        OutRs = dbase.OpenRecordset(TableName, DAO.RecordsetTypeEnum.dbOpenDynaset)
        While Not usetoxrs.EOF
            chem_code = usetoxrs.Fields("chem_code").Value
            'use RANK_L1 (sum(use associated with) >80% (sum of use) of a chemical to find out regarding pesticide use patterns the dominant product(s) (prodno))
            otherrs = dbase.OpenRecordset("select sum(use) as totuse from AGCAannualmy where chem_code=" & chem_code)
            totuse = otherrs.Fields(0).Value
            otherrs.Close()
            otherrs = Nothing
            otherrs = dbase.OpenRecordset("select prodno,sum(use) as totuse from AGCAannualmy where chem_code=" & chem_code & " group by prodno order by sum(use) DESC")
            Dim orderedUse As Double = 0
            selstr = "prodno in ("
            While Not otherrs.EOF
                If otherrs.Fields("totuse").Value Is System.DBNull.Value Then       'dbNull should not happen, just in case
                    otherrs.MoveNext()
                Else
                    selstr = selstr & otherrs.Fields("prodno").Value & ","
                    orderedUse = orderedUse + otherrs.Fields("totuse").Value
                    If (orderedUse / totuse > 0.8) Then Exit While
                    otherrs.MoveNext()
                End If
            End While
            otherrs.Close()
            selstr = selstr.Substring(0, selstr.Length - 1) & ")"

            APMD_WATR = False
            APMD_LRSK = True

            prodrs = dbase.OpenRecordset("select distinct APMD_LRSK from prod_apmd_lrsk where " & selstr)
            While Not prodrs.EOF
                If (prodrs.Fields("APMD_LRSK").Value = False) Then
                    APMD_LRSK = False
                    Exit While
                End If
                prodrs.MoveNext()
            End While
            prodrs.Close()
            If (APMD_LRSK = True) Then
            Else
                APMD_WATR = False
                APMD_LRSK = True
                'get rid of the non-lowrisk (F0 and D0, and MODIFIER code Q0)
                appl_methodrs = dbase.OpenRecordset("select distinct applmeth_cd from prod_appl_method where " & selstr)
                While Not appl_methodrs.EOF
                    APPLMETH_CD = appl_methodrs.Fields("APPLMETH_CD").Value
                Select Case APPLMETH_CD
                    Case "O0"       'water-contacting pesticide application method
                        APMD_WATR = True
                        APMD_LRSK = False
                        Exit While
                    Case "D0", "F0", "Q0"       ' not low risk
                        APMD_LRSK = False
                    Case Else
                End Select
                    appl_methodrs.MoveNext()
                End While
                appl_methodrs.Close()
            End If
            OutRs.FindFirst("CHEM_CODE=" & chem_code)
            OutRs.Edit()
            OutRs.Fields("APMD_WATR").Value = APMD_WATR
            OutRs.Fields("APMD_LRSK").Value = APMD_LRSK
            OutRs.Update()

            usetoxrs.MoveNext()
        End While
        usetoxrs.Close()
        usetoxrs = Nothing
        OutRs.Close()
        OutRs = Nothing
    End Sub
    Private Sub FillINDICATOR_CODE(ByVal dbase As DAO.Database, ByVal TableName As String)
        Dim strline As String = Nothing
        ' notes.txt is relative to the current directory and is overwritten on each run.
        Dim myFile As New System.IO.StreamWriter("notes.txt", False)
        Dim outrs, ppdbrs, usetoxrs As DAO.Recordset
        Dim RegistusetoxOut, LargescaleUse, MONILocal As Boolean
        Dim chem_code As Integer
        Dim chemname As String
        Dim benchmark As Single
        Dim MONISTATE As Integer
        Dim cutoff_2, cutoff_2B As Boolean
        Dim APMD_LRSK, APMD_WATR As Boolean
        Dim myArr As ArrayList = New ArrayList

        MONILocal = chkPURbyCounty.Checked

        ' Chr(13) plus the line end added by WriteLine leaves a bare carriage return before the
        ' CRLF.
        strline = "Notes for the phase-2 prioritization results:" & Chr(13)
        myFile.WriteLine(strline)

        outrs = dbase.OpenRecordset(TableName, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ppdbrs = dbase.OpenRecordset("PPDBsimple", DAO.RecordsetTypeEnum.dbOpenDynaset)
        usetoxrs = dbase.OpenRecordset("usetox", DAO.RecordsetTypeEnum.dbOpenDynaset)

        'fill Phase-2 decision Filters/screens (returned myArr(0,1,2))
        '     4th and 5th Fill output fields Degradate and BE
        'If pesticide Meets Screen2A OR Scree2B outputfield Phase2=-1
        'Else ... sum2A and Sum2B (other problems), outputfield Phase2=0

        While Not usetoxrs.EOF
            chem_code = usetoxrs.Fields("CHEM_CODE").Value
            chemname = usetoxrs.Fields("CHEMNAME").Value
            benchmark = usetoxrs.Fields("benchmark").Value
            'read DEFAULT (0) MONISTATE=0 (No Data) for null MONISTATE
            strline = "====================" & Chr(13)
            strline = strline & "PUR Chem_code: " & chem_code & Chr(13)
            strline = strline & "Chemical name: " & chemname & Chr(13)

            outrs.FindFirst("CHEM_CODE=" & chem_code)
            ' A chemical without a row in TableName has no flags and is left out of usetox1.
            If outrs.NoMatch Then
                usetoxrs.MoveNext()
                Continue While
            End If
            APMD_WATR = outrs.Fields("APMD_WATR").Value
            APMD_LRSK = outrs.Fields("APMD_LRSK").Value
            MONISTATE = 0
            ' MONISTATE is read only for chemicals with a positive toxicity score; for all others
            ' it stays 0 and the screens run.
            If (usetoxrs.Fields("toxscore").Value > 0) Then
                If (outrs.Fields("MONISTATE").Value Is System.DBNull.Value) Then
                    MONISTATE = 0
                Else
                    MONISTATE = outrs.Fields("MONISTATE").Value
                End If
            End If

            ppdbrs.FindFirst("CHEM_CODE=" & chem_code)
            'invoke screen filters using Phase2Decision
            cutoff_2 = False
            cutoff_2B = False

            ' A MONISTATE of 1 skips the screens, so both cutoffs stay False and the chemical is
            ' recommended.
            If MONISTATE = 1 Then

            Else
                myArr.Clear()
                myArr = Phase2Decision(ppdbrs, APMD_LRSK, APMD_WATR)
                cutoff_2 = myArr.Item(0)
                cutoff_2B = myArr.Item(1)
                strline = strline + myArr.Item(2)
            End If

            'use cutoff_2 (Chapter4 section 14) and cutoff_2B (Chapter4 section 15) to set recommend
            If (cutoff_2 = True And cutoff_2B = True) Then
                RegistusetoxOut = False
                myFile.WriteLine(strline)
                strline = Nothing
            Else
                RegistusetoxOut = True
            End If

            'set the degradate tox flag
            'Degreadate (boolean)
            Dim degradate As Boolean = False
            If (chkDegradateTox.Checked) Then
                degradate = DegradateAnalysis(ppdbrs, outrs, benchmark, myFile, strline, APMD_LRSK, APMD_WATR)
            End If

            ' The record is found again because DegradateAnalysis receives outrs and may move its
            ' current record.
            outrs.FindFirst("CHEM_CODE=" & chem_code)
            outrs.Edit()
            outrs.Fields("Phase2").Value = RegistusetoxOut
            outrs.Fields("Degradate").Value = degradate
            outrs.Update()
            ' Flushed per chemical so the notes written so far reach the file even if a later row
            ' fails.
            myFile.Flush()
            usetoxrs.MoveNext()
        End While

        outrs.Close()
        outrs = Nothing
        ppdbrs.Close()
        ppdbrs = Nothing
        usetoxrs.Close()
        usetoxrs = Nothing
        myFile.Close()
    End Sub

    ''' <summary>
    ''' Returns an ArrayList: (0) cutoff_2, (1) cutoff_2B, (2) the reasons text. Both cutoffs are
    ''' always set together, and once True they are never reset to False.
    ''' </summary>
    Private Function Phase2Decision(ByVal rsPPDB As Recordset, ByVal APMD_LRSK As Boolean, ByVal APMD_WATR As Boolean)
        Dim RUNF_SOLB As Boolean        'based on field dissipation, KOC, and solubility
        Dim RUNF_SEDT As Boolean        'based on field dissipation, KOC, and solubility
        Dim MOBL_SOLB As Boolean        'based on solubility
        Dim LOW_KOW As Boolean          'based on Log Kow <1.5
        Dim VOLT_SOIL As Boolean        'based on vapor pressure
        Dim VOLT_WATR As Boolean        'based on Henry's law constant
        Dim PERS_SOLB As Boolean        'based on hydrolysis or other degradation
        Dim PERS_SEDT As Boolean        'based on hydrolysis or other degradation

        Dim strPrint As String = Nothing
        'set the Phase2 flag
        'init
        Dim cutoff_2 As Boolean = False
        Dim cutoff_2B As Boolean = False

        'based on ChemName check file _Chapter4
        If rsPPDB.NoMatch Then
            RUNF_SOLB = Nothing
            RUNF_SEDT = Nothing
            MOBL_SOLB = Nothing
            LOW_KOW = Nothing
            VOLT_SOIL = Nothing
            VOLT_WATR = Nothing
            PERS_SOLB = Nothing
            PERS_SEDT = Nothing

        Else 'use PPDB to develop citeria in PUR Chapter sections 14 and 15
            ' A null in any of these columns throws on conversion to Boolean.
            RUNF_SOLB = rsPPDB.Fields("RUNF_SOLB").Value
            RUNF_SEDT = rsPPDB.Fields("RUNF_SEDT").Value
            MOBL_SOLB = rsPPDB.Fields("MOBL_SOLB").Value
            LOW_KOW = rsPPDB.Fields("LOW_KOW").Value
            VOLT_SOIL = rsPPDB.Fields("VOLT_SOIL").Value
            VOLT_WATR = rsPPDB.Fields("VOLT_WATR").Value
            PERS_SOLB = rsPPDB.Fields("PERS_SOLB").Value
            PERS_SEDT = rsPPDB.Fields("PERS_SEDT").Value
        End If

        'Phase2 is calculated here
        If (APMD_LRSK = True) Then
            cutoff_2 = True
            cutoff_2B = True
            strPrint = strPrint & _
                "All dominant products are registered with low-risk use patterns or low-risk application methods" & Chr(13)
        End If

        'cutoff_2 is the new phase 2 screen1 !!!!

        'recom1 various from screen to screen
        'sum2A and sum2B are also re-intialized for each screen record
        'If Closest-matching chemname needs GAP, recom and sum2A are set
        'If Closest-matching chemname is in GAP, recom and sum2B are set
        'All FALSE need to be included in the sum of screen float totals

        If APMD_WATR = True Then 'override the screen results based on chemical properties
            RUNF_SOLB = False
            RUNF_SEDT = False
            VOLT_SOIL = False
        End If

        'all vapor pressure is FALSE
        'OR condition in sections 14 and 15

        If (VOLT_SOIL = True) Then
            cutoff_2 = True
            cutoff_2B = True
            strPrint = strPrint & _
            "Low soil runoff potentials, based on vapor pressure" & Chr(13)
        Else 'Runoff 14 OR 15 can be TRUE
            'Run-off section 14 filters
            'BOTH must be true
            If RUNF_SOLB = True And RUNF_SEDT = True Then
                cutoff_2 = True
                cutoff_2B = True
                strPrint = strPrint & _
                "Low soil runoff potentials, based on field dissipation, KOC, and solubility" & Chr(13)
            Else
                'Persistence section 15 filters
                If (MOBL_SOLB = True) Then 'only one of two MOBL/LOWKOW must be true
                    If (VOLT_WATR = True) Then
                        cutoff_2 = True
                        cutoff_2B = True
                        strPrint = strPrint & _
                        "Short persistence in water, based on Henry's law constant" & Chr(13)
                    End If

                    If (PERS_SOLB = True) Then
                        cutoff_2 = True
                        cutoff_2B = True
                        strPrint = strPrint & _
                        "Short persistence in water, based on hydrolysis or other degradation processes" & Chr(13)
                    End If
                Else
                    If (LOW_KOW = True) And (PERS_SEDT = True) Then
                        cutoff_2 = True
                        cutoff_2B = True
                        strPrint = strPrint & _
                        "Low bio-availability in water-sediment system" & Chr(13)
                    End If
                End If
            End If
        End If

        Dim myArr As ArrayList = New ArrayList
        myArr.Add(cutoff_2)
        myArr.Add(cutoff_2B)
        myArr.Add(strPrint)
        Return myArr
    End Function

End Class
