' Builds derived chemical tables in an Access database through DAO, and handles the main window's
' startup and control wiring. PPDBPreProcessing walks the Fate and Ecotox tables side by side in
' ID order. It turns mixed text-or-number property cells into doubles through GetPROPvalue,
' reduces toxicity columns with MinwithMissing, and writes one PPDBsimple row per chemical with
' true/false transport and persistence indicators; a second pass then copies each metabolite's
' benchmarks from the rows just written. DataProcessing_Benchmark fills the benchmark columns of
' PUR_PPDB_IDmap with the lowest acute and chronic values from a benchmark table. Missing numbers
' travel as sentinels such as -1, 9999 and -9999 rather than nulls, so threshold comparisons
' against them decide the flags.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region "Pre-processing of PPDB data, used to retrieve toxicity endpoints"
    ''' <summary>
    ''' For every row of PUR_PPDB_IDmap, finds the matching benchmark row by chem_code and stores
    ''' the smallest acute value in BMA and the smallest chronic value in BMC, with -1 when none
    ''' exists. Example: FishA 10, InveA 2 and the other acute fields null gives BMA 2.
    ''' </summary>
    Private Sub DataProcessing_Benchmark()
        'for each chemcical in perferential chemical list, 
        'compute the BMA by selecting lowest available value
        Dim strBenchmarkTableName As String = "Benchmark20150122"
        Dim MDB As DAO.Database = myGetMDB("D:\OBVAREN\prioritization\data\data.mdb")
        Dim rsBM As DAO.Recordset = MDB.OpenRecordset(strBenchmarkTableName, DAO.RecordsetTypeEnum.dbOpenDynaset)
        Dim rsMap As DAO.Recordset = MDB.OpenRecordset("PUR_PPDB_IDmap", DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' The four acute columns are reduced into BM/BMA and the two chronic columns into HC/BMC;
        ' adding a column here adds it to that minimum.
        Dim ArrFields1 As String() = {"FishA", "InveA", "NonvA", "VascA"}
        Dim ArrFields2 As String() = {"FishC", "InveC"}

        Dim BM, HC As Double, BMflag, HCflag, flag, FiledName As String
        Dim curChemCode As Integer, curBM As String, tmp As Double
        While Not rsMap.EOF
            'initial for the current chemical
            BM = Double.NaN : HC = Double.NaN : BMflag = Nothing : HCflag = Nothing
            flag = Nothing

            curChemCode = rsMap.Fields("chem_code").Value
            rsBM.FindFirst("chem_code=" & curChemCode)
            ' Edit is called before the match test, so every map row is rewritten. A chemical with
            ' no benchmark row gets -1 for both values and Nothing for both flags.
            rsMap.Edit()
            If Not rsBM.NoMatch Then
                'get min of fish, invertebrate, aquatic nonvascular plants and vascular plants (acute)
                For Each FiledName In ArrFields1
                    If rsBM.Fields(FiledName).Value IsNot System.DBNull.Value Then
                        curBM = rsBM.Fields(FiledName).Value
                        ' Each flag is stored with the value that won the minimum, so BMAflag and
                        ' BMCflag describe the chosen number, not the last column read.
                        tmp = CleanToxixityValue(curBM, flag)
                        If Double.IsNaN(BM) Then
                            BM = tmp : BMflag = flag
                        Else
                            If tmp < BM Then
                                BM = tmp : BMflag = flag
                            End If
                        End If
                    End If
                Next
                For Each FiledName In ArrFields2
                    If rsBM.Fields(FiledName).Value IsNot System.DBNull.Value Then
                        curBM = rsBM.Fields(FiledName).Value
                        tmp = CleanToxixityValue(curBM, flag)
                        If Double.IsNaN(HC) Then
                            HC = tmp : HCflag = flag
                        Else
                            If tmp < HC Then
                                HC = tmp : HCflag = flag
                            End If
                        End If
                    End If
                Next
            End If
            ' NaN can't be stored as a usable number here, so a chemical with all columns null, or
            ' no benchmark row, is written as -1.
            If Double.IsNaN(BM) Then
                BM = -1
            End If
            If Double.IsNaN(HC) Then
                HC = -1
            End If
            rsMap.Fields("BMA").Value = BM : rsMap.Fields("BMC").Value = HC
            rsMap.Fields("BMAflag").Value = BMflag : rsMap.Fields("BMCflag").Value = HCflag
            rsMap.Update()
            rsMap.MoveNext()
        End While
        rsBM.Close()
        rsBM = Nothing
        rsMap.Close()
        rsMap = Nothing
    End Sub

#End Region

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AboutBox2.Show()
    End Sub

    Private Sub chkPURbyCounty_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPURbyCounty.CheckedChanged
        txtPURCounty.Enabled = chkPURbyCounty.Checked
    End Sub

    Private Sub chkPURbyMonth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPURbyMonth.CheckedChanged
        txtPURMonth.Enabled = chkPURbyMonth.Checked
    End Sub

    ''' <summary>
    ''' Appends rows from pPURurban into the yearly tables pPUR1990 through pPUR2011. Each copied
    ''' row gets site_grp_cat 0 and keeps its chemical, county, month and pounds.
    ''' </summary>
    Private Sub notused_MergeUrbanPUR()

        Dim dbA As DAO.Database

        'Create an instance of the DBEngine
        Dim dbngn As DAO.DBEngine = New DAO.DBEngine
        ' Open databases.
        dbA = dbngn.OpenDatabase("E:\OBVAREN\20120622prioritization\data\data.mdb")
        Dim rsU As DAO.Recordset = dbA.OpenRecordset("pPURurban", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Dim iY As Integer
        Dim rs As DAO.Recordset
        For iY = 1990 To 2011
            rs = dbA.OpenRecordset("pPUR" & iY, DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' The whole urban table is rescanned from the start for each of the 22 years, keeping
            ' only the rows whose year equals iY.
            rsU.MoveFirst()
            While Not rsU.EOF
                If rsU.Fields("year").Value = iY Then
                    rs.AddNew()
                    rs.Fields("CHEM_CODE").Value = rsU.Fields("CHEM_CODE").Value
                    rs.Fields("county_cd").Value = rsU.Fields("county_cd").Value
                    rs.Fields("month1").Value = rsU.Fields("month1").Value
                    rs.Fields("site_grp_cat").Value = 0
                    rs.Fields("totlbs").Value = rsU.Fields("totlbs").Value
                    rs.Update()
                End If
                rsU.MoveNext()
            End While
            rs.Close()
            rs = Nothing
        Next

        rsU.Close()
        rsU = Nothing
        dbA.Close()
        dbA = Nothing

        MsgBox("done!")
    End Sub


    ''' <summary>
    ''' Sets the version and window title, then finds the database and closes the form when no
    ''' usable file path results.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '20120309 version control
        Version = 3.0

        Me.Text = "Pesticide Prioritization for Surface Water Monitoring, Ver. " & Version

        ' Showing the form first puts it on screen before LocateDatabase may open a file dialog.
        Me.Show()

        LocateDatabase()
        ' Covers both a cancelled dialog (empty path) and a path whose file is gone; Exit Sub
        ' stops anything else from running against a missing database.
        If (PathNameDatabase = "" Or Not My.Computer.FileSystem.FileExists(PathNameDatabase)) Then
            MsgBox("Invalid database, please try again.")
            Me.Close()
            Exit Sub
        End If

    End Sub
    Private Sub btnCounty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCounty.Click

        County.ShowDialog()

    End Sub

    ''' <summary>
    ''' Hands the address to the shell, so the system's default program opens it.
    ''' </summary>
    Private Sub ViewHelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewHelpToolStripMenuItem.Click


        Process.Start("http://www.pesticide-agency.example/docs/surfwtr/swpp/priority_manual30.pdf")


    End Sub

    Private Sub chkQueryOnline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkQueryOnline.CheckedChanged
        grpDownloadPUR.Enabled = chkQueryOnline.Checked
    End Sub

    ''' <summary>
    ''' Exactly one of the two option buttons decides the action; with neither checked the user only
    ''' gets a prompt.
    ''' </summary>
    Private Sub btnDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownload.Click

        If (obnDownloadPUR.Checked = True) Then
            QueryPUR()
        ElseIf (obnImportPUR.Checked = True) Then
            ImportPUR()
        Else
            MsgBox("Please check the option for downloading or importing.")
        End If

    End Sub

    ''' <summary>
    ''' Search order is data.dat, then data.mdb in the current directory, then a fixed development
    ''' path, and finally a file dialog. The first file found wins, so a data.dat beside the program
    ''' hides any data.mdb.
    ''' </summary>
    Private Sub LocateDatabase()

        If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.CurrentDirectory & "\data.dat") Then
            PathNameDatabase = My.Computer.FileSystem.CurrentDirectory & "\data.dat"
        ElseIf My.Computer.FileSystem.FileExists(My.Computer.FileSystem.CurrentDirectory & "\data.mdb") Then
            PathNameDatabase = My.Computer.FileSystem.CurrentDirectory & "\data.mdb"
        ElseIf My.Computer.FileSystem.FileExists("D:\OBVAREN\prioritization\data\data.mdb") Then
            PathNameDatabase = "D:\OBVAREN\prioritization\data\data.mdb"
        Else

            PathNameDatabase = DialogOpenFile("Supporting database (*.mdb;*.dat)|*.mdb;*.dat", "Database for prioritization")
        End If

    End Sub


    ''' <summary>
    ''' ROW is only available while at least one of Ag or Urban is checked, and unchecking both also
    ''' clears it. chkUrban_CheckedChanged repeats the rule, so it holds whichever box changes.
    ''' </summary>
    Private Sub chkAg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAg.CheckedChanged

        If (chkAg.Checked = False And chkUrban.Checked = False) Then
            chkROW.Checked = False
            chkROW.Enabled = False
        Else
            chkROW.Enabled = True
        End If

    End Sub

    Private Sub chkUrban_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUrban.CheckedChanged

        If (chkAg.Checked = False And chkUrban.Checked = False) Then
            chkROW.Checked = False
            chkROW.Enabled = False
        Else
            chkROW.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds PPDBsimple from scratch on each run, since any existing table is dropped first. It
    ''' then fills the table in two passes: one row per Fate/Ecotox record, followed by metabolite
    ''' benchmark lookups.
    ''' </summary>
    Private Sub PPDBPreProcessing()
        'Preprocess PPDB
        'input: mdb file
        Dim strPathNamePPDB As String = "D:\OBVAREN\PPDB\ppdb_jalnevik_14-03-14.mdb"
        Dim strPPDBtableName As String = "PPDBsimple"

        'Create an instance of the DBEngine
        Dim dbngn As DAO.DBEngine = New DAO.DBEngine
        Dim MDB As DAO.Database = dbngn.OpenDatabase(strPathNamePPDB)
        If IsTableExist(MDB, strPPDBtableName) Then
            MDB.TableDefs.Delete(strPPDBtableName)
        End If


        'create Table to store simplified PPDB
        Dim FieldNames As ArrayList = New ArrayList
        Dim FieldTypes As ArrayList = New ArrayList

        ' Names and types are paired by position; both lists must grow together or myCreateTable
        ' will pair a name with the wrong type.
        FieldNames.Add("ID") : FieldTypes.Add(DAO.DataTypeEnum.dbLong)
        FieldNames.Add("CHEM_CODE") : FieldTypes.Add(DAO.DataTypeEnum.dbLong)
        FieldNames.Add("CHEMNAME") : FieldTypes.Add(DAO.DataTypeEnum.dbText)

        FieldNames.Add("PPDBID") : FieldTypes.Add(DAO.DataTypeEnum.dbLong)
        FieldNames.Add("PPDBNAME") : FieldTypes.Add(DAO.DataTypeEnum.dbText)

        FieldNames.Add("SOL") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)
        FieldNames.Add("KOC") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)

        FieldNames.Add("HYDRO") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)
        FieldNames.Add("AERO") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)
        FieldNames.Add("FD") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)
        FieldNames.Add("HLW") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)
        FieldNames.Add("HLWD") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)

        FieldNames.Add("AQPHOT") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)

        FieldNames.Add("VP") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)
        FieldNames.Add("HENRY") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)
        FieldNames.Add("logP") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)

        FieldNames.Add("BEA") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)
        FieldNames.Add("BEC") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)

        'should be calcualted afterwords
        FieldNames.Add("QuickDeg") : FieldTypes.Add(DAO.DataTypeEnum.dbBoolean)
        FieldNames.Add("MetN") : FieldTypes.Add(DAO.DataTypeEnum.dbInteger)

        FieldNames.Add("MetID1") : FieldTypes.Add(DAO.DataTypeEnum.dbLong)
        FieldNames.Add("MetName1") : FieldTypes.Add(DAO.DataTypeEnum.dbText)
        FieldNames.Add("MetBEA1") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)
        FieldNames.Add("MetBEC1") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)

        FieldNames.Add("MetID2") : FieldTypes.Add(DAO.DataTypeEnum.dbLong)
        FieldNames.Add("MetName2") : FieldTypes.Add(DAO.DataTypeEnum.dbText)
        FieldNames.Add("MetBEA2") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)
        FieldNames.Add("MetBEC2") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)

        FieldNames.Add("MetID3") : FieldTypes.Add(DAO.DataTypeEnum.dbLong)
        FieldNames.Add("MetName3") : FieldTypes.Add(DAO.DataTypeEnum.dbText)
        FieldNames.Add("MetBEA3") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)
        FieldNames.Add("MetBEC3") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)

        FieldNames.Add("MetID4") : FieldTypes.Add(DAO.DataTypeEnum.dbLong)
        FieldNames.Add("MetName4") : FieldTypes.Add(DAO.DataTypeEnum.dbText)
        FieldNames.Add("MetBEA4") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)
        FieldNames.Add("MetBEC4") : FieldTypes.Add(DAO.DataTypeEnum.dbDouble)

        'water quality indicator                        
        FieldNames.Add("RUNF_SOLB") : FieldTypes.Add(DAO.DataTypeEnum.dbBoolean)
        FieldNames.Add("RUNF_SEDT") : FieldTypes.Add(DAO.DataTypeEnum.dbBoolean)
        FieldNames.Add("MOBL_SOLB") : FieldTypes.Add(DAO.DataTypeEnum.dbBoolean)
        FieldNames.Add("LOW_KOW") : FieldTypes.Add(DAO.DataTypeEnum.dbBoolean)
        FieldNames.Add("VOLT_SOIL") : FieldTypes.Add(DAO.DataTypeEnum.dbBoolean)
        FieldNames.Add("VOLT_WATR") : FieldTypes.Add(DAO.DataTypeEnum.dbBoolean)
        FieldNames.Add("PERS_SOLB") : FieldTypes.Add(DAO.DataTypeEnum.dbBoolean)
        FieldNames.Add("PERS_SEDT") : FieldTypes.Add(DAO.DataTypeEnum.dbBoolean)

        myCreateTable(MDB, "PPDBsimple", FieldNames, FieldTypes, False, Nothing)


        Dim rsPPDBsimple As DAO.Recordset = MDB.OpenRecordset(strPPDBtableName, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Both tables are sorted by ID and advanced together, one row each per loop, so row N of
        ' Fate must describe the same chemical as row N of Ecotox.
        Dim rsFate As DAO.Recordset = MDB.OpenRecordset("select * from Fate order by ID")
        Dim rsEcotox As DAO.Recordset = MDB.OpenRecordset("select * from Ecotox order by ID")


        Dim rsMap As DAO.Recordset = MDB.OpenRecordset("PUR_PPDB_IDmap", DAO.RecordsetTypeEnum.dbOpenDynaset)

        Dim arrValues As ArrayList = New ArrayList
        Dim PPDBID As Integer
        Dim PPDBNAME As String


        'Write into
        Dim Solb As Boolean
        Dim i, iMetNum As Integer
        Dim Henry, VP, LogP, Sol, HLWD, HLW, Aqphot, BEA, BEC As Double
        Dim Aerobic, Fieldd, KOC, Hydrop As Double

        Dim ACTL_SOL, SUBL_SOL, ACTL_SIM, SIML_SOL As Double
        Dim metBEA, metBEC As Double
        Dim ACTL_SED As Double, SUBL_SED As Double

        While Not rsFate.EOF
            PPDBID = rsFate.Fields("ID").Value
            ' A mismatch only shows a message; processing continues with the misaligned Ecotox
            ' row.
            If PPDBID <> rsEcotox.Fields("ID").Value Then
                MsgBox("fate and ecotox are not consistent by PPDBID")
            End If

            PPDBNAME = rsFate.Fields("Active").Value
            If PPDBNAME = "" Then
                PPDBNAME = "NoPPDBName"
            End If
            If PPDBNAME = "ethylenethiourea" Then
                PPDBNAME = "ethylenethiourea"
            End If

            ' The third argument is the sentinel for a missing value, chosen per property so the
            ' later threshold tests treat missing as "no". Values that feed less-than tests
            ' default to 9999, while -1 and -9999 go to greater-than tests.
            Sol = GetPROPvalue(rsFate, 3, -1)
            LogP = GetPROPvalue(rsFate, 21, 9999)

            VP = GetPROPvalue(rsFate, 23, -9999)
            ' Only positive values are logged, so a missing -9999 passes through unchanged and
            ' stays below the VOLT_SOIL threshold of -4. Example: 13.3322 becomes
            ' log10(13.3322/133322) = -4, which is still not greater than -4.
            If VP > 0 Then
                VP = Math.Log10(VP / 133322.0#) 'convert to mmHG
            End If

            Henry = GetPROPvalue(rsFate, 25, -9999)
            ' Henry becomes log10 only when positive; VOLT_WATR later needs a value above 2, i.e.
            ' a raw value above 100.
            If Henry > 0 Then
                Henry = Math.Log10(Henry)
            End If

            Aerobic = GetPROPvalue(rsFate, 29, 9999)
            Fieldd = GetPROPvalue(rsFate, 35, 9999)

            ' Each degradation value stands in for the other when missing; if both are missing,
            ' both stay 9999.
            If Aerobic = 9999.0# Then Aerobic = Fieldd
            If Fieldd = 9999.0# Then Fieldd = Aerobic


            KOC = GetPROPvalue(rsFate, 41, -1)
            ' Falls back to a second KOC column when the first is missing.
            If KOC < 0 Then KOC = GetPROPvalue(rsFate, 45, -1)

            Aqphot = GetPROPvalue(rsFate, 50, 9999)
            Hydrop = GetPROPvalue(rsFate, 53, 9999)
            HLWD = GetPROPvalue(rsFate, 56, 9999)
            HLW = GetPROPvalue(rsFate, 58, 9999)


            'get ecotoxicity parameters
            '1. compute BEA, BEC
            ACTL_SOL = GetPROPvalue(rsEcotox, 17, -2) / 2.0#   'FishC
            SUBL_SOL = GetPROPvalue(rsEcotox, 20, -2) / 2.0# 'FishD
            ACTL_SIM = GetPROPvalue(rsEcotox, 23, -2) / 2.0#  'InveC
            SIML_SOL = GetPROPvalue(rsEcotox, 26, -2) / 2.0#  'InveD
            ACTL_SED = GetPROPvalue(rsEcotox, 35, -1)
            SUBL_SED = GetPROPvalue(rsEcotox, 38, -1) '=-1 if null

            arrValues.Clear()
            arrValues.Add(ACTL_SOL)
            arrValues.Add(ACTL_SIM)
            arrValues.Add(ACTL_SED)
            ' Takes the smallest present acute value, scales it by 1000, and floors it at -1 so an
            ' all-missing set (-1 * 1000) is stored as -1. Example: FishC 0.5 and InveC 0.2 halve
            ' to 0.25 and 0.1, which gives BEA 100.
            BEA = Math.Max(MinwithMissing(arrValues, -1) * 1000.0#, -1)

            arrValues.Clear()
            arrValues.Add(SUBL_SOL)
            arrValues.Add(SIML_SOL)
            arrValues.Add(SUBL_SED)
            BEC = Math.Max(MinwithMissing(arrValues, -1) * 1000.0#, -1)

            rsPPDBsimple.AddNew()

            'get PPDBID from relationship to get chem_code
            rsMap.FindFirst("PPDBID=" & PPDBID)
            If Not rsMap.NoMatch Then
                rsPPDBsimple.Fields("CHEM_CODE").Value = rsMap.Fields("CHEM_CODE").Value
                rsPPDBsimple.Fields("CHEMNAME").Value = rsMap.Fields("CHEMNAME").Value
            End If

            rsPPDBsimple.Fields("PPDBID").Value = PPDBID
            rsPPDBsimple.Fields("PPDBNAME").Value = PPDBNAME

            rsPPDBsimple.Fields("SOL").Value = Sol
            rsPPDBsimple.Fields("KOC").Value = KOC
            rsPPDBsimple.Fields("HYDRO").Value = Hydrop

            rsPPDBsimple.Fields("AERO").Value = Aerobic
            rsPPDBsimple.Fields("FD").Value = Fieldd
            rsPPDBsimple.Fields("HLW").Value = HLW
            rsPPDBsimple.Fields("HLWD").Value = HLWD
            rsPPDBsimple.Fields("AQPHOT").Value = Aqphot
            rsPPDBsimple.Fields("VP").Value = VP
            rsPPDBsimple.Fields("HENRY").Value = Henry
            rsPPDBsimple.Fields("logP").Value = LogP
            rsPPDBsimple.Fields("BEA").Value = BEA
            rsPPDBsimple.Fields("BEC").Value = BEC

            Solb = False
            ' Any single fast half-life marks the chemical as quickly degrading; the missing value
            ' 9999 never meets these thresholds.
            If (Hydrop < 5 Or Aerobic < 5 Or Aqphot < 1 Or HLW < 1 Or HLWD < 5) Then
                Solb = True
            End If
            rsPPDBsimple.Fields("QuickDeg").Value = Solb


            ' Copies metabolites until the first null or empty ID. OrElse keeps a DBNull from
            ' being compared with "". MetN counts the copied entries: stopping at i = 3 gives 2,
            ' and running all four leaves i at 5, so MetN is 4.
            For i = 1 To 4
                If rsFate.Fields("Met" & i & " ID").Value Is DBNull.Value OrElse rsFate.Fields("Met" & i & " ID").Value = "" Then Exit For
                rsPPDBsimple.Fields("MetID" & i).Value = rsFate.Fields("Met" & i & " ID").Value
                rsPPDBsimple.Fields("MetName" & i).Value = rsFate.Fields("Metabolite " & i).Value

            Next
            rsPPDBsimple.Fields("MetN").Value = i - 1

            Solb = False 'Solution runoff
            ' Any one of three tests sets the flag. Sol > 0 keeps a missing solubility (-1) from
            ' passing the Sol < 0.5 test.
            If KOC >= 100000 Then
                Solb = True
            ElseIf KOC >= 1000 And Fieldd <= 1 Then
                Solb = True
            ElseIf Sol > 0 AndAlso (Sol < 0.5 And Fieldd < 35) Then
                Solb = True
            End If
            rsPPDBsimple.Fields("RUNF_SOLB").Value = Solb

            Solb = False 'Sorbed to sediment runoff

            ' A field half-life of 1 or less sets the flag whatever KOC is. The tiered KOC tests
            ' apply only when KOC is known. Example: field half-life 3, KOC 800 and solubility 1
            ' meet the second tier.
            If Fieldd <= 1 Then
                Solb = True
            ElseIf KOC > 0 Then
                If Fieldd <= 2 And KOC <= 50 Then '463/2,900/80,
                    Solb = True
                ElseIf Fieldd <= 4 And KOC <= 900 And Sol >= 0.5 Then
                    Solb = True
                ElseIf Fieldd <= 40 And KOC <= 500 And Sol >= 0.5 Then
                    Solb = True
                ElseIf Fieldd <= 40 And KOC <= 900 And Sol >= 2 Then
                    Solb = True
                End If

            End If
            rsPPDBsimple.Fields("RUNF_SEDT").Value = Solb

            Solb = False 'Highly mobile
            ' A missing KOC is -1, so KOC > 0 leaves it out.
            If (KOC > 0 And KOC < 4000) Then Solb = True
            rsPPDBsimple.Fields("MOBL_SOLB").Value = Solb

            Solb = False 'Leaching 
            ' A missing LogP is 9999, so it never counts as low.
            If LogP < 2.7 Then Solb = True
            rsPPDBsimple.Fields("LOW_KOW").Value = Solb

            Solb = False 'Volatilization from soil
            If VP > -4 Then Solb = True
            rsPPDBsimple.Fields("VOLT_SOIL").Value = Solb

            Solb = False 'Volatilization from water
            If Henry > 2 Then Solb = True
            rsPPDBsimple.Fields("VOLT_WATR").Value = Solb

            Solb = False 'persistent in soil
            If Hydrop < 30 Or HLW < 1 Then Solb = True
            rsPPDBsimple.Fields("PERS_SOLB").Value = Solb


            Solb = False 'persistent in sediment
            If HLWD < 30 Then Solb = True
            rsPPDBsimple.Fields("PERS_SEDT").Value = Solb

            rsPPDBsimple.Update()
            rsFate.MoveNext()

            rsEcotox.MoveNext()
        End While
        rsEcotox.Close()
        rsEcotox = Nothing
        ' The handle is reused to search PPDBsimple itself; a dynaset sees the rows added in the
        ' first pass, so metabolites can be looked up by their own PPDBID.
        rsEcotox = MDB.OpenRecordset(strPPDBtableName, DAO.RecordsetTypeEnum.dbOpenDynaset)
        'process metabolites
        rsPPDBsimple.MoveFirst()
        While Not rsPPDBsimple.EOF
            iMetNum = rsPPDBsimple.Fields("MetN").Value
            ' Rows without metabolites are skipped; Continue While needs its own MoveNext, or the
            ' loop would never advance.
            If iMetNum = 0 Then
                rsPPDBsimple.MoveNext()
                Continue While
            Else
                BEA = rsEcotox.Fields("BEA").Value
                BEC = rsEcotox.Fields("BEC").Value
            End If
            For i = 1 To iMetNum
                PPDBID = rsPPDBsimple.Fields("MetID" & i).Value
                ' A metabolite with no PPDBsimple row of its own gets -1 for both benchmarks,
                ' after a message naming its ID.
                rsEcotox.FindFirst("PPDBID=" & PPDBID)
                If rsEcotox.NoMatch Then
                    MsgBox("met no found: id=" & PPDBID)
                    metBEA = -1
                    metBEC = -1
                Else
                    metBEA = rsEcotox.Fields("BEA").Value
                    metBEC = rsEcotox.Fields("BEC").Value
                End If
                rsPPDBsimple.Edit()
                rsPPDBsimple.Fields("MetBEA" & i).Value = metBEA
                rsPPDBsimple.Fields("MetBEC" & i).Value = metBEC
                rsPPDBsimple.Update()
            Next
            rsPPDBsimple.MoveNext()
        End While
        rsPPDBsimple.Close()
        rsPPDBsimple = Nothing
        rsFate.Close()
        rsFate = Nothing
        rsEcotox.Close()
        rsEcotox = Nothing
        MDB.Close()
        MDB = Nothing
    End Sub

    ''' <summary>
    ''' Returns the smallest entry not equal to missing, or missing itself when every entry is
    ''' missing or the list is empty. Example: {-1, 3, 2} with missing -1 gives 2, and {-1, -1}
    ''' gives -1. The flag makes the first real value replace the sentinel instead of being compared
    ''' with it.
    ''' </summary>
    Private Function MinwithMissing(ByVal arrdata As ArrayList, ByVal missing As Double) As Double
        Dim flag As Boolean = False
        Dim curData As Double
        MinwithMissing = missing

        For Each curData In arrdata
            If curData = missing Then
                Continue For
            ElseIf flag = True Then
                MinwithMissing = Math.Min(MinwithMissing, curData)
            Else
                MinwithMissing = curData
                flag = True
            End If
        Next

    End Function


    ''' <summary>
    ''' Returns the field at the given index converted to a string, or NULLvalue when it is null.
    ''' </summary>
    Private Function GetFieldValueString(ByVal rs As DAO.Recordset, ByVal FieldID As Integer, Optional ByVal NULLvalue As String = Nothing) As String
        'return NULLvalue , if field value is null

        If rs.Fields(FieldID).Value Is System.DBNull.Value Then
            Return NULLvalue
        Else
            Return rs.Fields(FieldID).Value
        End If


    End Function

    ''' <summary>
    ''' Converts one field, given by index or name, to a double, taking either a number or one of
    ''' several text forms. Null, "stable"-type words, "&lt;LOD" and unreadable text return
    ''' NULLvalue, while "Rapid", "Very rapid" and "Insoluble" return 0.
    ''' </summary>
    Private Function GetPROPvalue(ByVal rs As DAO.Recordset, ByVal FieldName As Object, Optional ByVal NULLvalue As Double = 9999) As Double
        Dim strVal As String = Nothing
        Dim iKey As Integer = 0, a, b As Double
        a = 0 : b = 0
        If rs.Fields(FieldName).Value Is System.DBNull.Value Then
            Return NULLvalue
        End If
        If IsNumeric(rs.Fields(FieldName).Value) Then
            Return rs.Fields(FieldName).Value
        End If
        'this field is character field
        strVal = rs.Fields(FieldName).Value

        If strVal = "Stable" Or strVal = "Persistent" Or strVal = "Stabe" Or strVal = "Stablle" Then Return NULLvalue
        If strVal = "<LOD" Then Return NULLvalue
        If strVal = "Very rapid" Or strVal = "Rapid" Then Return 0.0#
        If strVal = "Insoluble" Then Return 0.0#


        ' For bounded values the text after the last '>' or '<' is used. For example, ">1000"
        ' gives 1000 and "<0.1" gives 0.1; the inequality itself is dropped.
        iKey = Math.Max(InStrRev(strVal, ">"), InStrRev(strVal, "<"))
        If iKey > 0 Then
            strVal = strVal.Substring(iKey, strVal.Length - iKey)
            If IsNumeric(strVal) Then
                Return CDbl(strVal)
            Else
                Return NULLvalue
            End If

        End If
        ' InStrRev is 1-based, so iKey - 1 characters come before the slash. Example: "10/20" has
        ' iKey 3, so a = "10", b = "20", and the result is 15. If either part is not numeric, the
        ' implicit conversion to Double throws.
        iKey = InStrRev(strVal, "/")
        If iKey > 0 Then
            'x1/x2 = (x1+x2)/2
            a = strVal.Substring(0, iKey - 1)
            b = strVal.Substring(iKey, strVal.Length - iKey)
            Return (a + b) / 2.0#
        End If

        Return NULLvalue

    End Function


End Class
