<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Private YearPUR As Integer
    Private Years As Integer
    Public PathNameDatabase As String
    Private arrCounty As ArrayList
    Public Version As Single
    Public totDrainArea As Single
    Public strAOI As String
    Private totHUCs As Integer = 4415
    Private blnUseAdjust As Boolean
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents grpPUROptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkPURbyMonth As System.Windows.Forms.CheckBox
    Friend WithEvents chkPURbyCounty As System.Windows.Forms.CheckBox
    Friend WithEvents txtPURMonth As System.Windows.Forms.TextBox
    Friend WithEvents menu1 As System.Windows.Forms.MenuStrip
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewHelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkUrban As System.Windows.Forms.CheckBox
    Friend WithEvents chkAg As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents obnChronic As System.Windows.Forms.RadioButton
    Friend WithEvents obnAcute As System.Windows.Forms.RadioButton
    Friend WithEvents btnCounty As System.Windows.Forms.Button
    Friend WithEvents txtPURCounty As System.Windows.Forms.TextBox
    Friend WithEvents chkROW As System.Windows.Forms.CheckBox
    Friend WithEvents chkProbability4UseRanking As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents btnRun As System.Windows.Forms.Button
    Friend WithEvents grpWatershedInfo As System.Windows.Forms.GroupBox
    Friend WithEvents grpSiteInfo As System.Windows.Forms.GroupBox
    Friend WithEvents cbxSite As System.Windows.Forms.ComboBox
    Friend WithEvents chkMainstream As System.Windows.Forms.CheckBox
    Friend WithEvents txtHUC12 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents obnManualSite As System.Windows.Forms.RadioButton
    Friend WithEvents obnPredefinedSite As System.Windows.Forms.RadioButton
    Friend WithEvents chkDWS As System.Windows.Forms.CheckBox
    Friend WithEvents chkHH As System.Windows.Forms.CheckBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents chkBE As System.Windows.Forms.CheckBox
    Friend WithEvents chkBM As System.Windows.Forms.CheckBox
    Friend WithEvents txtYearPUR2Download As System.Windows.Forms.TextBox
    Friend WithEvents btnDownload As System.Windows.Forms.Button
    Friend WithEvents chkQueryOnline As System.Windows.Forms.CheckBox
    Friend WithEvents txtYearPUR As System.Windows.Forms.TextBox
    Friend WithEvents txtChemCode As System.Windows.Forms.TextBox
    Friend WithEvents grpCHEMCODE4Mapping As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtYearPURfrom As System.Windows.Forms.TextBox
    Friend WithEvents txtMONISITE As System.Windows.Forms.TextBox
    Friend WithEvents txtMONICOUNTY As System.Windows.Forms.TextBox
    Friend WithEvents chkMONICOUNTY As System.Windows.Forms.CheckBox
    Friend WithEvents grpDownloadPUR As System.Windows.Forms.GroupBox
    Friend WithEvents obnImportPUR As System.Windows.Forms.RadioButton
    Friend WithEvents obnDownloadPUR As System.Windows.Forms.RadioButton
    Friend WithEvents grpSiteAnalysis As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents obnBoth As System.Windows.Forms.RadioButton
    Friend WithEvents grpCatchment As System.Windows.Forms.GroupBox
    Friend WithEvents obnManualCatchment As System.Windows.Forms.RadioButton
    Friend WithEvents cbxCatchment As System.Windows.Forms.ComboBox
    Friend WithEvents obnPredefinedCatchment As System.Windows.Forms.RadioButton
    Friend WithEvents btnOpenCatchment As System.Windows.Forms.Button
    Friend WithEvents txtCatchmentFilePathName As System.Windows.Forms.TextBox
    Friend WithEvents obnMapping As System.Windows.Forms.RadioButton
    Friend WithEvents obnCatchment As System.Windows.Forms.RadioButton
    Friend WithEvents obnWatershed As System.Windows.Forms.RadioButton
    Friend WithEvents chkWatershed As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseAdjust As System.Windows.Forms.CheckBox
    Friend WithEvents btnCheckData As System.Windows.Forms.Button
    Friend WithEvents chkDegradateTox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtUseScore_ReportingCutoff As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtFinalScore_ReportingCutoff As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkFinalList As System.Windows.Forms.CheckBox
    Friend WithEvents txtReportingNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSiteCodes As System.Windows.Forms.TextBox
    Friend WithEvents chkSiteCodes As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ProjectHomepageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtProbability4UseRanking As System.Windows.Forms.TextBox
    Friend WithEvents chkAllSURF As System.Windows.Forms.CheckBox
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateSURFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PURQueryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AOIPOIDeterminationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewDBProvidersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TraversalOfHUC12sToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateFlowSequenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkHUC14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents obnNormalizeByFlow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkBypassScreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkExcludeNoTOX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkPMI_JSON As System.Windows.Forms.ToolStripMenuItem
End Class
