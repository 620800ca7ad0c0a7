' Part of the DAO stand-in (see DAO.vb): turns the Jet SQL the program writes into SQLite's, reads
' and writes the text files of Jet's text driver, and gives SQLite the Jet functions the SQL calls.
Imports System.Data
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace DAO
    ''' <summary>
    ''' One Jet statement in SQLite's words: SELECT ... INTO (IntoTable, or IntoFile for the text
    ''' driver), INSERT INTO t SELECT (AppendTable: columns matched by name, as Jet does), TOP n, DELETE *, &amp;, double-quoted text, / always dividing as a fraction, True and
    ''' False as -1 and 0, Jet functions as jet_*, and [Text;...].[file#ext] sources as temporary tables.
    ''' </summary>
    Friend Class JetSql
        Private Shared ReadOnly Functions As String() = {"month", "year", "cdbl", "cint", "int", "round", "isnumeric", "left", "right"}
        Private Shared counter As Integer
        Private ReadOnly db As Database
        Private ReadOnly textTables As New List(Of String)
        Public Sql As String
        Public IntoTable As String
        Public IntoFile As String
        Public AppendTable As String

        Public Sub New(ByVal db As Database, ByVal jet As String)
            Me.db = db
            Dim sb As New StringBuilder
            Dim i As Integer = 0, n As Integer = jet.Length
            Dim depth As Integer = 0
            Dim firstWord As String = Nothing, lastWord As String = ""
            Dim limit As String = Nothing
            Dim expectInto As Boolean = False
            While i < n
                Dim c As Char = jet(i)
                If c = "'"c OrElse c = """"c Then
                    Dim text As New StringBuilder
                    Dim j As Integer = i + 1
                    While j < n
                        If jet(j) = c Then
                            If j + 1 < n AndAlso jet(j + 1) = c Then text.Append(c) : j += 2 : Continue While
                            Exit While
                        End If
                        text.Append(jet(j)) : j += 1
                    End While
                    sb.Append("'" & text.ToString().Replace("'", "''") & "'")
                    i = j + 1
                    lastWord = ""
                ElseIf c = "["c Then
                    Dim j As Integer = jet.IndexOf("]"c, i)
                    Dim ident As String = jet.Substring(i + 1, j - i - 1)
                    i = j + 1
                    Dim file As String = Nothing
                    If ident.StartsWith("Text;", StringComparison.OrdinalIgnoreCase) AndAlso i + 1 < n AndAlso jet(i) = "."c AndAlso jet(i + 1) = "["c Then
                        j = jet.IndexOf("]"c, i + 2)
                        file = Path.Combine(Database.LocalPath(ConnectValue(ident, "DATABASE")), jet.Substring(i + 2, j - i - 2).Replace("#"c, "."c))
                        i = j + 1
                    End If
                    If expectInto Then
                        If file Is Nothing Then IntoTable = ident Else IntoFile = file
                        expectInto = False
                    ElseIf file IsNot Nothing Then
                        sb.Append("[" & LoadText(file) & "]")
                    Else
                        sb.Append("[" & ident & "]")
                    End If
                    lastWord = ""
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    Dim j As Integer = i
                    While j < n AndAlso (Char.IsLetterOrDigit(jet(j)) OrElse jet(j) = "_"c)
                        j += 1
                    End While
                    Dim word As String = jet.Substring(i, j - i)
                    Dim lower As String = word.ToLowerInvariant()
                    i = j
                    Dim k As Integer = i
                    While k < n AndAlso Char.IsWhiteSpace(jet(k))
                        k += 1
                    End While
                    Dim nextChar As Char = If(k < n, jet(k), ControlChars.NullChar)
                    If firstWord Is Nothing Then firstWord = lower
                    If expectInto Then
                        IntoTable = word
                        expectInto = False
                    ElseIf lower = "into" AndAlso firstWord = "select" AndAlso depth = 0 Then
                        expectInto = True
                    ElseIf lower = "top" AndAlso (lastWord = "select" OrElse lastWord = "distinct") Then
                        Dim e As Integer = k
                        While e < n AndAlso Char.IsDigit(jet(e))
                            e += 1
                        End While
                        limit = jet.Substring(k, e - k)
                        i = e
                    ElseIf lower = "true" OrElse lower = "false" Then
                        sb.Append(If(lower = "true", "-1", "0"))
                    ElseIf nextChar = "("c AndAlso Array.IndexOf(Functions, lower) >= 0 Then
                        sb.Append("jet_" & lower)
                    ElseIf lower = "delete" AndAlso nextChar = "*"c Then
                        sb.Append(word)
                        i = k + 1
                    Else
                        sb.Append(word)
                    End If
                    lastWord = lower
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(jet(i + 1))) Then
                    Dim j As Integer = i
                    While j < n AndAlso (Char.IsLetterOrDigit(jet(j)) OrElse jet(j) = "."c)
                        j += 1
                    End While
                    sb.Append(jet, i, j - i)
                    i = j
                Else
                    If c = "("c Then depth += 1
                    If c = ")"c Then depth -= 1
                    ' Jet's & treats Null as empty text, so 'a' & Null gives 'a'. SQLite's ||
                    ' gives NULL when either side is NULL, so here one Null operand turns the
                    ' whole joined value into Null.
                    If c = "&"c Then
                        sb.Append("||")
                    ElseIf c = "/"c Then
                        sb.Append("*1.0/")
                    Else
                        sb.Append(c)
                    End If
                    If Not Char.IsWhiteSpace(c) Then lastWord = c
                    i += 1
                End If
            End While
            ' With ORDER BY, Jet's TOP n also returns every row that ties with the nth row, and
            ' TOP n PERCENT takes a share of the rows. LIMIT n stops at exactly n rows. A PERCENT
            ' that follows the number is not handled and stays in the statement as an ordinary
            ' word.
            If limit IsNot Nothing Then sb.Append(" LIMIT " & limit)
            Sql = sb.ToString()
            Dim append As Match = Regex.Match(Sql, "^\s*insert\s+into\s+\[?(?<table>\w+)\]?\s+(?<select>select\b.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If append.Success Then
                AppendTable = append.Groups("table").Value
                Sql = append.Groups("select").Value
            End If
        End Sub

        Private Shared Function ConnectValue(ByVal connect As String, ByVal key As String) As String
            For Each part As String In connect.Split(";"c)
                Dim eq As Integer = part.IndexOf("="c)
                If eq > 0 AndAlso String.Equals(part.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase) Then Return part.Substring(eq + 1).Trim()
            Next
            Return ""
        End Function

        Private Function LoadText(ByVal file As String) As String
            counter += 1
            Dim name As String = "dao_text" & counter
            db.CreateTable(name, TextDriver.Read(file), True)
            textTables.Add(name)
            Return name
        End Function

        Public Sub DropTextTables()
            For Each name As String In textTables
                db.Run("DROP TABLE IF EXISTS temp.[" & name & "]")
            Next
            textTables.Clear()
        End Sub
    End Class

    ''' <summary>Jet's text driver: comma-delimited files with a header row in, tab-delimited out.</summary>
    Friend Module TextDriver
        Public Function Read(ByVal file As String) As QueryResult
            If Not System.IO.File.Exists(file) Then Throw New DataException("Could not find file '" & file & "'.")
            Dim result As New QueryResult
            Dim lines() As String = System.IO.File.ReadAllLines(file)
            For Each name As String In SplitLine(lines(0))
                result.Names.Add(name.Trim())
                result.Declared.Add("")
            Next
            Dim cells As New List(Of String())
            For l As Integer = 1 To lines.Length - 1
                If lines(l).Trim() = "" Then Continue For
                cells.Add(SplitLine(lines(l)))
            Next
            ' Without a schema.ini, Jet's text driver guesses each column's type from only the
            ' first rows of the file, 25 by default. ColumnType here looks at every row, so a late
            ' non-numeric value turns the whole column into text.
            Dim types(result.Names.Count - 1) As DataTypeEnum
            For c As Integer = 0 To result.Names.Count - 1
                types(c) = ColumnType(cells, c)
                result.Types.Add(types(c))
            Next
            For Each row As String() In cells
                Dim values(result.Names.Count - 1) As Object
                For c As Integer = 0 To values.Length - 1
                    Dim s As String = If(c < row.Length, row(c).Trim(), "")
                    If s = "" Then
                        values(c) = DBNull.Value
                    ElseIf types(c) = DataTypeEnum.dbDate Then
                        values(c) = Date.Parse(s, CultureInfo.InvariantCulture)
                    Else
                        values(c) = Database.FromDb(s, types(c))
                    End If
                Next
                result.Rows.Add(values)
            Next
            Return result
        End Function

        ''' <summary>Whole numbers, numbers, dates, else text, as the values of the column allow.</summary>
        Private Function ColumnType(ByVal cells As List(Of String()), ByVal c As Integer) As DataTypeEnum
            Dim whole As Boolean = True, number As Boolean = True, dates As Boolean = True, any As Boolean = False
            For Each row As String() In cells
                Dim s As String = If(c < row.Length, row(c).Trim(), "")
                If s = "" Then Continue For
                any = True
                Dim i As Integer, d As Double, t As Date
                If Not Integer.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, i) Then whole = False
                If Not Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then number = False
                If Not Date.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, t) Then dates = False
            Next
            If Not any Then Return DataTypeEnum.dbText
            If whole Then Return DataTypeEnum.dbLong
            If number Then Return DataTypeEnum.dbDouble
            If dates Then Return DataTypeEnum.dbDate
            Return DataTypeEnum.dbText
        End Function

        Private Function SplitLine(ByVal line As String) As String()
            Dim cells As New List(Of String)
            Dim cell As New StringBuilder
            Dim quoted As Boolean = False
            For i As Integer = 0 To line.Length - 1
                Dim c As Char = line(i)
                If c = """"c Then
                    If quoted AndAlso i + 1 < line.Length AndAlso line(i + 1) = """"c Then
                        cell.Append(c) : i += 1
                    Else
                        quoted = Not quoted
                    End If
                ElseIf c = ","c AndAlso Not quoted Then
                    cells.Add(cell.ToString()) : cell.Clear()
                Else
                    cell.Append(c)
                End If
            Next
            cells.Add(cell.ToString())
            Return cells.ToArray()
        End Function

        ''' <summary>A header row, then one line a row; text in double quotes, as Jet writes it.</summary>
        Public Sub Write(ByVal file As String, ByVal result As QueryResult)
            Using writer As New StreamWriter(file, False)
                Dim header As New List(Of String)
                For Each name As String In result.Names
                    header.Add("""" & name & """")
                Next
                writer.WriteLine(String.Join(vbTab, header))
                For Each row As Object() In result.Rows
                    Dim cells As New List(Of String)
                    For c As Integer = 0 To row.Length - 1
                        If row(c) Is DBNull.Value Then
                            cells.Add("")
                        ElseIf TypeOf row(c) Is String Then
                            cells.Add("""" & CStr(row(c)).Replace("""", """""") & """")
                        Else
                            cells.Add(Convert.ToString(row(c), CultureInfo.InvariantCulture))
                        End If
                    Next
                    writer.WriteLine(String.Join(vbTab, cells))
                Next
            End Using
        End Sub
    End Module

    ''' <summary>The Jet functions that the program's SQL calls, registered in SQLite as jet_* (exp is SQLite's own).</summary>
    Friend Module JetFunctions
        Private registered As Boolean

        Public Sub Register()
            If registered Then Return
            For Each t As Type In {GetType(JetMonth), GetType(JetYear), GetType(JetCDbl), GetType(JetCInt), GetType(JetInt),
                                   GetType(JetRound), GetType(JetIsNumeric), GetType(JetLeft), GetType(JetRight)}
                SqliteFunction.RegisterFunction(t)
            Next
            registered = True
        End Sub

        Friend Function AsDate(ByVal v As Object) As Object
            If v Is Nothing OrElse v Is DBNull.Value Then Return Nothing
            If TypeOf v Is Date Then Return v
            Return Date.Parse(Convert.ToString(v, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
        End Function

        Friend Function AsDouble(ByVal v As Object) As Object
            If v Is Nothing OrElse v Is DBNull.Value Then Return Nothing
            If TypeOf v Is String Then Return Double.Parse(CStr(v), NumberStyles.Float, CultureInfo.InvariantCulture)
            Return Convert.ToDouble(v)
        End Function

        Friend Function AsText(ByVal v As Object) As String
            If v Is Nothing OrElse v Is DBNull.Value Then Return Nothing
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function
    End Module

    <SqliteFunction(Name:="jet_month", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetMonth : Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim d As Object = AsDate(args(0))
            Return If(d Is Nothing, Nothing, CObj(CLng(CDate(d).Month)))
        End Function
    End Class

    <SqliteFunction(Name:="jet_year", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetYear : Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim d As Object = AsDate(args(0))
            Return If(d Is Nothing, Nothing, CObj(CLng(CDate(d).Year)))
        End Function
    End Class

    <SqliteFunction(Name:="jet_cdbl", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetCDbl : Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            ' Jet's CDbl raises an invalid use of Null error when its argument is Null. Here a
            ' Null argument simply gives Null back.
            Return AsDouble(args(0))
        End Function
    End Class

    <SqliteFunction(Name:="jet_cint", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetCInt : Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim d As Object = AsDouble(args(0))
            ' Jet's CInt also raises an invalid use of Null error on Null. Here Null passes
            ' through as Null, and out-of-range values surface as a .NET overflow instead of Jet's
            ' overflow error.
            Return If(d Is Nothing, Nothing, CObj(CLng(CShort(d))))
        End Function
    End Class

    <SqliteFunction(Name:="jet_int", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetInt : Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim d As Object = AsDouble(args(0))
            Return If(d Is Nothing, Nothing, CObj(Math.Floor(CDbl(d))))
        End Function
    End Class

    <SqliteFunction(Name:="jet_round", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class JetRound : Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim d As Object = AsDouble(args(0))
            Dim digits As Integer = If(args.Length > 1, CInt(AsDouble(args(1))), 0)
            Return If(d Is Nothing, Nothing, CObj(Math.Round(CDbl(d), digits)))
        End Function
    End Class

    <SqliteFunction(Name:="jet_isnumeric", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetIsNumeric : Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim d As Double
            Dim s As String = AsText(args(0))
            ' With the invariant culture, Double.TryParse accepts NaN and Infinity but rejects
            ' thousands separators and currency signs. Jet's IsNumeric does the opposite on each,
            ' so here 1,000 counts as not numeric while NaN counts as numeric.
            Return If(s IsNot Nothing AndAlso Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d), -1L, 0L)
        End Function
    End Class

    <SqliteFunction(Name:="jet_left", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetLeft : Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim s As String = AsText(args(0))
            If s Is Nothing Then Return Nothing
            Return s.Substring(0, Math.Min(s.Length, CInt(AsDouble(args(1)))))
        End Function
    End Class

    <SqliteFunction(Name:="jet_right", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetRight : Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim s As String = AsText(args(0))
            If s Is Nothing Then Return Nothing
            Dim count As Integer = Math.Min(s.Length, CInt(AsDouble(args(1))))
            Return s.Substring(s.Length - count)
        End Function
    End Class
End Namespace
