' Shared helpers for file and folder pickers, shell opening, number formatting, ranking and
' subbasin tracing. The rank functions take 1-based arrays and ignore element 0. sortindex sorts
' the array it is given in place, so percentile and rankindex see sorted values through that same
' array, and the caller's array ends up sorted too. rankindexByCol ranks a copy of each column,
' which leaves its matrix unchanged.
Imports System.Windows.Forms
Module SysFun

#Region "Dialog"

    Function DialogOpenFile(ByVal strDialogFilter As String, ByVal strDialogTitle As String) As String
        Dim OpenFileDialog1 As New OpenFileDialog
        OpenFileDialog1.Filter = strDialogFilter
        OpenFileDialog1.Title = strDialogTitle
        ' A cancelled or closed dialog returns Nothing rather than an empty string.
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            DialogOpenFile = OpenFileDialog1.FileName
        Else
            DialogOpenFile = Nothing
        End If
        OpenFileDialog1 = Nothing
    End Function

    ''' <summary>
    ''' Opens a page or a URL in the browser. Mono's shell execute stops before it reaches xdg-open,
    ''' so off Windows xdg-open is started directly, with the path's separators made '/'.
    ''' </summary>
    Sub ShellOpen(ByVal target As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            ' The path is wrapped in quotes so a name containing spaces reaches xdg-open as one
            ' argument.
            Process.Start("xdg-open", """" & target.Replace("\", "/") & """")
        Else
            Process.Start(target)
        End If
    End Sub


    ''' <summary>
    ''' Formats a number as a right-aligned string of a given width
    ''' </summary>
    ''' <param name="Value">The number to be formatted</param>
    ''' <param name="totLen">The total length of the string</param>
    ''' <param name="DecLen">For Fixed-Point form, the decimal numbers </param>
    ''' <param name="SciDecLen">For Scientific form, the decimal numbers of the scientific form</param>
    ''' <param name="blnSign">Scientific form positive</param>
    ''' <returns>The formatted string in the form of Fixed-Point or Scientific</returns>
    Function FS(ByVal Value As Double, ByVal totLen As Integer, ByVal DecLen As Integer, ByVal SciDecLen As Integer, ByVal blnSign As Boolean) As String
        ' Builds a custom format such as 0.00E+00 and left-pads the result with spaces. Example:
        ' Value 123.456, DecLen 2, SciDecLen 2 and blnSign True give 1.23E+02, and totLen 10 adds
        ' two spaces in front. E- writes a sign only for negative exponents. A result longer than
        ' totLen is returned whole.
        Dim strScientific As String
        If blnSign Then
            strScientific = "E+"
        Else
            strScientific = "E-"
        End If

        Dim i As Integer
        For i = 1 To SciDecLen
            strScientific &= "0"
        Next

        Dim strNormal As String = "0."
        Dim j As Integer
        For j = 1 To DecLen
            strNormal &= "0"
        Next

        Dim strTemp As String = Value.ToString(strNormal & strScientific)
        Do Until strTemp.Length >= totLen
            strTemp = " " & strTemp
        Loop
        Return strTemp
    End Function

#End Region

#Region "Rank"
    Function percentile(ByVal y() As Double, ByVal p As Double) As Double

        ' n is the upper bound, so the data sits in y(1) to y(n).
        Dim n As Integer = y.GetUpperBound(0)
        If n = 1 Then
            Return y(1)
        End If
        ' The returned index is not used; the call matters because it sorts y in place, and the
        ' interpolation below relies on that order.
        Dim yindex() As Integer = sortindex(y)

        'm(x_{ceil[p(n-1)+1]} - x_{floor[p(n-1)+1]})[p(n-1)+1 - floor[p(n-1)+1]]
        If p = 0.0# Then
            Return y(1)
        ElseIf p = 1.0# Then
            Return y(n)
        Else
            ' Interpolates linearly at position p(n-1)+1. Example with n = 5: p = 0.3 gives a =
            ' 2.2, g = 2 and fraction 0.2, so the result is y(2) + 0.2 * (y(3) - y(2)); p = 0.5
            ' gives a = 3 and exactly y(3).
            Dim a As Double = p * (n - 1) + 1.0#
            Dim fraction As Double
            Dim g As Integer
            g = Math.Floor(a)
            fraction = a - g

            Return (y(g + 1) - y(g)) * fraction + y(g)
        End If

    End Function
    Function rankindex(ByVal y() As Double) As Integer()
        Dim i As Integer
        Dim n As Integer = y.GetUpperBound(0)
        Dim yindex(n) As Integer
        Dim y1(n) As Integer
        yindex = sortindex(y)
        For i = 1 To n
            ' The largest value, last in sort order, gets rank 1. Example: y(1..3) = 5, 9, 7 gives
            ' yindex 1, 3, 2 and ranks 3, 1, 2.
            y1(yindex(i)) = n - i + 1
        Next
        Return y1
    End Function
    Function sortindex(ByVal y() As Double) As Integer()
        ' sort y from smallest to largest and return its index
        Dim n As Integer = y.GetUpperBound(0)
        Dim i, j As Integer
        Dim yindex(n) As Integer
        Dim itemp As Integer
        Dim stemp As Double
        For i = 1 To n
            yindex(i) = i
        Next

        ' Exchange sort: each pass brings the smallest remaining value into slot i. yindex is
        ' swapped alongside, so yindex(i) keeps the original position of the value now at y(i).
        For i = 1 To n - 1
            For j = i + 1 To n
                If y(j) < y(i) Then
                    'exchange 
                    stemp = y(i)
                    y(i) = y(j)
                    y(j) = stemp
                    itemp = yindex(i)
                    yindex(i) = yindex(j)
                    yindex(j) = itemp
                End If
            Next
        Next
        Return yindex
    End Function

    Function rankindexByCol(ByVal y(,) As Double) As Integer(,)
        Dim i, j As Integer
        Dim n As Integer = y.GetUpperBound(0)
        Dim m As Integer = y.GetUpperBound(1)
        Dim y1(n) As Double
        Dim y2(n) As Integer
        Dim y3(n, m) As Integer
        For j = 1 To m
            For i = 1 To n
                ' Row 0 and column 0 of the result stay 0.
                y1(i) = y(i, j)
            Next
            y2 = rankindex(y1)
            For i = 1 To n
                y3(i, j) = y2(i)
            Next
        Next
        Return y3
    End Function
#End Region

#Region "Advanced Tools"
    Function findindex(ByVal ys() As String, ByVal y As String) As Integer
        Dim i As Integer
        Dim n As Integer = ys.GetUpperBound(0)
        Dim blnFind As Boolean = False
        For i = 0 To n
            If ys(i) = y Then
                findindex = i
                blnFind = True
                Exit For
            End If
        Next
        If blnFind = False Then findindex = -1 'Did not find the value.
    End Function

    Function Upstreams4SingleSubbasin(ByVal SUBBASIN_OUTLET As Integer, ByVal totSubbasins As Integer, ByVal TopoStream As Integer(,)) As Integer()
        Dim index(totSubbasins) As Integer
        'topo_stream '2-dimension array 
        Dim downAccutulate As Integer
        Dim downStream As Integer
        Dim upAccutulate As Integer
        Dim upStream As Integer
        Dim i, flag, j, k, n As Integer
        n = 0
        For j = 1 To totSubbasins
            ' Column 0 holds a row's downstream id and column 1 its own id. A row counts if it is
            ' the outlet or drains straight into it. Otherwise its chain is followed by finding
            ' the row whose id equals the current downstream id, until the chain reaches the
            ' outlet or 0.
            upStream = TopoStream(j, 1)
            downStream = TopoStream(j, 0)
            upAccutulate = upStream
            downAccutulate = downStream
            If upAccutulate = SUBBASIN_OUTLET Or downAccutulate = SUBBASIN_OUTLET Then
                n = n + 1
                index(n) = upStream
                Continue For
            End If
            While downAccutulate <> 0
                For k = 1 To totSubbasins
                    upAccutulate = TopoStream(k, 1)
                    If upAccutulate = downAccutulate Then Exit For
                Next
                downAccutulate = TopoStream(k, 0)
                If downAccutulate = SUBBASIN_OUTLET Then
                    n = n + 1
                    index(n) = upStream
                    Exit While
                End If
            End While
        Next
        ' Slot 0 carries the count, so the ids found sit in index(1) to index(n).
        index(0) = n
        Return index
    End Function
#End Region

    Public Function myOpenFolderDialog(Optional ByVal strDescription As String = Nothing) As String
        Dim fld As New FolderBrowserDialog
        fld.Description = strDescription
        If fld.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            myOpenFolderDialog = fld.SelectedPath
        Else
            myOpenFolderDialog = Nothing
        End If
        fld = Nothing
    End Function
End Module
