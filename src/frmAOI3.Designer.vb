<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAOI3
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAOI3))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtUserHUC8 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnInvertPOI = New System.Windows.Forms.Button()
        Me.btnNonePOI = New System.Windows.Forms.Button()
        Me.btnAllPOI = New System.Windows.Forms.Button()
        Me.dgvHUC8 = New System.Windows.Forms.DataGridView()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Check_for_POI = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ChemCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ChemName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvHUC8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.8!, CType((System.Drawing.FontStyle.Italic Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(171, 29)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "HUC8 Analysis"
        '
        'txtUserHUC8
        '
        Me.txtUserHUC8.Location = New System.Drawing.Point(17, 470)
        Me.txtUserHUC8.Multiline = True
        Me.txtUserHUC8.Name = "txtUserHUC8"
        Me.txtUserHUC8.Size = New System.Drawing.Size(672, 49)
        Me.txtUserHUC8.TabIndex = 24
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 440)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(484, 17)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "Part 2: Additional HUC8s specified by a user (comma-delimited chem_code)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(353, 17)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Part 1: Select HUC8s from model-prioritized pesticides:"
        '
        'btnInvertPOI
        '
        Me.btnInvertPOI.Location = New System.Drawing.Point(695, 381)
        Me.btnInvertPOI.Name = "btnInvertPOI"
        Me.btnInvertPOI.Size = New System.Drawing.Size(75, 44)
        Me.btnInvertPOI.TabIndex = 20
        Me.btnInvertPOI.Text = "Invert Selection"
        Me.btnInvertPOI.UseVisualStyleBackColor = True
        '
        'btnNonePOI
        '
        Me.btnNonePOI.Location = New System.Drawing.Point(695, 331)
        Me.btnNonePOI.Name = "btnNonePOI"
        Me.btnNonePOI.Size = New System.Drawing.Size(75, 44)
        Me.btnNonePOI.TabIndex = 19
        Me.btnNonePOI.Text = "Select None"
        Me.btnNonePOI.UseVisualStyleBackColor = True
        '
        'btnAllPOI
        '
        Me.btnAllPOI.Location = New System.Drawing.Point(695, 280)
        Me.btnAllPOI.Name = "btnAllPOI"
        Me.btnAllPOI.Size = New System.Drawing.Size(75, 45)
        Me.btnAllPOI.TabIndex = 18
        Me.btnAllPOI.Text = "Select All"
        Me.btnAllPOI.UseVisualStyleBackColor = True
        '
        'dgvHUC8
        '
        Me.dgvHUC8.AllowUserToAddRows = False
        Me.dgvHUC8.AllowUserToDeleteRows = False
        Me.dgvHUC8.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvHUC8.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Check_for_POI, Me.ChemCode, Me.ChemName})
        Me.dgvHUC8.Location = New System.Drawing.Point(17, 74)
        Me.dgvHUC8.Name = "dgvHUC8"
        Me.dgvHUC8.RowTemplate.Height = 24
        Me.dgvHUC8.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvHUC8.Size = New System.Drawing.Size(672, 351)
        Me.dgvHUC8.TabIndex = 21
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(695, 525)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 17
        Me.btnNext.Text = "Next >"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnBack
        '
        Me.btnBack.Location = New System.Drawing.Point(614, 525)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 23)
        Me.btnBack.TabIndex = 16
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = True
        Me.btnBack.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Location = New System.Drawing.Point(312, 255)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(158, 45)
        Me.Panel1.TabIndex = 25
        Me.Panel1.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(44, 40)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(53, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(95, 17)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Please wait ..."
        '
        'Check_for_POI
        '
        Me.Check_for_POI.HeaderText = "AOI?"
        Me.Check_for_POI.Name = "Check_for_POI"
        Me.Check_for_POI.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Check_for_POI.Width = 50
        '
        'ChemCode
        '
        Me.ChemCode.HeaderText = "HUC8"
        Me.ChemCode.Name = "ChemCode"
        Me.ChemCode.ReadOnly = True
        Me.ChemCode.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ChemCode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ChemCode.Width = 85
        '
        'ChemName
        '
        Me.ChemName.HeaderText = "HUC8Name"
        Me.ChemName.Name = "ChemName"
        Me.ChemName.ReadOnly = True
        Me.ChemName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ChemName.Width = 300
        '
        'frmAOI3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 555)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.txtUserHUC8)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnInvertPOI)
        Me.Controls.Add(Me.btnNonePOI)
        Me.Controls.Add(Me.btnAllPOI)
        Me.Controls.Add(Me.dgvHUC8)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAOI3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AOI/POI Determination Wizard (page 3 of 4)"
        CType(Me.dgvHUC8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtUserHUC8 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnInvertPOI As System.Windows.Forms.Button
    Friend WithEvents btnNonePOI As System.Windows.Forms.Button
    Friend WithEvents btnAllPOI As System.Windows.Forms.Button
    Friend WithEvents dgvHUC8 As System.Windows.Forms.DataGridView
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Check_for_POI As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ChemCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ChemName As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
