' Lets the user pick a study domain, optionally limited to checked HUC4 entries, then either
' re-runs the model or keeps earlier results before opening frmAOI2. The Next handler asks
' HavePreviousRun whether usetox1 exists in the database at frmMain.PathNameDatabase. If the user
' keeps the old results, it jumps straight to the next form. Otherwise it checks the HUC4 choice,
' drops the earlier result tables with CleanDBAOI, and lets RunSWMP set frmMain's options before
' starting Priority_Main.
Imports DAO
Public Class frmAOI1
    Public Sub pLoad()
        TopMost = True
        ShowDialog()
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        If HavePreviousRun() = True Then
            Dim strQuestion As String = "Previous modeling results are found. Model re-run is only needed if you updated the study domain." & vbCr & vbCr
            strQuestion &= "[Yes] to re-run the model; [No] to use the previous results"
            Dim user_response As MsgBoxResult
            user_response = MsgBox(strQuestion, MsgBoxStyle.YesNo)
            ' Answering No skips validation, cleanup and the model run, so the existing tables are
            ' used as they are.
            If user_response = MsgBoxResult.No Then GoTo NextForm
        End If
        If obnHUC4POI.Checked = True Then
            If clbHUC4.CheckedItems.Count = 0 Then
                MsgBox("You checked the option for HUC4-based domain, but did not select any HUC4.")
                Exit Sub
            End If
            ' When ten entries are checked, the statewide option is chosen instead.
            If clbHUC4.CheckedItems.Count = 10 Then obnStatewidePOI.Checked = True
        End If
        'activate progress bar
        Panel1.Location = btnBack.Location
        Panel1.Visible = True
        ' The panel is painted now because the model run below is synchronous and holds the UI
        ' thread until it ends.
        Refresh()
        ' The previous results are dropped only when the model re-runs.
        CleanDBAOI()
        'Run SWMP (AOI)
        RunSWMP()
        'deactivate progress bar
        Panel1.Visible = False
NextForm:
        ' The form is hidden and closed before frmAOI2 opens its own modal dialog.
        TopMost = False '! disable ensure other forms can be activated
        Hide() : Close()
        'go to frmAOI2
        frmAOI2.pLoad()
    End Sub

    Private Sub CleanDBAOI()
        Dim dbe As New DAO.DBEngine
        Dim db As DAO.Database = dbe.OpenDatabase(frmMain.PathNameDatabase)
        ' Each table is dropped only if it exists, because dropping a missing table would raise a
        ' DAO error.
        If TableFun.IsTableExist(db, "usetox1") Then db.Execute("drop table usetox1")
        If TableFun.IsTableExist(db, "RQ") Then db.Execute("drop table RQ")
        If TableFun.IsTableExist(db, "RQall") Then db.Execute("drop table RQall")
        If TableFun.IsTableExist(db, "HUC8temp") Then db.Execute("drop table HUC8temp")
        If TableFun.IsTableExist(db, "HUC12temp") Then db.Execute("drop table HUC12temp")
        db.Close() : db = Nothing
    End Sub
    Private Sub CreateDBAOI()
        ' This rebuilds AOI.mdb in the working directory, copying Reach as HUC12 and HUC8 from the
        ' main database.
        If My.Computer.FileSystem.FileExists("AOI.mdb") Then My.Computer.FileSystem.DeleteFile("AOI.mdb")
        Dim dbe As New DAO.DBEngine
        Dim db As DAO.Database = dbe.CreateDatabase("AOI.mdb", DAO.LanguageConstants.dbLangGeneral)

        Dim strSQL As String = "Select * Into HUC12 from Reach in '" & frmMain.PathNameDatabase & "'"
        db.Execute(strSQL)
        strSQL = "Select * Into HUC8 from HUC8 in '" & frmMain.PathNameDatabase & "'"
        db.Execute(strSQL)
        db.Close() : db = Nothing
    End Sub

    Private Sub RunSWMP()
        With frmMain
            .chkPURbyCounty.Checked = False
            .chkPURbyMonth.Checked = False
            .chkMONICOUNTY.Checked = False
            'for HUC4 selection, need to retrieve HUC12 from chosen HUC4s
            If obnHUC4POI.Checked = True Then
                Dim str1 As String = Nothing
                For Each idx As Integer In clbHUC4.CheckedIndices
                    ' The integer sum is computed before the string is joined, so checked indices
                    ' 0 and 2 give "1801,1803," with a trailing comma.
                    str1 &= idx + 1801 & ","
                Next
                .chkWatershed.Checked = True
                .obnWatershed.Checked = True
                .obnManualSite.Checked = True
                .txtHUC12.Text = str1
                .chkMainstream.Checked = False
                .chkUseAdjust.Checked = False
            Else
                .chkWatershed.Checked = False
            End If
            ' The checkbox, option and text settings above are made on frmMain before this call.
            .Priority_Main(False, "RQ")
        End With
    End Sub

    Private Function HavePreviousRun() As Boolean
        Dim dbe As New DAO.DBEngine
        Dim db As DAO.Database = dbe.OpenDatabase(frmMain.PathNameDatabase)
        ' A previous run is judged only by whether usetox1 exists, not by whether its contents are
        ' current.
        If Not TableFun.IsTableExist(db, "usetox1") Then '? usetox1 is the key table for MSF caculation in SWMP 
            db.Close() : db = Nothing
            Return False
        End If
        db.Close() : db = Nothing
        Return True
    End Function

    Private Sub obnHUC4POI_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles obnHUC4POI.CheckedChanged
        'activate or deactivate the HUC4 list box when "choose by HUC4" checkbox is checked or unchecked
        If obnHUC4POI.Checked = True Then clbHUC4.Enabled = True Else clbHUC4.Enabled = False
    End Sub

    Private Sub frmAOI1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub
End Class
