''' <summary>
''' Shows the program title with the version taken from frmMain and a list of components whose
''' description appears in a text box. Each list position from 0 to 5 maps to one fixed description,
''' and any other position clears the box. The button closes the dialog.
''' </summary>
Public NotInheritable Class AboutBox2

    Private Sub AboutBox2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting the index raises SelectedIndexChanged, so the first description is already
        ' filled in when the dialog appears.
        lbxComponents.SelectedIndex = 0

        Label1.Text = "Pesticide Prioritization for Surface Water Monitoring, Ver." & frmMain.Version
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub lbxComponents_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxComponents.SelectedIndexChanged
        Dim indx As Integer
        Dim comDes As String

        indx = lbxComponents.SelectedIndex

        ' If the index is outside 0 to 5, such as -1 when nothing is selected, comDes stays
        ' Nothing and the text box is cleared.
        comDes = Nothing
        Select Case indx
            Case 0
                comDes = "This component automatically retrieves PUR data from the NAA Oracle database."
            Case 1
                comDes = "Prepared PUR data for 1990-2011, grouped by AI, county, month, and site."
            Case 2
                comDes = "Ranking system by Whitcombe (2008) for acute toxicity of pesticides to aquatic species."
            Case 3
                comDes = "Ranking system by Whitcombe (2008) for statewide annual pesticide use."
            Case 4
                comDes = "Ranking system with percentiles as critical values."
            Case 5
                comDes = "Export the prioritization result to MS EXCEL format."
        End Select

        txtCompDescription.Text = comDes
    End Sub
End Class
