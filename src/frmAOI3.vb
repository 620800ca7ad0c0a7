' Lists HUC8 units from the Access database in Ranktemp order so the user can choose some, with
' the first five checked in advance. pLoad stores the POI list, fills the grid and shows the form
' modally. On Next, GetHUC8s gathers checked and typed codes into arrHUC8s. HUC12Ana then writes
' summed per-POI ranks into the HUC12 table, and both lists go to frmAOI4. The HUC4 filter comes
' from frmAOI1 and the land-use field from frmMain.chkAg.
Imports dao

Public Class frmAOI3
    Dim arrHUC8s As ArrayList
    ''' <summary>
    ''' Set by pLoad; each entry becomes part of an RQ field name in HUC12Ana.
    ''' </summary>
    Dim arrPOIs As ArrayList
    ''' <summary>
    ''' Comma-joined copy of arrHUC8s, rebuilt by each GetHUC8s call.
    ''' </summary>
    Dim strHUC8s As String
#Region "Overriden Methds"
    Public Sub pLoad(arrIn As ArrayList)
        arrPOIs = arrIn
        ShowModelHUC8s()
        Me.TopMost = True
        Me.ShowDialog()
    End Sub
#End Region
    Private Sub ShowModelHUC8s()
        Dim dbe As New DAO.DBEngine
        Dim db As DAO.Database = _
            dbe.OpenDatabase(frmMain.PathNameDatabase)
        Dim qdefSQL As DAO.QueryDef
        Dim strSQL, strWhere As String
        Dim rs As DAO.Recordset

        strWhere = Nothing
        If frmAOI1.obnHUC4POI.Checked = True Then
            ' A checked index maps to a HUC4 code by adding 1801, so indices 0 and 2 give 1801 and
            ' 1803.
            For Each i As Integer In frmAOI1.clbHUC4.CheckedIndices
                strWhere = strWhere + CStr(i + 1801) + ","
            Next
            ' Drops the trailing comma, turning "1801,1803," into "1801,1803".
            strWhere = strWhere.Substring(0, strWhere.Length - 1)
            strWhere = " where HUC4 in (" + strWhere + ")"
        End If
        strSQL = "Select * from HUC8" + strWhere + " Order by Ranktemp"
        rs = db.OpenRecordset(strSQL)

        dgvHUC8.Rows.Clear()
        Dim ir As Integer = 0
        Dim row(2) As String
        While rs.EOF = False
            row(0) = False
            ir = ir + 1
            ' Rows come sorted by Ranktemp, so only the five best-ranked HUC8s start checked.
            If ir <= 5 Then row(0) = True
            row(1) = CStr(rs.Fields("HUC8").Value)
            row(2) = CStr(rs.Fields("HUC8Name").Value)
            dgvHUC8.Rows.Add(row)

            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing
        db.Close()
        db = Nothing
    End Sub


    Private Sub btnAllPOI_Click(sender As Object, e As EventArgs) Handles btnAllPOI.Click
        Dim i, j As Integer
        j = dgvHUC8.Rows.Count
        If j = 0 Then Exit Sub
        For i = 0 To j - 1
            dgvHUC8.Rows(i).Cells(0).Value = True
        Next
    End Sub

    Private Sub btnNonePOI_Click(sender As Object, e As EventArgs) Handles btnNonePOI.Click
        Dim i, j As Integer
        j = dgvHUC8.Rows.Count
        If j = 0 Then Exit Sub
        For i = 0 To j - 1
            dgvHUC8.Rows(i).Cells(0).Value = False
        Next
    End Sub

    Private Sub btnInvertPOI_Click(sender As Object, e As EventArgs) Handles btnInvertPOI.Click
        Dim i, j As Integer
        j = dgvHUC8.Rows.Count
        If j = 0 Then Exit Sub
        For i = 0 To j - 1
            If dgvHUC8.Rows(i).Cells(0).Value = True Then
                dgvHUC8.Rows(i).Cells(0).Value = False
            Else
                dgvHUC8.Rows(i).Cells(0).Value = True
            End If
        Next
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        GetHUC8s()
        Dim intCount As Integer = arrHUC8s.Count
        Dim strs As String
        If intCount = 0 Then
            MsgBox("Please select at least one HUC8!")
        Else
            strs = "In total " + CStr(intCount) + " HUC8s are selected. Continue for the next step?"
            ' Answering No returns with the form still open and nothing computed.
            If MsgBox(prompt:=strs, Buttons:=vbYesNo) = vbNo Then Exit Sub

            Me.Panel1.Location = btnBack.Location
            Me.Panel1.Visible = True
            ' Refresh paints the panel before the slow HUC12Ana call blocks the UI thread.
            Me.Refresh()
            HUC12Ana()

            frmAOI4.pLoad(arrHUC8s, arrPOIs)
        End If
    End Sub
    Private Sub HUC12Ana()
        Dim dbe As New DAO.DBEngine
        Dim db As DAO.Database = dbe.OpenDatabase(frmMain.PathNameDatabase)
        Dim exp As String = "pUrban"
        If frmMain.chkAg.Checked = True Then exp = "pAg8182"
        ' The loop reads doubAreas from index 1, pairing the i-th RQ row in FROM_NODE order with
        ' doubAreas(i).
        Dim doubAreas() As Double = TableFun.FILLbyMDB(db, "HUC12", exp, 1, Nothing)
        Dim rs As DAO.Recordset
        rs = db.OpenRecordset("select * from RQ order by FROM_NODE")
        Dim numPOI As Integer = arrPOIs.Count
        Dim i, j As Integer
        ' Rows 1 to 4415 and columns 1 to numPOI hold data; column 0 is left free.
        Dim doub1(4415, numPOI) As Double
        Dim doub2(4415, numPOI) As Double
        i = 1
        While rs.EOF = False
            Dim coef As Double
            ' A zero area gives coefficient 0 instead of dividing by zero; otherwise an area of 50
            ' gives 2.
            If doubAreas(i) = 0 Then
                coef = 0
            Else
                coef = 100 / doubAreas(i)
            End If
            For j = 1 To numPOI
                ' Field names are built from the POI entry, so POI 12 reads c12 and c12acc.
                doub1(i, j) = rs.Fields("c" & arrPOIs(j - 1)).Value * coef
                doub2(i, j) = rs.Fields("c" & arrPOIs(j - 1) & "acc").Value
            Next
            i = i + 1
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing

        Dim doubRank1, doubRank2 As Integer(,)
        doubRank1 = SysFun.rankindexByCol(doub1)
        doubRank2 = SysFun.rankindexByCol(doub2)
        For i = 1 To 4415
            ' Column 0 is reset, then filled with the sum of the POI rank columns; ranks 3 and 5
            ' give 8.
            doubRank1(i, 0) = 0
            doubRank2(i, 0) = 0
            For j = 1 To numPOI
                doubRank1(i, 0) += doubRank1(i, j)
                doubRank2(i, 0) += doubRank2(i, j)
            Next
        Next
        ' A dynaset recordset is needed so Edit and Update can write the rank fields.
        rs = db.OpenRecordset("HUC12", RecordsetTypeEnum.dbOpenDynaset)
        Dim k As Integer
        Do While Not (rs.EOF)
            rs.Edit()
            ' FROM_NODE is used directly as the row index, so it has to fall between 1 and 4415.
            k = CInt(rs.Fields("FROM_NODE").Value)
            rs.Fields("Ranktemp").Value = doubRank1(k, 0)
            rs.Fields("RankAcctemp").Value = doubRank2(k, 0)
            rs.Update()
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing
        db.Close()
        db = Nothing
    End Sub
    Private Sub GetHUC8s()
        arrHUC8s = New ArrayList
        Dim i, j, k As Integer
        j = dgvHUC8.Rows.Count
        For i = 0 To j - 1
            If dgvHUC8.Rows(i).Cells(0).Value Then
                arrHUC8s.Add(dgvHUC8.Rows(i).Cells(1).Value)
            End If
        Next
        k = arrHUC8s.Count
        Dim strIn() As String
        If txtUserHUC8.Text <> Nothing Then
            ' Typed codes are comma-separated, and each is added at most once.
            strIn = txtUserHUC8.Text.Split(",")
            For Each item In strIn
                ' Blanks around a code are dropped, and an empty entry adds nothing.
                item = item.Trim()
                If item = "" Then Continue For
                ' If no match is found, the loop ends with i equal to k, which marks the code as
                ' new.
                For i = 0 To k - 1
                    If item = arrHUC8s(i) Then Exit For
                Next
                If i = k Then
                    arrHUC8s.Add(item)
                    k = k + 1
                End If
            Next
        End If
        strHUC8s = Nothing
        ' Codes are joined with commas and no trailing comma, so "a" and "b" give "a,b".
        For i = 0 To k - 1
            strHUC8s += arrHUC8s(i)
            If i < k - 1 Then strHUC8s += ","
        Next
    End Sub
   
End Class
