Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.grpPUROptions = New System.Windows.Forms.GroupBox()
        Me.txtProbability4UseRanking = New System.Windows.Forms.TextBox()
        Me.chkDegradateTox = New System.Windows.Forms.CheckBox()
        Me.chkProbability4UseRanking = New System.Windows.Forms.CheckBox()
        Me.btnCounty = New System.Windows.Forms.Button()
        Me.txtPURMonth = New System.Windows.Forms.TextBox()
        Me.txtPURCounty = New System.Windows.Forms.TextBox()
        Me.chkPURbyMonth = New System.Windows.Forms.CheckBox()
        Me.chkPURbyCounty = New System.Windows.Forms.CheckBox()
        Me.menu1 = New System.Windows.Forms.MenuStrip()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewDBProvidersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateSURFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PURQueryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AOIPOIDeterminationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TraversalOfHUC12sToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateFlowSequenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkHUC14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.obnNormalizeByFlow = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkBypassScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkExcludeNoTOX = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkPMI_JSON = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewHelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectHomepageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkBM = New System.Windows.Forms.CheckBox()
        Me.chkBE = New System.Windows.Forms.CheckBox()
        Me.obnBoth = New System.Windows.Forms.RadioButton()
        Me.chkHH = New System.Windows.Forms.CheckBox()
        Me.chkDWS = New System.Windows.Forms.CheckBox()
        Me.obnChronic = New System.Windows.Forms.RadioButton()
        Me.obnAcute = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtSiteCodes = New System.Windows.Forms.TextBox()
        Me.chkSiteCodes = New System.Windows.Forms.CheckBox()
        Me.chkROW = New System.Windows.Forms.CheckBox()
        Me.chkUrban = New System.Windows.Forms.CheckBox()
        Me.chkAg = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnCheckData = New System.Windows.Forms.Button()
        Me.txtYearPURfrom = New System.Windows.Forms.TextBox()
        Me.txtYearPUR = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtUseScore_ReportingCutoff = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtFinalScore_ReportingCutoff = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkFinalList = New System.Windows.Forms.CheckBox()
        Me.txtReportingNumber = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.grpSiteAnalysis = New System.Windows.Forms.GroupBox()
        Me.chkAllSURF = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtMONISITE = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtMONICOUNTY = New System.Windows.Forms.TextBox()
        Me.txtYearPUR2Download = New System.Windows.Forms.TextBox()
        Me.chkQueryOnline = New System.Windows.Forms.CheckBox()
        Me.grpDownloadPUR = New System.Windows.Forms.GroupBox()
        Me.obnImportPUR = New System.Windows.Forms.RadioButton()
        Me.obnDownloadPUR = New System.Windows.Forms.RadioButton()
        Me.btnDownload = New System.Windows.Forms.Button()
        Me.chkMONICOUNTY = New System.Windows.Forms.CheckBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.chkUseAdjust = New System.Windows.Forms.CheckBox()
        Me.chkWatershed = New System.Windows.Forms.CheckBox()
        Me.obnMapping = New System.Windows.Forms.RadioButton()
        Me.obnCatchment = New System.Windows.Forms.RadioButton()
        Me.obnWatershed = New System.Windows.Forms.RadioButton()
        Me.grpCatchment = New System.Windows.Forms.GroupBox()
        Me.btnOpenCatchment = New System.Windows.Forms.Button()
        Me.txtCatchmentFilePathName = New System.Windows.Forms.TextBox()
        Me.obnManualCatchment = New System.Windows.Forms.RadioButton()
        Me.cbxCatchment = New System.Windows.Forms.ComboBox()
        Me.obnPredefinedCatchment = New System.Windows.Forms.RadioButton()
        Me.grpCHEMCODE4Mapping = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtChemCode = New System.Windows.Forms.TextBox()
        Me.grpWatershedInfo = New System.Windows.Forms.GroupBox()
        Me.obnManualSite = New System.Windows.Forms.RadioButton()
        Me.obnPredefinedSite = New System.Windows.Forms.RadioButton()
        Me.grpSiteInfo = New System.Windows.Forms.GroupBox()
        Me.chkMainstream = New System.Windows.Forms.CheckBox()
        Me.txtHUC12 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbxSite = New System.Windows.Forms.ComboBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.btnRun = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.grpPUROptions.SuspendLayout()
        Me.menu1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.grpSiteAnalysis.SuspendLayout()
        Me.grpDownloadPUR.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.grpCatchment.SuspendLayout()
        Me.grpCHEMCODE4Mapping.SuspendLayout()
        Me.grpWatershedInfo.SuspendLayout()
        Me.grpSiteInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(16, 495)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(99, 43)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Update Benchmark"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'grpPUROptions
        '
        Me.grpPUROptions.Controls.Add(Me.txtProbability4UseRanking)
        Me.grpPUROptions.Controls.Add(Me.chkDegradateTox)
        Me.grpPUROptions.Controls.Add(Me.chkProbability4UseRanking)
        Me.grpPUROptions.Controls.Add(Me.btnCounty)
        Me.grpPUROptions.Controls.Add(Me.txtPURMonth)
        Me.grpPUROptions.Controls.Add(Me.txtPURCounty)
        Me.grpPUROptions.Controls.Add(Me.chkPURbyMonth)
        Me.grpPUROptions.Controls.Add(Me.chkPURbyCounty)
        Me.grpPUROptions.Location = New System.Drawing.Point(6, 11)
        Me.grpPUROptions.Name = "grpPUROptions"
        Me.grpPUROptions.Size = New System.Drawing.Size(529, 130)
        Me.grpPUROptions.TabIndex = 4
        Me.grpPUROptions.TabStop = False
        Me.grpPUROptions.Text = "Options for PUR data processing"
        '
        'txtProbability4UseRanking
        '
        Me.txtProbability4UseRanking.Enabled = False
        Me.txtProbability4UseRanking.Location = New System.Drawing.Point(367, 76)
        Me.txtProbability4UseRanking.Name = "txtProbability4UseRanking"
        Me.txtProbability4UseRanking.Size = New System.Drawing.Size(145, 22)
        Me.txtProbability4UseRanking.TabIndex = 28
        Me.txtProbability4UseRanking.Text = "2,4,8,16,70"
        '
        'chkDegradateTox
        '
        Me.chkDegradateTox.AutoSize = True
        Me.chkDegradateTox.Location = New System.Drawing.Point(11, 103)
        Me.chkDegradateTox.Name = "chkDegradateTox"
        Me.chkDegradateTox.Size = New System.Drawing.Size(369, 21)
        Me.chkDegradateTox.TabIndex = 27
        Me.chkDegradateTox.Text = "Monitoring recommendations for pesticide degradates"
        Me.chkDegradateTox.UseVisualStyleBackColor = True
        '
        'chkProbability4UseRanking
        '
        Me.chkProbability4UseRanking.AutoSize = True
        Me.chkProbability4UseRanking.Location = New System.Drawing.Point(11, 76)
        Me.chkProbability4UseRanking.Name = "chkProbability4UseRanking"
        Me.chkProbability4UseRanking.Size = New System.Drawing.Size(350, 21)
        Me.chkProbability4UseRanking.TabIndex = 19
        Me.chkProbability4UseRanking.Text = "Redefine the probabilities for pesticide use ranking"
        Me.chkProbability4UseRanking.UseVisualStyleBackColor = True
        '
        'btnCounty
        '
        Me.btnCounty.Location = New System.Drawing.Point(484, 19)
        Me.btnCounty.Name = "btnCounty"
        Me.btnCounty.Size = New System.Drawing.Size(28, 23)
        Me.btnCounty.TabIndex = 17
        Me.btnCounty.Text = "..."
        Me.btnCounty.UseVisualStyleBackColor = True
        '
        'txtPURMonth
        '
        Me.txtPURMonth.Enabled = False
        Me.txtPURMonth.Location = New System.Drawing.Point(275, 48)
        Me.txtPURMonth.Name = "txtPURMonth"
        Me.txtPURMonth.Size = New System.Drawing.Size(237, 22)
        Me.txtPURMonth.TabIndex = 13
        Me.txtPURMonth.Text = "numerical months delimited by comma"
        '
        'txtPURCounty
        '
        Me.txtPURCounty.Enabled = False
        Me.txtPURCounty.Location = New System.Drawing.Point(275, 19)
        Me.txtPURCounty.Name = "txtPURCounty"
        Me.txtPURCounty.Size = New System.Drawing.Size(203, 22)
        Me.txtPURCounty.TabIndex = 12
        Me.txtPURCounty.Text = "county codes delimited by comma"
        '
        'chkPURbyMonth
        '
        Me.chkPURbyMonth.AutoSize = True
        Me.chkPURbyMonth.Location = New System.Drawing.Point(11, 48)
        Me.chkPURbyMonth.Name = "chkPURbyMonth"
        Me.chkPURbyMonth.Size = New System.Drawing.Size(243, 21)
        Me.chkPURbyMonth.TabIndex = 11
        Me.chkPURbyMonth.Text = "Month/season based prioritization"
        Me.chkPURbyMonth.UseVisualStyleBackColor = True
        '
        'chkPURbyCounty
        '
        Me.chkPURbyCounty.AutoSize = True
        Me.chkPURbyCounty.Location = New System.Drawing.Point(11, 21)
        Me.chkPURbyCounty.Name = "chkPURbyCounty"
        Me.chkPURbyCounty.Size = New System.Drawing.Size(242, 21)
        Me.chkPURbyCounty.TabIndex = 10
        Me.chkPURbyCounty.Text = "County/region based prioritization"
        Me.chkPURbyCounty.UseVisualStyleBackColor = True
        '
        'menu1
        '
        Me.menu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.menu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolsToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.menu1.Location = New System.Drawing.Point(0, 0)
        Me.menu1.Name = "menu1"
        Me.menu1.Size = New System.Drawing.Size(565, 28)
        Me.menu1.TabIndex = 7
        Me.menu1.Text = "MenuStrip1"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewDBProvidersToolStripMenuItem, Me.UpdateSURFToolStripMenuItem, Me.PURQueryToolStripMenuItem, Me.AOIPOIDeterminationToolStripMenuItem, Me.TraversalOfHUC12sToolStripMenuItem, Me.UpdateFlowSequenceToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(57, 24)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'ViewDBProvidersToolStripMenuItem
        '
        Me.ViewDBProvidersToolStripMenuItem.Name = "ViewDBProvidersToolStripMenuItem"
        Me.ViewDBProvidersToolStripMenuItem.Size = New System.Drawing.Size(251, 26)
        Me.ViewDBProvidersToolStripMenuItem.Text = "View DB Providers ..."
        '
        'UpdateSURFToolStripMenuItem
        '
        Me.UpdateSURFToolStripMenuItem.Enabled = False
        Me.UpdateSURFToolStripMenuItem.Name = "UpdateSURFToolStripMenuItem"
        Me.UpdateSURFToolStripMenuItem.Size = New System.Drawing.Size(251, 26)
        Me.UpdateSURFToolStripMenuItem.Text = "Update Monitoring Data"
        '
        'PURQueryToolStripMenuItem
        '
        Me.PURQueryToolStripMenuItem.Enabled = False
        Me.PURQueryToolStripMenuItem.Name = "PURQueryToolStripMenuItem"
        Me.PURQueryToolStripMenuItem.Size = New System.Drawing.Size(251, 26)
        Me.PURQueryToolStripMenuItem.Text = "PUR Query ..."
        '
        'AOIPOIDeterminationToolStripMenuItem
        '
        Me.AOIPOIDeterminationToolStripMenuItem.Name = "AOIPOIDeterminationToolStripMenuItem"
        Me.AOIPOIDeterminationToolStripMenuItem.Size = New System.Drawing.Size(251, 26)
        Me.AOIPOIDeterminationToolStripMenuItem.Text = "AOI/POI Determination ..."
        '
        'TraversalOfHUC12sToolStripMenuItem
        '
        Me.TraversalOfHUC12sToolStripMenuItem.Name = "TraversalOfHUC12sToolStripMenuItem"
        Me.TraversalOfHUC12sToolStripMenuItem.Size = New System.Drawing.Size(251, 26)
        Me.TraversalOfHUC12sToolStripMenuItem.Text = "Traversal of HUC12s"
        '
        'UpdateFlowSequenceToolStripMenuItem
        '
        Me.UpdateFlowSequenceToolStripMenuItem.Enabled = False
        Me.UpdateFlowSequenceToolStripMenuItem.Name = "UpdateFlowSequenceToolStripMenuItem"
        Me.UpdateFlowSequenceToolStripMenuItem.Size = New System.Drawing.Size(251, 26)
        Me.UpdateFlowSequenceToolStripMenuItem.Text = "Update flow sequence"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.chkHUC14, Me.obnNormalizeByFlow, Me.chkBypassScreen, Me.chkExcludeNoTOX, Me.chkPMI_JSON})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(73, 24)
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'chkHUC14
        '
        Me.chkHUC14.CheckOnClick = True
        Me.chkHUC14.Enabled = False
        Me.chkHUC14.Name = "chkHUC14"
        Me.chkHUC14.Size = New System.Drawing.Size(344, 26)
        Me.chkHUC14.Text = "Use sub-HUC12 (catchment) resolution"
        '
        'obnNormalizeByFlow
        '
        Me.obnNormalizeByFlow.CheckOnClick = True
        Me.obnNormalizeByFlow.Name = "obnNormalizeByFlow"
        Me.obnNormalizeByFlow.Size = New System.Drawing.Size(344, 26)
        Me.obnNormalizeByFlow.Text = "Normalize PMI by flow"
        '
        'chkBypassScreen
        '
        Me.chkBypassScreen.CheckOnClick = True
        Me.chkBypassScreen.Name = "chkBypassScreen"
        Me.chkBypassScreen.Size = New System.Drawing.Size(344, 26)
        Me.chkBypassScreen.Text = "Bypass screening list"
        '
        'chkExcludeNoTOX
        '
        Me.chkExcludeNoTOX.CheckOnClick = True
        Me.chkExcludeNoTOX.Name = "chkExcludeNoTOX"
        Me.chkExcludeNoTOX.Size = New System.Drawing.Size(344, 26)
        Me.chkExcludeNoTOX.Text = "Exclude chemicals without toxicity data"
        '
        'chkPMI_JSON
        '
        Me.chkPMI_JSON.CheckOnClick = True
        Me.chkPMI_JSON.Name = "chkPMI_JSON"
        Me.chkPMI_JSON.Size = New System.Drawing.Size(344, 26)
        Me.chkPMI_JSON.Text = "Export JSON file"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewHelpToolStripMenuItem, Me.ProjectHomepageToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(53, 24)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'ViewHelpToolStripMenuItem
        '
        Me.ViewHelpToolStripMenuItem.Name = "ViewHelpToolStripMenuItem"
        Me.ViewHelpToolStripMenuItem.Size = New System.Drawing.Size(211, 26)
        Me.ViewHelpToolStripMenuItem.Text = "View User's Manual"
        '
        'ProjectHomepageToolStripMenuItem
        '
        Me.ProjectHomepageToolStripMenuItem.Name = "ProjectHomepageToolStripMenuItem"
        Me.ProjectHomepageToolStripMenuItem.Size = New System.Drawing.Size(211, 26)
        Me.ProjectHomepageToolStripMenuItem.Text = "Project Homepage"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 31)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(549, 462)
        Me.TabControl1.TabIndex = 8
        Me.TabControl1.Tag = ""
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(541, 433)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Configuration"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.chkBM)
        Me.GroupBox3.Controls.Add(Me.chkBE)
        Me.GroupBox3.Controls.Add(Me.obnBoth)
        Me.GroupBox3.Controls.Add(Me.chkHH)
        Me.GroupBox3.Controls.Add(Me.chkDWS)
        Me.GroupBox3.Controls.Add(Me.obnChronic)
        Me.GroupBox3.Controls.Add(Me.obnAcute)
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(6, 188)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(529, 212)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Toxicity data"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 168)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(462, 34)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Note: if multiple toxicity databases are selected, the lowest toxicity value " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "for each pesticid" & _
    "e will be used for prioritization"
        '
        'chkBM
        '
        Me.chkBM.AutoSize = True
        Me.chkBM.Checked = True
        Me.chkBM.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBM.Location = New System.Drawing.Point(10, 63)
        Me.chkBM.Name = "chkBM"
        Me.chkBM.Size = New System.Drawing.Size(236, 21)
        Me.chkBM.TabIndex = 5
        Me.chkBM.Text = "USEPA Aquatic Life Benchmarks"
        Me.chkBM.UseVisualStyleBackColor = True
        '
        'chkBE
        '
        Me.chkBE.AutoSize = True
        Me.chkBE.Checked = True
        Me.chkBE.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBE.Location = New System.Drawing.Point(28, 90)
        Me.chkBE.Name = "chkBE"
        Me.chkBE.Size = New System.Drawing.Size(483, 21)
        Me.chkBE.TabIndex = 6
        Me.chkBE.Text = "Supplemented by Benchmark Equivalent (based on FOOTPRINT PPDB)"
        Me.chkBE.UseVisualStyleBackColor = True
        '
        'obnBoth
        '
        Me.obnBoth.AutoSize = True
        Me.obnBoth.Location = New System.Drawing.Point(166, 32)
        Me.obnBoth.Name = "obnBoth"
        Me.obnBoth.Size = New System.Drawing.Size(58, 21)
        Me.obnBoth.TabIndex = 12
        Me.obnBoth.Text = "Both"
        Me.obnBoth.UseVisualStyleBackColor = True
        '
        'chkHH
        '
        Me.chkHH.AutoSize = True
        Me.chkHH.Location = New System.Drawing.Point(10, 144)
        Me.chkHH.Name = "chkHH"
        Me.chkHH.Size = New System.Drawing.Size(245, 21)
        Me.chkHH.TabIndex = 10
        Me.chkHH.Text = "USEPA Human Health Benchmark"
        Me.chkHH.UseVisualStyleBackColor = True
        '
        'chkDWS
        '
        Me.chkDWS.AutoSize = True
        Me.chkDWS.Location = New System.Drawing.Point(10, 117)
        Me.chkDWS.Name = "chkDWS"
        Me.chkDWS.Size = New System.Drawing.Size(236, 21)
        Me.chkDWS.TabIndex = 8
        Me.chkDWS.Text = "USEPA Drinking Water Standard"
        Me.chkDWS.UseVisualStyleBackColor = True
        '
        'obnChronic
        '
        Me.obnChronic.AutoSize = True
        Me.obnChronic.Location = New System.Drawing.Point(83, 32)
        Me.obnChronic.Name = "obnChronic"
        Me.obnChronic.Size = New System.Drawing.Size(77, 21)
        Me.obnChronic.TabIndex = 3
        Me.obnChronic.Text = "Chronic"
        Me.obnChronic.UseVisualStyleBackColor = True
        '
        'obnAcute
        '
        Me.obnAcute.AutoSize = True
        Me.obnAcute.Checked = True
        Me.obnAcute.Location = New System.Drawing.Point(12, 31)
        Me.obnAcute.Name = "obnAcute"
        Me.obnAcute.Size = New System.Drawing.Size(65, 21)
        Me.obnAcute.TabIndex = 4
        Me.obnAcute.TabStop = True
        Me.obnAcute.Text = "Acute"
        Me.obnAcute.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtSiteCodes)
        Me.GroupBox2.Controls.Add(Me.chkSiteCodes)
        Me.GroupBox2.Controls.Add(Me.chkROW)
        Me.GroupBox2.Controls.Add(Me.chkUrban)
        Me.GroupBox2.Controls.Add(Me.chkAg)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(529, 102)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Use patterns"
        '
        'txtSiteCodes
        '
        Me.txtSiteCodes.Enabled = False
        Me.txtSiteCodes.Location = New System.Drawing.Point(245, 63)
        Me.txtSiteCodes.Name = "txtSiteCodes"
        Me.txtSiteCodes.Size = New System.Drawing.Size(219, 22)
        Me.txtSiteCodes.TabIndex = 14
        Me.txtSiteCodes.Text = "site codes delimited by comma"
        '
        'chkSiteCodes
        '
        Me.chkSiteCodes.AutoSize = True
        Me.chkSiteCodes.Location = New System.Drawing.Point(10, 63)
        Me.chkSiteCodes.Name = "chkSiteCodes"
        Me.chkSiteCodes.Size = New System.Drawing.Size(233, 21)
        Me.chkSiteCodes.TabIndex = 5
        Me.chkSiteCodes.Text = "Or, user-specified site_code(s)="
        Me.chkSiteCodes.UseVisualStyleBackColor = True
        '
        'chkROW
        '
        Me.chkROW.AutoSize = True
        Me.chkROW.Location = New System.Drawing.Point(246, 30)
        Me.chkROW.Name = "chkROW"
        Me.chkROW.Size = New System.Drawing.Size(223, 21)
        Me.chkROW.TabIndex = 4
        Me.chkROW.Text = """Rights of way"" (site_code=40)"
        Me.chkROW.UseVisualStyleBackColor = True
        '
        'chkUrban
        '
        Me.chkUrban.AutoSize = True
        Me.chkUrban.Location = New System.Drawing.Point(144, 30)
        Me.chkUrban.Name = "chkUrban"
        Me.chkUrban.Size = New System.Drawing.Size(96, 21)
        Me.chkUrban.TabIndex = 3
        Me.chkUrban.Text = "Urban use"
        Me.chkUrban.UseVisualStyleBackColor = True
        '
        'chkAg
        '
        Me.chkAg.AutoSize = True
        Me.chkAg.Checked = True
        Me.chkAg.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAg.Location = New System.Drawing.Point(10, 30)
        Me.chkAg.Name = "chkAg"
        Me.chkAg.Size = New System.Drawing.Size(128, 21)
        Me.chkAg.TabIndex = 2
        Me.chkAg.Text = "Agricultural use"
        Me.chkAg.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnCheckData)
        Me.GroupBox1.Controls.Add(Me.txtYearPURfrom)
        Me.GroupBox1.Controls.Add(Me.txtYearPUR)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 114)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(529, 54)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "PUR data"
        '
        'btnCheckData
        '
        Me.btnCheckData.Location = New System.Drawing.Point(427, 17)
        Me.btnCheckData.Name = "btnCheckData"
        Me.btnCheckData.Size = New System.Drawing.Size(89, 30)
        Me.btnCheckData.TabIndex = 27
        Me.btnCheckData.Text = "Check data"
        Me.btnCheckData.UseVisualStyleBackColor = True
        '
        'txtYearPURfrom
        '
        Me.txtYearPURfrom.Location = New System.Drawing.Point(182, 23)
        Me.txtYearPURfrom.Name = "txtYearPURfrom"
        Me.txtYearPURfrom.Size = New System.Drawing.Size(58, 22)
        Me.txtYearPURfrom.TabIndex = 13
        '
        'txtYearPUR
        '
        Me.txtYearPUR.Location = New System.Drawing.Point(287, 23)
        Me.txtYearPUR.Name = "txtYearPUR"
        Me.txtYearPUR.Size = New System.Drawing.Size(58, 22)
        Me.txtYearPUR.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(269, 17)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Based on PUR data from                       to"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Controls.Add(Me.grpSiteAnalysis)
        Me.TabPage2.Controls.Add(Me.txtYearPUR2Download)
        Me.TabPage2.Controls.Add(Me.chkQueryOnline)
        Me.TabPage2.Controls.Add(Me.grpDownloadPUR)
        Me.TabPage2.Controls.Add(Me.chkMONICOUNTY)
        Me.TabPage2.Controls.Add(Me.grpPUROptions)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(541, 433)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Advanced Options"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtUseScore_ReportingCutoff)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.txtFinalScore_ReportingCutoff)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.chkFinalList)
        Me.GroupBox4.Controls.Add(Me.txtReportingNumber)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 323)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(529, 109)
        Me.GroupBox4.TabIndex = 28
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Options for reporting"
        '
        'txtUseScore_ReportingCutoff
        '
        Me.txtUseScore_ReportingCutoff.Enabled = False
        Me.txtUseScore_ReportingCutoff.Location = New System.Drawing.Point(294, 78)
        Me.txtUseScore_ReportingCutoff.Name = "txtUseScore_ReportingCutoff"
        Me.txtUseScore_ReportingCutoff.Size = New System.Drawing.Size(43, 22)
        Me.txtUseScore_ReportingCutoff.TabIndex = 26
        Me.txtUseScore_ReportingCutoff.Text = "3"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(175, 78)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(122, 17)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "and [use score]>="
        '
        'txtFinalScore_ReportingCutoff
        '
        Me.txtFinalScore_ReportingCutoff.Enabled = False
        Me.txtFinalScore_ReportingCutoff.Location = New System.Drawing.Point(127, 78)
        Me.txtFinalScore_ReportingCutoff.Name = "txtFinalScore_ReportingCutoff"
        Me.txtFinalScore_ReportingCutoff.Size = New System.Drawing.Size(43, 22)
        Me.txtFinalScore_ReportingCutoff.TabIndex = 24
        Me.txtFinalScore_ReportingCutoff.Text = "9"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(30, 78)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(97, 17)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "[final score]>="
        '
        'chkFinalList
        '
        Me.chkFinalList.AutoSize = True
        Me.chkFinalList.Location = New System.Drawing.Point(11, 54)
        Me.chkFinalList.Name = "chkFinalList"
        Me.chkFinalList.Size = New System.Drawing.Size(409, 21)
        Me.chkFinalList.TabIndex = 22
        Me.chkFinalList.Text = "Only report pesticides recommended for monitoring and with"
        Me.chkFinalList.UseVisualStyleBackColor = True
        '
        'txtReportingNumber
        '
        Me.txtReportingNumber.Location = New System.Drawing.Point(292, 26)
        Me.txtReportingNumber.Name = "txtReportingNumber"
        Me.txtReportingNumber.Size = New System.Drawing.Size(78, 22)
        Me.txtReportingNumber.TabIndex = 21
        Me.txtReportingNumber.Text = "50"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(282, 17)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "Max. number of top pesticides for reporting:"
        '
        'grpSiteAnalysis
        '
        Me.grpSiteAnalysis.Controls.Add(Me.chkAllSURF)
        Me.grpSiteAnalysis.Controls.Add(Me.Label6)
        Me.grpSiteAnalysis.Controls.Add(Me.txtMONISITE)
        Me.grpSiteAnalysis.Controls.Add(Me.Label5)
        Me.grpSiteAnalysis.Controls.Add(Me.txtMONICOUNTY)
        Me.grpSiteAnalysis.Enabled = False
        Me.grpSiteAnalysis.Location = New System.Drawing.Point(6, 165)
        Me.grpSiteAnalysis.Name = "grpSiteAnalysis"
        Me.grpSiteAnalysis.Size = New System.Drawing.Size(529, 95)
        Me.grpSiteAnalysis.TabIndex = 25
        Me.grpSiteAnalysis.TabStop = False
        '
        'chkAllSURF
        '
        Me.chkAllSURF.AutoSize = True
        Me.chkAllSURF.Location = New System.Drawing.Point(11, 64)
        Me.chkAllSURF.Name = "chkAllSURF"
        Me.chkAllSURF.Size = New System.Drawing.Size(505, 21)
        Me.chkAllSURF.TabIndex = 28
        Me.chkAllSURF.Text = "data analysis with all SURF data, not limited by user-specified years/months"
        Me.chkAllSURF.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(288, 17)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "OR, for all sites in a county (by county code)"
        '
        'txtMONISITE
        '
        Me.txtMONISITE.Location = New System.Drawing.Point(301, 14)
        Me.txtMONISITE.Name = "txtMONISITE"
        Me.txtMONISITE.Size = New System.Drawing.Size(78, 22)
        Me.txtMONISITE.TabIndex = 23
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(214, 17)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "for one site (by SURF site_code)"
        '
        'txtMONICOUNTY
        '
        Me.txtMONICOUNTY.Location = New System.Drawing.Point(301, 40)
        Me.txtMONICOUNTY.Name = "txtMONICOUNTY"
        Me.txtMONICOUNTY.Size = New System.Drawing.Size(78, 22)
        Me.txtMONICOUNTY.TabIndex = 22
        '
        'txtYearPUR2Download
        '
        Me.txtYearPUR2Download.Location = New System.Drawing.Point(332, 266)
        Me.txtYearPUR2Download.Name = "txtYearPUR2Download"
        Me.txtYearPUR2Download.Size = New System.Drawing.Size(78, 22)
        Me.txtYearPUR2Download.TabIndex = 10
        Me.txtYearPUR2Download.Text = "2014"
        '
        'chkQueryOnline
        '
        Me.chkQueryOnline.AutoSize = True
        Me.chkQueryOnline.Location = New System.Drawing.Point(6, 266)
        Me.chkQueryOnline.Name = "chkQueryOnline"
        Me.chkQueryOnline.Size = New System.Drawing.Size(320, 21)
        Me.chkQueryOnline.TabIndex = 11
        Me.chkQueryOnline.Text = "Download (or import) PUR data for the year of"
        Me.chkQueryOnline.UseVisualStyleBackColor = True
        '
        'grpDownloadPUR
        '
        Me.grpDownloadPUR.Controls.Add(Me.obnImportPUR)
        Me.grpDownloadPUR.Controls.Add(Me.obnDownloadPUR)
        Me.grpDownloadPUR.Controls.Add(Me.btnDownload)
        Me.grpDownloadPUR.Enabled = False
        Me.grpDownloadPUR.Location = New System.Drawing.Point(6, 279)
        Me.grpDownloadPUR.Name = "grpDownloadPUR"
        Me.grpDownloadPUR.Size = New System.Drawing.Size(529, 37)
        Me.grpDownloadPUR.TabIndex = 24
        Me.grpDownloadPUR.TabStop = False
        '
        'obnImportPUR
        '
        Me.obnImportPUR.AutoSize = True
        Me.obnImportPUR.Location = New System.Drawing.Point(186, 12)
        Me.obnImportPUR.Name = "obnImportPUR"
        Me.obnImportPUR.Size = New System.Drawing.Size(155, 21)
        Me.obnImportPUR.TabIndex = 1
        Me.obnImportPUR.TabStop = True
        Me.obnImportPUR.Text = "Import from text files"
        Me.obnImportPUR.UseVisualStyleBackColor = True
        '
        'obnDownloadPUR
        '
        Me.obnDownloadPUR.AutoSize = True
        Me.obnDownloadPUR.Location = New System.Drawing.Point(11, 12)
        Me.obnDownloadPUR.Name = "obnDownloadPUR"
        Me.obnDownloadPUR.Size = New System.Drawing.Size(169, 21)
        Me.obnDownloadPUR.TabIndex = 0
        Me.obnDownloadPUR.TabStop = True
        Me.obnDownloadPUR.Text = "Download from Oracle"
        Me.obnDownloadPUR.UseVisualStyleBackColor = True
        '
        'btnDownload
        '
        Me.btnDownload.Location = New System.Drawing.Point(423, 7)
        Me.btnDownload.Name = "btnDownload"
        Me.btnDownload.Size = New System.Drawing.Size(89, 30)
        Me.btnDownload.TabIndex = 8
        Me.btnDownload.Text = "Download"
        Me.btnDownload.UseVisualStyleBackColor = True
        '
        'chkMONICOUNTY
        '
        Me.chkMONICOUNTY.AutoSize = True
        Me.chkMONICOUNTY.Location = New System.Drawing.Point(6, 147)
        Me.chkMONICOUNTY.Name = "chkMONICOUNTY"
        Me.chkMONICOUNTY.Size = New System.Drawing.Size(344, 21)
        Me.chkMONICOUNTY.TabIndex = 19
        Me.chkMONICOUNTY.Text = "Site-specific analysis for historical monitoring data"
        Me.chkMONICOUNTY.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.chkUseAdjust)
        Me.TabPage3.Controls.Add(Me.chkWatershed)
        Me.TabPage3.Controls.Add(Me.obnMapping)
        Me.TabPage3.Controls.Add(Me.obnCatchment)
        Me.TabPage3.Controls.Add(Me.obnWatershed)
        Me.TabPage3.Controls.Add(Me.grpCatchment)
        Me.TabPage3.Controls.Add(Me.grpCHEMCODE4Mapping)
        Me.TabPage3.Controls.Add(Me.grpWatershedInfo)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(541, 433)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Watershed"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'chkUseAdjust
        '
        Me.chkUseAdjust.AutoSize = True
        Me.chkUseAdjust.Checked = True
        Me.chkUseAdjust.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseAdjust.Location = New System.Drawing.Point(9, 409)
        Me.chkUseAdjust.Name = "chkUseAdjust"
        Me.chkUseAdjust.Size = New System.Drawing.Size(275, 21)
        Me.chkUseAdjust.TabIndex = 28
        Me.chkUseAdjust.Text = "Pesticide use adjustment by travel time"
        Me.chkUseAdjust.UseVisualStyleBackColor = True
        '
        'chkWatershed
        '
        Me.chkWatershed.AutoSize = True
        Me.chkWatershed.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWatershed.ForeColor = System.Drawing.Color.Navy
        Me.chkWatershed.Location = New System.Drawing.Point(9, 3)
        Me.chkWatershed.Name = "chkWatershed"
        Me.chkWatershed.Size = New System.Drawing.Size(305, 21)
        Me.chkWatershed.TabIndex = 27
        Me.chkWatershed.Text = "Enable watershed-based prioritization"
        Me.chkWatershed.UseVisualStyleBackColor = True
        '
        'obnMapping
        '
        Me.obnMapping.AutoSize = True
        Me.obnMapping.Enabled = False
        Me.obnMapping.Location = New System.Drawing.Point(7, 320)
        Me.obnMapping.Name = "obnMapping"
        Me.obnMapping.Size = New System.Drawing.Size(205, 21)
        Me.obnMapping.TabIndex = 23
        Me.obnMapping.Text = "Spatially continous mapping"
        Me.obnMapping.UseVisualStyleBackColor = True
        '
        'obnCatchment
        '
        Me.obnCatchment.AutoSize = True
        Me.obnCatchment.Enabled = False
        Me.obnCatchment.Location = New System.Drawing.Point(9, 225)
        Me.obnCatchment.Name = "obnCatchment"
        Me.obnCatchment.Size = New System.Drawing.Size(319, 21)
        Me.obnCatchment.TabIndex = 26
        Me.obnCatchment.Text = "Customized watersheds (agricultural use only)"
        Me.obnCatchment.UseVisualStyleBackColor = True
        '
        'obnWatershed
        '
        Me.obnWatershed.AutoSize = True
        Me.obnWatershed.Enabled = False
        Me.obnWatershed.Location = New System.Drawing.Point(9, 26)
        Me.obnWatershed.Name = "obnWatershed"
        Me.obnWatershed.Size = New System.Drawing.Size(199, 21)
        Me.obnWatershed.TabIndex = 25
        Me.obnWatershed.Text = "HUC12-based prioritization"
        Me.obnWatershed.UseVisualStyleBackColor = True
        '
        'grpCatchment
        '
        Me.grpCatchment.Controls.Add(Me.btnOpenCatchment)
        Me.grpCatchment.Controls.Add(Me.txtCatchmentFilePathName)
        Me.grpCatchment.Controls.Add(Me.obnManualCatchment)
        Me.grpCatchment.Controls.Add(Me.cbxCatchment)
        Me.grpCatchment.Controls.Add(Me.obnPredefinedCatchment)
        Me.grpCatchment.Enabled = False
        Me.grpCatchment.Location = New System.Drawing.Point(9, 232)
        Me.grpCatchment.Name = "grpCatchment"
        Me.grpCatchment.Size = New System.Drawing.Size(517, 84)
        Me.grpCatchment.TabIndex = 24
        Me.grpCatchment.TabStop = False
        '
        'btnOpenCatchment
        '
        Me.btnOpenCatchment.Location = New System.Drawing.Point(472, 49)
        Me.btnOpenCatchment.Name = "btnOpenCatchment"
        Me.btnOpenCatchment.Size = New System.Drawing.Size(29, 25)
        Me.btnOpenCatchment.TabIndex = 20
        Me.btnOpenCatchment.Text = "..."
        Me.btnOpenCatchment.UseVisualStyleBackColor = True
        '
        'txtCatchmentFilePathName
        '
        Me.txtCatchmentFilePathName.Location = New System.Drawing.Point(215, 49)
        Me.txtCatchmentFilePathName.Name = "txtCatchmentFilePathName"
        Me.txtCatchmentFilePathName.Size = New System.Drawing.Size(251, 22)
        Me.txtCatchmentFilePathName.TabIndex = 19
        '
        'obnManualCatchment
        '
        Me.obnManualCatchment.AutoSize = True
        Me.obnManualCatchment.Location = New System.Drawing.Point(14, 49)
        Me.obnManualCatchment.Name = "obnManualCatchment"
        Me.obnManualCatchment.Size = New System.Drawing.Size(203, 21)
        Me.obnManualCatchment.TabIndex = 18
        Me.obnManualCatchment.TabStop = True
        Me.obnManualCatchment.Text = "Or, import a list of Sections:"
        Me.obnManualCatchment.UseVisualStyleBackColor = True
        '
        'cbxCatchment
        '
        Me.cbxCatchment.FormattingEnabled = True
        Me.cbxCatchment.Items.AddRange(New Object() {"Orestimba Creek at River Road (11274538)", "Alisal Slough @ Hartnell Rd (27_70)", "Rec Ditch III (27_10)", "Palo Verde Outfall Drain (13-11, -26, -30, -31, -81)"})
        Me.cbxCatchment.Location = New System.Drawing.Point(130, 19)
        Me.cbxCatchment.Name = "cbxCatchment"
        Me.cbxCatchment.Size = New System.Drawing.Size(370, 24)
        Me.cbxCatchment.TabIndex = 17
        '
        'obnPredefinedCatchment
        '
        Me.obnPredefinedCatchment.AutoSize = True
        Me.obnPredefinedCatchment.Checked = True
        Me.obnPredefinedCatchment.Location = New System.Drawing.Point(14, 20)
        Me.obnPredefinedCatchment.Name = "obnPredefinedCatchment"
        Me.obnPredefinedCatchment.Size = New System.Drawing.Size(110, 21)
        Me.obnPredefinedCatchment.TabIndex = 16
        Me.obnPredefinedCatchment.TabStop = True
        Me.obnPredefinedCatchment.Text = "Select a site:"
        Me.obnPredefinedCatchment.UseVisualStyleBackColor = True
        '
        'grpCHEMCODE4Mapping
        '
        Me.grpCHEMCODE4Mapping.Controls.Add(Me.Label1)
        Me.grpCHEMCODE4Mapping.Controls.Add(Me.txtChemCode)
        Me.grpCHEMCODE4Mapping.Enabled = False
        Me.grpCHEMCODE4Mapping.Location = New System.Drawing.Point(9, 323)
        Me.grpCHEMCODE4Mapping.Name = "grpCHEMCODE4Mapping"
        Me.grpCHEMCODE4Mapping.Size = New System.Drawing.Size(517, 81)
        Me.grpCHEMCODE4Mapping.TabIndex = 22
        Me.grpCHEMCODE4Mapping.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 17)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "CHEM_CODE(s)="
        '
        'txtChemCode
        '
        Me.txtChemCode.Location = New System.Drawing.Point(130, 19)
        Me.txtChemCode.Multiline = True
        Me.txtChemCode.Name = "txtChemCode"
        Me.txtChemCode.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtChemCode.Size = New System.Drawing.Size(370, 56)
        Me.txtChemCode.TabIndex = 21
        '
        'grpWatershedInfo
        '
        Me.grpWatershedInfo.Controls.Add(Me.obnManualSite)
        Me.grpWatershedInfo.Controls.Add(Me.obnPredefinedSite)
        Me.grpWatershedInfo.Controls.Add(Me.grpSiteInfo)
        Me.grpWatershedInfo.Controls.Add(Me.cbxSite)
        Me.grpWatershedInfo.Enabled = False
        Me.grpWatershedInfo.Location = New System.Drawing.Point(3, 32)
        Me.grpWatershedInfo.Name = "grpWatershedInfo"
        Me.grpWatershedInfo.Size = New System.Drawing.Size(523, 194)
        Me.grpWatershedInfo.TabIndex = 14
        Me.grpWatershedInfo.TabStop = False
        '
        'obnManualSite
        '
        Me.obnManualSite.AutoSize = True
        Me.obnManualSite.Location = New System.Drawing.Point(20, 47)
        Me.obnManualSite.Name = "obnManualSite"
        Me.obnManualSite.Size = New System.Drawing.Size(194, 21)
        Me.obnManualSite.TabIndex = 15
        Me.obnManualSite.TabStop = True
        Me.obnManualSite.Text = "Or, manually define a site:"
        Me.obnManualSite.UseVisualStyleBackColor = True
        '
        'obnPredefinedSite
        '
        Me.obnPredefinedSite.AutoSize = True
        Me.obnPredefinedSite.Checked = True
        Me.obnPredefinedSite.Location = New System.Drawing.Point(20, 24)
        Me.obnPredefinedSite.Name = "obnPredefinedSite"
        Me.obnPredefinedSite.Size = New System.Drawing.Size(110, 21)
        Me.obnPredefinedSite.TabIndex = 15
        Me.obnPredefinedSite.TabStop = True
        Me.obnPredefinedSite.Text = "Select a site:"
        Me.obnPredefinedSite.UseVisualStyleBackColor = True
        '
        'grpSiteInfo
        '
        Me.grpSiteInfo.Controls.Add(Me.chkMainstream)
        Me.grpSiteInfo.Controls.Add(Me.txtHUC12)
        Me.grpSiteInfo.Controls.Add(Me.Label7)
        Me.grpSiteInfo.Enabled = False
        Me.grpSiteInfo.Location = New System.Drawing.Point(6, 74)
        Me.grpSiteInfo.Name = "grpSiteInfo"
        Me.grpSiteInfo.Size = New System.Drawing.Size(500, 109)
        Me.grpSiteInfo.TabIndex = 16
        Me.grpSiteInfo.TabStop = False
        Me.grpSiteInfo.Text = "Monitoring site description"
        '
        'chkMainstream
        '
        Me.chkMainstream.AutoSize = True
        Me.chkMainstream.Location = New System.Drawing.Point(14, 85)
        Me.chkMainstream.Name = "chkMainstream"
        Me.chkMainstream.Size = New System.Drawing.Size(439, 21)
        Me.chkMainstream.TabIndex = 18
        Me.chkMainstream.Text = "Located on a mainstem which receives water from upstream HUC"
        Me.chkMainstream.UseVisualStyleBackColor = True
        '
        'txtHUC12
        '
        Me.txtHUC12.Location = New System.Drawing.Point(17, 38)
        Me.txtHUC12.Multiline = True
        Me.txtHUC12.Name = "txtHUC12"
        Me.txtHUC12.Size = New System.Drawing.Size(477, 46)
        Me.txtHUC12.TabIndex = 16
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(14, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(476, 17)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Base watershed(s) by HUC12 (separated by comma for multiple HUC12's):"
        '
        'cbxSite
        '
        Me.cbxSite.FormattingEnabled = True
        Me.cbxSite.Items.AddRange(New Object() {"Salinas River at Del Monte Rd", "Chualar Creek at Chualar River Rd., ca. 1.2 mi. from HWY 101 (trib. to Salinas R.)", "Quail Creek at HWY 101, btwn Spence and Potter Roads (trib. to Salinas R.)", "Orcutt Crk at W. Main", "Alisal Creek at Hartnell Rd", "Alisal Crk (Reclamation Ditch) at De La Torre St., nr Airport Blvd", "Blanco Drain at Cooper Rd, ca 0.2 mi. S of Nashua Rd, drains to Salinas R.", "Watsonville Slough at Shell Rd, just upstream of tidegates", "Beach Street ditch, just upstream of Watsonville Slough tidegate", "North Ag Drain at Trafton", "South Ag Drain at Trafton", "Old Salinas River at Potrero", "Tembladero Slough at Haro", "osa flaco crk @ osa flaco lake rd", "Main St. dith @ hwy 166", "orcutt/solomon canyon crk @ Hwy 1"})
        Me.cbxSite.Location = New System.Drawing.Point(136, 21)
        Me.cbxSite.Name = "cbxSite"
        Me.cbxSite.Size = New System.Drawing.Size(370, 24)
        Me.cbxSite.TabIndex = 13
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(178, 495)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(99, 43)
        Me.Button5.TabIndex = 8
        Me.Button5.Text = "Phase-2 Input Data"
        Me.Button5.UseVisualStyleBackColor = True
        Me.Button5.Visible = False
        '
        'btnRun
        '
        Me.btnRun.Location = New System.Drawing.Point(449, 495)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(99, 43)
        Me.btnRun.TabIndex = 9
        Me.btnRun.Text = "Prioritize..."
        Me.btnRun.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(246, 495)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(99, 43)
        Me.Button4.TabIndex = 15
        Me.Button4.Text = "PPDB preprocess"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(92, 495)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(99, 43)
        Me.Button2.TabIndex = 16
        Me.Button2.Text = "ppdb_tox to IDMap"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(565, 547)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnRun)
        Me.Controls.Add(Me.menu1)
        Me.Controls.Add(Me.Button5)
        Me.MainMenuStrip = Me.menu1
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesticide Prioritization for Surface Water Monitoring"
        Me.grpPUROptions.ResumeLayout(False)
        Me.grpPUROptions.PerformLayout()
        Me.menu1.ResumeLayout(False)
        Me.menu1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.grpSiteAnalysis.ResumeLayout(False)
        Me.grpSiteAnalysis.PerformLayout()
        Me.grpDownloadPUR.ResumeLayout(False)
        Me.grpDownloadPUR.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.grpCatchment.ResumeLayout(False)
        Me.grpCatchment.PerformLayout()
        Me.grpCHEMCODE4Mapping.ResumeLayout(False)
        Me.grpCHEMCODE4Mapping.PerformLayout()
        Me.grpWatershedInfo.ResumeLayout(False)
        Me.grpWatershedInfo.PerformLayout()
        Me.grpSiteInfo.ResumeLayout(False)
        Me.grpSiteInfo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
