<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class County
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chklsbCounty = New System.Windows.Forms.CheckedListBox
        Me.btnPercentileOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'chklsbCounty
        '
        Me.chklsbCounty.CheckOnClick = True
        Me.chklsbCounty.FormattingEnabled = True
        Me.chklsbCounty.Items.AddRange(New Object() {"[ 1] Alameda", "[ 2] Alpine", "[ 3] Amador", "[ 4] Butte", "[ 5] Calaveras", "[ 6] Colusa", "[ 7] Contra Costa", "[ 8] Del Norte", "[ 9] El Dorado", "[10] Fresno", "[11] Glenn", "[12] Humboldt", "[13] Imperial", "[14] Inyo", "[15] Kern", "[16] Kings", "[17] Lake", "[18] Lassen", "[19] Los Angeles", "[20] Madera", "[21] Marin", "[22] Mariposa", "[23] Mendocino", "[24] Merced", "[25] Modoc", "[26] Mono", "[27] Monterey", "[28] Napa", "[29] Nevada", "[30] Orange", "[31] Placer", "[32] Plumas", "[33] Riverside", "[34] Sacramento", "[35] San Benito", "[36] San Bernardino", "[37] San Diego", "[38] San Francisco", "[39] San Joaquin", "[40] San Luis Obispo", "[41] San Mateo", "[42] Santa Barbara", "[43] Santa Clara", "[44] Santa Cruz", "[45] Shasta", "[46] Sierra", "[47] Siskiyou", "[48] Solano", "[49] Sonoma", "[50] Stanislaus", "[51] Sutter", "[52] Tehama", "[53] Trinity", "[54] Tulare", "[55] Tuolumne", "[56] Ventura", "[57] Yolo", "[58] Yuba"})
        Me.chklsbCounty.Location = New System.Drawing.Point(12, 12)
        Me.chklsbCounty.Name = "chklsbCounty"
        Me.chklsbCounty.Size = New System.Drawing.Size(216, 157)
        Me.chklsbCounty.TabIndex = 0
        '
        'btnPercentileOK
        '
        Me.btnPercentileOK.Location = New System.Drawing.Point(153, 175)
        Me.btnPercentileOK.Name = "btnPercentileOK"
        Me.btnPercentileOK.Size = New System.Drawing.Size(75, 23)
        Me.btnPercentileOK.TabIndex = 3
        Me.btnPercentileOK.Text = "OK"
        Me.btnPercentileOK.UseVisualStyleBackColor = True
        '
        'County
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(239, 202)
        Me.Controls.Add(Me.btnPercentileOK)
        Me.Controls.Add(Me.chklsbCounty)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "County"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "County"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chklsbCounty As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnPercentileOK As System.Windows.Forms.Button
End Class
