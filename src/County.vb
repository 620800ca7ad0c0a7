''' <summary>
''' Collects the checked counties and passes them to frmMain.receivecounty.
''' </summary>
Public Class County

    Private Sub btnPercentileOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPercentileOK.Click
        Dim clist As New ArrayList
        Dim co_indx As Integer

        For indx As Integer = 0 To chklsbCounty.Items.Count - 1
            If chklsbCounty.GetItemChecked(indx) Then
                ' Positions are stored 1-based, so the first list item is sent as 1.
                co_indx = indx + 1
                clist.Add(co_indx)
            End If
        Next

        Me.Hide() : Me.Close()

        frmMain.receivecounty(clist)
    End Sub
End Class
