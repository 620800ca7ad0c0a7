''' <summary>
''' Lets the user choose chemicals of interest, runs the main form's model for them, and ranks HUC8
''' units before handing the list to frmAOI3. pLoad fills the grid from recommended rows of usetox1
''' and shows the form modally, and the three selection buttons set, clear or flip the check column.
''' On Next, GetPOIs builds both the code list and the comma-joined string that RunSWMP and HUC8Ana
''' read, so it must run first. RunSWMP calls frmMain.Priority_Main with result name RQ or RQall,
''' and HUC8Ana aggregates RQ by HUC8 to refill HUC8.Ranktemp.
''' </summary>
Public Class frmAOI2
    Private strPOIs As String
    Private arrPOIs As ArrayList

    Public Sub pLoad()
        ShowModelPOIs()

        ' TopMost is set before ShowDialog so the modal grid stays above frmMain; btnNext_Click
        ' clears it before closing.
        Me.TopMost = True
        Me.ShowDialog()
    End Sub

    Private Sub ShowModelPOIs()
        Dim dbe As New DAO.DBEngine
        Dim db As DAO.Database = dbe.OpenDatabase(frmMain.PathNameDatabase)

        'Determining the benchmark chemicals
        Dim rsRQ As DAO.Recordset = db.OpenRecordset("usetox1", DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Column order is fixed: check flag, code, name, use score, toxicity score and final
        ' score; GetPOIs reads the code from index 1.
        Dim str(5) As String
        Dim ii As Integer = 0

        dgvPOI.Rows.Clear()
        While Not rsRQ.EOF
            ' Rows whose recom is 0 never reach the grid and are not counted toward the five
            ' preselected rows.
            If rsRQ.Fields("recom").Value = 0 Then  'skip
                rsRQ.MoveNext()
                Continue While
            End If
            str(0) = False
            ii = ii + 1
            ' ii counts only rows kept, so the first five recommended rows in recordset order
            ' start checked. Assigning a Boolean to a String cell stores "True" or "False".
            If ii <= 5 Then str(0) = True
            str(1) = rsRQ.Fields("chem_code").Value
            str(2) = rsRQ.Fields("CHEMNAME").Value
            str(3) = rsRQ.Fields("usescore").Value
            str(4) = rsRQ.Fields("toxscore").Value
            str(5) = rsRQ.Fields("finalscore").Value
            dgvPOI.Rows.Add(str)

            rsRQ.MoveNext()
        End While
        rsRQ.Close()
        rsRQ = Nothing
        db.Close()
        db = Nothing
    End Sub

    Private Sub btnAllPOI_Click(sender As Object, e As EventArgs) Handles btnAllPOI.Click
        Dim i As Integer
        With Me.dgvPOI
            Dim cntPOI As Integer = .Rows.Count
            If cntPOI = 0 Then Exit Sub
            For i = 0 To cntPOI - 1
                .Rows(i).Cells(0).Value = -1
            Next
        End With
    End Sub

    Private Sub btnNonePOI_Click(sender As Object, e As EventArgs) Handles btnNonePOI.Click
        Dim i As Integer
        With Me.dgvPOI
            Dim cntPOI As Integer = .Rows.Count
            If cntPOI = 0 Then Exit Sub
            For i = 0 To cntPOI - 1
                .Rows(i).Cells(0).Value = 0
            Next
        End With
    End Sub

    Private Sub btnInvertPOI_Click(sender As Object, e As EventArgs) Handles btnInvertPOI.Click
        Dim i As Integer
        With Me.dgvPOI
            Dim cntPOI As Integer = .Rows.Count
            If cntPOI = 0 Then Exit Sub
            For i = 0 To cntPOI - 1
                ' Cells hold "True" or "False" as loaded, and -1 or 0 once set by these buttons.
                If CBool(.Rows(i).Cells(0).Value) Then
                    .Rows(i).Cells(0).Value = 0
                Else
                    .Rows(i).Cells(0).Value = -1
                End If
            Next
        End With
    End Sub

    Private Function HavePreviousRun() As Boolean

        Dim dbe As New DAO.DBEngine
        Dim db As DAO.Database = dbe.OpenDatabase(frmMain.PathNameDatabase)

        ' Both RQ and RQall are needed, because RunSWMP produces one result per use scenario and a
        ' later step may read either.
        If IsTableExist(db, "RQ") = False Then
            db.Close()
            Return False
        ElseIf IsTableExist(db, "RQall") = False Then
            db.Close()
            Return False
        Else
            db.Close()
            db = Nothing
            Return True
        End If

    End Function

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Call GetPOIs()

        Dim msg As String
        Dim cntPOI As Integer = arrPOIs.Count

        If cntPOI = 0 Then
            MsgBox("Please select at least one POI!")
            Exit Sub
        End If

        msg = "In total " & cntPOI & " POIs are selected. Continue for the next step?"
        ' Answering No leaves the form open with the selection intact.
        If MsgBox(msg, vbYesNo) = vbNo Then Exit Sub

        If HavePreviousRun() Then
            msg = "Previous modeling results are found. Model re-run is only needed if you updated the AOI list." & vbCr _
                & vbCr _
                & "[Yes] to re-run the model; [No] to use the previous results"
            ' Jumping to SKIP_MODELRUN skips RunSWMP and HUC8Ana, so HUC8.Ranktemp keeps the
            ' values from the earlier run even if the POI list changed.
            If MsgBox(msg, vbYesNo) = vbNo Then GoTo SKIP_MODELRUN
        End If

        'Run SWMP model for the first and second use scenarios for the identified POIs
        Panel1.Location = btnBack.Location
        Panel1.Visible = True
        ' Refresh paints the progress panel before the long model calls block the UI thread.
        Me.Refresh()

        Call RunSWMP(strPOIs, False)
        Call RunSWMP(strPOIs, True)

        'to re-compute the Ranktemp field in HUC8 table based on current AOIs/POIs
        Call HUC8Ana()

        Panel1.Visible = False

SKIP_MODELRUN:
        Me.TopMost = False
        Me.Hide() : Me.Close()
        frmAOI3.pLoad(arrPOIs)

    End Sub

    Private Sub HUC8Ana()
        'area-weighted summary of the POI concentrations in each HUC8
        Dim dbe As New DAO.DBEngine
        Dim db As DAO.Database = dbe.OpenDatabase(frmMain.PathNameDatabase)

        Dim sql As String = "Select "
        Dim strPOI As String
        Dim ipoi As Integer
        Dim cntPOI As Integer = arrPOIs.Count
        For ipoi = 1 To cntPOI
            strPOI = arrPOIs(ipoi - 1)
            ' Each POI becomes an area-weighted mean of its RQ column, aliased by position. For
            ' example, code 50000 at position 1 gives sum([c50000]*AREAkm2)/sum(AREAkm2) as c1.
            ' Stripping "]" keeps the bracketed name from closing early.
            sql = sql & "sum([c" & Replace(strPOI, "]", "") & "]*AREAkm2)/sum(AREAkm2) as c" & ipoi & ","
        Next

        sql = sql & "HUC8 into HUC8temp from RQ,HUC12 where RQ.FROM_NODE=HUC12.FROM_NODE Group by HUC8"
        If IsTableExist(db, "HUC8temp") Then
            ' SELECT ... INTO cannot target an existing table, so the previous HUC8temp is dropped
            ' first.
            db.Execute("drop table HUC8temp")
        End If
        db.Execute(sql)

        '****************
        'transfer the value to 2-D array and rank 
        Dim id As Integer, ind(,) As Integer
        ' Rows 1 to 126 hold HUC8 groups in ascending HUC8 order and columns 1 to cntPOI hold the
        ' POI means. Row 0 and column 0 stay zero here.
        Dim pro(126, cntPOI) As Double, rs As DAO.Recordset
        rs = db.OpenRecordset("Select * from HUC8temp Order by HUC8")
        id = 1
        While Not rs.EOF
            For ipoi = 1 To cntPOI
                pro(id, ipoi) = rs.Fields("c" & ipoi).Value
            Next
            id = id + 1
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing

        ind = rankindexByCol(pro)
        For id = 1 To 126
            ' Column 0 of ind is overwritten with the total across all POI columns of what
            ' rankindexByCol returned for that HUC8 row.
            ind(id, 0) = 0
            For ipoi = 1 To cntPOI
                ind(id, 0) = ind(id, 0) + ind(id, ipoi)
            Next
        Next

        'use ind(i,0) to store the summation
        'update the ranktemp field
        rs = db.OpenRecordset("HUC8", DAO.RecordsetTypeEnum.dbOpenDynaset)
        While Not rs.EOF
            rs.Edit()
            ' The HUC8 table's ID value is used as the row index into ind, so each ID must equal
            ' that HUC8's 1-based position in the sorted HUC8temp.
            rs.Fields("Ranktemp").Value = ind(rs.Fields("ID").Value, 0)
            rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing

        db.Close()
        db = Nothing

    End Sub

    Private Sub RunSWMP(strPOIs As String, blnAllUse As Boolean)
        frmMain.chkWatershed.Checked = True
        frmMain.obnMapping.Checked = True
        frmMain.txtChemCode.Text = strPOIs
        frmMain.chkUseAdjust.Checked = True

        Dim bln_Ag As Boolean, bln_Urban As Boolean, bln_ROW As Boolean
        ' The user's land-use choices are saved so they can be restored after the all-use run
        ' forces all three on; the RQ run uses them unchanged.
        bln_Ag = frmMain.chkAg.Checked
        bln_Urban = frmMain.chkUrban.Checked
        bln_ROW = frmMain.chkROW.Checked
        Dim res As String = "RQ"
        If blnAllUse Then
            frmMain.chkAg.Checked = True
            frmMain.chkUrban.Checked = True
            frmMain.chkROW.Checked = True
            res = "RQall"
        End If

        frmMain.Priority_Main(False, res)

        frmMain.chkAg.Checked = bln_Ag
        frmMain.chkUrban.Checked = bln_Urban
        frmMain.chkROW.Checked = bln_ROW

    End Sub

    Private Sub GetPOIs()
        arrPOIs = New ArrayList()
        Dim i As Integer
        With Me.dgvPOI
            Dim cntPOI As Integer = .Rows.Count
            For i = 0 To cntPOI - 1
                ' A cell counts as checked when it holds "True" from loading or -1 from the
                ' buttons.
                If .Rows(i).Cells(0).Value Then
                    arrPOIs.Add(.Rows(i).Cells(1).Value)
                End If
            Next
        End With

        'part 2: users can specify POIs directly
        Dim cntPOI2 As Integer = arrPOIs.Count
        If txtUserPOI.Text <> Nothing Then
            Dim chemCodes() As String = txtUserPOI.Text.Split(",")
            For Each chemCode As String In chemCodes
                For i = 0 To cntPOI2 - 1
                    ' Exit For leaves i below cntPOI2 when a match is found. A full loop leaves i
                    ' equal to cntPOI2, which marks the code as new. Because cntPOI2 grows,
                    ' repeats within the typed text are also dropped. Comparison is exact, so "
                    ' 200" and "200" differ.
                    If chemCode = arrPOIs(i) Then Exit For
                Next
                If i = cntPOI2 Then
                    arrPOIs.Add(chemCode)
                    cntPOI2 = cntPOI2 + 1
                End If
            Next
        End If

        'Done with part 2

        strPOIs = Nothing
        ' For example, grid codes 101 and 102 plus typed "102,200" give "101,102,200", which
        ' RunSWMP puts into frmMain.txtChemCode.
        For i = 0 To cntPOI2 - 1
            strPOIs = strPOIs + arrPOIs(i)
            If i < cntPOI2 - 1 Then
                strPOIs = strPOIs & ","
            End If
        Next

    End Sub

End Class
