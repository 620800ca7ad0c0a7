' Derives per-chemical screening indicators in a DAO database and writes them into indicator
' tables. FILLPROD_SITE_LRSK fills prod_apmd_lrsk, which FillINDICATOR_APMD reads.
' FILLPROD_SITE_LRSK2 fills prod_apmd_lrsk2 with separate site and application-method flags per
' product. FillINDICATOR_APMD rolls product flags up to each chemical through its dominant
' products by use, and FillINDICATOR_CODE combines those flags with MONISTATE, PPDBsimple fate
' flags and an optional degradate check, writing its reasons to notes.txt. FillINDICATOR_MONI and
' FillINDICATOR_local compare sample concentrations with benchmarks inside a year window built
' from the form fields YearPUR and Years, using temporary tables they create and drop.
' Button5_Click runs FillINDICATOR_MONI and then FILLPROD_SITE_LRSK2, while the btnPhase2Run
' handler checks the options before Mapping or Phase2County runs.
Imports System.IO
Imports DAO
Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each chemical in usetox, sets APMD_LRSK and APMD_WATR on its TableName row, judging only
    ''' the products that make up its use. APMD_LRSK stays True if every such product is low-risk in
    ''' prod_apmd_lrsk. Otherwise it is True only when none of those products has application method
    ''' O0, D0, F0 or Q0. APMD_WATR is True only when O0 is found.
    ''' </summary>
    Private Sub FillINDICATOR_APMD(ByVal dbase As DAO.Database, ByVal TableName As String)
        Dim rsEx As DAO.Recordset
        Dim rsTemp As DAO.Recordset
        Dim rsAC As DAO.Recordset
        Dim WriteToRSEx As DAO.Recordset
        Dim WriteUpto20P As DAO.Recordset
        Dim WriteW As Boolean
        Dim Writerl As Boolean
        Dim WriteCode As String

        Dim tot As Double
        Dim sumtot As Double
        Dim strExpr As String
        rsEx = dbase.OpenRecordset("usetox", RecordsetTypeEnum.dbOpenDynaset)
        WriteToRSEx = dbase.OpenRecordset(TableName, RecordsetTypeEnum.dbOpenDynaset)

        While (Not rsEx.EOF)
            WriteCode = rsEx.Fields("chem_code").Value
            If (WriteCode = 233) Then
                WriteCode = WriteCode
            End If
            ' tot is the chemical's total use across all products and is the denominator for the
            ' dominant-product cutoff below.
            rsTemp = dbase.OpenRecordset("select sum(use) as totuse from AGCAannualmy where chem_code=" & WriteCode)
            tot = rsTemp.Fields(0).Value
            rsTemp.Close()
            rsTemp = Nothing

            ' Sorting products by descending use lets the loop stop once the heaviest users cover
            ' the cutoff share of tot.
            rsTemp = dbase.OpenRecordset("select prodno,sum(use) as totuse from AGCAannualmy where chem_code=" & WriteCode & " group by prodno order by sum(use) DESC")
            sumtot = 0

            strExpr = "prodno in ("
            While (Not rsTemp.EOF)
                ' Products with null use are skipped, so they are neither listed nor counted
                ' toward the share.
                If (rsTemp.Fields("totuse").Value Is System.DBNull.Value) Then
                    rsTemp.MoveNext()
                    Continue While
                End If
                strExpr = strExpr & rsTemp.Fields("prodno").Value & ","
                sumtot = sumtot + rsTemp.Fields("totuse").Value
                ' The cutoff is strictly above 80 percent. Example: with use 50, 30 and 20 out of
                ' 100, the running share is 0.5 and then 0.8, which does not stop the loop, so the
                ' third product is added at 1.0 and then the loop exits. All three products are
                ' listed.
                If (sumtot / tot) > 0.8 Then
                    Exit While
                End If
                rsTemp.MoveNext()
            End While
            rsTemp.Close()
            ' Replaces the trailing comma with the closing parenthesis. For example, "prodno in
            ' (12,40," becomes "prodno in (12,40)".
            strExpr = strExpr.Substring(0, strExpr.Length - 1) & ")"

            Writerl = False
            WriteW = True
            ' A single False among the selected products' APMD_LRSK values is enough to drop the
            ' low-risk status, so the scan stops at the first one.
            rsAC = dbase.OpenRecordset("select distinct APMD_LRSK from prod_apmd_lrsk where " & strExpr)
            While Not rsAC.EOF
                If rsAC.Fields("APMD_LRSK").Value = False Then
                    WriteW = False
                    Exit While
                End If
                rsAC.MoveNext()
            End While
            rsAC.Close()

            ' When every dominant product is low-risk, the method check is skipped and APMD_WATR
            ' stays False.
            If WriteW Then
            Else
                Writerl = False
                ' WriteW is reset to True, so from here the application-method codes alone decide
                ' it. A product set whose methods include none of the four codes ends with
                ' APMD_LRSK True again.
                WriteW = True
                rsAC = dbase.OpenRecordset("select distinct applmeth_cd from prod_appl_method where " & strExpr)
                While Not rsAC.EOF
                    Dim sFieldvalue As String
                    sFieldvalue = rsAC.Fields("APPLMETH_CD").Value
                    Select Case sFieldvalue
                        ' O0 sets the water flag and ends the scan at once. D0, F0 and Q0 only
                        ' clear the low-risk flag, and scanning continues in case an O0 follows.
                        Case "O0"
                            Writerl = True
                            WriteW = False
                            Exit While
                        Case "D0", "F0", "Q0"
                            WriteW = False
                    End Select
                    rsAC.MoveNext()
                End While
                rsAC.Close()
            End If
            ' Only chemicals that already have a row in TableName are updated; no rows are added.
            WriteToRSEx.FindFirst("CHEM_CODE=" & WriteCode)
            If Not WriteToRSEx.NoMatch Then
                WriteToRSEx.Edit()
                WriteToRSEx.Fields("APMD_WATR").Value = Writerl
                WriteToRSEx.Fields("APMD_LRSK").Value = WriteW
                WriteToRSEx.Update(UpdateTypeEnum.dbUpdateRegular, False)
            End If
            rsEx.MoveNext()
        End While
        rsEx.Close()
        rsEx = Nothing
        WriteToRSEx.Close()
        WriteToRSEx = Nothing
    End Sub

    ''' <summary>
    ''' Walks usetox and, for each chemical that has a row in TableName, writes the Phase2 and
    ''' Degradate columns. Phase2 is written False only when Phase2Decision screens the chemical
    ''' out. Degradate holds DegradateAnalysis's result when chkDegradateTox is checked, and False
    ''' otherwise. Reasons are written to notes.txt, which is recreated on every call, and the
    ''' writer is flushed after each chemical.
    ''' </summary>
    Private Sub FillINDICATOR_CODE(ByVal dbase As DAO.Database, ByVal TableName As String)
        Dim rsCEX, rsSEDS, rsIS, rsEx As DAO.Recordset
        Dim WriteToRSEx As DAO.Recordset
        Dim rsMonthly As DAO.Recordset
        Dim rsYearly As DAO.Recordset
        Dim result1, result2 As ArrayList
        Dim result As ArrayList
        Dim i As Integer
        Dim WriteW As Boolean
        Dim Writerl As Boolean
        Dim PYoung As Boolean
        Dim PerfectMobile As Boolean
        Dim Phase2, Degrad As Boolean
        Dim BM As Single
        Dim MID As Integer
        Dim chem As String
        Dim FM_RUNF_SOLB As Boolean
        Dim FM_RUNF_SEDT As Boolean
        Dim FM_MOBL_SOLB As Boolean
        Dim FM_LOW_KOW As Boolean
        Dim FM_VOLT_SOIL As Boolean
        Dim FM_VOLT_WATR As Boolean
        Dim FM_PERS_SOLB As Boolean
        Dim FM_PERS_SEDT As Boolean
        Dim rsPPDB As DAO.Recordset
        Dim rsPUR As DAO.Recordset
        Dim MONISTATE As Integer
        Dim sw As StreamWriter
        ' The False argument truncates any existing notes.txt. The relative path resolves against
        ' the process's current directory.
        sw = New StreamWriter("notes.txt", False)
        Dim sNote As String = Nothing
        result = New ArrayList
        Dim blnSiteBYCounty As Boolean = chkPURbyCounty.Checked
        sNote = "Notes for the phase-2 prioritization results:" & vbCr
        sw.WriteLine(sNote)
        WriteToRSEx = dbase.OpenRecordset(TableName, RecordsetTypeEnum.dbOpenDynaset)
        rsPPDB = dbase.OpenRecordset("PPDBsimple", RecordsetTypeEnum.dbOpenDynaset)
        rsPUR = dbase.OpenRecordset("usetox", RecordsetTypeEnum.dbOpenDynaset)

        While Not rsPUR.EOF
            MID = rsPUR.Fields("CHEM_CODE").Value
            chem = rsPUR.Fields("CHEMNAME").Value
            BM = rsPUR.Fields("benchmark").Value
            sNote = "====================" & vbCr
            sNote = sNote & "PUR Chem_code: " & MID & vbCr
            sNote = sNote & "Chemical name: " & chem & vbCr
            WriteToRSEx.FindFirst("CHEM_CODE=" & MID)
            ' A chemical without a row in TableName has no flags and is left out of the report.
            If WriteToRSEx.NoMatch Then
                rsPUR.MoveNext()
                Continue While
            End If
            Writerl = WriteToRSEx.Fields("APMD_WATR").Value
            WriteW = WriteToRSEx.Fields("APMD_LRSK").Value
            MONISTATE = 0
            ' MONISTATE is taken from TableName only for chemicals with a positive toxscore, and a
            ' null value counts as 0. Every other chemical goes through screening.
            If rsPUR.Fields("toxscore").Value > 0 Then
                If WriteToRSEx.Fields("MONISTATE").Value Is System.DBNull.Value Then
                    MONISTATE = 0
                Else
                    MONISTATE = WriteToRSEx.Fields("MONISTATE").Value
                End If
            End If
            ' Positions rsPPDB on the chemical's fate row. Both Phase2Decision and
            ' DegradateAnalysis read this current row and its NoMatch state.
            rsPPDB.FindFirst("CHEM_CODE=" & MID)
            Phase2 = False
            PerfectMobile = False
            ' A MONISTATE of 1 bypasses screening, leaving Phase2 and PerfectMobile False, so the
            ' chemical's Phase2 column ends up True.
            If MONISTATE <> 1 Then
                result.Clear()
                result = Phase2Decision(rsPPDB, WriteW, Writerl)
                Phase2 = result.Item(0)
                PerfectMobile = result.Item(1)
                sNote = sNote + result.Item(2)
            End If

            ' Phase2Decision always sets its first two items together, so this test is True
            ' exactly when any screening rule fired. In that case the note is written now and
            ' cleared, so it is not passed on again to DegradateAnalysis.
            If Phase2 And PerfectMobile Then
                Degrad = False
                sw.WriteLine(sNote)
                sNote = Nothing
            Else
                Degrad = True
            End If
            PYoung = False

            ' sNote is passed as the prefix for the degradate list. For a chemical that was not
            ' screened out, its header lines reach notes.txt only if DegradateAnalysis keeps at
            ' least one degradate.
            If chkDegradateTox.Checked Then
                PYoung = DegradateAnalysis(rsPPDB, WriteToRSEx, BM, sw, sNote, WriteW, Writerl)
            End If
            ' DegradateAnalysis runs FindFirst on WriteToRSEx by PPDBID, which can leave the
            ' cursor on another chemical's row. The search is repeated so that the edit lands on
            ' this chemical.
            WriteToRSEx.FindFirst("CHEM_CODE=" & MID)
            WriteToRSEx.Edit()
            WriteToRSEx.Fields("Phase2").Value = Degrad
            WriteToRSEx.Fields("Degradate").Value = PYoung
            WriteToRSEx.Update(UpdateTypeEnum.dbUpdateRegular, False)
            sw.Flush()
            rsPUR.MoveNext()
        End While
        WriteToRSEx.Close()
        WriteToRSEx = Nothing
        rsPPDB.Close()
        rsPPDB = Nothing
        rsPUR.Close()
        rsPUR = Nothing
        sw.Close()
    End Sub

    ''' <summary>
    ''' Screens one chemical from the fate flags on rsPPDB's current row and the two
    ''' application-method flags. Returns an ArrayList whose items are, in order, the screen-out
    ''' flag, the PerfectMobile flag and the accumulated reason text. Callers read them by index 0,
    ''' 1 and 2, so that order must not change.
    ''' </summary>
    Private Function Phase2Decision(ByVal rsPPDB As DAO.Recordset, ByVal APMD_LRSK As Boolean, ByVal APMD_WATR As Boolean)
        Dim ifPhase2 As Boolean = False
        Dim PerfectMobile As Boolean = False
        Dim result As ArrayList
        Dim FM_RUNF_SOLB As Boolean
        Dim FM_RUNF_SEDT As Boolean
        Dim FM_MOBL_SOLB As Boolean
        Dim FM_LOW_KOW As Boolean
        Dim FM_VOLT_SOIL As Boolean
        Dim FM_VOLT_WATR As Boolean
        Dim FM_PERS_SOLB As Boolean
        Dim FM_PERS_SEDT As Boolean
        Dim sNote As String = Nothing

        ' NoMatch reflects the caller's most recent FindFirst on rsPPDB. Without a fate row, every
        ' flag is False and only APMD_LRSK can screen the chemical out.
        If rsPPDB.NoMatch Then
            FM_RUNF_SOLB = False
            FM_RUNF_SEDT = False
            FM_MOBL_SOLB = False
            FM_LOW_KOW = False
            FM_VOLT_SOIL = False
            FM_VOLT_WATR = False
            FM_PERS_SOLB = False
            FM_PERS_SEDT = False
        Else
            FM_RUNF_SOLB = rsPPDB.Fields("RUNF_SOLB").Value
            FM_RUNF_SEDT = rsPPDB.Fields("RUNF_SEDT").Value
            FM_MOBL_SOLB = rsPPDB.Fields("MOBL_SOLB").Value
            FM_LOW_KOW = rsPPDB.Fields("LOW_KOW").Value
            FM_VOLT_SOIL = rsPPDB.Fields("VOLT_SOIL").Value
            FM_VOLT_WATR = rsPPDB.Fields("VOLT_WATR").Value
            FM_PERS_SOLB = rsPPDB.Fields("PERS_SOLB").Value
            FM_PERS_SEDT = rsPPDB.Fields("PERS_SEDT").Value
        End If
        ' Low-risk application screens the chemical out, but the fate checks below still run and
        ' may append more reasons.
        If APMD_LRSK Then
            ifPhase2 = True
            PerfectMobile = True
            sNote = sNote + "All dominant products are registered with low-risk use patterns or low-risk application methods" & vbCr

        End If

        ' Water application overrides the soil runoff and soil volatility flags, so only the
        ' mobility, persistence and bioavailability branches can still fire.
        If APMD_WATR Then
            FM_RUNF_SOLB = False
            FM_RUNF_SEDT = False
            FM_VOLT_SOIL = False
        End If

        ' Only the first matching branch of this chain is taken. Example: VOLT_SOIL False,
        ' RUNF_SOLB True and RUNF_SEDT False falls through to MOBL_SOLB. If that is True, the
        ' LOW_KOW branch is never checked, even when neither of its inner flags is set.
        If FM_VOLT_SOIL Then
            ifPhase2 = True
            PerfectMobile = True
            sNote = sNote + "Low soil runoff potentials, based on vapor pressure" & vbCr
        ElseIf FM_RUNF_SOLB And FM_RUNF_SEDT Then
            ifPhase2 = True
            PerfectMobile = True
            sNote = sNote + "Low soil runoff potentials, based on field dissipation, KOC, and solubility" & vbCr
        ElseIf FM_MOBL_SOLB Then
            If FM_VOLT_WATR Then
                ifPhase2 = True
                PerfectMobile = True
                sNote = sNote + "Short persistence in water, based on Henry's law constant" & vbCr
            End If
            If FM_PERS_SOLB Then
                ifPhase2 = True
                PerfectMobile = True
                sNote = sNote + "Short persistence in water, based on hydrolysis or other degradation processes" & vbCr
            End If
        ElseIf FM_LOW_KOW And FM_PERS_SEDT Then
            ifPhase2 = True
            PerfectMobile = True
            sNote = sNote + "Low bio-availability in water-sediment system" & vbCr
        End If

        ' A missing screen leaves sNote as Nothing, which VB concatenation treats as empty text in
        ' the caller.
        result = New ArrayList
        result.Add(ifPhase2)
        result.Add(PerfectMobile)
        result.Add(sNote)

        Return result
    End Function

    ''' <summary>
    ''' Returns True when at least one listed degradate of the chemical needs monitoring, and only
    ''' then writes strINCL plus the degradate list to pWriter. A degradate counts when its
    ''' PPDBsimple row exists, its TableName row's toxTemp is above 0 and at most 100,
    ''' Phase2Decision does not screen it out, and toxTemp is below a threshold. That threshold is
    ''' 100 for quick-degrading parents and the parent's benchmark otherwise. Both recordsets are
    ''' left positioned away from the parent chemical.
    ''' </summary>
    Private Function DegradateAnalysis(ByVal rsPPDB As DAO.Recordset, ByVal rsEx As DAO.Recordset, ByVal BM_P As Single, ByVal pWriter As StreamWriter, ByVal strINCL As String, ByVal APMD_LRSK As Boolean, ByVal APMD_WATR As Boolean) As Boolean
        Dim DGarray As New ArrayList
        Dim DGarray1 As New ArrayList
        Dim keepDEG As Boolean
        Dim strResults As String
        Dim TotalNumberofDG As Integer
        Dim MinBM1 As Single
        Dim cutoff_2 As Boolean
        Dim cutoff_2B As Boolean
        Dim DGPPDBID As Integer
        Dim DGPPDBNAME As String
        Dim toxDFL As String
        Dim toxBEL As String
        Dim toxScore As Integer
        Dim toxF As Integer
        Dim toxD As Integer
        keepDEG = False
        ' A chemical without a PPDBsimple row has no degradate information.
        If rsPPDB.NoMatch Then Return False
        ' MetN gives how many of the numbered fields MetID1, MetID2 and so on hold degradate ids.
        TotalNumberofDG = rsPPDB.Fields("MetN").Value
        If TotalNumberofDG = 0 Then
            Return False
        End If
        Dim MetTime As String
        If rsPPDB.Fields("QuickDeg").Value = True Then
            MetTime = "A"
        Else
            MetTime = "B"
        End If

        ' All ids are read before any search, because the FindFirst calls below move rsPPDB off
        ' the parent's row.
        For i As Integer = 1 To TotalNumberofDG
            DGPPDBID = rsPPDB.Fields("MetID" & i).Value
            DGarray.Add(DGPPDBID)
        Next
        strResults = Nothing
        strResults = strResults + strINCL & "The following degradates for this chemical may be included for monitoring:" & vbCr

        For Each DGPPDBID In DGarray
            ' The degradate is looked up in the same PPDBsimple recordset, so Phase2Decision below
            ' judges the degradate's own fate flags.
            rsPPDB.FindFirst("PPDBID=" & DGPPDBID)
            If rsPPDB.NoMatch Then
                Continue For
            End If
            DGPPDBNAME = rsPPDB.Fields("PPDBNAME").Value
            rsEx.FindFirst("PPDBID=" & DGPPDBID)
            ' Only degradates with a benchmark row and toxTemp above 0 and at most 100 are
            ' considered.
            If rsEx.NoMatch Then Continue For
            Dim DGMinBM As Single = rsEx.Fields("toxTemp").Value
            If DGMinBM <= 0 Or DGMinBM > 100 Then
                Continue For
            End If
            DGarray1.Clear()
            ' The parent's application-method flags are reused, since degradates have no product
            ' data of their own.
            DGarray1 = Phase2Decision(rsPPDB, APMD_LRSK, APMD_WATR)
            cutoff_2 = DGarray1.Item(0)
            cutoff_2B = DGarray1.Item(1)
            If cutoff_2 And cutoff_2B Then
                Continue For
            End If
            ' Example: a parent with QuickDeg False and a benchmark of 5 keeps a degradate with
            ' toxTemp 3 but not one with toxTemp 8. With QuickDeg True, every degradate that
            ' passed the range check above (toxTemp below 100) is kept.
            If MetTime = "A" Then
                MinBM1 = 100
            ElseIf MetTime = "B" Then
                MinBM1 = BM_P
            Else
                MsgBox("unknown input!")
            End If
            If DGMinBM < MinBM1 Then
                strResults = strResults & DGPPDBNAME & " (the lowest benchmark =" & DGMinBM & _
               ")" & vbCr
                keepDEG = True
            End If
        Next
        If keepDEG Then
            pWriter.WriteLine(strResults)
        End If
        Return keepDEG
    End Function

    ''' <summary>
    ''' For each usetox chemical with a positive benchmark, writes DFlocal and BElocal in TableName
    ''' as "count/total" text. DFlocal counts non-zero samples and BElocal counts samples above the
    ''' benchmark, taken from SURFtmp at one site or a set of counties. The samples are copied into
    ''' SURFtmp1, which is dropped at the end.
    ''' </summary>
    Private Sub FillINDICATOR_local(ByVal dbase As DAO.Database, ByVal TableName As String)
        Dim rsCEX, rsH2O, rsEx, rsPUR As DAO.Recordset
        Dim WriteToRSEx As DAO.Recordset
        Dim WriteDF, WriteBE As Integer
        Dim TotalNum, temp, i, DFcount, BEcount, RECcount As Integer
        Dim chem As Integer
        Dim toxMP As String
        Dim BM As Double
        Dim benchmark As Double
        Dim total As Integer
        Dim MONI_COUNTY, MONI_SITE As String
        Dim pUROutput As String
        Dim COUNTY As String
        Dim County_tamp() As String
        Dim sql, strCounty, strYear, strMonth As String
        Dim TSiteF As String
        Dim minBenchmark As String
        Dim CountyTotal As Integer
        Dim concTotal As Double
        Dim Region As String
        Dim TotalTable As String
        Dim rsTemp As DAO.Recordset
        Dim usetoxrs As DAO.Recordset
        MONI_SITE = (txtMONISITE.Text)
        MONI_COUNTY = Nothing
        ' An empty site box switches the filter to the county list typed in txtMONICOUNTY.
        If MONI_SITE = Nothing Then
            MONI_COUNTY = txtMONICOUNTY.Text
        End If
        CountyTotal = 20

        If MONI_COUNTY = Nothing Then
            ' Doubling single quotes keeps the site code a single SQL string literal.
            TSiteF = " site_code='" & MONI_SITE.Replace("'", "''") & "'"
        Else
            TSiteF = " county_cd" & " in (" & MONI_COUNTY & ")"
        End If
        Dim sqlt, sqls As String
        sqlt = Nothing
        sqls = Nothing
        ' The year window ends at YearPUR and spans Years years. For example, Years 3 selects
        ' YearPUR and the two years before it. chkAllSURF removes both the year and the month
        ' filters.
        If Not chkAllSURF.Checked Then
            sqlt = " and (year1 between " & YearPUR - Years + 1 & " and " & YearPUR & ")"
            sqls = Nothing
            If chkPURbyMonth.Checked Then
                sqls = " and month1 in (" & Me.txtPURMonth.Text & ")"
            End If
        End If

        ' SURFtmp1 is filled in ascending concentration order, which the backward scan below
        ' relies on.
        sql = "select chem_code,conc_ppb into SURFtmp1 from SURFtmp" & _
        " where " & TSiteF & sqlt & sqls & _
            " order by conc_ppb asc"

        ' SELECT ... INTO needs the target table to be absent, so a leftover copy is dropped
        ' first.
        If TableFun.IsTableExist(dbase, "SURFtmp1") Then
            dbase.Execute("drop table SURFtmp1")
        End If
        dbase.Execute(sql)
        rsEx = dbase.OpenRecordset(TableName, RecordsetTypeEnum.dbOpenDynaset)
        usetoxrs = dbase.OpenRecordset("usetox", RecordsetTypeEnum.dbOpenDynaset)
        Dim DetectMin As Double = 0.999
        While Not usetoxrs.EOF
            chem = usetoxrs.Fields("CHEM_CODE").Value
            benchmark = usetoxrs.Fields("benchmark").Value
            ' Chemicals with a benchmark of zero or below keep whatever DFlocal and BElocal values
            ' they already had.
            If benchmark <= 0 Then
                usetoxrs.MoveNext()
                Continue While
            End If
            temp = 0
            RECcount = 0
            BEcount = 0
            ' A Nothing result is treated as no samples and is reported as "NoData" rather than
            ' "0/0".
            Dim H2Orec() As Double = TableFun.FILLbyMDB(dbase, "SURFtmp1", "CONC_PPB", 1, "select conc_ppb from SURFtmp1" & _
                  " where CHEM_CODE=" & chem)
            If H2Orec Is Nothing Then
                total = -1
            Else
                total = H2Orec.Length
                ' The scan runs from the largest value down and stops at the first zero. Example:
                ' samples 0, 0, 0.5, 2, 7 with benchmark 1 give RECcount 3 and BEcount 2, written
                ' as "3/5" and "2/5".
                For t As Integer = total - 1 To 0 Step -1
                    If H2Orec(t) = 0 Then
                        Exit For
                    Else
                        RECcount = RECcount + 1
                        If H2Orec(t) > benchmark Then
                            BEcount = BEcount + 1
                        End If
                    End If
                Next
            End If
            rsEx.FindFirst("CHEM_CODE=" & chem)
            rsEx.Edit()
            If total = -1 Then
                rsEx.Fields("DFlocal").Value = "NoData"
                rsEx.Fields("BElocal").Value = "NoData"
            Else
                rsEx.Fields("DFlocal").Value = RECcount & "/" & total
                rsEx.Fields("BElocal").Value = BEcount & "/" & total
            End If

            rsEx.Update(UpdateTypeEnum.dbUpdateRegular, False)
            usetoxrs.MoveNext()
        End While

        usetoxrs.Close()
        usetoxrs = Nothing
        rsEx.Close()
        rsEx = Nothing
        ' TableDefs is refreshed so it includes the table made by the SQL statement before Delete
        ' looks it up.
        dbase.TableDefs.Refresh()
        dbase.TableDefs.Delete("SURFtmp1")
    End Sub

    ''' <summary>
    ''' Writes a monitoring flag into column FieldName of TableName for each chemical whose lowestBM
    ''' is not negative. The flag is built from NWIS, SURF and CEDEN samples in the YearPUR window,
    ''' optionally limited to the counties in txtPURCounty. A source counts only if it has more than
    ''' limitation samples, and it then votes 1 if its 0.999 percentile exceeds lowestBM, or -1 if
    ''' not. The temporary copies with the suffix 1 are created at the start and deleted at the end.
    ''' </summary>
    Private Sub FillINDICATOR_MONI(ByVal dbase As DAO.Database, ByVal TableName As String, ByVal FieldName As String, ByVal blnCounty As Boolean)
        Dim rsCEX, rsH2O, rsEx As DAO.Recordset
        Dim WriteToRSEx As DAO.Recordset
        Dim WriteDF, WriteBE As Integer
        Dim TotalNum, temp, i, DFcount, BEcount, RECcount As Integer
        Dim chem As Integer
        Dim toxMP As String
        Dim BM As Double
        Dim benchmark As Double
        Dim total As Integer
        Dim MONI_COUNTY, MONI_SITE As String
        Dim pUROutput As String
        Dim COUNTY As String
        Dim County_tamp() As String
        Dim sql, sqls0, sqls1, sqls2, NewTableName, strCounty, strSTartMonth, strEndMonth, strYear, strMonth As String
        Dim sqlToBeExecuted As String
        Dim TSiteF As String
        Dim monistate As Integer

        Dim minBenchmark As Double
        Dim limitation As Integer
        Dim concToUse, KeyCompare As Double
        Dim Table(3) As String
        Dim Region As String
        Dim TotalTable As String
        Dim rsTemp As DAO.Recordset
        Dim rsBM As DAO.Recordset
        Table(1) = "NWIStmp"
        Table(2) = "SURFtmp"
        Table(3) = "CEDENtmp"
        strYear = " (year1 between " & YearPUR - Years + 1 & " and " & YearPUR & ")"
        limitation = 100
        Dim percentile As Double = 0.999
        Dim sARYCounty() As String
        sqls2 = Nothing

        If blnCounty Then
            COUNTY = txtPURCounty.Text
            sARYCounty = COUNTY.Split(",")
            ' A source counts only when its samples exceed limitation: 100 statewide, or 20 per
            ' selected county capped at 100. Example: three counties need more than 60 samples;
            ' six or more need more than 100.
            limitation = Min(100, 20 * sARYCounty.Count)
            sqls2 = " and county_cd in (" & COUNTY & ")"
        End If
        ' Each source table is copied into a table of the same name with 1 appended, holding only
        ' the filtered rows.
        For i = 1 To 3
            sql = "select chem_code,conc_ppb into " & Table(i) & "1" & _
                    " from " & Table(i) & _
                    " where " & strYear & sqls2

            dbase.Execute(sql)
        Next i
        rsBM = dbase.OpenRecordset(TableName, RecordsetTypeEnum.dbOpenDynaset)
        Dim flag(3) As Integer
        Dim flagAll As Integer

        While Not rsBM.EOF
            chem = rsBM.Fields("CHEM_CODE").Value
            minBenchmark = rsBM.Fields("lowestBM").Value
            ' Negative lowestBM rows are skipped and their flag column is left unchanged.
            If minBenchmark < 0 Then
                rsBM.MoveNext()
                Continue While
            End If
            For i = 1 To 3
                flag(i) = 0
                Dim H2Orec() As Double = TableFun.FILLbyMDB(dbase, Table(i) & "1", "CONC_PPB", 1, "select conc_ppb from " & Table(i) & "1" & _
                      " where CHEM_CODE=" & chem)
                If H2Orec Is Nothing Then
                    total = 0
                Else
                    total = H2Orec.Length
                End If
                ' Sources at or below the sample limit keep flag 0, meaning no decision.
                If total > limitation Then
                    KeyCompare = SysFun.percentile(H2Orec, percentile)
                    If KeyCompare > minBenchmark Then
                        flag(i) = 1
                    Else
                        flag(i) = -1
                    End If
                End If
            Next i

            flagAll = 0
            ' Any exceedance gives 1, and all sources undecided gives 0. Every other mix gives -1.
            ' Example: flags 0, -1, 0 give -1.
            If (flag(1) = 1) Or (flag(2) = 1) Or (flag(3) = 1) Then
                flagAll = 1
            ElseIf (flag(1) = -1) And (flag(2) = -1) And (flag(3) = -1) Then
                flagAll = -1
            ElseIf (flag(1) = 0) And (flag(2) = 0) And (flag(3) = 0) Then
                flagAll = 0
            Else
                flagAll = -1
            End If
            rsBM.Edit()
            rsBM.Fields(FieldName).Value = flagAll
            rsBM.Update(UpdateTypeEnum.dbUpdateRegular, False)
            rsBM.MoveNext()
        End While
        rsBM.Close()
        rsBM = Nothing
        dbase.TableDefs.Refresh()
        For i = 1 To 3
            dbase.TableDefs.Delete(Table(i) & "1")
        Next
    End Sub
    ''' <summary>
    ''' Checks the settings and then opens the database at PathNameDatabase. It computes the
    ''' statewide MONISTATE flags in PUR_PPDB_IDmap and rebuilds prod_apmd_lrsk2 before closing the
    ''' database.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim blnSetting As Boolean = Sys_Ini()
        If Not blnSetting Then
            Exit Sub
        End If
        Dim dbase As DAO.Database
        Dim mydbEngine As DAO.DBEngine
        mydbEngine = New DAO.DBEngine
        Dim CurrentDb As String = PathNameDatabase
        dbase = mydbEngine.OpenDatabase(CurrentDb)

        ' Passing False skips the county filter, so each source needs more than 100 samples.
        ' FillINDICATOR_CODE reads a MONISTATE column, and a value of 1 there bypasses screening.
        FillINDICATOR_MONI(dbase, "PUR_PPDB_IDmap", "MONISTATE", False)
        FILLPROD_SITE_LRSK2(dbase)
        dbase.Close()
        dbase = Nothing

    End Sub
    ''' <summary>
    ''' Rebuilds prod_apmd_lrsk2 in two passes over PRODNO-sorted rows. The first pass writes
    ''' SITE_LRSK per product from its active sites' county numbers. The second pass sets APMD_LRSK
    ''' and WATERAPP from application methods, editing the product's row if it exists and adding one
    ''' if not.
    ''' </summary>
    Private Sub FILLPROD_SITE_LRSK2(ByVal dbase As DAO.Database)
        dbase.Execute("delete * from prod_apmd_lrsk2")
        Dim rsTemp, rsTemp2 As DAO.Recordset
        Dim rsAPMD_LRSK As DAO.Recordset
        Dim WriteLRiskSite As Boolean
        Dim CheckAPMD As Boolean
        Dim LastPRODNO, PRODNO, SITE_CODE, currentCounty As Integer
        Dim WriteWaterApp As Boolean
        Dim sWatershed As String
        Dim StrApp As String
        ' Sorting by PRODNO makes each product's rows contiguous, so a change of PRODNO marks the
        ' end of a group. The first PRODNO is read before the EOF test, so the query must return
        ' at least one row.
        rsTemp = dbase.OpenRecordset("select * from prodsite_local where SPECUSE_IND='A0' and SITESTAT_IND='A' order by PRODNO asc")
        rsAPMD_LRSK = dbase.OpenRecordset("prod_apmd_lrsk2", RecordsetTypeEnum.dbOpenDynaset)
        WriteLRiskSite = True
        LastPRODNO = rsTemp.Fields("PRODNO").Value
        ' A new record is kept pending while its group is scanned. It is saved with Update only
        ' when the next product starts, or after the loop.
        rsAPMD_LRSK.AddNew()
        rsAPMD_LRSK.Fields("PRODNO").Value = LastPRODNO
        While Not rsTemp.EOF
            PRODNO = rsTemp.Fields("PRODNO").Value
            SITE_CODE = rsTemp.Fields("SITE_CODE").Value
            ' The county number is the site code's thousands part. For example, 29015 gives 29,
            ' which falls under Is < 31 and clears the low-risk flag.
            currentCounty = Int(SITE_CODE / 1000)
            If PRODNO <> LastPRODNO Then
                rsAPMD_LRSK.Fields("SITE_LRSK").Value = WriteLRiskSite
                rsAPMD_LRSK.Update(UpdateTypeEnum.dbUpdateRegular, False)
                rsAPMD_LRSK.AddNew()
                rsAPMD_LRSK.Fields("PRODNO").Value = PRODNO

                WriteLRiskSite = True
                LastPRODNO = PRODNO
            End If
            Select Case currentCounty
                Case Is < 31, 63, 64, 66, 67, 68, 69, 97, 100
                    WriteLRiskSite = False
            End Select
            rsTemp.MoveNext()
        End While
        ' The last product's pending record is saved here, because the loop only saves a record
        ' when a new product starts.
        rsAPMD_LRSK.Fields("SITE_LRSK").Value = WriteLRiskSite
        rsAPMD_LRSK.Update(UpdateTypeEnum.dbUpdateRegular, False)
        rsTemp.Close()
        rsTemp = Nothing

        ' This pass uses the same PRODNO group-break pattern and also requires at least one row.
        ' Its codes follow FillINDICATOR_APMD: O0 clears low-risk and marks water application, and
        ' D0, F0 and Q0 only clear low-risk.
        rsTemp2 = dbase.OpenRecordset("select * from prod_appl_method order by prodno asc")
        WriteLRiskSite = True
        WriteWaterApp = False

        LastPRODNO = rsTemp2.Fields("PRODNO").Value
        While Not rsTemp2.EOF
            PRODNO = rsTemp2.Fields("PRODNO").Value
            StrApp = rsTemp2.Fields("APPLMETH_CD").Value
            If PRODNO <> LastPRODNO Then
                ' Products that have methods but no active site get a new row, whose SITE_LRSK is
                ' left unset.
                rsAPMD_LRSK.FindFirst("PRODNO=" & LastPRODNO)
                If rsAPMD_LRSK.NoMatch Then
                    rsAPMD_LRSK.AddNew()
                    rsAPMD_LRSK.Fields("PRODNO").Value = LastPRODNO
                    rsAPMD_LRSK.Fields("APMD_LRSK").Value = WriteLRiskSite
                    rsAPMD_LRSK.Fields("WATERAPP").Value = WriteWaterApp
                    rsAPMD_LRSK.Update(UpdateTypeEnum.dbUpdateRegular, False)
                Else
                    rsAPMD_LRSK.Edit()
                    rsAPMD_LRSK.Fields("APMD_LRSK").Value = WriteLRiskSite
                    rsAPMD_LRSK.Fields("WATERAPP").Value = WriteWaterApp
                    rsAPMD_LRSK.Update(UpdateTypeEnum.dbUpdateRegular, False)
                End If

                WriteLRiskSite = True
                WriteWaterApp = False
                LastPRODNO = PRODNO
            End If
            Select Case StrApp
                Case "O0"
                    WriteLRiskSite = False
                    WriteWaterApp = True
                Case "D0", "F0", "Q0"
                    WriteLRiskSite = False
            End Select
            rsTemp2.MoveNext()
        End While
        ' After the loop, the final product's method flags are written with the same find-or-add
        ' rule.
        rsAPMD_LRSK.FindFirst("PRODNO=" & LastPRODNO)
        If rsAPMD_LRSK.NoMatch Then
            rsAPMD_LRSK.AddNew()
            rsAPMD_LRSK.Fields("PRODNO").Value = LastPRODNO
        Else
            rsAPMD_LRSK.Edit()
        End If
        rsAPMD_LRSK.Fields("APMD_LRSK").Value = WriteLRiskSite
        rsAPMD_LRSK.Fields("WATERAPP").Value = WriteWaterApp
        rsAPMD_LRSK.Update(UpdateTypeEnum.dbUpdateRegular, False)
        rsTemp2.Close()
        rsTemp2 = Nothing
        rsAPMD_LRSK.Close()
        rsAPMD_LRSK = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds prod_apmd_lrsk with one row per product from its active sites. APMD_LRSK is False
    ''' when any site's county number is below 31 or is one of the listed counties, and True
    ''' otherwise. FillINDICATOR_APMD reads this table as its first low-risk test.
    ''' </summary>
    Private Sub FILLPROD_SITE_LRSK(ByVal dbase As DAO.Database)
        dbase.Execute("delete * from prod_apmd_lrsk")
        Dim rsTemp As DAO.Recordset
        Dim rsAPMD_LRSK As DAO.Recordset
        Dim WriteLRiskSite As Boolean
        Dim CheckAPMD As Boolean
        Dim LastPRODNO, PRODNO, SITE_CODE, currentCounty As Integer
        Dim sWatershed As String
        rsTemp = dbase.OpenRecordset("select * from prodsite_local where SPECUSE_IND='A0' and SITESTAT_IND='A' order by PRODNO asc")
        rsAPMD_LRSK = dbase.OpenRecordset("prod_apmd_lrsk", RecordsetTypeEnum.dbOpenDynaset)
        WriteLRiskSite = True
        WriteLRiskSite = True
        LastPRODNO = rsTemp.Fields("PRODNO").Value
        rsAPMD_LRSK.AddNew()
        rsAPMD_LRSK.Fields("PRODNO").Value = LastPRODNO
        While Not rsTemp.EOF
            PRODNO = rsTemp.Fields("PRODNO").Value
            SITE_CODE = rsTemp.Fields("SITE_CODE").Value
            currentCounty = Int(SITE_CODE / 1000)
            If PRODNO <> LastPRODNO Then
                rsAPMD_LRSK.Fields("APMD_LRSK").Value = WriteLRiskSite
                rsAPMD_LRSK.Update(UpdateTypeEnum.dbUpdateRegular, False)
                rsAPMD_LRSK.AddNew()
                rsAPMD_LRSK.Fields("PRODNO").Value = PRODNO

                WriteLRiskSite = True
                LastPRODNO = PRODNO
            End If
            Select Case currentCounty
                Case Is < 31, 63, 64, 66, 67, 68, 69, 97, 100
                    WriteLRiskSite = False
            End Select
            rsTemp.MoveNext()
        End While
        rsAPMD_LRSK.Fields("APMD_LRSK").Value = WriteLRiskSite
        rsAPMD_LRSK.Update(UpdateTypeEnum.dbUpdateRegular, False)
        rsTemp.Close()
        rsTemp = Nothing

        rsAPMD_LRSK.Close()
        rsAPMD_LRSK = Nothing
    End Sub
    ''' <summary>
    ''' Validates the settings, the PUR data sufficiency and the option combinations, then runs
    ''' Mapping or Phase2County on the database after PrepareToxData. The button is disabled during
    ''' the run and chkUseAdjust is restored afterwards.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhase2Run.Click
        Dim blnCommand As Boolean
        Dim blnSetting As Boolean = Sys_Ini()
        If Not blnSetting Then
            Exit Sub
        End If
        Dim pMsg As MsgBoxResult
        Dim dbase As DAO.Database
        Dim mydbEngine As DAO.DBEngine
        Dim rsTMP As DAO.Recordset
        Dim rsTMP2 As DAO.Recordset
        Dim County_Temp() As String
        Dim i As Integer
        Dim WatershedNo As String
        Dim blnEnoughData As Boolean = False
        Dim response As String = Nothing
        ' PURsummary fills response and blnEnoughData by reference. When the data are judged
        ' insufficient, the run stops with that explanation.
        PURsummary(response, blnEnoughData)
        If Not blnEnoughData Then
            response = "PUR data in the model database are not sufficient for prioritization. More details:" & vbCr & vbCr & response
            MsgBox(response)
            Exit Sub
        End If

        If chkDegradateTox.Checked And chkFinalList.Checked Then
            MsgBox("Degradate prioritization is enabled, so it's not suggested to select the option to only report chemicals recommended for monitoring.")
            Exit Sub
        End If
        Dim SITE_CODE As String = Nothing
        Dim County_Name As String = Nothing
        ' getSite_Codes returns the site code list at index 0 and the county names at index 1. If
        ' both are empty, the run stops.
        County_Temp = getSite_Codes()
        SITE_CODE = County_Temp(0)
        County_Name = County_Temp(1)

        If SITE_CODE = Nothing And County_Name = Nothing Then
            Exit Sub
        End If

        ' The catchment option needs site codes, so a county-only selection is rejected.
        If SITE_CODE = Nothing And obnCatchment.Checked Then
            MsgBox("Customized watershed can be used for agricultural uses only.")
            Exit Sub
        End If
        Me.btnPhase2Run.Enabled = False
        strAOI = "Statewide"
        ' With the watershed option off, all three area options are cleared, so the branch below
        ' always takes Phase2County.
        If chkWatershed.Checked = False Then
            Me.obnWatershed.Checked = False : Me.obnCatchment.Checked = False : Me.obnMapping.Checked = False
        End If

        Dim mydbEngine1 As DAO.DBEngine
        Dim dbase1 As Database
        mydbEngine1 = New DAO.DBEngine
        Dim CurrentDb As String = PathNameDatabase
        Dim ChekerUseAdjust As Boolean
        dbase1 = mydbEngine1.OpenDatabase(CurrentDb)
        ' The user's chkUseAdjust choice is saved here. It is forced off for a watershed without
        ' the mainstream option, and for catchments, then restored after the run.
        ChekerUseAdjust = Me.chkUseAdjust.Checked
        If obnWatershed.Checked And chkMainstream.Checked = False Then
            Me.chkUseAdjust.Checked = False
        End If
        If obnCatchment.Checked Then
            Me.chkUseAdjust.Checked = False
        End If

        ' PrepareToxData runs on the same open database before either analysis, so both see its
        ' results.
        PrepareToxData(dbase1)
        If obnMapping.Checked Then
            Mapping(dbase1, SITE_CODE, County_Name)
        Else
            Phase2County(dbase1, SITE_CODE, County_Name)
        End If

        Me.chkUseAdjust.Checked = ChekerUseAdjust
        dbase1.Close()
        dbase1 = Nothing
        Me.btnPhase2Run.Enabled = True
        ' YearPUR is cleared after the run, and FillINDICATOR_local and FillINDICATOR_MONI build
        ' their year window from it.
        Me.YearPUR = Nothing

    End Sub
End Class
