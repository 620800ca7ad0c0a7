' Prepares tables in a DAO database for the form's analysis. PrepareToxData reduces several
' threshold fields on each PUR_PPDB_IDmap row to one minimum value, a source flag and a rank. The
' Prepare_Upstream variants copy the selected HUC, or that HUC plus the chain of reaches found
' upstream of it, from reach into a freshly built fig table, then accumulate travel hours and
' drainage area. ImportPUR loads a year of text files into a grouped pPUR table, and
' ExportReportMapping writes RQ out as Excel, JSON and an HTML page. The remaining handlers keep
' check boxes, option buttons and group boxes consistent, and results pass between methods through
' form fields such as totHUCs and totDrainArea and through the named tables.
Imports DAO
Imports System.IO
Imports System.Math
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For every row of PUR_PPDB_IDmap, gathers the values that the check boxes select for the
    ''' acute, chronic or both option. It takes their smallest usable value, records which source
    ''' supplied it, and writes toxTemp, flagTemp and rankTemp back into that same row.
    ''' </summary>
    Private Sub PrepareToxData(ByVal dbase As DAO.Database)
        ' A dynaset is used because each row is edited in place as the loop walks it.
        Dim rst As DAO.Recordset = dbase.OpenRecordset("PUR_PPDB_IDmap", DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' STV holds the candidate values for the current row and is cleared at the top of each
        ' pass, so values never carry over between rows.
        Dim STV As New ArrayList()
        Dim minval As Double
        While Not rst.EOF
            STV.Clear()
            Dim Flag As String = Nothing
            ' -1 is the default passed to GetPROPvalue for every field, and the same -1 is passed
            ' to MinwithMissing below; any minimum of 0 or less is later treated as no usable
            ' value.
            Dim BMA As Double = GetPROPvalue(rst, "BMA", -1)
            Dim BMAflag As String = Nothing
            ' A flag is read only when it is not DBNull, so a null flag leaves Nothing instead of
            ' failing the string assignment.
            If rst.Fields("BMAflag").Value IsNot System.DBNull.Value Then
                BMAflag = rst.Fields("BMAflag").Value
            End If
            Dim BMC As Double = GetPROPvalue(rst, "BMC", -1)
            Dim BMCflag As String = Nothing
            If rst.Fields("BMCflag").Value IsNot System.DBNull.Value Then
                BMCflag = rst.Fields("BMCflag").Value
            End If
            Dim BEA As Double = GetPROPvalue(rst, "PPDBBEA", -1)
            Dim BEC As Double = GetPROPvalue(rst, "PPDBBEC", -1)
            Dim DWS As Double = GetPROPvalue(rst, "BMDWS", -1)
            Dim HHA As Double = GetPROPvalue(rst, "BMAH", -1)
            Dim HHC As Double = GetPROPvalue(rst, "BMCH", -1)

            ' In the acute case BEA is only a fallback, added when BMA is -1. chkBE can only be on
            ' while chkBM is on, because chkBM_CheckedChanged keeps the two in step.
            If obnAcute.Checked = True Then
                If chkBM.Checked = True Then
                    STV.Add(BMA)
                End If
                If chkBE.Checked = True Then
                    If BMA = -1 Then
                        STV.Add(BEA)
                    End If
                End If
                If chkDWS.Checked = True Then
                    STV.Add(DWS)
                End If
                If chkHH.Checked = True Then
                    STV.Add(HHA)
                End If
                ' The source is found by comparing the minimum back to each value in a fixed
                ' order, so a tie goes to BMA, then BEA, then DWS, with HHA reached through the
                ' Else. For example, BMA 4, DWS 4, HHA 9 gives BMAflag, while BMA -1, BEA 2, DWS 6
                ' gives P.
                minval = MinwithMissing(STV, -1)
                If minval > 0 Then
                    If minval = BMA Then
                        Flag = BMAflag
                    ElseIf minval = BEA Then
                        Flag = "P"
                    ElseIf minval = DWS Then
                        Flag = "D"
                    Else
                        Flag = "H"
                    End If
                End If
            End If

            ' The chronic case mirrors the acute one using BMC, BEC and HHC; DWS is shared by both
            ' cases.
            If obnChronic.Checked = True Then
                If chkBM.Checked = True Then
                    STV.Add(BMC)
                End If
                If chkBE.Checked = True Then
                    If BMC = -1 Then
                        STV.Add(BEC)
                    End If
                End If
                If chkDWS.Checked = True Then
                    STV.Add(DWS)
                End If
                If chkHH.Checked = True Then
                    STV.Add(HHC)
                End If
                minval = MinwithMissing(STV, -1)
                If minval > 0 Then
                    If minval = BMC Then
                        Flag = BMCflag
                    ElseIf minval = BEC Then
                        Flag = "P"
                    ElseIf minval = DWS Then
                        Flag = "D"
                    Else
                        Flag = "H"
                    End If
                End If
            End If

            ' The both case pools acute and chronic values into one list, so the lowest of all of
            ' them wins. BEA and BEC are each added only when their own BM value is -1.
            If obnBoth.Checked = True Then
                If chkBM.Checked = True Then
                    STV.Add(BMA)
                    STV.Add(BMC)
                End If
                If chkBE.Checked = True Then
                    If BMA = -1 Then
                        STV.Add(BEA)
                    End If
                    If BMC = -1 Then
                        STV.Add(BEC)
                    End If
                End If
                If chkDWS.Checked = True Then
                    STV.Add(DWS)
                End If
                If chkHH.Checked = True Then
                    STV.Add(HHA)
                    STV.Add(HHC)
                End If
                minval = MinwithMissing(STV, -1)
                ' BMA is tested before BMC, so equal values report BMAflag. BEA and BEC share the
                ' flag P.
                If minval > 0 Then
                    If minval = BMA Then
                        Flag = BMAflag
                    ElseIf minval = BMC Then
                        Flag = BMCflag
                    ElseIf minval = BEA Or minval = BEC Then
                        Flag = "P"
                    ElseIf minval = DWS Then
                        Flag = "D"
                    Else
                        Flag = "H"
                    End If
                End If
            End If

            Dim tempRank As Integer
            ' With no usable minimum, the row stores 0 with no flag and rank 0.
            If minval <= 0 Then
                minval = 0
                Flag = Nothing
                tempRank = 0
            Else
                ' Rank drops one step for each tenfold rise in the minimum and is clamped to 1..8.
                ' For example, 0.05 gives Floor(5 + 1.30) = 6 and 1000 gives 2. A value of 1e6
                ' gives -1, which is raised to 1, and 1e-4 gives 9, which is cut to 8.
                tempRank = Floor(5 - Log10(minval))
                tempRank = Math.Max(tempRank, 1)
                tempRank = Math.Min(tempRank, 8)
            End If

            ' Edit and Update must complete before MoveNext, because moving off a row in DAO
            ' without Update discards the pending edit.
            rst.Edit()
            rst.Fields("toxTemp").Value = minval
            rst.Fields("flagTemp").Value = Flag
            rst.Fields("rankTemp").Value = tempRank
            rst.Update()
            rst.MoveNext()
        End While
        rst.Close()
        rst = Nothing
    End Sub

    ''' <summary>
    ''' Builds fig from reach for the HUC in txtHUC12. Without chkMainstream this is just that HUC.
    ''' With it, the table also holds the reaches traced upstream by FLOWSEQ and TOHUC. Cumulative
    ''' travel hours are then written into fig and its area is summed into totDrainArea.
    ''' </summary>
    Private Sub Prepare_Upstream(ByVal dbase As DAO.Database)
        Dim HUC12 As String = txtHUC12.Text
        Dim totNHUCs, iset, upstreamSeq As Integer
        Dim rst As DAO.Recordset
        Dim MaxTime() As Single
        Dim sqlCmd As String = " HUC"
        If chkMainstream.Checked = False Then
            ' Single quotes are doubled so that a quote typed in the text box stays inside the SQL
            ' literal.
            sqlCmd &= "='" & HUC12.Replace("'", "''") & "'"
        Else
            totNHUCs = totHUCs
            ' An array declared with upper bound totNHUCs has totNHUCs + 1 slots; the list uses
            ' 1..iset and leaves slot 0 empty.
            Dim upstreamHUCs(totNHUCs) As String
            upstreamSeq = TableFun.myGetMDBValue(dbase, "reach", "FLOWSEQ", "HUC='" & HUC12.Replace("'", "''") & "'")
            ' Reaches with a lower FLOWSEQ than the selected HUC, visited from highest to lowest,
            ' are the candidates for lying upstream of it.
            rst = dbase.OpenRecordset("select * from reach where FLOWSEQ<" & upstreamSeq & " order by FLOWSEQ desc")

            iset = 1
            upstreamHUCs(iset) = HUC12

            ' A candidate is kept when its TOHUC is already in the list, and the walk stops at the
            ' first candidate that drains elsewhere. For example, with selected HUC A, row B
            ' (TOHUC A) and then row C (TOHUC B) are added, and a row whose TOHUC is Z ends the
            ' search.
            While rst.EOF = False
                Dim downstreamHUC As String = rst.Fields("TOHUC").Value
                Dim i As Integer
                For i = 1 To iset
                    If downstreamHUC = upstreamHUCs(i) Then Exit For
                Next
                ' When the For loop runs to the end without Exit For, i is left at iset + 1, which
                ' is how a miss is detected.
                If i > iset Then
                    Exit While
                Else
                    iset += 1
                    upstreamHUCs(iset) = rst.Fields("HUC").Value
                    rst.MoveNext()
                End If
            End While
            rst.Close()

            sqlCmd &= " in ("
            For i As Integer = 1 To iset
                sqlCmd &= "'" & upstreamHUCs(i).Replace("'", "''") & "',"
            Next
            ' Drops the trailing comma, giving a clause such as HUC in ('A','B','C').
            sqlCmd = sqlCmd.Substring(0, sqlCmd.Length - 1) & ")"
        End If

        ' fig is dropped first because SELECT INTO cannot create a table that already exists.
        If TableFun.IsTableExist(dbase, "fig") Then dbase.TableDefs.Delete("fig")
        dbase.Execute("select * into fig from reach where " & sqlCmd)

        ' Descending FLOWSEQ puts the selected reach first, so each downstream row is handled
        ' before the rows that drain into it.
        rst = dbase.OpenRecordset("select * from fig order by FLOWSEQ desc")
        totNHUCs = totHUCs
        Dim NodalSequence(totNHUCs, 1) As Integer
        Dim Index_From, Index_To As Integer
        ' MaxTime is indexed by node number, so every FROM_NODE and TO_NODE in fig must fall
        ' within 0..totHUCs.
        ReDim MaxTime(totNHUCs)
        totDrainArea = 0

        iset = 1
        While rst.EOF = False
            NodalSequence(iset, 1) = rst.Fields("FROM_NODE").Value
            NodalSequence(iset, 0) = rst.Fields("TO_NODE").Value
            Index_From = rst.Fields("FROM_NODE").Value
            Index_To = rst.Fields("TO_NODE").Value
            ' The first row starts at 0 hours. Every later row adds its own maxTravelHr to the
            ' total already stored for its TO_NODE. For example, node 5 gets 0, a reach from 7 to
            ' 5 with 3 hours gets 3, and a reach from 9 to 7 with 2 hours gets 5.
            If iset = 1 Then
                MaxTime(Index_From) = 0
            Else
                MaxTime(Index_From) = rst.Fields("maxTravelHr").Value + MaxTime(Index_To)
            End If
            ' The cumulative hours overwrite maxTravelHr only in fig, which is a copy, so reach
            ' keeps its per-reach values.
            rst.Edit()
            rst.Fields("maxTravelHr").Value = MaxTime(Index_From)
            rst.Update()
            ' totDrainArea was reset above, so it ends as the total areakm2 of all fig rows.
            totDrainArea += rst.Fields("areakm2").Value
            iset = iset + 1
            rst.MoveNext()
        End While
        rst.Close()
        rst = Nothing
    End Sub

    ''' <summary>
    ''' Produces the same fig table as Prepare_Upstream, but first turns the HUC into its FROM_NODE
    ''' and traces the upstream chain by node numbers through TO_NODE. The IN list therefore holds
    ''' integers and needs no quoting.
    ''' </summary>
    Private Sub Prepare_Upstream2(ByVal dbase As DAO.Database)
        Dim HUC12 As String = txtHUC12.Text
        Dim UpstreamNode As Integer = TableFun.myGetMDBValue(dbase, "Reach", "FROM_NODE", "HUC='" & HUC12.Replace("'", "''") & "'")

        Dim totNHUCs, iset, upstreamSeq As Integer
        Dim rst As DAO.Recordset
        Dim MaxTime() As Single
        Dim sqlCmd As String = " FROM_NODE"
        If chkMainstream.Checked = False Then
            sqlCmd &= "=" & UpstreamNode
        Else
            totNHUCs = totHUCs
            Dim upstreamNodes(totNHUCs) As Integer
            upstreamSeq = TableFun.myGetMDBValue(dbase, "reach", "FLOWSEQ", "FROM_NODE=" & UpstreamNode)
            rst = dbase.OpenRecordset("select * from reach where FLOWSEQ<" & upstreamSeq & " order by FLOWSEQ desc")

            iset = 1
            upstreamNodes(iset) = UpstreamNode

            While rst.EOF = False
                Dim downstreamID As Integer = rst.Fields("TO_NODE").Value
                'check if the downstream node is already in the list
                '      if it is, add the upstream node into the list
                '      if not, finish the search
                Dim i As Integer
                For i = 1 To iset
                    If downstreamID = upstreamNodes(i) Then Exit For
                Next
                If i > iset Then ' the downstream is not included in the list
                    Exit While
                Else
                    iset += 1
                    upstreamNodes(iset) = rst.Fields("FROM_NODE").Value
                    rst.MoveNext()
                End If
            End While
            rst.Close()

            sqlCmd &= " in ("
            For i As Integer = 1 To iset
                sqlCmd &= upstreamNodes(i) & ","
            Next
            ' Gives a clause such as FROM_NODE in (12,15,20).
            sqlCmd = sqlCmd.Substring(0, sqlCmd.Length - 1) & ")"
        End If

        If TableFun.IsTableExist(dbase, "fig") Then dbase.TableDefs.Delete("fig")
        dbase.Execute("select * into fig from reach where " & sqlCmd)

        ' As in Prepare_Upstream, hours accumulate from the first row toward upstream rows through
        ' the node-indexed MaxTime array.
        rst = dbase.OpenRecordset("select * from fig order by FLOWSEQ desc")
        totNHUCs = totHUCs
        Dim NodalSequence(totNHUCs, 1) As Integer
        Dim Index_From, Index_To As Integer
        ReDim MaxTime(totNHUCs)
        totDrainArea = 0

        iset = 1
        While rst.EOF = False
            NodalSequence(iset, 1) = rst.Fields("FROM_NODE").Value
            NodalSequence(iset, 0) = rst.Fields("TO_NODE").Value
            Index_From = rst.Fields("FROM_NODE").Value
            Index_To = rst.Fields("TO_NODE").Value
            If iset = 1 Then
                MaxTime(Index_From) = 0
            Else
                MaxTime(Index_From) = rst.Fields("maxTravelHr").Value + MaxTime(Index_To)
            End If
            rst.Edit()
            rst.Fields("maxTravelHr").Value = MaxTime(Index_From)
            rst.Update()
            totDrainArea += rst.Fields("areakm2").Value
            iset = iset + 1
            rst.MoveNext()
        End While
        rst.Close()
        rst = Nothing
    End Sub


    ''' <summary>
    ''' Builds fig like Prepare_Upstream, but finds the upstream set by loading the whole Reach
    ''' table into arrays and calling SysFun.Upstreams4SingleSubbasin. It accumulates travel hours
    ''' by row position rather than by node number.
    ''' </summary>
    Private Sub Prepare_Upstream_old(ByVal dbase As DAO.Database)
        Dim HUC12 As String = txtHUC12.Text
        Dim totNHUCs, i, iset As Integer
        Dim rst As DAO.Recordset
        Dim MaxTime() As Single
        Dim sqlCmd As String = " HUC"
        If chkMainstream.Checked = False Then
            sqlCmd &= "='" & HUC12.Replace("'", "''") & "'"
            totNHUCs = 1
        Else
            totNHUCs = totHUCs
            Dim NodalInfo(totNHUCs, 2) As Integer
            Dim HUCSet(totNHUCs) As String

            ' Row k of Reach goes into slot k of both NodalInfo (column 1 FROM_NODE, column 0
            ' TO_NODE) and HUCSet, so one index serves both arrays. The table must not hold more
            ' than totHUCs rows.
            rst = dbase.OpenRecordset("Reach", DAO.RecordsetTypeEnum.dbOpenDynaset)
            iset = 1
            While rst.EOF = False
                NodalInfo(iset, 1) = rst.Fields("FROM_NODE").Value
                NodalInfo(iset, 0) = rst.Fields("TO_NODE").Value
                HUCSet(iset) = rst.Fields("HUC").Value
                iset = iset + 1
                rst.MoveNext()
            End While

            Dim iprimary As Integer = SysFun.findindex(HUCSet, HUC12)

            Dim upstreamNodes() As Integer
            ' As the loop below reads it, the returned array holds its count in element 0 and
            ' HUCSet indices in elements 1..count.
            upstreamNodes = SysFun.Upstreams4SingleSubbasin(iprimary, totNHUCs, NodalInfo)

            totNHUCs = upstreamNodes(0)
            sqlCmd &= " in ("
            For i = 1 To totNHUCs
                sqlCmd &= "'" & HUCSet(upstreamNodes(i)) & "',"
            Next
            sqlCmd = sqlCmd.Substring(0, sqlCmd.Length - 1) & ")"

        End If

        If TableFun.IsTableExist(dbase, "fig") Then dbase.TableDefs.Delete("fig")
        dbase.Execute("select * into fig from reach where " & sqlCmd)

        rst = dbase.OpenRecordset("select * from fig order by FLOWSEQ desc")
        ' A dynaset counts only the rows visited, so MoveLast comes first.
        rst.MoveLast()
        totNHUCs = rst.RecordCount
        rst.MoveFirst()
        ' Here NodalSequence and MaxTime are indexed by row position in fig, not by node.
        Dim NodalSequence(totNHUCs, 2) As Integer
        ReDim MaxTime(totNHUCs)
        totDrainArea = 0

        iset = 1
        While rst.EOF = False
            NodalSequence(iset, 1) = rst.Fields("FROM_NODE").Value
            NodalSequence(iset, 0) = rst.Fields("TO_NODE").Value
            MaxTime(iset) = rst.Fields("maxTravelHr").Value
            ' Area is summed only while obnWatershed is checked; otherwise totDrainArea stays 0.
            If obnWatershed.Checked = True Then
                totDrainArea += rst.Fields("areakm2").Value
            End If
            iset = iset + 1
            rst.MoveNext()
        End While

        ' Each row after the first adds the total of the row whose FROM_NODE equals its TO_NODE.
        ' Because rows come in descending FLOWSEQ, that row normally comes earlier and is already
        ' totalled. For example, row 2 with 3 hours draining into row 1 gets 3, and row 3 with 2
        ' hours draining into row 2 gets 5.
        MaxTime(1) = 0
        For iset = 2 To totNHUCs
            Dim NodeID As Integer = NodalSequence(iset, 0)
            For i = 1 To totNHUCs
                If NodalSequence(i, 1) = NodeID Then Exit For
            Next
            ' When no match is found, i ends at totNHUCs + 1; the row then keeps only its own
            ' hours and a message names the node.
            If i <= totNHUCs Then
                MaxTime(iset) += MaxTime(i)
            Else
                MsgBox("downstream not found, from_node=" & NodeID)
            End If
        Next

        ' The write-back pass goes by position, so it relies on the recordset returning rows in
        ' the same order after MoveFirst.
        rst.MoveFirst()
        iset = 1
        While rst.EOF = False
            rst.Edit()
            rst.Fields("maxTravelHr").Value = MaxTime(iset)
            rst.Update()
            iset = iset + 1
            rst.MoveNext()
        End While
        rst.Close()
        rst = Nothing
    End Sub

    ''' <summary>
    ''' Each list position sets a fixed HUC code and whether the mainstream trace is used, and
    ''' several positions share a code. SelectedIndex -1, meaning nothing is selected, or any
    ''' position above 15 falls to the message.
    ''' </summary>
    Private Sub cbxSite_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSite.SelectedIndexChanged
        Select Case cbxSite.SelectedIndex
            Case 0
                txtHUC12.Text = "180600051509" : chkMainstream.Checked = True
            Case 1
                txtHUC12.Text = "180600051505" : chkMainstream.Checked = True
            Case 2
                txtHUC12.Text = "180600051506" : chkMainstream.Checked = False
            Case 3
                txtHUC12.Text = "180600080503" : chkMainstream.Checked = True
            Case 4 To 6
                txtHUC12.Text = "180600051509" : chkMainstream.Checked = False
            Case 7 To 8
                txtHUC12.Text = "180600020804" : chkMainstream.Checked = False
            Case 9 To 10
                txtHUC12.Text = "180600020805" : chkMainstream.Checked = False
            Case 11
                txtHUC12.Text = "180600150301" : chkMainstream.Checked = False
            Case 12
                txtHUC12.Text = "180600150103" : chkMainstream.Checked = True
            Case 13
                txtHUC12.Text = "180600060704" : chkMainstream.Checked = False
            Case 14 To 15
                txtHUC12.Text = "180600080503" : chkMainstream.Checked = False
            Case Else
                MsgBox("Not defined!")
        End Select

    End Sub

    ''' <summary>
    ''' The manual site fields are usable only while this option is selected.
    ''' </summary>
    Private Sub obnManualSite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles obnManualSite.CheckedChanged
        grpSiteInfo.Enabled = obnManualSite.Checked
    End Sub

    Private Sub obnPredefinedSite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles obnPredefinedSite.CheckedChanged
        cbxSite.Enabled = obnPredefinedSite.Checked
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        PPDBPreProcessing()
    End Sub

    ''' <summary>
    ''' Loads a year of PUR text files from a chosen folder into a staging table, aggregates them
    ''' into pPUR plus the year, and then drops the staging table. Each normal return path after the
    ''' database is opened closes it.
    ''' </summary>
    Private Sub ImportPUR()
        ' In VB a string compared with Nothing is equal when it is empty, so an empty box fails
        ' this test just as non-numeric text does.
        If txtYearPUR2Download.Text = Nothing OrElse Not IsNumeric(txtYearPUR2Download.Text) Then
            MsgBox("Please specify a year of PUR data for downloading.")
            Exit Sub
        Else

            Dim year As Integer = txtYearPUR2Download.Text

            Dim tblPUR As String = "pPUR" & year
            ' Takes the third and fourth characters of the year, so 2015 gives udc15. The year
            ' needs at least four digits, or Substring throws.
            Dim nfolder As String = "udc" & year.ToString.Substring(2, 2)

            Dim DBE As DAO.DBEngine = New DAO.DBEngine
            Dim dbase As Database = DBE.OpenDatabase(PathNameDatabase)
            If TableFun.IsTableExist(dbase, tblPUR) Then
                Dim msg As String = "PUR data of year" & year & " has already existed in the database." & vbCr
                msg &= "It's downloaded at " & TableFun.ReturnDateCreated(dbase, tblPUR) & "." & vbCr
                msg &= "Do you want to update it?"

                Dim ans As MsgBoxResult = MsgBox(msg, MsgBoxStyle.YesNo)
                ' Yes drops the old table so SELECT INTO can recreate it; No closes the database
                ' and jumps past the import.
                If ans = vbYes Then
                    dbase.Execute("drop table " & tblPUR)
                Else
                    dbase.Close()
                    GoTo quitpoint
                End If
            End If

            Dim strFolder As String = SysFun.myOpenFolderDialog("Locate the folder with unzipped PUR data...")
            If strFolder = Nothing Then dbase.Close() : Exit Sub
            ' Adds a trailing backslash if missing, so file names can be appended directly.
            If strFolder.Substring(strFolder.Length - 1, 1) <> "\" Then strFolder &= "\"

            ' The file nfolder_27.txt serves as the check that the folder holds this year's files.
            Dim strName As String = nfolder & "_27.txt"
            Dim exists As Boolean = My.Computer.FileSystem.FileExists(strFolder & strName)
            If Not exists Then
                strName = "The located folder does not include valid data files such as: " & strName & "Please verify the directory path and the year for PUR data importing."
                MsgBox(strName, MsgBoxStyle.OkCancel)
                dbase.Close()
                Exit Sub
            Else
                MsgBox("It takes up to 5 minutes for PUR query. " & vbCr & "Please wait to be notified when the process is done.")
            End If

            ' The staging table is dropped so that the first import starts it afresh.
            If TableFun.IsTableExist(dbase, nfolder) Then dbase.Execute("drop table " & nfolder)
            Dim ntype As Integer
            Dim firsttable As Boolean = True
            ' File numbers 1 to 58 are zero-padded to two digits, as in udc15_01 through udc15_58,
            ' and missing numbers are skipped. Every file is passed the same staging table name,
            ' and firsttable is True only for the first file actually imported.
            For ntype = 1 To 58
                strName = nfolder & "_"
                If ntype < 10 Then strName &= "0"
                strName &= ntype.ToString
                exists = My.Computer.FileSystem.FileExists(strFolder & strName & ".txt")
                If Not exists Then Continue For
                TableFun.myImportTablefromCSV(dbase, nfolder, firsttable, strFolder, strName, "txt")

                If firsttable Then firsttable = False

            Next

            ' Sums lbs_chm_used per chemical, site, product, county and month of applic_dt. A
            ' location key built by joining the six base-line, township, range and section fields
            ' is also part of the grouping.
            strName = "SELECT chem_code, site_code,prodno,county_cd, month(applic_dt) AS month1, sum(lbs_chm_used) AS totlbs,"
            strName &= "(base_ln_mer & township & tship_dir & range & range_dir & section) AS mtrs"
            strName &= " INTO " & tblPUR & " FROM " & nfolder & " WHERE "
            ' Keeps site_code 150 to 40000 or 40008 only when unit_treated is 'A', keeps site
            ' codes 10, 30 and 40 whatever the unit, and requires positive chem_code and
            ' lbs_prd_used.
            strName &= " ((((site_code between 150 and 40000) or site_code=40008) and unit_treated='A') or site_code in (10,30,40)) "
            strName &= " and chem_code>0 and lbs_prd_used>0 "
            strName &= "GROUP BY chem_code, site_code, prodno, county_cd, month(applic_dt), (base_ln_mer & township & tship_dir & range & range_dir & section)"
            dbase.Execute(strName)
            dbase.Execute("drop table " & nfolder)
            MsgBox("PUR data of year " & year & " has been imported.")
            dbase.Close()
            dbase = Nothing
quitpoint:
        End If
    End Sub

    ''' <summary>
    ''' Exports table RQ three ways into the current directory: an Excel sheet through Jet, a JSON
    ''' array of name/value pairs for one chemical, and an HTML page linking both. The page is then
    ''' opened through the shell.
    ''' </summary>
    Private Sub ExportReportMapping(ByVal dbase As DAO.Database, ByVal CHEM_CODE As Integer)
        Dim strFolder As String = My.Computer.FileSystem.CurrentDirectory & "\"

        '//Export Mapping Index in Excel format
        Dim exists As Boolean = My.Computer.FileSystem.FileExists(strFolder & "MappingIndex.xls")
        ' The old workbook is removed so that SELECT INTO writes into a new one.
        If exists = True Then
            My.Computer.FileSystem.DeleteFile(strFolder & "MappingIndex.xls")
        End If
        dbase.Execute("SELECT * INTO [Excel 8.0;HDR=Yes;DATABASE=MappingIndex.xls].[MappingIndex] FROM [RQ]")

        '//Export Mapping Index in JSON format
        Dim strJSON As String = "priority_index.json"
        Dim sw As New StreamWriter(strFolder & strJSON)
        Dim data As String, huc_name As String

        Dim SortedRQ As Single
        sw.WriteLine("[")
        Dim rstRQ As DAO.Recordset = dbase.OpenRecordset("RQ", DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Reads exactly totHUCs rows of RQ in recordset order, so RQ must hold at least that many
        ' rows.
        For i As Integer = 1 To totHUCs
            ' If reading HUCNAME throws, for example when RQ has no such field, the HUC field
            ' supplies the name instead.
            Try
                huc_name = rstRQ.Fields("HUCNAME").Value
            Catch ex As Exception
                huc_name = rstRQ.Fields("HUC").Value
            End Try

            ' The value column name is built from the chemical code, so CHEM_CODE 123 reads the
            ' field c123acc.
            SortedRQ = rstRQ.Fields("c" & CHEM_CODE & "acc").Value

            data = "{""name"": """ & huc_name & """, ""value"": " & SortedRQ & "}"

            ' Every entry except the last gets a trailing comma, which keeps the array valid JSON.
            If i < totHUCs Then data &= ","
            sw.WriteLine(data)
            rstRQ.MoveNext()
        Next

        sw.WriteLine("]")
        rstRQ.Close()
        rstRQ = Nothing
        sw.Close()

        Dim strHTML As String = "Prioritization.htm"
        exists = My.Computer.FileSystem.FileExists(strFolder & strHTML)
        If exists Then My.Computer.FileSystem.DeleteFile(strFolder & strHTML)

        sw = New StreamWriter(strFolder & strHTML)
        sw.WriteLine("<html>")
        sw.WriteLine("<body>")
        sw.WriteLine("<br>Click <a href='MappingIndex.xls'>here</a> to download the Priority Mapping Index.")
        sw.WriteLine("<br>Click <a href='priority_index.json'>here</a> to download the Priority Mapping Index in JSON format, for mainstram only.")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.Close()
        sw = Nothing

        Dim pro As New Process()
        Dim inf As New ProcessStartInfo(strFolder & strHTML)
        ' With UseShellExecute, the page opens in whatever program the system associates with .htm
        ' files.
        inf.UseShellExecute = True
        inf.WindowStyle = ProcessWindowStyle.Normal
        pro.StartInfo = inf
        pro.Start()
    End Sub

    ''' <summary>
    ''' The site analysis group is enabled only while this box is checked.
    ''' </summary>
    Private Sub chkMONICOUNTY_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMONICOUNTY.CheckedChanged
        grpSiteAnalysis.Enabled = chkMONICOUNTY.Checked
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DataProcessing_Benchmark()
    End Sub

    ''' <summary>
    ''' Has the same body as btnCheckData_Click_1, which carries the Handles clause for
    ''' btnCheckData.
    ''' </summary>
    Private Sub btnCheckData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strLine As String = Nothing
        Dim PURSufficient As Boolean = False
        PURsummary(strLine, PURSufficient)
        MsgBox(strLine)
    End Sub

    ''' <summary>
    ''' Lists every pPUR table in the database into strLine. When YearPUR is set, it also reports
    ''' through blnPURSufficient whether each of the Years years ending at YearPUR has its own
    ''' table.
    ''' </summary>
    Private Sub PURsummary(ByRef strLine As String, ByRef blnPURSufficient As Boolean)
        Dim dbe As New DAO.DBEngine
        Dim dab As DAO.Database = dbe.OpenDatabase(PathNameDatabase)
        Dim PURcollection As New ArrayList()
        Dim todatatime As Boolean
        Dim tblName As String, i, pYear, ncollection As Integer

        strLine = "The following PUR datasets are pre-downloaded:" & vbCr & vbCr
        ncollection = 0
        For i = 0 To dab.TableDefs.Count - 1
            tblName = dab.TableDefs(i).Name
            ' Only names exactly eight characters long that start with pPUR are counted, so
            ' pPUR2015 is read as year 2015 and other tables are ignored.
            If tblName.Length = 8 AndAlso tblName.Substring(0, 4) = "pPUR" Then
                ncollection += 1
                pYear = tblName.Substring(4, 4)
                PURcollection.Add(pYear)
                strLine &= "[" & ncollection & "] PUR data for year " & pYear & ", downloaded on " & TableFun.ReturnDateCreated(dab, tblName) & vbCr

            End If
        Next

        ' With no matching tables, the whole list text is replaced by this message.
        If ncollection = 0 Then strLine = "No PUR datasets are available. Please download/import data before conducting prioritization."

        dab.Close()
        dab = Nothing
        ' When YearPUR is 0, the flag is left as the caller passed it.
        If YearPUR = 0 Then
            Exit Sub
        Else
            blnPURSufficient = True
            If ncollection = 0 Then
                blnPURSufficient = False
            Else
                ' Checks years counting down; for example, YearPUR 2015 with Years 3 tests 2015,
                ' 2014 and 2013. The first missing year sets the flag False and stops the loop.
                ' With Years of 0 or less the loop runs zero times and the flag stays True.
                For i = YearPUR To YearPUR - Years + 1 Step -1
                    todatatime = False
                    For Each pYear In PURcollection
                        If pYear = i Then
                            todatatime = True
                            Exit For
                        End If
                    Next
                    If todatatime = False Then
                        blnPURSufficient = False
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' The chemical-code group for mapping is enabled only while this option is selected.
    ''' </summary>
    Private Sub obnMapping_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles obnMapping.CheckedChanged
        grpCHEMCODE4Mapping.Enabled = obnMapping.Checked
    End Sub

    Private Sub obnWatershed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles obnWatershed.CheckedChanged
        grpWatershedInfo.Enabled = obnWatershed.Checked
    End Sub

    Private Sub obnCatchment_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles obnCatchment.CheckedChanged
        grpCatchment.Enabled = obnCatchment.Checked
    End Sub

    ''' <summary>
    ''' An empty file name ends the handler. Choosing a file also switches the catchment choice to
    ''' manual.
    ''' </summary>
    Private Sub btnOpenCatchment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenCatchment.Click
        Dim strFilename As String = SysFun.DialogOpenFile("Text file (*.txt)|*.txt", "List of Sections")
        If strFilename = "" Then Exit Sub
        txtCatchmentFilePathName.Text = strFilename
        obnManualCatchment.Checked = True
    End Sub

    ''' <summary>
    ''' Picking a catchment from the list also selects the predefined-catchment option.
    ''' </summary>
    Private Sub cbxCatchment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxCatchment.SelectedIndexChanged
        obnPredefinedCatchment.Checked = True
    End Sub

    ''' <summary>
    ''' Unchecking disables and clears the three option buttons. Clearing one that was checked
    ''' raises its CheckedChanged handler, which disables its group box.
    ''' </summary>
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

    ''' <summary>
    ''' Only the summary text is shown here; the sufficiency flag is not read.
    ''' </summary>
    Private Sub btnCheckData_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckData.Click
        Dim strLine As String = Nothing
        Dim PURSufficient As Boolean = False
        PURsummary(strLine, PURSufficient)
        MsgBox(strLine)
    End Sub

    ''' <summary>
    ''' BE follows BM, so it can only be on while BM is on. This matches PrepareToxData, which uses
    ''' BE values only as a fallback when a BM value is -1.
    ''' </summary>
    Private Sub chkBM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBM.CheckedChanged
        chkBE.Enabled = chkBM.Checked
        chkBE.Checked = chkBM.Checked
    End Sub

    ''' <summary>
    ''' A custom site-code list excludes the Ag, Urban and ROW boxes. Checking it clears and locks
    ''' those three, while unchecking unlocks them but does not re-check them.
    ''' </summary>
    Private Sub chkSiteCodes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSiteCodes.CheckedChanged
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

End Class
