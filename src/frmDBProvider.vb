''' <summary>
''' Fills the grid with the OLE DB providers the machine reports when the form loads.
''' </summary>
Public Class frmDBProvider

    Private Sub DBProvider_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objDBProvider As New System.Data.OleDb.OleDbEnumerator()

        DataGridView1.DataSource = objDBProvider.GetElements()
    End Sub
End Class
