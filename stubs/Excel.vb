' Stand-in for Microsoft Excel's COM interop (Microsoft.Office.Interop.Excel). Excel is a host
' program and is not rebuilt here: this gives only the members Form1.Report.vb calls.
Namespace Microsoft.Office.Interop.Excel
    Public Class Application
        Public ReadOnly Property WorksheetFunction As New WorksheetFunction
    End Class

    Public Class WorksheetFunction
        ''' <summary>The k-th percentile of the values, interpolated between ranks as Excel's PERCENTILE does.</summary>
        Public Function Percentile(ByVal values As Object, ByVal k As Double) As Double
            Dim list As New List(Of Double)
            For Each v As Object In values
                list.Add(CDbl(v))
            Next
            list.Sort()
            Dim pos As Double = k * (list.Count - 1)
            Dim lo As Integer = CInt(Math.Floor(pos))
            If lo >= list.Count - 1 Then Return list(list.Count - 1)
            Return list(lo) + (pos - lo) * (list(lo + 1) - list(lo))
        End Function
    End Class
End Namespace
