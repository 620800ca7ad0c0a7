<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTraversal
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtHUClocal = New System.Windows.Forms.TextBox()
        Me.btnTraverse = New System.Windows.Forms.Button()
        Me.txtHUC12s = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(139, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Downstream HUC12:"
        '
        'txtHUClocal
        '
        Me.txtHUClocal.Location = New System.Drawing.Point(12, 34)
        Me.txtHUClocal.MaxLength = 12
        Me.txtHUClocal.Name = "txtHUClocal"
        Me.txtHUClocal.Size = New System.Drawing.Size(100, 22)
        Me.txtHUClocal.TabIndex = 1
        '
        'btnTraverse
        '
        Me.btnTraverse.Location = New System.Drawing.Point(179, 34)
        Me.btnTraverse.Name = "btnTraverse"
        Me.btnTraverse.Size = New System.Drawing.Size(75, 23)
        Me.btnTraverse.TabIndex = 2
        Me.btnTraverse.Text = "Traverse"
        Me.btnTraverse.UseVisualStyleBackColor = True
        '
        'txtHUC12s
        '
        Me.txtHUC12s.Location = New System.Drawing.Point(12, 99)
        Me.txtHUC12s.Multiline = True
        Me.txtHUC12s.Name = "txtHUC12s"
        Me.txtHUC12s.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtHUC12s.Size = New System.Drawing.Size(242, 343)
        Me.txtHUC12s.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(210, 34)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Contributing HUC12s " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(inc" & _
    "luding the downstream one):"
        '
        'frmTraversal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(263, 456)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtHUC12s)
        Me.Controls.Add(Me.btnTraverse)
        Me.Controls.Add(Me.txtHUClocal)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTraversal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Traversal of HUC12s"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtHUClocal As System.Windows.Forms.TextBox
    Friend WithEvents btnTraverse As System.Windows.Forms.Button
    Friend WithEvents txtHUC12s As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
