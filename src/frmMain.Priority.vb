' Ranks pesticide chemicals for monitoring by filling working fields in a DAO Access database and
' reporting results from them. Priority_Main runs PrepareToxData first, which reduces each
' chemical's benchmarks to one minimum, source flag and rank. It then hands the open database to
' mapping or county analysis. FillINDICATOR_MONI and FillINDICATOR_local compare sampled
' concentrations with benchmarks through a temporary SURFtmp1 table, which each call creates with
' SELECT INTO and deletes at its end. The FILLPROD_ routines rebuild per-product flag tables from
' rows sorted by PRODNO, writing a row each time PRODNO changes, and DegradateAnalysis lists
' degradates whose benchmark falls below a cutoff.
Option Explicit On
Imports DAO
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when at least one degradate passes every test and its line was written to
    ''' pWriter. The FindFirst calls move the caller's rsPPDB and rsEx, so after the call they no
    ''' longer sit on the parent chemical.
    ''' </summary>
    Private Function DegradateAnalysis(ByVal rsPPDB As Recordset, ByVal rsEx As Recordset, ByVal BM_P As Single, ByVal pWriter As StreamWriter, ByVal strINCL As String, ByVal APMD_LRSK As Boolean, ByVal APMD_WATR As Boolean) As Boolean
        'given rsPPDB(on current record), rsEx(on current record), and BM_P
        'Go through all degradates for this chemical 
        'if (1)the lowest benchmark < BM_P
        '   (2)for agricultural uses
        'include the degradate in sampling
        Dim i As Integer
        Dim DGPPDBID As Integer  'PPDBID of degradate
        Dim TotalNumberofDG As Integer
        Dim DGPPDBNAME As String
        Dim strResults As String
        Dim DGMinBM As Single
        Dim MinBM1 As Single
        Dim DGarray As New ArrayList
        Dim DGarray1 As New ArrayList
        Dim cutoff_2, cutoff_2B As Boolean

        ' A chemical without a PPDBsimple row has no degradate information.
        If rsPPDB.NoMatch Then Return False
        ' MetN tells how many MetIDn fields carry degradate PPDBIDs, e.g. MetN = 3 reads MetID1 to
        ' MetID3.
        TotalNumberofDG = rsPPDB.Fields("MetN").Value
        If TotalNumberofDG = 0 Then  'no degradate information is in PPDB metabolite File
            DegradateAnalysis = False
            Exit Function
        End If

        'if setting for monitoring season
        Dim MetTime As String
        ' QuickDeg is read now because the FindFirst calls below move rsPPDB off the parent
        ' chemical's record.
        If rsPPDB.Fields("QuickDeg").Value = True Then
            MetTime = "A"
        Else
            MetTime = "B"
        End If

        ' All IDs are collected before any search for the same reason: the loop below repositions
        ' rsPPDB.
        For i = 1 To TotalNumberofDG  'for each degradate
            DGPPDBID = rsPPDB.Fields("MetID" + CStr(i)).Value
            DGarray.Add(DGPPDBID)
        Next

        ' The report starts with strINCL and a header but is written only if some degradate is
        ' kept, so a chemical with no qualifying degradate adds nothing to the file.
        strResults = Nothing
        strResults += strINCL
        strResults += "The following degradates for this chemical may be included for monitoring:" + vbCr
        Dim keepDEG As Boolean = False
        For Each DGPPDBID In DGarray
            ' rsPPDB now sits on the degradate, so Phase2Decision below judges the degradate's own
            ' record; an ID with no PPDB row is skipped.
            rsPPDB.FindFirst("PPDBID=" + CStr(DGPPDBID))
            If rsPPDB.NoMatch Then
            Else
                DGPPDBNAME = rsPPDB.Fields("PPDBNAME").Value

                rsEx.FindFirst("PPDBID=" + CStr(DGPPDBID))
                ' A missing (no row, 0 or negative) or large (above 100) degradate benchmark drops
                ' the degradate before any other test.
                If rsEx.NoMatch Then Continue For
                DGMinBM = rsEx.Fields("toxTemp").Value
                If DGMinBM <= 0 Or DGMinBM > 100 Then
                    Continue For
                End If
                DGarray1.Clear()
                ' Phase2Decision returns an ArrayList whose first two items are read as the two
                ' cutoff flags; a degradate for which both are True is dropped.
                DGarray1 = Phase2Decision(rsPPDB, APMD_LRSK, APMD_WATR)
                cutoff_2 = DGarray1(0)
                cutoff_2B = DGarray1(1)

                If cutoff_2 And cutoff_2B Then
                    Continue For
                End If

                ' With QuickDeg true the fixed cutoff 100 applies, so any benchmark that passed
                ' the range check except exactly 100 qualifies. Otherwise the degradate must be
                ' below the parent: with BM_P = 5, a benchmark of 3 is kept and 8 is not.
                If MetTime = "A" Then  'The analysis is based on agri pesti uses
                    MinBM1 = 100
                ElseIf MetTime = "B" Then
                    MinBM1 = BM_P
                Else
                    MsgBox("unknown input!")
                End If
                If DGMinBM < MinBM1 Then
                    strResults = strResults & DGPPDBNAME + " (the lowest benchmark =" & DGMinBM & ")" + vbCr
                    keepDEG = True
                End If
            End If
        Next
        If keepDEG Then
            pWriter.WriteLine(strResults)
        End If
        DegradateAnalysis = keepDEG
    End Function

    ''' <summary>
    ''' For each usetox chemical with a positive benchmark, writes to its TableName row DFlocal, the
    ''' count of nonzero concentrations over all samples, and BElocal, the count above the
    ''' benchmark, both as "n/total" text. Samples come from one monitoring site or a county list.
    ''' </summary>
    Private Sub FillINDICATOR_local(ByVal dbase As Database, ByVal TableName As String)
        'Ver 1.3 calculate the frequncy of detection and benchmark exceedance for site (county/small geographic) based on mdb database data 
        Dim Chemcode, PURTotal, CNTcd As Int32
        Dim RecordsetAll, RSendUSETOX As Recordset
        Dim Sqlstr, strWHEREyear, strWHEREmon As String
        Dim strCNT As String
        Dim i As Int32

        Dim arrPURtmp() As Double
        Dim CounterforLocalFrequency, CounterForLocalExceed As Int32
        Dim OBtotal As Int32
        Dim percentile As Double
        Dim Key_CompareBM As Double
        ' A site entry takes precedence; the county box is read only when the site box is empty.
        Dim MONS As String = txtMONISITE.Text
        Dim COUN As String = Nothing

        ' get the list of site/county for monitoring
        If MONS = Nothing Then
            COUN = txtMONICOUNTY.Text
        End If

        percentile = 0.999
        CNTcd = 20

        If COUN = Nothing Then
            ' Single quotes are doubled so the site text stays inside the SQL string literal.
            strCNT = " site_code='" + MONS.Replace("'", "''") + "'"
        Else
            ' Only digits, commas and spaces are kept from the county text, so "19, 34" becomes
            ' the IN list (19, 34); county_cd is converted with cint to compare as a number.
            strCNT = " cint(county_cd) in (" + New String(COUN.Where(Function(ch) Char.IsDigit(ch) OrElse ch = ","c OrElse ch = " "c).ToArray()) + ")"
        End If

        strWHEREyear = Nothing : strWHEREmon = Nothing
        ' With chkAllSURF checked every year and month is used; otherwise the window covers Years
        ' years ending at YearPUR, e.g. YearPUR = 20 and Years = 3 give year1 between 18 and 20.
        If Not chkAllSURF.Checked Then
            strWHEREyear = " and (year1 between " + CStr(YearPUR - Years + 1) + " and " + CStr(YearPUR) + ")"
            strWHEREmon = Nothing
            ' The month filter applies only inside the year window and uses the same character
            ' filtering as the county list.
            If chkPURbyMonth.Checked Then
                strWHEREmon = " and month1 in (" + New String(txtPURMonth.Text.Where(Function(ch) Char.IsDigit(ch) OrElse ch = ","c OrElse ch = " "c).ToArray()) + ")"
            End If
        End If

        ' SURFtmp1 is filled in ascending conc_ppb order; the scan below walks each chemical's
        ' array from its end and stops at the first zero.
        Sqlstr = "select chem_code,conc_ppb into SURFtmp1 from SURFtmp where " + strCNT + strWHEREyear + strWHEREmon + " order by conc_ppb asc"

        ' A SURFtmp1 left from an earlier run is dropped first, since SELECT INTO cannot create a
        ' table that already exists.
        If IsTableExist(dbase, "SURFtmp1") Then dbase.Execute("drop table SURFtmp1")
        dbase.Execute(Sqlstr)
        RecordsetAll = dbase.OpenRecordset(TableName, RecordsetTypeEnum.dbOpenDynaset)
        RSendUSETOX = dbase.OpenRecordset("usetox", RecordsetTypeEnum.dbOpenDynaset)
        While Not RSendUSETOX.EOF
            Chemcode = RSendUSETOX.Fields("CHEM_CODE").Value
            Key_CompareBM = RSendUSETOX.Fields("benchmark").Value
            ' Chemicals with a zero or negative benchmark are skipped, and their DFlocal and
            ' BElocal keep whatever they held.
            If (Key_CompareBM <= 0) Then
                RSendUSETOX.MoveNext()
                Continue While
            End If
            CounterforLocalExceed = 0 : CounterforLocalFrequency = 0 : OBtotal = 0
            arrPURtmp = FILLbyMDB(dbase, "SURFtmp1", "CONC_PPB", 1, "select conc_ppb from SURFtmp1 where CHEM_CODE=" + CStr(Chemcode))
            ' A Nothing result is recorded as NoData in both fields.
            If IsNothing(arrPURtmp) Then
                PURTotal = -1
            Else
                ' FILLbyMDB's array is 1-based, so the sample count is one less than its length.
                PURTotal = arrPURtmp.Length - 1
                ' Example: values 0, 0.5, 2, 8 at indexes 1 to 4 with benchmark 1: the scan counts
                ' 8, 2 and 0.5, then stops at the zero, giving DFlocal "3/4" and BElocal "2/4"; a
                ' value equal to the benchmark is not counted as exceeding.
                For i = PURTotal To 0 Step -1 'from the largest to the lowest to find the first detect
                    If arrPURtmp(i) = 0 Then
                        Exit For
                    Else
                        CounterforLocalFrequency += 1
                        If arrPURtmp(i) > Key_CompareBM Then
                            CounterforLocalExceed += 1
                        End If
                    End If
                Next
            End If

            ' The result goes to the TableName row with the same CHEM_CODE, so each usetox
            ' chemical is expected to have a row there.
            RecordsetAll.FindFirst("CHEM_CODE=" + CStr(Chemcode))
            RecordsetAll.Edit()
            If PURTotal = -1 Then
                RecordsetAll.Fields("DFlocal").Value = "NoData"
                RecordsetAll.Fields("BElocal").Value = "NoData"
            Else
                RecordsetAll.Fields("DFlocal").Value = CStr(CounterforLocalFrequency) + "/" + CStr(PURTotal)
                RecordsetAll.Fields("BElocal").Value = CStr(CounterforLocalExceed) + "/" + CStr(PURTotal)
            End If
            RecordsetAll.Update()
            RSendUSETOX.MoveNext()
        End While
        RSendUSETOX.Close()
        RSendUSETOX = Nothing
        RecordsetAll.Close()
        RecordsetAll = Nothing
        ' TableDefs is refreshed so the SURFtmp1 made by SQL is in the collection before it is
        ' deleted.
        dbase.TableDefs.Refresh()
        dbase.TableDefs.Delete("SURFtmp1")

    End Sub

    ''' <summary>
    ''' Sets FieldName on each TableName row to 1 when the 99.9th percentile of the chemical's
    ''' sampled concentrations exceeds lowestBM, to -1 when it does not, and to 0 when there are no
    ''' more samples than the limit. Samples are restricted to the year window and, if blnCounty, to
    ''' the counties in txtPURCounty.
    ''' </summary>
    Private Sub FillINDICATOR_MONI(ByVal dbase As Database, ByVal TableName As String, ByVal FieldName As String, ByVal blnCounty As Boolean)
        'Given dbase, TableName, FieldName, 
        'calculate monitoring intensity based on the surrogate of benchmark exceedance
        Dim RSs As Recordset
        Dim Sqlstr, strWHEREyear, SURFname As String
        Dim ChemcodePUR As Int32
        Dim KeyCompare As Double
        Dim Key_CompareBM As Double
        Dim arrPUR() As Double
        Dim TotalPURN As Int32
        Dim percentile As Double
        Dim intMONI As Int32
        Dim strCNT As String
        ' Minimum sample count: 100 statewide, and in county mode 20 per comma-separated county
        ' capped at 100, e.g. two counties give 40 and six give 100.
        Dim limitation As Int32 = 100
        Dim CNTs As String

        Dim arrSplit() As String
        Dim CountyNumber As Int32

        ' set threshhold for MONI calculation
        percentile = 0.999

        ' Unlike FillINDICATOR_local, the year window always applies here.
        strWHEREyear = " (year1 between " + CStr(YearPUR - Years + 1) + " and " + CStr(YearPUR) + ")"
        strCNT = Nothing
        SURFname = "SURFtmp"
        If blnCounty Then
            CNTs = txtPURCounty.Text
            arrSplit = CNTs.Split(",")
            CountyNumber = arrSplit.Count
            limitation = Math.Min(100, 20 * CountyNumber)
            ' create SQLstring for select conditions
            strCNT = " and cint(county_cd) in (" + New String(CNTs.Where(Function(ch) Char.IsDigit(ch) OrElse ch = ","c OrElse ch = " "c).ToArray()) + ")"
        End If
        ' This builds SURFtmp1, the same name FillINDICATOR_local uses, without dropping it first,
        ' so that table must not exist when this runs; it is deleted at the end.
        Sqlstr = "select chem_code,conc_ppb into " + SURFname + "1 from " + SURFname + " where " + strWHEREyear + strCNT
        dbase.Execute(Sqlstr)
        RSs = dbase.OpenRecordset(TableName, RecordsetTypeEnum.dbOpenDynaset)
        While Not RSs.EOF
            ChemcodePUR = RSs.Fields("CHEM_CODE").Value
            Key_CompareBM = RSs.Fields("lowestBM").Value
            ' Only negative benchmarks are skipped here, so a zero lowestBM is still compared and
            ' any percentile above zero yields 1.
            If (Key_CompareBM < 0) Then
                RSs.MoveNext()
                Continue While
            End If
            intMONI = 0
            arrPUR = FILLbyMDB(dbase, SURFname & "1", "CONC_PPB", 1, "select conc_ppb from " + SURFname + "1 where CHEM_CODE=" + CStr(ChemcodePUR))
            If IsNothing(arrPUR) Then
                TotalPURN = 0 'no connumption recorded
            Else
                TotalPURN = arrPUR.Length
            End If

            ' Example: with limitation 100, 150 samples and lowestBM 2, a percentile of 3 sets 1
            ' and 1.5 sets -1; 80 samples leave 0.
            If TotalPURN > limitation Then
                KeyCompare = SysFun.percentile(arrPUR, percentile)
                If KeyCompare > Key_CompareBM Then
                    intMONI = 1
                Else
                    intMONI = -1
                End If
            End If
            'assign the value to array

            RSs.Edit()
            RSs.Fields(FieldName).Value = intMONI
            RSs.Update()
            RSs.MoveNext()
        End While
        'close recordsets
        RSs.Close()
        RSs = Nothing
        dbase.TableDefs.Refresh()
        dbase.TableDefs.Delete(SURFname + "1")
    End Sub

    ''' <summary>
    ''' Fills the statewide MONISTATE indicator on PUR_PPDB_IDmap and rebuilds prod_apmd_lrsk2 and
    ''' prod_apmd_chemigate in the database at PathNameDatabase, once Sys_Ini succeeds.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        '(1)calculate MONI to SurfaceConsume
        Dim sysOK As Boolean = Sys_Ini()
        If Not sysOK Then
            Exit Sub
        End If

        Dim myDBEngine As New DBEngine
        Dim myDatabase As Database = myDBEngine.OpenDatabase(PathNameDatabase)
        FillINDICATOR_MONI(myDatabase, "PUR_PPDB_IDmap", "MONISTATE", False)
        FILLPROD_SITE_LRSK2(myDatabase)
        FILLPROD_SITE_CHEMIGATE(myDatabase)

        myDatabase.Close()
        myDatabase = Nothing
    End Sub
    ''' <summary>
    ''' Rebuilds prod_apmd_chemigate with one row per PRODNO in prod_appl_method, flagging whether
    ''' the product has an F0 method, a G0 method, or any other method code.
    ''' </summary>
    Private Sub FILLPROD_SITE_CHEMIGATE(ByVal dbase As Database)
        Dim rsa, rsw As Recordset
        Dim prod_nold As Int32
        Dim blnF0, blnG0, blnOther As Boolean

        ' The table is emptied first, so every row it holds afterwards comes from this run.
        dbase.Execute("delete * from prod_apmd_chemigate")
        rsa = dbase.OpenRecordset("select * from prod_appl_method order by prodno asc")
        rsw = dbase.OpenRecordset("prod_apmd_chemigate", RecordsetTypeEnum.dbOpenDynaset)
        blnF0 = False
        blnG0 = False
        blnOther = False
        ' The first row's PRODNO opens the first output row before the loop, so prod_appl_method
        ' must hold at least one row.
        prod_nold = rsa.Fields("PRODNO").Value
        rsw.AddNew()
        rsw.Fields("PRODNO").Value = prod_nold
        While Not rsa.EOF
            Dim PRODNO As Int32 = rsa.Fields("PRODNO").Value
            Dim APMD_CODE As String = rsa.Fields("APPLMETH_CD").Value
            ' Rows arrive grouped by PRODNO; when it changes, the finished product's flags are
            ' saved and a new output row is opened.
            If PRODNO = prod_nold Then
                ' Once G0 is seen the product's remaining rows are skipped, so codes after G0 are
                ' not recorded: rows G0 then F0 give F0 False, while F0 then G0 give both True.
                If blnG0 Then
                    rsa.MoveNext()
                    Continue While
                End If
            Else
                rsw.Fields("F0").Value = blnF0
                rsw.Fields("G0").Value = blnG0
                rsw.Fields("Others").Value = blnOther
                rsw.Update()
                rsw.AddNew()
                rsw.Fields("PRODNO").Value = PRODNO
                prod_nold = PRODNO
                blnF0 = False : blnG0 = False : blnOther = False
            End If
            If APMD_CODE = "F0" Then
                blnF0 = True
            ElseIf APMD_CODE = "G0" Then
                blnG0 = True
            Else
                blnOther = True
            End If
            rsa.MoveNext()
        End While
        ' The last product's flags are written here, as no next PRODNO comes.
        rsw.Fields("F0").Value = blnF0
        rsw.Fields("G0").Value = blnG0
        rsw.Fields("Others").Value = blnOther
        rsw.Update()
        rsa.Close()
        rsa = Nothing
        rsw.Close()
        rsw = Nothing
    End Sub
    ''' <summary>
    ''' Builds prod_apmd_lrsk2 in two passes: SITE_LRSK from each product's active A0 sites, then
    ''' APMD_LRSK and WATERAPP from its application methods.
    ''' </summary>
    Private Sub FILLPROD_SITE_LRSK2(ByVal dbase As Database)
        ' any products with agricultural sites, lrsk = false
        ' any products without agricultural sites, lrsk = true

        Dim rsa, rsw, rsapplmeth As Recordset
        Dim prod_nold As Int32
        Dim blnsite As Boolean
        dbase.Execute("delete * from prod_apmd_lrsk2")
        ' Only rows with SPECUSE_IND A0 and SITESTAT_IND A count; a product with none gets no row
        ' from this pass.
        rsa = dbase.OpenRecordset("select * from prodsite_local where SPECUSE_IND='A0' and SITESTAT_IND='A' order by PRODNO asc")
        rsw = dbase.OpenRecordset("prod_apmd_lrsk2", RecordsetTypeEnum.dbOpenDynaset)
        blnsite = True
        prod_nold = rsa.Fields("PRODNO").Value
        rsw.AddNew()
        rsw.Fields("PRODNO").Value = prod_nold
        While Not rsa.EOF
            Dim PRODNO As Int32 = rsa.Fields("PRODNO").Value
            Dim PRODID As Int32 = rsa.Fields("SITE_CODE").Value
            ' SITE_CODE divided by 1000 and floored gives its group, e.g. 28045 gives 28 and 40012
            ' gives 40.
            Dim prodidn As Int32 = Math.Floor(PRODID / 1000)
            If PRODNO = prod_nold Then
                ' blnsite only moves from True to False, so after the first matching group the
                ' product's other sites are skipped.
                If Not blnsite Then
                    rsa.MoveNext()
                    Continue While
                End If
            Else
                rsw.Fields("SITE_LRSK").Value = blnsite
                rsw.Update()
                rsw.AddNew()
                rsw.Fields("PRODNO").Value = PRODNO
                blnsite = True
                prod_nold = PRODNO
            End If
            ' Groups below 31, 63, 64, 66 to 69, 97 and 100 set SITE_LRSK False; a product with
            ' only site 40012 keeps True, while any site like 28045 makes it False.
            Select Case prodidn
                Case Is < 31, 63, 64, 66 To 69, 97, 100
                    blnsite = False
            End Select
            rsa.MoveNext()
        End While
        ' The last product's flag is written before the second pass moves the recordset.
        rsw.Fields("SITE_LRSK").Value = blnsite
        rsw.Update()
        rsa.Close()
        rsa = Nothing

        ' The second pass updates rows made above by PRODNO and adds rows for products that had no
        ' qualifying site, whose SITE_LRSK is then left empty.
        rsapplmeth = dbase.OpenRecordset("select * from prod_appl_method order by prodno asc")
        ' Per product, APMD_LRSK starts True and WATERAPP False.
        blnsite = True : Dim blnwater As Boolean = False
        prod_nold = rsapplmeth.Fields("PRODNO").Value
        While Not rsapplmeth.EOF
            Dim PRODNO As Int32 = rsapplmeth.Fields("PRODNO").Value
            Dim PRODID As String = rsapplmeth.Fields("APPLMETH_CD").Value
            If PRODNO = prod_nold Then
                ' Only an O0 row settles both flags; after D0, F0 or Q0 an O0 row may still come.
                If blnwater Then
                    rsapplmeth.MoveNext()
                    Continue While
                End If
            Else
                ' The finished product is located with FindFirst because this pass's products need
                ' not match the rows written by the first pass.
                rsw.FindFirst("PRODNO=" + CStr(prod_nold))
                If rsw.NoMatch Then
                    rsw.AddNew()
                    rsw.Fields("PRODNO").Value = prod_nold
                    rsw.Fields("APMD_LRSK").Value = blnsite
                    rsw.Fields("WATERAPP").Value = blnwater
                    rsw.Update()
                Else
                    rsw.Edit()
                    rsw.Fields("APMD_LRSK").Value = blnsite
                    rsw.Fields("WATERAPP").Value = blnwater
                    rsw.Update()
                End If
                blnsite = True
                blnwater = False
                prod_nold = PRODNO
            End If
            ' O0 sets APMD_LRSK False and WATERAPP True; D0, F0 or Q0 set only APMD_LRSK False;
            ' other codes change neither. E.g. codes F0 and A1 give False/False, and O0 gives
            ' False/True.
            If PRODID = "O0" Then
                blnsite = False
                blnwater = True
            ElseIf PRODID = "D0" OrElse PRODID = "F0" OrElse PRODID = "Q0" Then 'For cattle protection
                blnsite = False
            End If
            rsapplmeth.MoveNext()
        End While
        ' The last product is written here, as no next PRODNO comes.
        rsw.FindFirst("PRODNO=" + CStr(prod_nold))
        If rsw.NoMatch Then
            rsw.AddNew()
            rsw.Fields("PRODNO").Value = prod_nold
        Else
            rsw.Edit()
        End If
        rsw.Fields("APMD_LRSK").Value = blnsite
        rsw.Fields("WATERAPP").Value = blnwater
        rsw.Update()
        rsapplmeth.Close()
        rsapplmeth = Nothing

        rsw.Close()
        rsw = Nothing
    End Sub
    ''' <summary>
    ''' Single-pass form of the site test in FILLPROD_SITE_LRSK2, writing its result to APMD_LRSK of
    ''' prod_apmd_lrsk. It tests every site row with no early skip, which yields the same flag since
    ''' the flag only moves from True to False.
    ''' </summary>
    Private Sub FILLPROD_SITE_LRSK(ByVal dbase As Database)
        ' any products with agricultural sites, lrsk = false
        ' any products without agricultural sites, lrsk = true

        Dim rsa, rsw As Recordset
        Dim prod_nold As Int32
        Dim blnsite As Boolean
        dbase.Execute("delete * from prod_apmd_lrsk")
        rsa = dbase.OpenRecordset("select * from prodsite_local where SPECUSE_IND='A0' and SITESTAT_IND='A' order by PRODNO asc")
        rsw = dbase.OpenRecordset("prod_apmd_lrsk", RecordsetTypeEnum.dbOpenDynaset)
        blnsite = True
        blnsite = True
        prod_nold = rsa.Fields("PRODNO").Value
        rsw.AddNew()
        rsw.Fields("PRODNO").Value = prod_nold
        While Not rsa.EOF
            Dim PRODNO As Int32 = rsa.Fields("PRODNO").Value
            Dim PRODID As Int32 = rsa.Fields("SITE_CODE").Value
            Dim prodidn As Int32 = Math.Floor(PRODID / 1000)
            If PRODNO = prod_nold Then
            Else
                rsw.Fields("APMD_LRSK").Value = blnsite
                rsw.Update()
                rsw.AddNew()
                rsw.Fields("PRODNO").Value = PRODNO
                blnsite = True
                prod_nold = PRODNO
            End If
            Select Case prodidn
                Case Is < 31, 63, 64, 66 To 69, 97, 100
                    blnsite = False
            End Select
            rsa.MoveNext()
        End While
        rsw.Fields("APMD_LRSK").Value = blnsite
        rsw.Update()
        rsa.Close()
        rsa = Nothing
        rsw.Close()
        rsw = Nothing
    End Sub

    ''' <summary>
    ''' Runs the prioritization for the chosen area: checks the site and county choice, opens the
    ''' database, fills benchmark fields, then maps or runs the county analysis; PMITableName goes
    ''' only to Mapping.
    ''' </summary>
    Public Sub Priority_Main(ByVal blnReport As Boolean, Optional ByVal PMITableName As String = "RQ")
        Dim myDBEngine As DBEngine
        Dim myDatabase As Database

        ' Adjustment is turned off for watershed runs unless chkMainstream is checked.
        blnUseAdjust = chkUseAdjust.Checked

        If obnWatershed.Checked And Not chkMainstream.Checked Then
            blnUseAdjust = False
        End If

        Dim County_code As String = Nothing
        Dim Site_code As String = Nothing
        Dim myArray As String()
        ' getSite_Codes gives the county codes at index 0 and the site code at index 1; with
        ' neither set, nothing runs.
        myArray = getSite_Codes()
        County_code = myArray(0)
        Site_code = myArray(1)

        If County_code = Nothing And Site_code = Nothing Then
            Exit Sub
        End If

        ' A catchment run needs county codes; a site code alone is refused.
        If County_code = Nothing And obnCatchment.Checked Then
            MsgBox("Customized watershed can be used for agricultural uses only.")
            Exit Sub
        End If


        btnRun.Enabled = False
        strAOI = "Statewide"

        myDBEngine = New DBEngine

        ' chkHUC14 replaces the database path with a fixed file and sets the HUC total; otherwise
        ' PathNameDatabase and totHUCs keep their current values.
        If chkHUC14.Checked Then
            PathNameDatabase = "D:\OBVAREN\prioritization\data\data14.mdb"
            totHUCs = 140618
        End If

        myDatabase = myDBEngine.OpenDatabase(PathNameDatabase)
        Try
            ' PrepareToxData runs first so toxTemp, flagTemp and rankTemp reflect the current
            ' benchmark choices before either analysis reads the database.
            PrepareToxData(myDatabase)
            If obnMapping.Checked Then
                Mapping(myDatabase, County_code, Site_code, blnReport, PMITableName)
            Else
                Phase2County(myDatabase, County_code, Site_code, blnReport)
            End If
        Finally
            ' The database is closed and btnRun re-enabled even if the analysis throws.
            myDatabase.Close()
            myDatabase = Nothing
            btnRun.Enabled = True
        End Try
    End Sub


    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        Dim sysOK As Boolean = Sys_Ini()
        If Not sysOK Then
            Exit Sub
        End If

        ' Outputs of the last run are deleted from the current directory first; a file that cannot
        ' be deleted, such as one open elsewhere, stops the run with a message.
        Dim outputfilename() As String = {"PMI.csv", "schema.ini", "Scores.csv", "AOIPOI.csv"}
        Dim aoifilepath As String = My.Computer.FileSystem.CurrentDirectory + "\"
        For Each filename As String In outputfilename
            If My.Computer.FileSystem.FileExists(aoifilepath + filename) Then
                Try
                    My.Computer.FileSystem.DeleteFile(aoifilepath + filename)
                Catch ex As Exception
                    aoifilepath = "The file [" + filename + "] is being used by another program. Please close it and try again."
                    MsgBox(aoifilepath)
                    Exit Sub
                End Try
            End If
        Next

        ' Runs with blnReport True and the default PMI table name RQ.
        Priority_Main(True)

    End Sub

    ''' <summary>
    ''' For each PUR_PPDB_IDmap row, takes the minimum of the benchmark sources chosen by the
    ''' checkboxes via MinwithMissing and records which source gave it. The value, source flag and a
    ''' 1 to 8 rank are stored in toxTemp, flagTemp and rankTemp.
    ''' </summary>
    Private Sub PrepareToxData(ByVal dbase As Database)
        ' find the minimum benchmark to be used for each PPDB_ID
        Dim rs As Recordset
        Dim MinimumBM, BMA, BMC, BMDWS, BMAH, BMCH As Double
        Dim BMAflag, BMCflag, RskFlag As String
        Dim tox_rank As Integer
        Dim PPDBBEA, Ppdbbec As Double
        Dim ArrayGenerate As New ArrayList

        rs = dbase.OpenRecordset("PUR_PPDB_IDmap", RecordsetTypeEnum.dbOpenDynaset)

        While Not rs.EOF
            ArrayGenerate.Clear()
            RskFlag = Nothing
            ' GetPROPvalue is given -1 for a missing field, and the same -1 is passed to
            ' MinwithMissing as its missing marker.
            BMA = GetPROPvalue(rs, "BMA", -1)
            BMAflag = Nothing
            If rs.Fields("BMAflag").Value IsNot DBNull.Value Then
                BMAflag = rs.Fields("BMAflag").Value
            End If
            BMC = GetPROPvalue(rs, "BMC", -1)
            BMCflag = Nothing
            If rs.Fields("BMCflag").Value IsNot DBNull.Value Then
                BMCflag = rs.Fields("BMCflag").Value
            End If
            PPDBBEA = GetPROPvalue(rs, "PPDBBEA", -1)
            Ppdbbec = GetPROPvalue(rs, "PPDBBEC", -1)
            BMDWS = GetPROPvalue(rs, "BMDWS", -1)
            BMAH = GetPROPvalue(rs, "BMAH", -1)
            BMCH = GetPROPvalue(rs, "BMCH", -1)

            If obnAcute.Checked Then
                If chkBM.Checked Then ArrayGenerate.Add(BMA)
                If chkBE.Checked Then
                    ' PPDB values enter only when the matching BMA or BMC is missing (-1).
                    If BMA = -1 Then ArrayGenerate.Add(PPDBBEA)
                End If

                If chkDWS.Checked Then ArrayGenerate.Add(BMDWS)
                If chkHH.Checked Then ArrayGenerate.Add(BMAH)

                MinimumBM = MinwithMissing(ArrayGenerate, -1)
                If MinimumBM > 0 Then
                    ' The flag names the first source, in this order, whose value equals the
                    ' minimum, so on a tie BMA wins over PPDBBEA, then BMDWS; anything else is
                    ' flagged H.
                    If MinimumBM = BMA Then
                        RskFlag = BMAflag
                    ElseIf MinimumBM = PPDBBEA Then
                        RskFlag = "P"
                    ElseIf MinimumBM = BMDWS Then
                        RskFlag = "D"
                    Else
                        RskFlag = "H"
                    End If
                End If
            End If

            If obnChronic.Checked Then
                If chkBM.Checked Then ArrayGenerate.Add(BMC)
                If chkBE.Checked Then
                    If BMC = -1 Then ArrayGenerate.Add(Ppdbbec)
                End If
                If chkDWS.Checked Then ArrayGenerate.Add(BMDWS)
                If chkHH.Checked Then ArrayGenerate.Add(BMCH)
                MinimumBM = MinwithMissing(ArrayGenerate, -1)

                If MinimumBM > 0 Then
                    If MinimumBM = BMC Then
                        RskFlag = BMCflag
                    ElseIf MinimumBM = Ppdbbec Then
                        RskFlag = "P"
                    ElseIf MinimumBM = BMDWS Then
                        RskFlag = "D"
                    Else
                        RskFlag = "H"
                    End If
                End If
            End If

            ' In the Both mode acute and chronic values compete in one list, so the flag comes
            ' from whichever gives the minimum.
            If obnBoth.Checked Then
                If chkBM.Checked Then
                    ArrayGenerate.Add(BMA)
                    ArrayGenerate.Add(BMC)
                End If

                If chkBE.Checked Then
                    If BMA = -1 Then ArrayGenerate.Add(PPDBBEA)
                    If BMC = -1 Then ArrayGenerate.Add(Ppdbbec)
                End If

                If chkDWS.Checked Then ArrayGenerate.Add(BMDWS)

                If chkHH.Checked Then
                    ArrayGenerate.Add(BMAH)
                    ArrayGenerate.Add(BMCH)
                End If

                MinimumBM = MinwithMissing(ArrayGenerate, -1)
                If MinimumBM > 0 Then
                    If MinimumBM = BMA Then
                        RskFlag = BMAflag
                    ElseIf MinimumBM = BMC Then
                        RskFlag = BMCflag
                    ElseIf MinimumBM = PPDBBEA Or MinimumBM = Ppdbbec Then
                        RskFlag = "P"
                    ElseIf MinimumBM = BMDWS Then
                        RskFlag = "D"
                    Else
                        RskFlag = "H"
                    End If
                End If
            End If

            ' A non-positive result stores 0 with no flag and rank 0.
            If MinimumBM <= 0 Then
                MinimumBM = 0
                RskFlag = Nothing
                tox_rank = 0
            Else
                ' Rank is floor(5 - log10(benchmark)) clamped to 1 to 8, so lower benchmarks rank
                ' higher: 0.5 gives 5.30, then 5; 250 gives 2.60, then 2; 1000000 gives -1, raised
                ' to 1; 0.0005 gives 8.30, then 8.
                tox_rank = Math.Floor(5 - Math.Log10(MinimumBM))
                tox_rank = Math.Max(tox_rank, 1)
                tox_rank = Math.Min(tox_rank, 8)
            End If

            rs.Edit()
            rs.Fields("toxTemp").Value = MinimumBM
            rs.Fields("flagTemp").Value = RskFlag
            rs.Fields("rankTemp").Value = tox_rank
            rs.Update()
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing
    End Sub

End Class
