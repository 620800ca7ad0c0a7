<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAOI2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAOI2))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.btnInvertPOI = New System.Windows.Forms.Button()
        Me.btnNonePOI = New System.Windows.Forms.Button()
        Me.btnAllPOI = New System.Windows.Forms.Button()
        Me.dgvPOI = New System.Windows.Forms.DataGridView()
        Me.isPOI = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ChemCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ChemName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UseS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToxS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FinalS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtUserPOI = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        CType(Me.dgvPOI, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.Label1.Size = New System.Drawing.Size(161, 29)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "POI Selection"
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(695, 525)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 8
        Me.btnNext.Text = "Next >"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnBack
        '
        Me.btnBack.Location = New System.Drawing.Point(614, 525)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 23)
        Me.btnBack.TabIndex = 7
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = True
        Me.btnBack.Visible = False
        '
        'btnInvertPOI
        '
        Me.btnInvertPOI.Location = New System.Drawing.Point(695, 381)
        Me.btnInvertPOI.Name = "btnInvertPOI"
        Me.btnInvertPOI.Size = New System.Drawing.Size(75, 44)
        Me.btnInvertPOI.TabIndex = 11
        Me.btnInvertPOI.Text = "Invert Selection"
        Me.btnInvertPOI.UseVisualStyleBackColor = True
        '
        'btnNonePOI
        '
        Me.btnNonePOI.Location = New System.Drawing.Point(695, 331)
        Me.btnNonePOI.Name = "btnNonePOI"
        Me.btnNonePOI.Size = New System.Drawing.Size(75, 44)
        Me.btnNonePOI.TabIndex = 10
        Me.btnNonePOI.Text = "Select None"
        Me.btnNonePOI.UseVisualStyleBackColor = True
        '
        'btnAllPOI
        '
        Me.btnAllPOI.Location = New System.Drawing.Point(695, 280)
        Me.btnAllPOI.Name = "btnAllPOI"
        Me.btnAllPOI.Size = New System.Drawing.Size(75, 45)
        Me.btnAllPOI.TabIndex = 9
        Me.btnAllPOI.Text = "Select All"
        Me.btnAllPOI.UseVisualStyleBackColor = True
        '
        'dgvPOI
        '
        Me.dgvPOI.AllowUserToAddRows = False
        Me.dgvPOI.AllowUserToDeleteRows = False
        Me.dgvPOI.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPOI.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.isPOI, Me.ChemCode, Me.ChemName, Me.UseS, Me.ToxS, Me.FinalS})
        Me.dgvPOI.Location = New System.Drawing.Point(17, 74)
        Me.dgvPOI.Name = "dgvPOI"
        Me.dgvPOI.RowTemplate.Height = 24
        Me.dgvPOI.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvPOI.Size = New System.Drawing.Size(672, 351)
        Me.dgvPOI.TabIndex = 12
        '
        'isPOI
        '
        Me.isPOI.HeaderText = "POI?"
        Me.isPOI.Name = "isPOI"
        Me.isPOI.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.isPOI.Width = 50
        '
        'ChemCode
        '
        Me.ChemCode.HeaderText = "ChemCode"
        Me.ChemCode.Name = "ChemCode"
        Me.ChemCode.ReadOnly = True
        Me.ChemCode.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ChemCode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ChemCode.Width = 85
        '
        'ChemName
        '
        Me.ChemName.HeaderText = "ChemName"
        Me.ChemName.Name = "ChemName"
        Me.ChemName.ReadOnly = True
        Me.ChemName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ChemName.Width = 225
        '
        'UseS
        '
        Me.UseS.HeaderText = "UseScore"
        Me.UseS.Name = "UseS"
        Me.UseS.ReadOnly = True
        Me.UseS.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.UseS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UseS.Width = 80
        '
        'ToxS
        '
        Me.ToxS.HeaderText = "ToxScore"
        Me.ToxS.Name = "ToxS"
        Me.ToxS.ReadOnly = True
        Me.ToxS.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ToxS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ToxS.Width = 80
        '
        'FinalS
        '
        Me.FinalS.HeaderText = "FinalScore"
        Me.FinalS.Name = "FinalS"
        Me.FinalS.ReadOnly = True
        Me.FinalS.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FinalS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FinalS.Width = 80
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(339, 17)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Part 1: Select POIs from model-prioritized pesticides:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 440)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(470, 17)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Part 2: Additional POIs specified by a user (comma-delimited chem_code)"
        '
        'txtUserPOI
        '
        Me.txtUserPOI.Location = New System.Drawing.Point(17, 470)
        Me.txtUserPOI.Multiline = True
        Me.txtUserPOI.Name = "txtUserPOI"
        Me.txtUserPOI.Size = New System.Drawing.Size(672, 49)
        Me.txtUserPOI.TabIndex = 15
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Location = New System.Drawing.Point(623, 431)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(158, 45)
        Me.Panel1.TabIndex = 16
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
        'frmAOI2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 555)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.txtUserPOI)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnInvertPOI)
        Me.Controls.Add(Me.btnNonePOI)
        Me.Controls.Add(Me.btnAllPOI)
        Me.Controls.Add(Me.dgvPOI)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAOI2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AOI/POI Determination Wizard (page 2 of 4)"
        CType(Me.dgvPOI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnInvertPOI As System.Windows.Forms.Button
    Friend WithEvents btnNonePOI As System.Windows.Forms.Button
    Friend WithEvents btnAllPOI As System.Windows.Forms.Button
    Friend WithEvents dgvPOI As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtUserPOI As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents isPOI As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ChemCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ChemName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UseS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToxS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FinalS As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
