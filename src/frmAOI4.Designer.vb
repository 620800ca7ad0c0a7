<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAOI4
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAOI4))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dgvHUC12 = New System.Windows.Forms.DataGridView()
        Me.ChemCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ChemName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UseS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtLanduseCut = New System.Windows.Forms.TextBox()
        Me.lblLanduseCut = New System.Windows.Forms.Label()
        Me.chkNHDFlowline = New System.Windows.Forms.CheckBox()
        Me.txtPCut = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtnTopHUC12 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnShowHUC12 = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnExport = New System.Windows.Forms.Button()
        CType(Me.dgvHUC12, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 141)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(268, 17)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "Model-prioritized HUC12 and stream type"
        '
        'dgvHUC12
        '
        Me.dgvHUC12.AllowUserToAddRows = False
        Me.dgvHUC12.AllowUserToDeleteRows = False
        Me.dgvHUC12.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvHUC12.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ChemCode, Me.ChemName, Me.UseS, Me.Column1})
        Me.dgvHUC12.Location = New System.Drawing.Point(17, 168)
        Me.dgvHUC12.Name = "dgvHUC12"
        Me.dgvHUC12.RowTemplate.Height = 24
        Me.dgvHUC12.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvHUC12.Size = New System.Drawing.Size(753, 351)
        Me.dgvHUC12.TabIndex = 31
        '
        'ChemCode
        '
        Me.ChemCode.HeaderText = "HUC12"
        Me.ChemCode.Name = "ChemCode"
        Me.ChemCode.ReadOnly = True
        Me.ChemCode.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ChemCode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ChemCode.Width = 120
        '
        'ChemName
        '
        Me.ChemName.HeaderText = "HUC12Name"
        Me.ChemName.Name = "ChemName"
        Me.ChemName.ReadOnly = True
        Me.ChemName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ChemName.Width = 225
        '
        'UseS
        '
        Me.UseS.HeaderText = "Type"
        Me.UseS.Name = "UseS"
        Me.UseS.ReadOnly = True
        Me.UseS.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.UseS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.UseS.Width = 80
        '
        'Column1
        '
        Me.Column1.HeaderText = "Irrelevant POI(s)"
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 400
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(695, 525)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 27
        Me.btnNext.Text = "Close"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnBack
        '
        Me.btnBack.Location = New System.Drawing.Point(614, 525)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 23)
        Me.btnBack.TabIndex = 26
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = True
        Me.btnBack.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.8!, CType((System.Drawing.FontStyle.Italic Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 29)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "HUC12 Analysis"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtLanduseCut)
        Me.GroupBox1.Controls.Add(Me.lblLanduseCut)
        Me.GroupBox1.Controls.Add(Me.chkNHDFlowline)
        Me.GroupBox1.Controls.Add(Me.txtPCut)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtnTopHUC12)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(17, 43)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(693, 95)
        Me.GroupBox1.TabIndex = 33
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'txtLanduseCut
        '
        Me.txtLanduseCut.Location = New System.Drawing.Point(426, 67)
        Me.txtLanduseCut.Name = "txtLanduseCut"
        Me.txtLanduseCut.Size = New System.Drawing.Size(50, 22)
        Me.txtLanduseCut.TabIndex = 7
        Me.txtLanduseCut.Text = "20"
        '
        'lblLanduseCut
        '
        Me.lblLanduseCut.AutoSize = True
        Me.lblLanduseCut.Location = New System.Drawing.Point(16, 67)
        Me.lblLanduseCut.Name = "lblLanduseCut"
        Me.lblLanduseCut.Size = New System.Drawing.Size(318, 17)
        Me.lblLanduseCut.TabIndex = 6
        Me.lblLanduseCut.Text = "Threshold (by coverage) for relevant landuse, %:"
        '
        'chkNHDFlowline
        '
        Me.chkNHDFlowline.AutoSize = True
        Me.chkNHDFlowline.Location = New System.Drawing.Point(323, 22)
        Me.chkNHDFlowline.Name = "chkNHDFlowline"
        Me.chkNHDFlowline.Size = New System.Drawing.Size(364, 21)
        Me.chkNHDFlowline.TabIndex = 5
        Me.chkNHDFlowline.Text = "(Testing only) exclude HUC12s without NHD flowlines"
        Me.chkNHDFlowline.UseVisualStyleBackColor = True
        Me.chkNHDFlowline.Visible = False
        '
        'txtPCut
        '
        Me.txtPCut.Location = New System.Drawing.Point(426, 45)
        Me.txtPCut.Name = "txtPCut"
        Me.txtPCut.Size = New System.Drawing.Size(50, 22)
        Me.txtPCut.TabIndex = 3
        Me.txtPCut.Text = "75"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(412, 17)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "(Mainstem only) threshold (by use amount) for relevant POIs, %:"
        '
        'txtnTopHUC12
        '
        Me.txtnTopHUC12.Location = New System.Drawing.Point(237, 20)
        Me.txtnTopHUC12.Name = "txtnTopHUC12"
        Me.txtnTopHUC12.Size = New System.Drawing.Size(50, 22)
        Me.txtnTopHUC12.TabIndex = 1
        Me.txtnTopHUC12.Text = "3"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(215, 17)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "# of HUC12s per selected HUC8:"
        '
        'btnShowHUC12
        '
        Me.btnShowHUC12.Location = New System.Drawing.Point(614, 139)
        Me.btnShowHUC12.Name = "btnShowHUC12"
        Me.btnShowHUC12.Size = New System.Drawing.Size(75, 23)
        Me.btnShowHUC12.TabIndex = 34
        Me.btnShowHUC12.Text = "Update"
        Me.btnShowHUC12.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Location = New System.Drawing.Point(303, 315)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(158, 45)
        Me.Panel1.TabIndex = 35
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
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(53, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(95, 17)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Please wait ..."
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(695, 139)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(75, 23)
        Me.btnExport.TabIndex = 36
        Me.btnExport.Text = "Export"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'frmAOI4
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 560)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnShowHUC12)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dgvHUC12)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAOI4"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AOI/POI Determination Wizard (page 4 of 4)"
        CType(Me.dgvHUC12, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dgvHUC12 As System.Windows.Forms.DataGridView
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkNHDFlowline As System.Windows.Forms.CheckBox
    Friend WithEvents txtPCut As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtnTopHUC12 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnShowHUC12 As System.Windows.Forms.Button
    Friend WithEvents txtLanduseCut As System.Windows.Forms.TextBox
    Friend WithEvents lblLanduseCut As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ChemCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ChemName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UseS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnExport As System.Windows.Forms.Button
End Class
