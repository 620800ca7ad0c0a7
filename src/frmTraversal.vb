' Checks that the typed unit code has 12 characters, opens the database through DAO, gets the
' upstream list from frmMain.Prepare_Upstream and writes one code per line into txtHUC12s.
Option Strict Off

Imports System.Windows.Forms

Public Class frmTraversal
    Private Sub btnTraverse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTraverse.Click
        Dim path() As String
        Dim num As Integer
        Dim i As Integer
        Dim strHUC12Downstream As String
        Dim daoDBEngine As DAO.DBEngine
        Dim daoDB As DAO.Database

        ' Only the length is tested, so any 12 characters pass.
        If txtHUClocal.Text.Length <> 12 Then
            MsgBox("Not a valid 12-digit unit code!")
            Exit Sub
        End If
        strHUC12Downstream = txtHUClocal.Text
        daoDBEngine = New DAO.DBEngine
        daoDB = daoDBEngine.OpenDatabase(frmMain.PathNameDatabase)
        path = frmMain.Prepare_Upstream(daoDB, strHUC12Downstream, "HUC")
        ' Element 0 holds the entry count as text, and the codes sit in elements 1 through that
        ' count.
        num = CInt(path(0))
        txtHUC12s.Clear()
        For i = 1 To num
            txtHUC12s.AppendText(path(i) & Environment.NewLine)
        Next
        daoDB.Close()
        daoDB = Nothing
    End Sub
End Class
