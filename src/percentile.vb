''' <summary>
''' Dialog that checks five percentage boxes are numeric and total 100, converts the first four into
''' cumulative fractional cutoffs bracketed by 0 and 1, and passes that six-entry array to
''' frmMain.receivepercentile.
''' </summary>
Public Class percentile
    Private Sub btnPercentileOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPercentileOK.Click
        ' Slots 0 and 5 hold the fixed bounds; the fifth box enters only the sum check.
        Dim percentile(5) As Double
        Dim tsum As Double
        ' And evaluates every box, and any non-numeric entry exits before CDbl could throw.
        If Not (IsNumeric(txtp1.Text) And IsNumeric(txtp2.Text) And IsNumeric(txtp3.Text) And IsNumeric(txtp4.Text) And IsNumeric(txtp5.Text)) Then
            MsgBox("the percentages are not in an appropriate format.")
            Exit Sub
        End If
        percentile(1) = CDbl(txtp1.Text) / 100.0
        percentile(2) = CDbl(txtp2.Text) / 100.0
        percentile(3) = CDbl(txtp3.Text) / 100.0
        percentile(4) = CDbl(txtp4.Text) / 100.0
        tsum = percentile(1) + percentile(2) + percentile(3) + percentile(4) + CDbl(txtp5.Text) / 100.0
        ' A tolerance absorbs floating-point rounding, which could make an exact test reject
        ' entries that total 100.
        If Math.Abs(tsum - 1) > 0.000001 Then
            MsgBox("the percentages do not retrun to unit (100%).")
        Else
            ' Build cumulative cutoffs from very low upward: the defaults 70, 16, 8, 4, 2 give 0,
            ' .70, .86, .94, .98, 1.
            percentile(2) = percentile(1) + percentile(2)
            percentile(3) = percentile(2) + percentile(3)
            percentile(4) = percentile(3) + percentile(4)
            percentile(0) = 0
            percentile(5) = 1
            frmMain.receivepercentile(percentile)
            ' The dialog closes only on success, so after a failed check the user can correct the
            ' boxes.
            Me.Close()
        End If

    End Sub

End Class
