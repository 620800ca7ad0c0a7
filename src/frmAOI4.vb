' Flags low-contribution POIs for each HUC12, builds a ranked shortlist of HUC12s for each chosen
' HUC8, writes it to AOIPOI.csv in the current directory and shows it in a grid. pLoad must be
' called first: it stores the HUC8 and POI lists, sets the cutoff boxes, runs ShowHUC12, closes
' the previous form and shows this one modally. ShowHUC12 opens the database, calls
' FindIrrelevantPOI to fill CHEMCODE_IRR, rebuilds HUC12temp, exports it and loads the grid. The
' re-run button repeats this with the current box values, and closing this form closes the three
' earlier AOI forms.
Imports System.Windows.Forms

Public Class frmAOI4
    Dim arrHUC8 As System.Collections.ArrayList
    Dim arrPOI As System.Collections.ArrayList
    Dim nHUC8 As Integer
    Dim nPOI As Integer

    ''' <summary>
    ''' When both agriculture and urban are checked, both cutoffs are locked at 0. ShowHUC12 then
    ''' drops the land-use filter, and no ratio can be above 0 and below 0, so no POI is flagged.
    ''' </summary>
    Public Sub pLoad(ByVal arrIn1 As System.Collections.ArrayList, ByVal arrIn2 As System.Collections.ArrayList)  'load checked HUC8s and POIs
        arrHUC8 = arrIn1
        nHUC8 = arrHUC8.Count
        arrPOI = arrIn2
        nPOI = arrPOI.Count
        If frmMain.chkAg.Checked = True And frmMain.chkUrban.Checked = True Then
            txtLanduseCut.Enabled = False
            txtLanduseCut.Text = 0
            txtPCut.Enabled = False
            txtPCut.Text = 0
        Else
            txtLanduseCut.Enabled = True
            txtLanduseCut.Text = 20
            txtPCut.Enabled = True
            txtPCut.Text = 75
        End If
        ' The grid is filled before ShowDialog, so the form opens with results.
        ShowHUC12()
        frmAOI3.TopMost = False
        frmAOI3.Hide() : frmAOI3.Close()
        frmAOI3.Panel1.Visible = False
        Me.TopMost = True
        Me.ShowDialog()
    End Sub

    Private Sub btnShowHUC12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowHUC12.Click
        ShowHUC12()
    End Sub

    ''' <summary>
    ''' The two arrays are indexed by row position (1 to 4415) and POI position (1 to nPOI), with
    ''' row position treated as the node number. This requires RQ and RQall to hold the same rows in
    ''' the same FROM_NODE order, with nodes numbered consecutively from 1.
    ''' </summary>
    Private Sub FindIrrelevantPOI(ByVal dbAOI As DAO.Database)
        Dim rs1 As DAO.Recordset
        Dim rs2 As DAO.Recordset
        Dim myAccWY(4415, nPOI) As Double
        Dim myCWY(4415, nPOI) As Double
        Dim FromNode As Integer
        Dim strIrr As String
        Dim cutp As Single

        rs1 = dbAOI.OpenRecordset("select * from RQ order by FROM_NODE")
        rs2 = dbAOI.OpenRecordset("select * from RQall order by FROM_NODE")
        Dim nCount As Integer = 1
        While rs1.EOF = False
            For i = 1 To nPOI
                ' Each POI has a column named "c" & code & "acc" in both tables.
                myCWY(nCount, i) = rs2.Fields("c" & arrPOI(i - 1) & "acc").Value
                myAccWY(nCount, i) = rs1.Fields("c" & arrPOI(i - 1) & "acc").Value
                ' The ratio is RQ over RQall, for example 3 / 12 = 0.25. When the RQall value is
                ' not positive, the cell keeps that value and is never flagged.
                If myCWY(nCount, i) > 0 Then
                    myCWY(nCount, i) = myAccWY(nCount, i) / myCWY(nCount, i)
                End If
            Next
            nCount = nCount + 1
            rs1.MoveNext()
            rs2.MoveNext()
        End While
        rs1.Close()
        rs1 = Nothing
        rs2.Close()
        rs2 = Nothing

        rs1 = dbAOI.OpenRecordset("HUC12", DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' A box value of 75 gives a cutoff of 0.75, so the 0.25 ratio above is flagged.
        cutp = CSng(txtPCut.Text) / 100 'input by users
        Do While rs1.EOF = False
            rs1.Edit()
            FromNode = rs1.Fields("FROM_NODE").Value
            ' The value is reset for each record and stays Nothing when no POI qualifies;
            ' otherwise it becomes a list such as "A,B," with a trailing comma.
            strIrr = Nothing
            For i = 1 To nPOI
                If myCWY(FromNode, i) > 0 And myCWY(FromNode, i) < cutp Then
                    strIrr += arrPOI(i - 1) & ","
                End If
            Next
            rs1.Fields("CHEMCODE_IRR").Value = strIrr
            rs1.Update()
            rs1.MoveNext()
        Loop
    End Sub


    Private Sub ShowHUC12()
        Dim dbAOI As DAO.Database
        dgvHUC12.Visible = False
        Panel1.Visible = True
        Me.Refresh()
        Dim dbEngine = New DAO.DBEngine
        dbAOI = dbEngine.OpenDatabase(frmMain.PathNameDatabase)

        Call FindIrrelevantPOI(dbAOI)

        ' The first query below creates HUC12temp with SELECT INTO, so any old copy must be
        ' removed first.
        If IsTableExist(dbAOI, "HUC12temp") = True Then
            dbAOI.Execute("drop table HUC12temp")
        End If

        Dim bFirstEntry As Boolean = True
        Dim i, ntop As Integer
        Dim strSQL, strUseCut, HUC12Path, HUC12File As String
        Dim rs As DAO.Recordset
        Dim useCutHUC12 As Single

        ntop = CInt(txtnTopHUC12.Text)

        ' By default the filter keeps HUC12s with pUrban above the cutoff (20 gives " and
        ' pUrban>20"), and it switches to pAg8182 when agriculture is checked.
        If frmMain.chkAg.Checked = True And frmMain.chkUrban.Checked = True Then
            strUseCut = Nothing
        Else
            useCutHUC12 = CSng(txtLanduseCut.Text)         'input by users
            strUseCut = " and pUrban>" & useCutHUC12
            If frmMain.chkAg.Checked = True Then strUseCut = " and pAg8182>" & useCutHUC12
        End If

        ' For each HUC8, up to ntop mainstem rows (TYPE=1) ranked by RankAcctemp are added, then
        ' up to ntop rows of any type ranked by Ranktemp, labelled Tributary. The first query
        ' creates the table and later ones insert into it. Tributary rows supply no CHEMCODE_IRR,
        ' so it stays null for them.
        For i = 1 To nHUC8
            strSQL = "select top " & ntop & " HUC,HUCNAME,'Mainstem' as MainTrib,CHEMCODE_IRR "
            If bFirstEntry = True Then
                strSQL = strSQL & "into HUC12temp "
                bFirstEntry = False
            Else
                strSQL = "insert into HUC12temp " & strSQL
            End If
            strSQL = strSQL + ("from HUC12 where HUC8=" & arrHUC8(i - 1) & " and TYPE=1" & strUseCut)
            strSQL = strSQL & " order by RankAcctemp"
            dbAOI.Execute(strSQL)
            strSQL = "insert into HUC12temp select top " & ntop & " HUC,HUCNAME,'Tributary' as MainTrib "
            strSQL = strSQL + ("from HUC12 where HUC8=" & arrHUC8(i - 1) & strUseCut)
            strSQL = strSQL & " order by Ranktemp"
            dbAOI.Execute(strSQL)

        Next

        HUC12Path = My.Computer.FileSystem.CurrentDirectory & "\"
        HUC12File = "AOIPOI.csv"
        ' The Text export below writes the file fresh, so any earlier copy is deleted.
        If System.IO.File.Exists(HUC12Path & HUC12File) Then
            System.IO.File.Delete(HUC12Path & HUC12File)
        End If
        strSQL = "SELECT * INTO [Text;FMT=TabDelimited;DATABASE=" & HUC12Path & "].[" & HUC12File & "] FROM [HUC12temp]"
        dbAOI.Execute(strSQL)

        dgvHUC12.Rows.Clear()
        Dim objects(3) As String

        rs = dbAOI.OpenRecordset("HUC12temp", DAO.RecordsetTypeEnum.dbOpenDynaset)

        While rs.EOF = False
            objects(0) = rs.Fields("HUC").Value
            objects(1) = rs.Fields("HUCNAME").Value
            objects(2) = rs.Fields("MainTrib").Value
            objects(3) = Nothing
            ' Only mainstem rows show the flagged POI list, and a null value leaves the cell
            ' empty.
            If objects(2) = "Mainstem" Then
                If rs.Fields("CHEMCODE_IRR").Value IsNot System.DBNull.Value Then
                    objects(3) = rs.Fields("CHEMCODE_IRR").Value
                End If
            End If
            dgvHUC12.Rows.Add(objects)
            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing
        dbAOI.Close()
        dbAOI = Nothing
        dgvHUC12.Visible = True
        Panel1.Visible = False
        Me.Refresh()
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Me.TopMost = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' The export copies the file written by the last ShowHUC12, overwriting the chosen target.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim InFileName As String
        Dim OutFileName As String

        InFileName = My.Computer.FileSystem.CurrentDirectory & "\AOIPOI.csv"

        Dim diaSaveDataFile As New SaveFileDialog
        diaSaveDataFile.Filter = "CSV (Comma delimited) (*.csv)|*.csv"

        If diaSaveDataFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            OutFileName = diaSaveDataFile.FileName
            System.IO.File.Copy(InFileName, OutFileName, True)
        End If
    End Sub

    Private Sub FinalizedAOI()
        frmAOI1.Close()
        frmAOI2.Close()
        frmAOI3.Close()
    End Sub

    ''' <summary>
    ''' Closing this last step also closes the earlier AOI forms.
    ''' </summary>
    Private Sub frmAOI4_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call FinalizedAOI()
    End Sub

End Class
