' Copies the BEA and BEC values of each parent chemical from the ppdbsimple table into its
' pur_ppdb_IDmap row, matched by CHEM_CODE, and adds a map row for each listed degradate not
' already mapped by PPDBID. The remaining handlers open a help page and enable text boxes
' according to their check boxes.
Imports System
Imports System.Math
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel  ' add reference to Microsoft Excel

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' old table

        Dim db As DAO.Database = myGetMDB("D:\OBVAREN\prioritization\data\data.mdb")
        Dim rsOld, rsNew As DAO.Recordset
        Dim BEA, BEC As Single
        Dim currentMetID, currentMetCount As Integer
        Dim currentMetName, currentName As String
        Dim CHEM_CODE As Integer
        Dim i, kount As Integer


        'rsNew
        rsOld = db.OpenRecordset("ppdbsimple", DAO.RecordsetTypeEnum.dbOpenDynaset)
        rsNew = db.OpenRecordset("pur_ppdb_IDmap", DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' Each branch must call MoveNext before reaching the loop end, or the same row would be
        ' read forever.
        While Not rsOld.EOF
            currentName = rsOld.Fields("PPDBNAME").Value
            BEA = rsOld.Fields("BEA").Value
            BEC = rsOld.Fields("BEC").Value

            CHEM_CODE = GetPROPvalue(rsOld, "CHEM_CODE", -1)
            rsNew.FindFirst("CHEM_CODE=" & CHEM_CODE)


            ' A parent without a map row is skipped, along with its degradates, so those
            ' degradates are never added.
            If rsNew.NoMatch Then
                rsOld.MoveNext()
                GoTo generatemw

            Else
                rsNew.Edit()
                rsNew.Fields("PPDBBEA").Value = BEA
                rsNew.Fields("PPDBBEC").Value = BEC
                rsNew.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            End If

            ' MetN gives how many numbered field sets to read, e.g. MetN = 2 reads MetID1,
            ' MetName1 and so on, then MetID2 and MetName2.
            currentMetCount = rsOld.Fields("MetN").Value
            If currentMetCount = 0 Then
                rsOld.MoveNext()
                ' The jump skips the shared MoveNext further down, so this branch advances the
                ' cursor itself.
                GoTo generatemw
            End If
forloop:
            For i = 1 To currentMetCount
                currentMetID = rsOld.Fields("MetID" & i).Value
                currentMetName = rsOld.Fields("MetName" & i).Value
                BEA = rsOld.Fields("MetBEA" & i).Value
                BEC = rsOld.Fields("MetBEC" & i).Value

                ' The search covers the whole map table, so a degradate shared by several parents
                ' is added once and its note names the first parent processed.
                rsNew.FindFirst("PPDBID=" & currentMetID)


                If rsNew.NoMatch Then
                    rsNew.AddNew()
                    rsNew.Fields("PPDBID").Value = currentMetID
                    rsNew.Fields("PPDBNAME").Value = currentMetName
                    rsNew.Fields("notes").Value = "degradate of " & currentName
                    rsNew.Fields("PPDBBEA").Value = BEA
                    rsNew.Fields("PPDBBEC").Value = BEC
                    rsNew.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                End If
            Next

            rsOld.MoveNext()
generatemw:
        End While
        rsOld.Close()
        rsNew.Close()
        db.Close()


    End Sub

    Private Sub ProjectHomepageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectHomepageToolStripMenuItem.Click
        ' Opens the page with the system's default handler.
        System.Diagnostics.Process.Start("http://www.surface-water.example/docs/emon/surfwtr/monitoring_methods.htm")
    End Sub

    Private Sub chkProbability4UseRanking_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProbability4UseRanking.CheckedChanged
        txtProbability4UseRanking.Enabled = chkProbability4UseRanking.Checked
    End Sub

    Private Sub chkFinalList_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFinalList.CheckedChanged
        ' Both reporting cutoffs are editable only while the final-list option is checked.
        Me.txtFinalScore_ReportingCutoff.Enabled = Me.chkFinalList.Checked
        Me.txtUseScore_ReportingCutoff.Enabled = Me.chkFinalList.Checked
    End Sub
End Class
