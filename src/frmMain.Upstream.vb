' Builds a working table named fig from HUC12 records for a chosen outlet, imports PUR text files
' into yearly tables, and writes the priority index outputs, alongside several form event
' handlers. Prepare_Upstream starts at the outlet and walks HUC12 in descending FLOWSEQ, keeping
' each record that drains into one already kept. The Prepare_* procedures copy the selected rows
' into fig, rewrite maxTravelHr as the accumulated time to the outlet, and sum totDrainArea.
' ImportPUR and PURsummary share the database at PathNameDatabase: ImportPUR creates pPUR<year>
' tables, and PURsummary lists them and checks that the years implied by YearPUR and Years are
' present. The HUC text box and the mainstream check box, set by cbxSite or by hand, decide which
' records the Prepare_* procedures select.
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills fig either from the single HUC in txtHUC12 or, with chkMainstream checked, from that
    ''' HUC plus the records chained below it through TOHUC. It then accumulates travel time and
    ''' drainage area over fig, linking records by FROM_NODE and TO_NODE.
    ''' </summary>
    Private Sub Prepare_Upstream_old2(ByVal dbase As DAO.Database)
        Dim HUClocal As String, SQL As String
        Dim FLOWSEQ_outlet As Integer, FROM_NODE As Integer, TO_NODE As Integer, FLOWSEQ As Integer
        Dim rs1 As DAO.Recordset
        Dim totlen As Integer
        Dim myArr(,) As Integer
        Dim iDsub As Integer, iDs2 As Integer
        Dim totTravelTime(), tmp As Single

        HUClocal = txtHUC12.Text
        SQL = " HUC"
        If Not chkMainstream.Checked Then
            ' Single quotes inside the HUC are doubled so the literal stays valid in the WHERE
            ' clause.
            SQL = SQL & "='" & Replace(HUClocal, "'", "''") & "'"
        Else
            totlen = totHUCs
            Dim TOHUC As String, HUCS(totlen) As String
            '### get mainstream
            FLOWSEQ_outlet = myGetMDBValue(dbase, "HUC12", "FLOWSEQ", "HUC='" & Replace(HUClocal, "'", "''") & "'")
            '###  Return a set of records for calculating upstream areas
            rs1 = dbase.OpenRecordset("select * from HUC12 where FLOWSEQ<" & FLOWSEQ_outlet & " order by FLOWSEQ desc")
            ' HUCS is filled from index 1, with index 1 as the outlet; its size of totHUCs+1
            ' limits the chain to totHUCs entries.
            iDsub = 1
            HUCS(iDsub) = HUClocal

            ' Because records arrive in descending FLOWSEQ, a record's downstream HUC is normally
            ' seen before it. The walk stops at the first record whose TOHUC is not yet in HUCS,
            ' so only an unbroken chain is kept.
            While Not rs1.EOF
                '########  Add mainstream to the table
                TOHUC = rs1.Fields("TOHUC").Value
                For iDs2 = 1 To iDsub
                    If TOHUC = HUCS(iDs2) Then
                        Exit For
                    End If
                Next
                ' When no match is found, the For loop leaves iDs2 at iDsub+1, and this test
                ' relies on that.
                If iDs2 <= iDsub Then
                    iDsub = iDsub + 1
                    HUCS(iDsub) = rs1.Fields("HUC").Value
                Else
                    Exit While
                End If
                rs1.MoveNext()
            End While
            '############ added on 4/13/2012
            SQL = SQL & " in ("
            For iDs2 = 1 To iDsub
                SQL = SQL & "'" & Replace(HUCS(iDs2), "'", "''") & "',"
            Next
            ' Removes the trailing comma left after the last quoted HUC.
            SQL = SQL.Substring(0, SQL.Length - 1) & ")"
        End If

        '####################### Prepare a subnetwork for figure plot
        If IsTableExist(dbase, "fig") Then dbase.TableDefs.Delete("fig")
        ' SELECT INTO creates fig, so any existing fig table has to be deleted first, as done just
        ' above.
        dbase.Execute("select * into fig from HUC12 where " & SQL)
        rs1 = dbase.OpenRecordset("select * from fig order by FLOWSEQ desc")
        '### Prepare travel time (hr)
        totlen = totHUCs
        iDsub = rs1.RecordCount
        ReDim myArr(totlen, 1)
        ' totTravelTime is indexed by node number, not by row, so every FROM_NODE and TO_NODE in
        ' fig must lie between 0 and totHUCs.
        ReDim totTravelTime(totlen)
        totDrainArea = 0.0
        iDs2 = 1
        While Not rs1.EOF
            myArr(iDs2, 1) = rs1.Fields("FROM_NODE").Value
            myArr(iDs2, 0) = rs1.Fields("TO_NODE").Value

            FROM_NODE = rs1.Fields("FROM_NODE").Value
            TO_NODE = rs1.Fields("TO_NODE").Value
            ' The first row, which has the highest FLOWSEQ, is the outlet and gets 0. Each later
            ' row adds its own maxTravelHr to its downstream node's total. For example, with
            ' outlet node 5, node 7 (2.5 hr, TO_NODE 5) gets 2.5 and node 8 (1.0 hr, TO_NODE 7)
            ' gets 3.5.
            If iDs2 = 1 Then
                totTravelTime(FROM_NODE) = 0.0
            Else
                totTravelTime(FROM_NODE) = rs1.Fields("maxTravelHr").Value + totTravelTime(TO_NODE)
            End If

            rs1.Edit()
            ' maxTravelHr in fig is overwritten with the accumulated value, so running this a
            ' second time on the same fig would add the totals again.
            rs1.Fields("maxTravelHr").Value = totTravelTime(FROM_NODE)
            rs1.Update()

            totDrainArea = totDrainArea + rs1.Fields("AREAkm2").Value

            iDs2 = iDs2 + 1
            rs1.MoveNext()
        End While
        rs1.Close()
        rs1 = Nothing
    End Sub

    ''' <summary>
    ''' Returns an untyped array of either the FROM_NODE numbers (strOption "NODE") or the HUC codes
    ''' (any other option) of the outlet HUC and the records chained below it. Element 0 holds the
    ''' count, and elements 1 to count hold the items, outlet first.
    ''' </summary>
    Public Function Prepare_Upstream(ByVal dbase As DAO.Database, ByVal HUClocal As String, ByVal strOption As String)
        Dim FLOWSEQ_outlet As Integer, FROM_NODE As Integer, TO_NODE As Integer, FLOWSEQ As Integer
        Dim rs1 As DAO.Recordset
        Dim totlen As Integer
        Dim iDsub As Integer, iDs2 As Integer
        Dim outputs(totHUCs) As Integer, HUCS(totHUCs) As String
        Dim SQL As String
        Dim fieldtype As DAO.DataTypeEnum
        ' The HUC is compared as a number by default. It is re-quoted below only when the HUC
        ' column of HUC12 is a text field, so the literal matches the column type.
        SQL = "HUC=" & Val(HUClocal)
        '### Determine if datatype of HUC or HUC12 is text
        fieldtype = dbase.TableDefs("HUC12").Fields("HUC").Type
        If fieldtype = DAO.DataTypeEnum.dbText Then
            SQL = "HUC='" & Replace(HUClocal, "'", "''") & "'"
        End If
        '### get mainstream
        FROM_NODE = myGetMDBValue(dbase, "HUC12", "FROM_NODE", SQL)
        ' The outlet's FLOWSEQ is looked up through its FROM_NODE, which was found from the HUC in
        ' the line above.
        FLOWSEQ_outlet = myGetMDBValue(dbase, "HUC12", "FLOWSEQ", "FROM_NODE=" & FROM_NODE)
        '###  Return a set of records for calculating upstream areas
        rs1 = dbase.OpenRecordset("select * from HUC12 where FLOWSEQ<" & FLOWSEQ_outlet & " order by FLOWSEQ desc")
        iDsub = 1
        outputs(iDsub) = FROM_NODE
        HUCS(iDsub) = HUClocal

        ' Trace: outlet node 5 at FLOWSEQ 10. The row at FLOWSEQ 9 with TO_NODE 5 and FROM_NODE 7
        ' is kept, and so is the row at 8 with TO_NODE 7 and FROM_NODE 8. The row at 7 with
        ' TO_NODE 3 stops the walk, giving outputs {3, 5, 7, 8}.
        While Not rs1.EOF
            '########  Add mainstream to the table
            TO_NODE = rs1.Fields("TO_NODE").Value
            For iDs2 = 1 To iDsub
                If TO_NODE = outputs(iDs2) Then
                    Exit For
                End If
            Next
            If iDs2 <= iDsub Then
                iDsub = iDsub + 1
                outputs(iDsub) = rs1.Fields("FROM_NODE").Value
                HUCS(iDsub) = rs1.Fields("HUC").Value
            Else
                Exit While
            End If
            rs1.MoveNext()
        End While
        rs1.Close()
        rs1 = Nothing
        outputs(0) = iDsub
        ' The count is also written into HUCS(0), where it is stored as text.
        HUCS(0) = iDsub
        If strOption = "NODE" Then
            Prepare_Upstream = outputs
        Else
            Prepare_Upstream = HUCS
        End If
    End Function

    ''' <summary>
    ''' Builds fig from txtHUC12 and then rewrites its maxTravelHr as the accumulated travel time to
    ''' the outlet, while summing the drainage area into totDrainArea.
    ''' </summary>
    Private Sub Prepare_HUC12(ByVal dbase As DAO.Database)
        Dim FLOWSEQ_outlet As Integer, FROM_NODE As Integer, TO_NODE As Integer, FLOWSEQ As Integer
        Dim rs1 As DAO.Recordset
        Dim totlen As Integer
        Dim iDsub As Integer, iDs2 As Integer
        Dim SQL As String
        Dim strHUC(), HUClocal As String, HUCLen As Integer
        Dim totTravelTime(), tmp As Single
        '#########################################################################
        '
        ' Purpose: prepare data for a given HUC12
        '
        '#########################################################################
        '### Prepare a subnetwork for figure plot
        '### 
        If IsTableExist(dbase, "fig") Then dbase.TableDefs.Delete("fig")
        HUClocal = txtHUC12.Text
        Dim TOHUC As String
        HUCLen = HUClocal.Length ''### Get length of HUC
        ' The text may hold several comma-separated HUCs or HUC prefixes; empty entries are
        ' dropped.
        strHUC = HUClocal.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)

        ' And binds tighter than Or, so this branch runs whenever chkHUC14 is checked. Otherwise
        ' it runs only for a single 12-character HUC with chkMainstream checked.
        If HUCLen = 12 And strHUC.Length = 1 And chkMainstream.Checked Or chkHUC14.Checked Then
            Dim outputs() As Integer
            outputs = Prepare_Upstream(dbase, HUClocal, "NODE")
            totlen = outputs(0)
            SQL = " FROM_NODE in ("
            For iDs2 = 1 To totlen
                SQL = SQL & outputs(iDs2) & ","
            Next
            ' Drops the trailing comma; fig then holds the chained records selected by FROM_NODE.
            SQL = SQL.Substring(0, SQL.Length - 1) & ")"
            dbase.Execute("select * into fig from HUC12 where " & SQL)
        Else
            ' A list of HUCs or prefixes is not a single chain, so adjustment is switched off for
            ' this selection.
            Me.chkUseAdjust.Checked = False
            SQL = " HUC in ("
            For Each HUClocal In strHUC
                HUCLen = HUClocal.Length
                If HUCLen = 12 Then
                    SQL = SQL & "'" & Replace(HUClocal, "'", "''") & "',"
                Else
                    ' An entry shorter than 12 characters acts as a prefix. For example, a
                    ' 10-character entry selects every HUC whose first 10 characters equal it.
                    rs1 = dbase.OpenRecordset("select HUC from HUC12 where left(HUC," & HUCLen & ")='" & Replace(HUClocal, "'", "''") & "'")
                    While Not rs1.EOF
                        SQL = SQL & "'" & rs1.Fields("HUC").Value & "',"
                        rs1.MoveNext()
                    End While
                    rs1.Close()
                    rs1 = Nothing
                End If
            Next
            '### added over on 4/13/2012
            SQL = SQL.Substring(0, SQL.Length - 1) & ")"
            dbase.Execute("select * into fig from HUC12 where " & SQL)
        End If

        '####################### Prepare a subnetwork for figure plot
        '### Prepare travel time (hr)
        '         FLOWSEQ: descending order starting from the outlet 
        rs1 = dbase.OpenRecordset("select * from fig order by FLOWSEQ desc")
        totlen = totHUCs
        iDsub = rs1.RecordCount
        ' Indexed by node number, so node numbers in fig must not exceed totHUCs.
        ReDim totTravelTime(totlen)

        totDrainArea = 0.0
        iDs2 = 1
        While Not rs1.EOF
            FROM_NODE = rs1.Fields("FROM_NODE").Value
            TO_NODE = rs1.Fields("TO_NODE").Value
            '##########################################################################################
            ' 10/3/2012
            '### Travel time from this node/reservoir/pour point, Unit = (hr).
            '### And it is equal to 'Time of Concentration' in hydrology,
            '# that is, it takes certain time for this node/res./pourpoint to recharge to its outlet
            '##############################################################################################
            If iDs2 = 1 Then
                ' The outlet row starts the sum at 0. Every other row adds its own maxTravelHr to
                ' the total already stored for its TO_NODE.
                totTravelTime(FROM_NODE) = 0
            Else
                totTravelTime(FROM_NODE) = rs1.Fields("maxTravelHr").Value + totTravelTime(TO_NODE)
            End If
            rs1.Edit()
            rs1.Fields("maxTravelHr").Value = totTravelTime(FROM_NODE)
            rs1.Update()
            ' The drainage area covers every row in fig, whichever branch selected them.
            totDrainArea = totDrainArea + rs1.Fields("areakm2").Value

            iDs2 = iDs2 + 1
            rs1.MoveNext()
        End While
        rs1.Close()
        rs1 = Nothing
    End Sub

    ''' <summary>
    ''' Selects fig as the HUC alone, or through Upstreams4SingleSubbasin over an in-memory copy of
    ''' the whole HUC12 network. Travel times are then accumulated by row position instead of by
    ''' node number.
    ''' </summary>
    Private Sub Prepare_Upstream_old(ByVal dbase As DAO.Database)
        Dim HUClocal As String, SQL As String
        Dim FLOWSEQ_outlet As Integer, FROM_NODE As Integer, FLOWSEQ As Integer
        Dim rs1 As DAO.Recordset
        Dim totlen As Integer
        Dim TimeTravel() As Single
        Dim Outlets(,) As Integer, HUCs() As String, fig() As Integer
        Dim myArr(,) As Integer
        Dim iDsub As Integer, iDs2 As Integer

        HUClocal = txtHUC12.Text
        SQL = " HUC"
        If Not Me.chkMainstream.Checked Then
            SQL = SQL & "='" & Replace(HUClocal, "'", "''") & "'"
            totlen = 1
        Else
            totlen = totHUCs
            ReDim myArr(totlen, 2)
            ReDim HUCs(totlen)
            '###  Generate an array containing all the HUCs network in the watershed
            rs1 = dbase.OpenRecordset("HUC12", DAO.RecordsetTypeEnum.dbOpenDynaset)
            iDsub = 1
            While Not rs1.EOF
                ' Column 1 holds FROM_NODE and column 0 holds TO_NODE; rows start at 1, and iDsub
                ' ends one past the last record.
                myArr(iDsub, 1) = rs1.Fields("FROM_NODE").Value
                myArr(iDsub, 0) = rs1.Fields("TO_NODE").Value
                HUCs(iDsub) = rs1.Fields("HUC").Value
                iDsub = iDsub + 1  '### iDsub is total number of subwatersheds
                rs1.MoveNext()
            End While
            '### find index of HUClocal 
            FROM_NODE = findindex(HUCs, HUClocal)
            ' The result is read with its count in element 0 and HUCs row indexes in elements 1 to
            ' count.
            fig = Upstreams4SingleSubbasin(FROM_NODE, totlen, myArr)
            totlen = fig(0)
            SQL = SQL & " in ("
            For iDs2 = 1 To totlen
                SQL = SQL & "'" & HUCs(fig(iDs2)) & "',"
            Next
            SQL = SQL.Substring(0, SQL.Length - 1) & ")"
        End If

        '####################### Prepare a subnetwork for figure plot
        If IsTableExist(dbase, "fig") Then dbase.TableDefs.Delete("fig")
        dbase.Execute("select * into fig from HUC12 where " & SQL)
        rs1 = dbase.OpenRecordset("select * from fig order by FLOWSEQ desc")
        '######### Prepare travel time 
        totlen = rs1.RecordCount
        ReDim Outlets(totlen, 2)
        ReDim TimeTravel(totlen)
        totDrainArea = 0.0
        iDsub = 1
        While Not rs1.EOF
            Outlets(iDsub, 1) = rs1.Fields("FROM_NODE").Value
            Outlets(iDsub, 0) = rs1.Fields("TO_NODE").Value
            TimeTravel(iDsub) = rs1.Fields("maxTravelHr").Value
            ' Drainage area is summed only when obnWatershed is checked.
            If obnWatershed.Checked Then
                totDrainArea = totDrainArea + rs1.Fields("areakm2").Value
            End If
            iDsub = iDsub + 1
            rs1.MoveNext()
        End While
        '##########################################################################################
        ' 10/3/2012
        '### Travel time from this node/reservoir/pour point, Unit = (hr).
        '### And it is equal to 'Time of Concentration' in hydrology,
        '# that is, it takes certain time for this node/res./pourpoint to recharge to its outlet
        '##############################################################################################
        TimeTravel(1) = 0
        For iDsub = 2 To totlen
            ' For each row after the outlet, the loop searches for the row whose FROM_NODE equals
            ' this row's TO_NODE. It then adds that row's time, which in descending FLOWSEQ has
            ' normally been accumulated already.
            FROM_NODE = Outlets(iDsub, 0) ''### this is the outlet of this reservoir/node
            For iDs2 = 1 To totlen
                If Outlets(iDs2, 1) = FROM_NODE Then
                    Exit For
                End If
            Next
            If iDs2 <= totlen Then
                TimeTravel(iDsub) += TimeTravel(iDs2)
            Else
                ' A row whose downstream node is not in fig keeps only its own time, and a message
                ' is shown.
                MsgBox("downstream not found, from_node=" & FROM_NODE)
            End If
        Next
        ' A second pass writes the accumulated times back in the same row order used to fill
        ' TimeTravel.
        rs1.MoveFirst()
        iDsub = 1
        While Not rs1.EOF
            rs1.Edit()
            rs1.Fields("maxTravelHr").Value = TimeTravel(iDsub)
            rs1.Update()
            iDsub = iDsub + 1
            rs1.MoveNext()
        End While
        rs1.Close()
        rs1 = Nothing

    End Sub

    Private Sub cbxSite_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSite.SelectedIndexChanged
        ' Each predefined site sets a HUC and whether the mainstream chain is used. Several
        ' indexes share the same settings, and indexes above 15 only show a message.
        Select Case cbxSite.SelectedIndex
            Case 0
                Me.txtHUC12.Text = "180600051509"  ''### Middle Salt River
                Me.chkMainstream.Checked = True

            Case 1
                Me.txtHUC12.Text = "180600051505"  '### LSR
                Me.chkMainstream.Checked = True

            Case 2
                Me.txtHUC12.Text = "180600051506" '### Centreal & Northern SR
                Me.chkMainstream.Checked = False

            Case 3
                txtHUC12.Text = "180600080503" '### LV
                chkMainstream.Checked = True

            Case 4, 5, 6
                txtHUC12.Text = "180600051509"
                Me.chkMainstream.Checked = False

            Case 7, 8
                txtHUC12.Text = "180600020804"
                Me.chkMainstream.Checked = False

                '### added on 11/5/2013
            Case 9, 10
                txtHUC12.Text = "180600020805"
                chkMainstream.Checked = False
            Case 11
                txtHUC12.Text = "180600150301"
                chkMainstream.Checked = False
            Case 12 ''### Managed Aquifer Recharge (MAR) site
                Me.txtHUC12.Text = "180600150103"
                chkMainstream.Checked = True
            Case 13
                txtHUC12.Text = "180600060704"
                chkMainstream.Checked = False

            Case 14, 15
                Me.txtHUC12.Text = "180600080503" ''### Lower LV
                Me.chkMainstream.Checked = False
            Case Else
                MsgBox("Not defined!")
        End Select

    End Sub

    Private Sub obnManualSite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles obnManualSite.CheckedChanged
        ' Manual site fields are editable only while the manual option is selected.
        grpSiteInfo.Enabled = obnManualSite.Checked

    End Sub

    Private Sub obnPredefinedSite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles obnPredefinedSite.CheckedChanged
        ' The site list is usable only while the predefined option is selected.
        cbxSite.Enabled = obnPredefinedSite.Checked

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        PPDBPreProcessing()

    End Sub
    ''' <summary>
    ''' Imports every udcYY_*.txt file from a chosen folder into a temporary table and builds comtrs
    ''' for each row. It then aggregates the data into pPUR&lt;year&gt; and drops the temporary
    ''' table.
    ''' </summary>
    Private Sub ImportPUR()
        If txtYearPUR2Download.Text = Nothing OrElse Not IsNumeric(txtYearPUR2Download.Text) Then
            MsgBox("Please specify a year of PUR data for downloading.")
            Exit Sub
        End If
        ' The year needs at least 4 digits for the Substring below.
        Dim year As Integer = txtYearPUR2Download.Text
        Dim strLine As String, msgstr As String
        Dim Tablename As String = "pPUR" & year
        ' For example, year 2015 gives the tables pPUR2015 and udc15, and the file pattern
        ' udc15_*.txt.
        Dim TmpTablename As String = "udc" & year.ToString.Substring(2, 2)

        Dim dbe As New DAO.DBEngine, dbase As DAO.Database, table As DAO.TableDef
        dbase = dbe.OpenDatabase(PathNameDatabase)

        '' Check if any PUR record for this year has already been imported
        If IsTableExist(dbase, Tablename) Then
            msgstr = "PUR data of year" & year & " has already existed in the database." & vbCr
            msgstr = msgstr & "It's downloaded at " & ReturnDateCreated(dbase, Tablename) & "." & vbCr
            msgstr = msgstr & "Do you want to update it?"
            ' Answering No keeps the existing table and ends without changes.
            If MsgBox(msgstr, vbYesNo) = vbYes Then
                dbase.Execute("drop table " & Tablename)
            Else
                dbase.Close()
                Exit Sub
            End If
        End If
        Dim strPath As String
        strPath = myOpenFolderDialog("Locate the folder with unzipped PUR data...")
        If strPath = Nothing Then dbase.Close() : Exit Sub
        ' A trailing backslash is added so the path can be joined with file names.
        If strPath.Substring(strPath.Length - 1, 1) <> "\" Then strPath = strPath & "\"
        Dim strFiles() As String, strfile As String
        strFiles = Directory.GetFiles(strPath, TmpTablename & "_*.txt")
        If strFiles.Count = 0 Then
            msgstr = "The located folder does not include valid data files of udc[year]_[county_code].txt." & vbCr &
                     "Please verify the directory path and the year for PUR data importing."
            MsgBox(msgstr, vbOKCancel)
            dbase.Close()
            Exit Sub
        End If

        MsgBox("It takes up to 5 minutes for PUR query. " & vbCr & "Please wait to be notified when the process is done.")
        '' Remove an existing temporary table
        If IsTableExist(dbase, TmpTablename) Then
            dbase.Execute("drop table " & TmpTablename)
        End If

        ''' Import PUR tables
        Dim bNewTable As Boolean = True
        For Each strfile In strFiles
            strfile = Path.GetFileNameWithoutExtension(strfile)
            myImportTablefromCSV(dbase, TmpTablename, bNewTable, strPath, strfile, "txt")
            If bNewTable Then bNewTable = False
        Next

        '# Run a query
        dbase.Close()
        ' The database is reopened before the imported table is looked up in TableDefs.
        dbase = dbe.OpenDatabase(PathNameDatabase)
        table = dbase.TableDefs(TmpTablename)
        ' comtrs is filled only when the column is absent.
        If myGetFieldID(table, "comtrs") < 0 Then
            myAddField(table, "comtrs", DAO.DataTypeEnum.dbText, 0, False, False, Nothing)
            table = Nothing
            Dim rs1 As DAO.Recordset
            rs1 = dbase.OpenRecordset(TmpTablename, DAO.RecordsetTypeEnum.dbOpenDynaset)
            Dim ss(6) As String, comtrs As String
            Dim VariableName(6) As String
            VariableName(0) = "county_cd"
            VariableName(1) = "base_ln_mer"
            VariableName(2) = "township"
            VariableName(3) = "tship_dir"
            VariableName(4) = "range"
            VariableName(5) = "range_dir"
            VariableName(6) = "section"

            Dim i As Integer
            ' A row with a null, empty or "?" value in any of the seven fields is skipped. It
            ' moves to the next row and jumps past the normal MoveNext, so the cursor advances
            ' only once.
            While Not rs1.EOF
                For i = 0 To 6
                    If rs1.Fields(VariableName(i)).Value Is DBNull.Value Then
                        rs1.MoveNext()
                        GoTo MsgAbort1
                    End If
                    ss(i) = rs1.Fields(VariableName(i)).Value
                    If ss(i) = Nothing Or ss(i) = "?" Then
                        rs1.MoveNext()
                        GoTo MsgAbort1
                    End If
                    ' A one-digit county code is padded to two digits, for example "5" becomes
                    ' "05".
                    If i = 0 Then If ss(0).Length = 1 Then ss(0) = "0" & ss(0)
                Next
                comtrs = Nothing
                For i = 0 To 6
                    comtrs = comtrs & ss(i)
                Next
                ' Only an 11-character result is stored; a county code of 2 characters plus the
                ' other six fields must total 11. Other lengths leave comtrs null.
                If comtrs.Length = 11 Then
                    rs1.Edit()
                    rs1.Fields("comtrs").Value = comtrs
                    rs1.Update()
                End If
                rs1.MoveNext()
MsgAbort1:

            End While
            rs1.Close()
            rs1 = Nothing

        End If

        strLine = "SELECT chem_code, site_code,prodno,county_cd, month(applic_dt) AS month1, sum(lbs_chm_used) AS totlbs,"
        ' right(comtrs,9) drops the first two characters, the county code, so mtrs holds the
        ' remaining nine.
        strLine = strLine & "right(comtrs,9) AS mtrs"
        strLine = strLine & " INTO " & Tablename & " FROM " & TmpTablename & " WHERE "
        ' Rows are kept when the site code is between 150 and 40000 or is 40008 with unit_treated
        ' 'A', or when the site code is 10, 30 or 40. Rows also need a positive chem_code and
        ' lbs_prd_used.
        strLine = strLine & " ((((site_code between 150 and 40000) or site_code=40008) and unit_treated='A') or site_code in (10,30,40)) "
        strLine = strLine & " and chem_code>0 and lbs_prd_used>0 GROUP BY chem_code, site_code, prodno, county_cd, month(applic_dt), right(comtrs,9)"

        dbase.Execute(strLine)
        ' The temporary table is dropped only after the aggregate table has been created.
        dbase.Execute("drop table " & TmpTablename)
        MsgBox("PUR data of year " & year & " has been imported.")

        dbase.Close()
        dbase = Nothing
    End Sub

    ''' <summary>
    ''' Writes table RQ to PMI.csv in the current directory. It can also write a JSON list of
    ''' name/value pairs for CHEM_CODE, then writes and opens an HTML page that links to these
    ''' files.
    ''' </summary>
    Private Sub ExportReportMapping(ByVal dbase As DAO.Database, ByVal CHEM_CODE As Integer)
        Dim strCurrentDirectory As String, msgstr As String
        Dim strTryFile As String

        Dim sql As String
        strCurrentDirectory = My.Computer.FileSystem.CurrentDirectory & "\"
        strTryFile = "PMI.csv"
        ' The Text ISAM target writes a tab-delimited file even though its name ends in .csv.
        sql = "SELECT * INTO [Text;FMT=TabDelimited;DATABASE=" & strCurrentDirectory & "].[" & strTryFile & "] FROM [RQ]"
        ''' All records to an ASCII file using Microsoft Jet 
        dbase.Execute(sql)

        If chkPMI_JSON.Checked Then
            Dim rs1 As DAO.Recordset
            Dim sw As StreamWriter
            Dim long_name As String, value As Single
            Dim strline As String
            strTryFile = "priority_index.json"
            sw = New StreamWriter(strCurrentDirectory & strTryFile)
            sw.WriteLine("[")
            rs1 = dbase.OpenRecordset("RQ", DAO.RecordsetTypeEnum.dbOpenDynaset)
            Dim i As Integer
            ' Exactly totHUCs records are read from RQ, so RQ must hold at least that many.
            For i = 1 To totHUCs
                Try
                    long_name = rs1.Fields("HUCNAME").Value
                Catch ex As Exception
                    ' If reading HUCNAME throws, the HUC code is used as the name instead.
                    long_name = rs1.Fields("HUC").Value
                End Try
                ' The field name is built from the code; for example, CHEM_CODE 123 reads field
                ' c123acc.
                value = rs1.Fields("c" & CHEM_CODE & "acc").Value
                ' Backslashes are escaped before quotes, so the backslashes added for quotes are
                ' not doubled. The invariant culture keeps "." as the decimal separator.
                strline = "{""name"": """ & long_name.Replace("\", "\\").Replace("""", "\""") & """, ""value"": " & value.ToString(Globalization.CultureInfo.InvariantCulture) & "}"
                ' Every entry except the last is followed by a comma, which keeps the JSON array
                ' valid.
                If i < totHUCs Then strline = strline & ","
                sw.WriteLine(strline)
                rs1.MoveNext()
            Next
            sw.WriteLine("]")
            rs1.Close()
            rs1 = Nothing
            sw.Close()
        End If

        strTryFile = "Prioritization.htm"
        ' Any previous page is deleted before the new one is written.
        If My.Computer.FileSystem.FileExists(strCurrentDirectory & strTryFile) Then
            My.Computer.FileSystem.DeleteFile(strCurrentDirectory & strTryFile)
        End If

        Dim sw1 As StreamWriter
        sw1 = New StreamWriter(strCurrentDirectory & strTryFile)
        sw1.WriteLine("<html>")
        sw1.WriteLine("<body>")
        sw1.WriteLine("<br>Click <a href='PMI.csv'>here</a> to download the Priority Mapping Index.")
        If chkPMI_JSON.Checked Then sw1.WriteLine("<br>Click <a href='priority_index.json'>here</a> to download the Priority Mapping Index in JSON format, for mainstram only.")
        sw1.WriteLine("</body>")
        sw1.WriteLine("</html>")
        sw1.Close()
        sw1 = Nothing

        ''    '### open output file
        ShellOpen(strCurrentDirectory & strTryFile)

    End Sub

    Private Sub chkMONICOUNTY_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMONICOUNTY.CheckedChanged
        grpSiteAnalysis.Enabled = chkMONICOUNTY.Checked
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DataProcessing_Benchmark()
    End Sub

    ''' <summary>
    ''' Shows the PURsummary text; the sufficiency flag is ignored here.
    ''' </summary>
    Private Sub btnCheckData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim msgstr As String = Nothing
        Dim dummybln As Boolean = Nothing
        PURsummary(msgstr, dummybln)
        MsgBox(msgstr)

    End Sub
    ''' <summary>
    ''' Lists every pPUR&lt;year&gt; table in the database into strLine. When YearPUR is not 0, it
    ''' also sets blnPURSufficient according to whether each of the Years years ending at YearPUR
    ''' has a table.
    ''' </summary>
    Private Sub PURsummary(ByRef strLine As String, ByRef blnPURSufficient As Boolean)
        '' This PURsummary pocedure is to check if all the available PUR datasets are sufficient for analysis.
        '' The values of strline and blnPURSufficient are subject to the change.
        Dim dbe As New DAO.DBEngine, dbase As DAO.Database, table As DAO.TableDef, myYear As Integer
        dbase = dbe.OpenDatabase(PathNameDatabase)

        Dim colYear As New ArrayList, IsYearExisted As Boolean
        strLine = "The following PUR datasets are pre-downloaded:" & vbCr & vbCr
        Dim nfound As Integer = 0
        Dim iTable As Integer
        Dim TableName As String
        For iTable = 0 To dbase.TableDefs.Count - 1
            TableName = dbase.TableDefs(iTable).Name
            ' Only 8-character names are considered, such as pPUR2015, whose last four characters
            ' give the year 2015.
            If TableName.Length <> 8 Then Continue For
            If TableName.Substring(0, 4) = "pPUR" Then
                nfound = nfound + 1
                myYear = TableName.Substring(4, 4)
                colYear.Add(myYear)
                strLine = strLine & "[" & nfound & "] PUR data for year " & myYear & ", downloaded on " & ReturnDateCreated(dbase, TableName) & vbCr

            End If
        Next
        If nfound = 0 Then
            ' With no tables found, the list is replaced by this message.
            strLine = "No PUR datasets are available. Please download/import data before running the program."
        End If
        dbase.Close()
        dbase = Nothing
        ' With YearPUR at 0, blnPURSufficient is left as the caller passed it.
        If YearPUR = 0 Then
            Exit Sub
        End If
        blnPURSufficient = True
        If nfound = 0 Then
            blnPURSufficient = False
        Else
            ' For example, YearPUR 2015 and Years 3 require tables for 2015, 2014 and 2013; the
            ' first missing year sets the flag to False.
            For iTable = YearPUR To YearPUR - Years + 1 Step -1
                IsYearExisted = False
                For Each myYear In colYear
                    If myYear = iTable Then
                        IsYearExisted = True
                        Exit For
                    End If
                Next
                If Not IsYearExisted Then
                    blnPURSufficient = False
                    Exit For
                End If
            Next
        End If

    End Sub

    Private Sub obnMapping_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles obnMapping.CheckedChanged
        ' Checking mapping enables chkUseAdjust, but unchecking it leaves chkUseAdjust as it was.
        grpCHEMCODE4Mapping.Enabled = obnMapping.Checked
        If obnMapping.Checked Then
            chkUseAdjust.Enabled = True
        End If

    End Sub

End Class
