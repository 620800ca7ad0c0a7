' Copies Access table data into a table named temp, through OLE DB or through DAO. QueryADONET
' copies the first ten PUR rows inside an .accdb file. QueryPUR runs the SQL typed into txtSQL
' against an .mdb file, exports temp to the workbook temp.xls in the current directory and offers
' to open it. Both clear an existing temp before writing to it.
Imports System.Data.OleDb
Imports DAO

Public Class PURQuery

    Private Sub btnSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSQL.Click
        QueryADONET()
    End Sub
    Sub QueryADONET()
        ' An .accdb file needs the ACE provider; Jet 4.0 opens only .mdb files.
        Dim myConnection As New OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;data source=D:\1.accdb")
        myConnection.Open()
        ' SELECT ... INTO cannot create a table that already exists, so an earlier temp is dropped.
        If myConnection.GetSchema("Tables", {Nothing, Nothing, "temp", Nothing}).Rows.Count > 0 Then
            Call New OleDb.OleDbCommand("DROP TABLE temp", myConnection).ExecuteNonQuery()
        End If
        Dim myCommand As New OleDb.OleDbCommand("SELECT top 10 * INTO temp from PUR", myConnection)
        myCommand.ExecuteNonQuery()
        myConnection.Close()
    End Sub

    Sub QueryPUR()
        Dim testEngine As New DAO.DBEngine
        Dim testdbase As DAO.Database = testEngine.OpenDatabase("D:\1.mdb")

        If IsTableExist(testdbase, "temp") Then testdbase.Execute("drop table temp")

        Dim strSQL As String
       

        Dim strPath As String = My.Computer.FileSystem.CurrentDirectory & "\"
        ' A leftover workbook is removed first; if it is locked, the user is told, the database is
        ' closed and no SQL runs.
        If My.Computer.FileSystem.FileExists(strPath & "temp.xls") Then
            Try
                My.Computer.FileSystem.DeleteFile(strPath & "temp.xls")
            Catch ex As Exception
                strSQL = "The file [temp.xls] is being used by another person or program. "
                strSQL = strSQL & "Close any programs that might be using the file and try again."
                MsgBox(strSQL)
                testdbase.Close()
                Exit Sub
            End Try

        End If

        ' The export below reads a table named temp, so the typed statement has to leave one, for
        ' example SELECT ... INTO temp.
        strSQL = txtSQL.Text
        testdbase.Execute(strSQL)

        testdbase.Execute("SELECT * INTO [Excel 8.0;HDR=Yes;DATABASE=temp.xls].[Sheet1] FROM [temp]")
        testdbase.Close()
        strSQL = "Query has executed successfully. Results are saved in [temp.xls]." & vbCr
        strSQL = strSQL & "[Yes] to view the results."
        ' Yes opens the workbook through the shell, so its associated program shows it.
        If vbYes = MsgBox(strSQL, vbYesNo) Then
            Dim p As New Process
            Dim psi As New ProcessStartInfo(strPath & "temp.xls")
            psi.UseShellExecute = True
            psi.WindowStyle = ProcessWindowStyle.Normal
            p.StartInfo = psi
            p.Start()
        End If


    End Sub
End Class
