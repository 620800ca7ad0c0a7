' Holds the designer half of the main window: the control fields declared WithEvents, a few
' form-level working fields, the constructor and Dispose. The constructor calls
' InitializeComponent before anything else, because WithEvents fields hold Nothing until they are
' assigned. Dispose first releases the components container when called explicitly, then always
' hands off to the base Form. Importing System.IO.File lets File's shared members be called
' without qualification, and importing System.Data.OleDb does the same for the OLE DB data types.
Imports System.IO.File
Imports System.Data.OleDb
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets handlers elsewhere in this partial class attach through Handles
    ''' clauses, and assigning a new control to one of these fields moves those handlers to it
    ''' automatically, so replace controls by assignment rather than by swapping references
    ''' elsewhere.
    ''' </summary>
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
    Friend WithEvents btnPhase2Run As System.Windows.Forms.Button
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
    Friend WithEvents chkChemNoTox As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSiteCodes As System.Windows.Forms.TextBox
    Friend WithEvents chkSiteCodes As System.Windows.Forms.CheckBox
    Friend WithEvents chkChemGrpScreen As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ProjectHomepageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtProbability4UseRanking As System.Windows.Forms.TextBox
    Friend WithEvents chkAllSURF As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' YearPUR and Years are class-level Integers that start at 0 until some code sets them, so
    ''' anything reading them before that sees zero.
    ''' </summary>
    Dim YearPUR As Integer
    Dim Years As Integer
    ''' <summary>
    ''' NoTox is a Single set to 100001, which is below 2^24, so Single stores it exactly and
    ''' equality comparisons against it stay reliable.
    ''' </summary>
    Dim NoTox As Single = 100001
    ''' <summary>
    ''' VB array declarations give the upper bound, not the length: UseCutValues(4) has five
    ''' elements (indexes 0 to 4) and p(5) has six (indexes 0 to 5).
    ''' </summary>
    Dim UseCutValues(4) As Double
    Dim p(5) As Double
    ''' <summary>
    ''' PathNameDatabase starts as Nothing, and arrCounty is declared without New, so both stay
    ''' Nothing until assigned and any reader must allow for that.
    ''' </summary>
    Dim PathNameDatabase As String = Nothing
    Dim arrCounty As ArrayList
    ''' <summary>
    ''' These three fields are Public so other classes can read and write them directly; they
    ''' default to 0, 0 and Nothing.
    ''' </summary>
    Public Version As Single
    Public totDrainArea As Single
    Public strAOI As String
    ''' <summary>
    ''' totHUCs is an ordinary field initialised to 4415 rather than a Const, so code can change it
    ''' at run time.
    ''' </summary>
    Dim totHUCs As Integer = 4415

    ''' <summary>
    ''' Designer-generated forms need this call first in the constructor; code placed after it can
    ''' safely touch the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the components container throws.
        Try
            ' disposing is False on the finalizer path, where other managed objects may already be
            ' finalized, so the container is touched only on an explicit Dispose; AndAlso
            ' short-circuits, so a Nothing container is never dereferenced.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Base Form cleanup runs on both the explicit and finalizer paths, releasing the
            ' window handle and child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
