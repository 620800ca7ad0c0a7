' Form code that merges yearly records, starts the main window and rebuilds a derived chemical
' property table, all through DAO recordsets. On load, the form turns off maintenance menu items
' when it runs from a network location, finds the supporting database, and fills two year boxes
' from the lastPURyear table. PPDBPreProcessing rebuilds PPDBsimple in two passes. The first pass
' reads Fate and Ecotox in step by ID, parses each text property with GetPROPvalue, reduces
' benchmarks with MinwithMissing and sets screening flags. The second pass fills in metabolite
' benchmarks by looking up rows the first pass wrote. The download button calls QueryPUR or
' ImportPUR, depending on which option button is checked.
Imports System.IO
Imports DAO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "General"

    ''' <summary>
    ''' Each year from 1990 through 2011 gets a full scan of pPURurban from its first row, so the
    ''' source is read 22 times. Rows whose year matches are appended to that year's pPUR table with
    ''' site_grp_cat set to 0. Each yearly table must already exist, or OpenRecordset fails partway
    ''' through the loop.
    ''' </summary>
    Private Sub notused_MergeUrbanPUR()
        'merge the urban PUR into the yearly PUR tables
        Dim DBE As New DAO.DBEngine
        Dim DB As DAO.Database

        DB = DBE.OpenDatabase("E:\Work\20120622prioritization\data\data.mdb")
        Dim rs As DAO.Recordset = DB.OpenRecordset("pPURurban", RecordsetTypeEnum.dbOpenDynaset)

        Dim rs_one As DAO.Recordset  'with each year
        Dim year1 As Integer
        For year1 = 1990 To 2011
            rs_one = DB.OpenRecordset("pPUR" & year1, RecordsetTypeEnum.dbOpenDynaset)
            ' Rewinding is required because the previous year's scan left rs at EOF.
            rs.MoveFirst()
            Do Until rs.EOF
                If rs.Fields("year").Value = year1 Then
                    rs_one.AddNew()
                    rs_one.Fields("CHEM_CODE").Value = rs.Fields("CHEM_CODE").Value
                    rs_one.Fields("county_cd").Value = rs.Fields("county_cd").Value
                    rs_one.Fields("month1").Value = rs.Fields("month1").Value
                    rs_one.Fields("site_grp_cat").Value = 0
                    rs_one.Fields("totlbs").Value = rs.Fields("totlbs").Value
                    rs_one.Update()
                End If
                rs.MoveNext()
            Loop

            rs_one.Close()
            rs_one = Nothing
        Next

        rs.Close()
        rs = Nothing

        DB.Close()
        DB = Nothing

        MsgBox("done!")

    End Sub


    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Version = 4

        Me.Text = "Pesticide Prioritization for Surface Water Monitoring, Ver. " & Version

        Dim curdir As String
        curdir = My.Computer.FileSystem.CurrentDirectory & "\"

        Dim isNetworkShare As Boolean = False
        ' A path that starts with a backslash has no drive letter, so it is marked as a network
        ' share before GetDriveInfo is asked about its first character.
        If curdir(0) = "\" Then isNetworkShare = True 'network share drive
        If Not isNetworkShare AndAlso My.Computer.FileSystem.GetDriveInfo(curdir(0)).DriveType = DriveType.Network Then isNetworkShare = True
        If isNetworkShare Then
            Me.UpdateFlowSequenceToolStripMenuItem.Enabled = False
            Me.UpdateSURFToolStripMenuItem.Enabled = False
            Me.PURQueryToolStripMenuItem.Enabled = False
            Me.OptionsToolStripMenuItem.Enabled = False
        End If

        ' The form is shown before LocateDatabase, so the window is already on screen if a file
        ' dialog opens.
        Me.Show()
        LocateDatabase()
        ' Both an empty path and a path to a file that does not exist close the form, and no later
        ' setup runs.
        If Me.PathNameDatabase = "" Or My.Computer.FileSystem.FileExists(Me.PathNameDatabase) = False Then
            MsgBox("Invalid database, please try again.")
            Me.Close()
            Return
        End If

        ' The from-year box defaults to two years before the last PUR year, so 2011 gives 2009.
        YearPUR = TableFun.myGetMDBValue(Me.PathNameDatabase, "lastPURyear", "YEAR1", Nothing)
        Me.txtYearPUR.Text = YearPUR
        Me.txtYearPURfrom.Text = YearPUR - 2

    End Sub

    Private Sub btnCounty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCounty.Click
        County.ShowDialog()
    End Sub

    Private Sub ViewHelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewHelpToolStripMenuItem.Click
        ShellOpen("http://www.docs.example/swpp/priority_manual30.pdf")
    End Sub

    Private Sub chkQueryOnline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkQueryOnline.CheckedChanged
        Me.grpDownloadPUR.Enabled = Me.chkQueryOnline.Checked
    End Sub

    ''' <summary>
    ''' The two option buttons choose between online query and file import; if neither is checked,
    ''' only a message is shown.
    ''' </summary>
    Private Sub btnDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownload.Click
        If Me.obnDownloadPUR.Checked = True Then
            QueryPUR()
        ElseIf Me.obnImportPUR.Checked = True Then
            ImportPUR()
        Else
            MsgBox("Please check the option for downloading or importing.")
        End If
    End Sub

    ''' <summary>
    ''' The first match wins: data.dat, then data.mdb in the current directory, then a fixed
    ''' location, and only then a file dialog.
    ''' </summary>
    Private Sub LocateDatabase()
        If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.CurrentDirectory & "\data.dat") Then
            Me.PathNameDatabase = My.Computer.FileSystem.CurrentDirectory & "\data.dat"
            Return
        End If
        If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.CurrentDirectory & "\data.mdb") Then
            Me.PathNameDatabase = My.Computer.FileSystem.CurrentDirectory & "\data.mdb"
            Return
        End If
        If My.Computer.FileSystem.FileExists("D:\Work\prioritization\data\data.mdb") Then
            Me.PathNameDatabase = "D:\Work\prioritization\data\data.mdb"
            Return
        End If
        Me.PathNameDatabase = SysFun.DialogOpenFile("Supporting database (*.mdb;*.dat)|*.mdb;*.dat", "Database for prioritization")
    End Sub

    ''' <summary>
    ''' chkROW is usable only while at least one of chkAg and chkUrban is checked. It is also
    ''' unchecked when both are cleared.
    ''' </summary>
    Private Sub chkAg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAg.CheckedChanged
        If Me.chkAg.Checked = False And Me.chkUrban.Checked = False Then
            Me.chkROW.Checked = False
            Me.chkROW.Enabled = False
        Else
            Me.chkROW.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' This repeats the chkAg handler, so a change to either box keeps chkROW in step.
    ''' </summary>
    Private Sub chkUrban_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUrban.CheckedChanged
        If Me.chkAg.Checked = False And Me.chkUrban.Checked = False Then
            Me.chkROW.Checked = False
            Me.chkROW.Enabled = False
        Else
            Me.chkROW.Enabled = True
        End If


    End Sub
    ''' <summary>
    ''' The first pass writes one PPDBsimple row per Fate row, including flags. The second pass
    ''' copies each listed metabolite's BEA and BEC from its own row. Because of that, the second
    ''' pass can only run after every row exists.
    ''' </summary>
    Private Sub PPDBPreProcessing()
        'pre-processing the PPDB data
        'output: PPDBsimple table in the PPDB database
        ' 1. fate
        Dim SolDis As Double    'Solubility in water
        Dim KOC As Double   ' Adsorption Coefficient (L/kg)
        Dim Hydro As Double
        Dim Aerobic As Double
        Dim HLWD As Double
        Dim AqPhot As Double
        Dim Henry As Double

        Dim Fieldd, HLW, VP As Double

        ' 2. Ecotox
        Dim ACTL_SOL As Double
        Dim SUBL_SOL As Double
        Dim ACTL_SIM As Double
        Dim SIML_SOL As Double
        Dim ACTL_SED As Double
        Dim SUBL_SED As Double

        Dim LOGP As Double

        Dim BEA, BEC As Double
        Dim Met_BEA, Met_BEC As Double
        Dim QuickDeg, RUNF_SOLB, RUNF_SEDT, MOBL_SOLB, LOW_KOW, VOLT_SOIL, VOLT_WATR, PERS_SOLB, PERS_SEDT As Boolean
        Dim PPDBdbpath As String = "D:\Work\PPDB\ppdb_local_14-03-14.mdb"
        Dim PPDBtablename As String = "PPDBsimple"

        Dim DBE As New DAO.DBEngine
        Dim DBNew As DAO.Database   'output
        Dim rsNew As DAO.Recordset
        Dim rsFate As DAO.Recordset
        Dim rsEcotox As DAO.Recordset
        Dim ppdbid As Integer

        Dim i As Integer


        DBNew = DBE.OpenDatabase(PPDBdbpath)
        ' The table is dropped and recreated, so each run starts from empty and never mixes old
        ' and new rows.
        If IsTableExist(DBNew, PPDBtablename) Then
            DBNew.TableDefs.Delete(PPDBtablename)
        End If


        'define the structure of the table
        Dim fieldnames, fieldtypes As ArrayList
        fieldnames = New ArrayList
        fieldtypes = New ArrayList
        ' fieldnames and fieldtypes are parallel lists, with entry i of one describing entry i of
        ' the other. Add or remove columns in pairs.
        fieldnames.Add("ID") : fieldtypes.Add(DAO.DataTypeEnum.dbLong)
        fieldnames.Add("CHEM_CODE") : fieldtypes.Add(DAO.DataTypeEnum.dbLong)
        fieldnames.Add("CHEMNAME") : fieldtypes.Add(DAO.DataTypeEnum.dbText)
        fieldnames.Add("PPDBID") : fieldtypes.Add(DAO.DataTypeEnum.dbLong)
        fieldnames.Add("PPDBNAME") : fieldtypes.Add(DAO.DataTypeEnum.dbText)
        fieldnames.Add("SOL") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("KOC") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("HYDRO") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("AERO") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("FD") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("HLW") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("HLWD") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("AQPHOT") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("VP") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("HENRY") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("logP") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("BEA") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("BEC") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("QuickDeg") : fieldtypes.Add(DAO.DataTypeEnum.dbBoolean)
        fieldnames.Add("MetN") : fieldtypes.Add(DAO.DataTypeEnum.dbInteger)
        fieldnames.Add("MetID1") : fieldtypes.Add(DAO.DataTypeEnum.dbLong)
        fieldnames.Add("MetName1") : fieldtypes.Add(DAO.DataTypeEnum.dbText)
        fieldnames.Add("MetBEA1") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("MetBEC1") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("MetID2") : fieldtypes.Add(DAO.DataTypeEnum.dbLong)
        fieldnames.Add("MetName2") : fieldtypes.Add(DAO.DataTypeEnum.dbText)
        fieldnames.Add("MetBEA2") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("MetBEC2") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("MetID3") : fieldtypes.Add(DAO.DataTypeEnum.dbLong)
        fieldnames.Add("MetName3") : fieldtypes.Add(DAO.DataTypeEnum.dbText)
        fieldnames.Add("MetBEA3") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("MetBEC3") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("MetID4") : fieldtypes.Add(DAO.DataTypeEnum.dbLong)
        fieldnames.Add("MetName4") : fieldtypes.Add(DAO.DataTypeEnum.dbText)
        fieldnames.Add("MetBEA4") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("MetBEC4") : fieldtypes.Add(DAO.DataTypeEnum.dbDouble)
        fieldnames.Add("RUNF_SOLB") : fieldtypes.Add(DAO.DataTypeEnum.dbBoolean)
        fieldnames.Add("RUNF_SEDT") : fieldtypes.Add(DAO.DataTypeEnum.dbBoolean)
        fieldnames.Add("MOBL_SOLB") : fieldtypes.Add(DAO.DataTypeEnum.dbBoolean)
        fieldnames.Add("LOW_KOW") : fieldtypes.Add(DAO.DataTypeEnum.dbBoolean)
        fieldnames.Add("VOLT_SOIL") : fieldtypes.Add(DAO.DataTypeEnum.dbBoolean)
        fieldnames.Add("VOLT_WATR") : fieldtypes.Add(DAO.DataTypeEnum.dbBoolean)
        fieldnames.Add("PERS_SOLB") : fieldtypes.Add(DAO.DataTypeEnum.dbBoolean)
        fieldnames.Add("PERS_SEDT") : fieldtypes.Add(DAO.DataTypeEnum.dbBoolean)

        myCreateTable(DBNew, "PPDBsimple", fieldnames, fieldtypes, False, Nothing)

        rsNew = DBNew.OpenRecordset(PPDBtablename, RecordsetTypeEnum.dbOpenDynaset)

        ' Both recordsets are ordered by ID so that row n of Fate pairs with row n of Ecotox. A
        ' mismatch only raises a message, and processing continues with the Fate ID.
        rsFate = DBNew.OpenRecordset("select * from Fate order by ID")
        rsEcotox = DBNew.OpenRecordset("select * from Ecotox order by ID")


        ' This is the lookup from PPDB ID to CHEM_CODE and CHEMNAME, searched with FindFirst for
        ' each row.
        Dim rs_pur_id As Recordset = DBNew.OpenRecordset("PUR_PPDB_IDmap", RecordsetTypeEnum.dbOpenDynaset)

        Dim activename As String

        Dim arrdata As New ArrayList

        Do Until rsFate.EOF

            ppdbid = rsFate.Fields("ID").Value
            If ppdbid <> rsEcotox.Fields("ID").Value Then
                MsgBox("fate and ecotox are not consistent by PPDBID")
            End If

            activename = rsFate.Fields("Active").Value
            If activename = "" Then activename = "NoPPDBName"
            If activename = "ethylenethiourea" Then activename = "ethylenethiourea"

            ' Each default puts a missing value on a known side of later tests. A missing KOC of
            ' -1 fails every KOC > 0 test, and a missing half-life of 9999 never counts as short.
            SolDis = GetPROPvalue(rsFate, 3, -1)
            LOGP = GetPROPvalue(rsFate, 21, 9999)
            VP = GetPROPvalue(rsFate, 23, -9999)
            ' The conversion and log10 apply only to positive values. A missing value stays -9999
            ' and a zero stays 0.
            If VP > 0 Then VP = Math.Log10(VP / 133322)
            Henry = GetPROPvalue(rsFate, 25, -9999)
            ' Henry's law constant is kept as its log10; a missing value stays -9999.
            If Henry > 0 Then Henry = Math.Log10(Henry)

            Aerobic = GetPROPvalue(rsFate, 29, 9999)
            Fieldd = GetPROPvalue(rsFate, 35, 9999)
            ' if one of the two parameters is missing.
            If Aerobic = 9999 Then Aerobic = Fieldd
            ' Each value fills in from the other, so if only one is given both match. If both are
            ' missing, both stay 9999.
            If Fieldd = 9999 Then Fieldd = Aerobic

            KOC = GetPROPvalue(rsFate, 41, -1)
            ' The second column is used when the first is null, unparsable or negative.
            If KOC < 0 Then KOC = GetPROPvalue(rsFate, 45, -1)

            AqPhot = GetPROPvalue(rsFate, 50, 9999)
            Hydro = GetPROPvalue(rsFate, 53, 9999)
            HLWD = GetPROPvalue(rsFate, 56, 9999)
            HLW = GetPROPvalue(rsFate, 58, 9999)

            ' Halving turns the -2 default into -1, the same marker MinwithMissing is given below.
            ' The sediment values use -1 directly.
            ACTL_SOL = GetPROPvalue(rsEcotox, 17, -2) / 2
            SUBL_SOL = GetPROPvalue(rsEcotox, 20, -2) / 2
            ACTL_SIM = GetPROPvalue(rsEcotox, 23, -2) / 2
            SIML_SOL = GetPROPvalue(rsEcotox, 26, -2) / 2
            ACTL_SED = GetPROPvalue(rsEcotox, 35, -1)
            SUBL_SED = GetPROPvalue(rsEcotox, 38, -1)

            ' BEA is the acute level in ug/L, BEC is the chronic level in ug/L
            arrdata.Clear()
            arrdata.Add(ACTL_SOL) : arrdata.Add(ACTL_SIM) : arrdata.Add(ACTL_SED)
            ' For example, ACTL_SOL 0.05, ACTL_SIM -1 and ACTL_SED 0.2 give a minimum of 0.05 and
            ' a BEA of 50. If all three are missing, -1 times 1000 gives -1000, which Math.Max
            ' clamps back to -1.
            BEA = Math.Max(MinwithMissing(arrdata, -1) * 1000, -1)    'ug/L
            arrdata.Clear()
            arrdata.Add(SUBL_SOL) : arrdata.Add(SIML_SOL) : arrdata.Add(SUBL_SED)
            BEC = Math.Max(MinwithMissing(arrdata, -1) * 1000, -1)

            '2. store value to new table
            rsNew.AddNew()
            ' With no match, CHEM_CODE and CHEMNAME are left unset on the new row.
            rs_pur_id.FindFirst("PPDBID=" & ppdbid)
            If rs_pur_id.NoMatch = False Then
                rsNew.Fields("CHEM_CODE").Value = rs_pur_id.Fields("CHEM_CODE").Value
                rsNew.Fields("CHEMNAME").Value = rs_pur_id.Fields("CHEMNAME").Value
            End If
            rsNew.Fields("PPDBID").Value = ppdbid
            rsNew.Fields("PPDBNAME").Value = activename

            rsNew.Fields("SOL").Value = SolDis
            rsNew.Fields("KOC").Value = KOC
            rsNew.Fields("HYDRO").Value = Hydro
            rsNew.Fields("AERO").Value = Aerobic
            rsNew.Fields("FD").Value = Fieldd
            rsNew.Fields("HLW").Value = HLW
            rsNew.Fields("HLWD").Value = HLWD
            rsNew.Fields("AQPHOT").Value = AqPhot
            rsNew.Fields("VP").Value = VP
            rsNew.Fields("HENRY").Value = Henry
            rsNew.Fields("logP").Value = LOGP
            rsNew.Fields("BEA").Value = BEA
            rsNew.Fields("BEC").Value = BEC


            ' QuickDeg is true if HYDRO<5, AERO<5, AQPHOT<1, HLW<1 or HLWD<5
            QuickDeg = False
            ' A missing value of 9999 never meets these thresholds, so missing data never makes a
            ' chemical quick-degrading.
            If Hydro < 5 Or Aerobic < 5 Or AqPhot < 1 Or HLW < 1 Or HLWD < 5 Then QuickDeg = True
            rsNew.Fields("QuickDeg").Value = QuickDeg

            ' Slots Met1 ID to Met4 ID are read until the first null or empty one. If Met1 and
            ' Met2 are filled and Met3 is empty, i stops at 3 and MetN is 2. If all four are
            ' filled, i reaches 5 and MetN is 4.
            i = 1
            Do
                If rsFate.Fields("Met" & i & " ID").Value Is DBNull.Value OrElse rsFate.Fields("Met" & i & " ID").Value = "" Then
                    Exit Do
                End If
                rsNew.Fields("MetID" & i).Value = rsFate.Fields("Met" & i & " ID").Value
                rsNew.Fields("MetName" & i).Value = rsFate.Fields("Metabolite " & i).Value
                i = i + 1
            Loop While i <= 4
            rsNew.Fields("MetN").Value = i - 1

            RUNF_SOLB = False
            ' The branches are checked in order. For example, KOC 2000 with Fieldd 0.8 matches the
            ' second branch. A missing KOC of -1 skips the first two branches, and the solubility
            ' test runs only when SolDis is positive.
            If KOC >= 100000 Then
                RUNF_SOLB = True
            ElseIf KOC >= 1000 And Fieldd <= 1 Then
                RUNF_SOLB = True
            ElseIf SolDis > 0 Then
                If SolDis < 0.5 And Fieldd < 35 Then RUNF_SOLB = True
            End If
            rsNew.Fields("RUNF_SOLB").Value = RUNF_SOLB

            RUNF_SEDT = False
            ' Fieldd at or below 1 is enough on its own. Otherwise a positive KOC is required, and
            ' for example Fieldd 3, KOC 600 and SolDis 1 match the third branch. A missing Fieldd
            ' of 9999 matches no branch.
            If Fieldd <= 1 Then
                RUNF_SEDT = True
            ElseIf KOC > 0 Then
                If Fieldd <= 2 And KOC <= 50 Then
                    RUNF_SEDT = True
                ElseIf Fieldd <= 4 And KOC <= 900 And SolDis >= 0.5 Then
                    RUNF_SEDT = True
                ElseIf Fieldd <= 40 And KOC <= 500 And SolDis >= 0.5 Then
                    RUNF_SEDT = True
                ElseIf Fieldd <= 40 And KOC <= 900 And SolDis >= 2 Then
                    RUNF_SEDT = True
                End If
            End If
            rsNew.Fields("RUNF_SEDT").Value = RUNF_SEDT


            MOBL_SOLB = False
            ' The KOC > 0 test keeps a missing KOC of -1 out.
            If KOC > 0 And KOC < 4000 Then MOBL_SOLB = True
            rsNew.Fields("MOBL_SOLB").Value = MOBL_SOLB

            LOW_KOW = False
            ' A missing logP of 9999 leaves LOW_KOW false.
            If LOGP < 2.7 Then LOW_KOW = True
            rsNew.Fields("LOW_KOW").Value = LOW_KOW

            VOLT_SOIL = False
            ' The comparison uses the log-converted VP. A missing value of -9999 leaves the flag
            ' false.
            If VP > -4 Then VOLT_SOIL = True
            rsNew.Fields("VOLT_SOIL").Value = VOLT_SOIL

            VOLT_WATR = False
            ' Henry is a log10 value here, and missing values stay -9999.
            If Henry > 2 Then VOLT_WATR = True
            rsNew.Fields("VOLT_WATR").Value = VOLT_WATR

            PERS_SOLB = False
            ' If both are missing, they stay at 9999, so the flag stays false.
            If Hydro < 30 Or HLW < 1 Then PERS_SOLB = True
            rsNew.Fields("PERS_SOLB").Value = PERS_SOLB

            PERS_SEDT = False
            If HLWD < 30 Then PERS_SEDT = True
            rsNew.Fields("PERS_SEDT").Value = PERS_SEDT
            rsNew.Update()


            ' Both recordsets advance together to keep the ID pairing for the next row.
            rsFate.MoveNext()
            rsEcotox.MoveNext()
        Loop
        rsEcotox.Close()
        rsEcotox = Nothing

        'add the metabolite benchmarks
        rsEcotox = DBNew.OpenRecordset(PPDBtablename, RecordsetTypeEnum.dbOpenDynaset)

        ' Each iteration either moves straight on when MetN is 0, or edits every metabolite slot
        ' and then moves on, so every row is visited once.
        rsNew.MoveFirst()
        Do Until rsNew.EOF
            Dim MetN As Integer = rsNew.Fields("MetN").Value
            Dim ii As Integer   'for met id
            If MetN = 0 Then
                rsNew.MoveNext()
            Else 'find metabolites values
                BEA = rsEcotox.Fields("BEA").Value
                BEC = rsEcotox.Fields("BEC").Value

                For ii = 1 To MetN
                    ppdbid = rsNew.Fields("MetID" & ii).Value
                    ' Metabolite IDs are matched against PPDBID across all rows written by the
                    ' first pass.
                    rsEcotox.FindFirst("PPDBID=" & ppdbid)
                    If rsEcotox.NoMatch Then
                        ' A metabolite missing from the table raises a message and gets -1 for
                        ' both benchmarks, the same missing marker used for BEA and BEC.
                        MsgBox("met no found: id=" & ppdbid)
                        Met_BEA = -1
                        Met_BEC = -1
                    Else
                        Met_BEA = rsEcotox.Fields("BEA").Value
                        Met_BEC = rsEcotox.Fields("BEC").Value
                    End If
                    ' Each slot gets its own Edit and Update on the current row.
                    rsNew.Edit()
                    rsNew.Fields("MetBEA" & ii).Value = Met_BEA
                    rsNew.Fields("MetBEC" & ii).Value = Met_BEC
                    rsNew.Update()
                Next ii
                rsNew.MoveNext()
            End If
        Loop

        rsNew.Close()
        rsNew = Nothing
        rsFate.Close()
        rsFate = Nothing
        rsEcotox.Close()
        rsEcotox = Nothing
        DBNew.Close()
        DBNew = Nothing
    End Sub

    ''' <summary>
    ''' Entries equal to missing are skipped, and zero counts as a real value. For example, [-1, 3,
    ''' 0] with a missing value of -1 returns 0. If every entry is missing, or the list is empty,
    ''' missing itself is returned.
    ''' </summary>
    Private Function MinwithMissing(ByVal arrdata As ArrayList, ByVal missing As Double) As Double
        ' return the min value, normal value is a number including zero, bad value: missing value
        Dim HasMin As Boolean = False
        Dim min As Double = missing
        For Each value As Double In arrdata
            If value = missing Then
            ElseIf HasMin Then
                min = Math.Min(min, value)
            Else
                min = value
                HasMin = True
            End If
        Next
        Return min
    End Function
    ''' <summary>
    ''' A null field gives NULLvalue. Otherwise the field value is returned through implicit
    ''' conversion to String.
    ''' </summary>
    Private Function GetFieldValueString(ByVal rs As Recordset, ByVal FieldID As Integer, Optional NULLvalue As String = Nothing) As String
        If rs.Fields(FieldID).Value Is DBNull.Value Then Return NULLvalue
        Return rs.Fields(FieldID).Value
    End Function
    ''' <summary>
    ''' The checks run in order: null first, then numeric values, then known words, then a leading
    ''' &gt; or &lt; sign, then an "a/b" pair. Any other text gives NULLvalue.
    ''' </summary>
    Private Function GetPROPvalue(ByVal rs As Recordset, ByVal FieldName As Object, Optional NULLvalue As Double = 9999) As Double
        Dim strValue As String = Nothing
        Dim pos As Integer = 0
        Dim value1 As Double = 0
        Dim value2 As Double = 0

        If rs.Fields(FieldName).Value Is DBNull.Value Then Return NULLvalue

        ' Numeric text such as "12.5" is also returned here, so the later parsing sees only
        ' non-numeric strings.
        If IsNumeric(rs.Fields(FieldName).Value) Then Return rs.Fields(FieldName).Value

        strValue = rs.Fields(FieldName).Value
        ' Words for very stable values map to NULLvalue, while rapid or insoluble map to 0.
        If strValue = "Stable" Or strValue = "Persistent" Or strValue = "Stabe" Or strValue = "Stablle" Then Return NULLvalue
        If strValue = "<LOD" Then Return NULLvalue
        If strValue = "Very rapid" Or strValue = "Rapid" Then Return 0
        If strValue = "Insoluble" Then Return 0

        ' For text such as ">1000" or "<0.5", the number after the last > or < is used; other
        ' text after the sign, such as "<0.5 mg/L", maps to NULLvalue.
        pos = Math.Max(InStrRev(strValue, ">"), InStrRev(strValue, "<"))
        If pos > 0 Then
            ' InStrRev is 1-based, so Substring(pos) starts just after the sign. For ">1000", pos
            ' is 1 and the text left is "1000".
            strValue = strValue.Substring(pos, strValue.Length - pos)
            If IsNumeric(strValue) Then
                Return CDbl(strValue)
            Else
                Return NULLvalue
            End If
        End If
        pos = InStrRev(strValue, "/")
        ' For "10/20", pos is 3. Substring(0, 2) gives "10", the text after the slash gives "20",
        ' and the result is their mean, 15.
        If pos > 0 AndAlso IsNumeric(strValue.Substring(0, pos - 1)) AndAlso IsNumeric(strValue.Substring(pos, strValue.Length - pos)) Then
            value1 = CDbl(strValue.Substring(0, pos - 1))
            value2 = CDbl(strValue.Substring(pos, strValue.Length - pos))
            Return (value1 + value2) / 2
        End If

        ' Any other text, such as a range with a dash, gives NULLvalue.
        Return NULLvalue

    End Function


#End Region

End Class
