<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class percentile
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtp5 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtp4 = New System.Windows.Forms.TextBox()
        Me.txtp3 = New System.Windows.Forms.TextBox()
        Me.txtp2 = New System.Windows.Forms.TextBox()
        Me.txtp1 = New System.Windows.Forms.TextBox()
        Me.btnPercentileOK = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(222, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Specify percentage for each rank:"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtp5, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.txtp4, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.txtp3, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.txtp2, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.txtp1, 1, 4)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(9, 40)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(219, 131)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 17)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Very high:"
        '
        'txtp5
        '
        Me.txtp5.Location = New System.Drawing.Point(112, 3)
        Me.txtp5.Name = "txtp5"
        Me.txtp5.Size = New System.Drawing.Size(100, 22)
        Me.txtp5.TabIndex = 1
        Me.txtp5.Text = "2"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 17)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "High:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 17)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Moderate:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 78)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(37, 17)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Low:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 104)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 17)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Very low:"
        '
        'txtp4
        '
        Me.txtp4.Location = New System.Drawing.Point(112, 29)
        Me.txtp4.Name = "txtp4"
        Me.txtp4.Size = New System.Drawing.Size(100, 22)
        Me.txtp4.TabIndex = 6
        Me.txtp4.Text = "4"
        '
        'txtp3
        '
        Me.txtp3.Location = New System.Drawing.Point(112, 55)
        Me.txtp3.Name = "txtp3"
        Me.txtp3.Size = New System.Drawing.Size(100, 22)
        Me.txtp3.TabIndex = 7
        Me.txtp3.Text = "8"
        '
        'txtp2
        '
        Me.txtp2.Location = New System.Drawing.Point(112, 81)
        Me.txtp2.Name = "txtp2"
        Me.txtp2.Size = New System.Drawing.Size(100, 22)
        Me.txtp2.TabIndex = 8
        Me.txtp2.Text = "16"
        '
        'txtp1
        '
        Me.txtp1.Location = New System.Drawing.Point(112, 107)
        Me.txtp1.Name = "txtp1"
        Me.txtp1.Size = New System.Drawing.Size(100, 22)
        Me.txtp1.TabIndex = 9
        Me.txtp1.Text = "70"
        '
        'btnPercentileOK
        '
        Me.btnPercentileOK.Location = New System.Drawing.Point(153, 175)
        Me.btnPercentileOK.Name = "btnPercentileOK"
        Me.btnPercentileOK.Size = New System.Drawing.Size(75, 23)
        Me.btnPercentileOK.TabIndex = 2
        Me.btnPercentileOK.Text = "OK"
        Me.btnPercentileOK.UseVisualStyleBackColor = True
        '
        'percentile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(239, 202)
        Me.Controls.Add(Me.btnPercentileOK)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "percentile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesticide use ranking"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtp5 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtp4 As System.Windows.Forms.TextBox
    Friend WithEvents txtp3 As System.Windows.Forms.TextBox
    Friend WithEvents txtp2 As System.Windows.Forms.TextBox
    Friend WithEvents txtp1 As System.Windows.Forms.TextBox
    Friend WithEvents btnPercentileOK As System.Windows.Forms.Button
End Class
