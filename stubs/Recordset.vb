' Part of the DAO stand-in (see DAO.vb): the recordset and its fields, over rows read from SQLite.
Imports System.Data
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace DAO
    ''' <summary>
    ''' Rows are read when the recordset opens. On a table, or on a SELECT of plain columns from one
    ''' table, Edit, AddNew, Update and Delete write through to the file; other queries are read-only.
    ''' </summary>
    Public Class Recordset
        Private ReadOnly db As Database
        Private ReadOnly table As String
        Friend ReadOnly Names As New List(Of String)
        Friend ReadOnly Types As New List(Of DataTypeEnum)
        Private ReadOnly index As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly rows As New List(Of Object())
        Private ReadOnly rowIds As New List(Of Long)
        Private position As Integer
        Private afterDelete As Boolean
        Private editMode As Integer ' 0 none, 1 Edit, 2 AddNew
        Private buffer() As Object
        Private changed() As Boolean
        Private _noMatch As Boolean
        Private ReadOnly _fields As Fields

        Private Shared ReadOnly UpdatableSelect As New Regex(
            "^\s*select\s+(?!distinct\b|top\b)(?<cols>\*|[\w\[\]]+(\s*,\s*[\w\[\]]+)*)\s+from\s+\[?(?<table>\w+)\]?\s*(?<rest>(where|order)\b.*)?$",
            RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        Friend Sub New(ByVal db As Database, ByVal source As String)
            Me.db = db
            Dim sql As String
            Dim m As Match = UpdatableSelect.Match(source)
            If Not source.TrimStart().StartsWith("select", StringComparison.OrdinalIgnoreCase) Then
                table = source.Trim().Trim("["c, "]"c)
                sql = "SELECT rowid AS dao_rowid, * FROM [" & table & "] ORDER BY rowid"
            ElseIf m.Success Then
                table = m.Groups("table").Value
                sql = "SELECT rowid AS dao_rowid, " & source.TrimStart().Substring(6)
            Else
                sql = source
            End If
            Dim jet As New JetSql(db, sql)
            Dim result As QueryResult
            Try
                result = db.ReadQuery(jet.Sql, source)
            Finally
                jet.DropTextTables()
            End Try
            Dim first As Integer = If(table Is Nothing, 0, 1)
            For i As Integer = first To result.Names.Count - 1
                If Not index.ContainsKey(result.Names(i)) Then index.Add(result.Names(i), Names.Count)
                Names.Add(result.Names(i))
                Types.Add(result.Types(i))
            Next
            For Each row As Object() In result.Rows
                If table IsNot Nothing Then rowIds.Add(Convert.ToInt64(row(0)))
                Dim values(Names.Count - 1) As Object
                Array.Copy(row, first, values, 0, Names.Count)
                rows.Add(values)
            Next
            _fields = New Fields(Me)
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                Return _fields
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return position >= rows.Count
            End Get
        End Property

        ''' <summary>
        ''' In DAO, a dynaset or snapshot reports only the rows visited so far until MoveLast is
        ''' called. Here all rows are read when the recordset opens, so the full count is available
        ''' at once.
        ''' </summary>
        Public ReadOnly Property RecordCount As Integer
            Get
                Return rows.Count
            End Get
        End Property

        Public ReadOnly Property NoMatch As Boolean
            Get
                Return _noMatch
            End Get
        End Property

        Public Sub MoveFirst()
            Moved(0)
        End Sub

        ''' <summary>
        ''' The Options argument, which DAO uses for dbRunAsync, is ignored.
        ''' </summary>
        Public Sub MoveLast(Optional ByVal Options As Integer = 0)
            Moved(rows.Count - 1)
        End Sub

        Public Sub MoveNext()
            If EOF AndAlso Not afterDelete Then Throw New DataException("No current record.")
            Moved(If(afterDelete, position, position + 1))
        End Sub

        Private Sub Moved(ByVal newPosition As Integer)
            If rows.Count = 0 AndAlso Not afterDelete Then Throw New DataException("No current record.")
            editMode = 0
            afterDelete = False
            position = Math.Max(0, newPosition)
        End Sub

        ''' <summary>Finds the first row that meets a Jet criterion such as CHEM_CODE=123 or HUC='180600051509'.</summary>
        Public Sub FindFirst(ByVal Criteria As String)
            ' DAO's FindFirst accepts any WHERE-clause expression, including AND, OR, Like and
            ' function calls. This version accepts only one field compared with one literal and
            ' raises a syntax error for anything else.
            Dim m As Match = Regex.Match(Criteria, "^\s*\[?(?<field>\w+)\]?\s*(?<op><>|<=|>=|=|<|>)\s*(?<value>'(?:[^']|'')*'|""[^""]*""|[-+]?[\d.]+(?:[eE][-+]?\d+)?)\s*$")
            If Not m.Success Then Throw New DataException("Syntax error in criteria expression: " & Criteria)
            Dim col As Integer = Ordinal(m.Groups("field").Value)
            Dim literal As String = m.Groups("value").Value
            Dim text As String = Nothing
            If literal.StartsWith("'") OrElse literal.StartsWith("""") Then text = literal.Substring(1, literal.Length - 2).Replace("''", "'")
            For i As Integer = 0 To rows.Count - 1
                Dim v As Object = rows(i)(col)
                If v Is DBNull.Value Then Continue For
                Dim cmp As Integer
                Dim number As Double
                If text Is Nothing AndAlso (TypeOf v IsNot String OrElse Double.TryParse(CStr(v), NumberStyles.Float, CultureInfo.InvariantCulture, number)) Then
                    If TypeOf v IsNot String Then number = Convert.ToDouble(v)
                    cmp = number.CompareTo(Double.Parse(literal, CultureInfo.InvariantCulture))
                Else
                    cmp = String.Compare(Convert.ToString(v, CultureInfo.InvariantCulture), If(text, literal), StringComparison.OrdinalIgnoreCase)
                End If
                Dim hit As Boolean
                Select Case m.Groups("op").Value
                    Case "=" : hit = cmp = 0
                    Case "<>" : hit = cmp <> 0
                    Case "<" : hit = cmp < 0
                    Case ">" : hit = cmp > 0
                    Case "<=" : hit = cmp <= 0
                    Case Else : hit = cmp >= 0
                End Select
                If hit Then
                    _noMatch = False
                    editMode = 0
                    afterDelete = False
                    position = i
                    Return
                End If
            Next
            _noMatch = True
        End Sub

        Public Sub Edit()
            CheckUpdatable()
            If EOF OrElse afterDelete Then Throw New DataException("No current record.")
            buffer = CType(rows(position).Clone(), Object())
            ReDim changed(Names.Count - 1)
            editMode = 1
        End Sub

        Public Sub AddNew()
            CheckUpdatable()
            ReDim buffer(Names.Count - 1)
            For i As Integer = 0 To buffer.Length - 1
                buffer(i) = DBNull.Value
            Next
            ReDim changed(Names.Count - 1)
            editMode = 2
        End Sub

        Public Sub Update(Optional ByVal UpdateType As Integer = 1, Optional ByVal Force As Boolean = False)
            If editMode = 0 Then Throw New DataException("Update or CancelUpdate without AddNew or Edit.")
            Dim cols As New List(Of String)
            Dim values As New List(Of Object)
            For i As Integer = 0 To Names.Count - 1
                If changed(i) Then cols.Add("[" & Names(i) & "]") : values.Add(buffer(i))
            Next
            If editMode = 1 Then
                If cols.Count > 0 Then
                    Dim sets As New List(Of String)
                    For i As Integer = 0 To cols.Count - 1
                        sets.Add(cols(i) & "=@p" & i)
                    Next
                    values.Add(rowIds(position))
                    db.Run("UPDATE [" & table & "] SET " & String.Join(",", sets) & " WHERE rowid=@p" & cols.Count, Nothing, values.ToArray())
                End If
                rows(position) = buffer
            Else
                Dim marks As New List(Of String)
                For i As Integer = 0 To cols.Count - 1
                    marks.Add("@p" & i)
                Next
                If cols.Count = 0 Then
                    db.Run("INSERT INTO [" & table & "] DEFAULT VALUES")
                Else
                    db.Run("INSERT INTO [" & table & "] (" & String.Join(",", cols) & ") VALUES (" & String.Join(",", marks) & ")", Nothing, values.ToArray())
                End If
                Dim id As Long = CLng(db.Scalar("SELECT last_insert_rowid()"))
                Dim stored As QueryResult = db.ReadQuery("SELECT * FROM [" & table & "] WHERE rowid=@p0", Nothing, {id})
                Dim row(Names.Count - 1) As Object
                For i As Integer = 0 To Names.Count - 1
                    Dim name As String = Names(i)
                    Dim j As Integer = stored.Names.FindIndex(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
                    row(i) = If(j < 0, buffer(i), Database.FromDb(stored.Rows(0)(j), Types(i)))
                Next
                rows.Add(row)
                rowIds.Add(id)
            End If
            editMode = 0
        End Sub

        Public Sub Delete()
            CheckUpdatable()
            If EOF OrElse afterDelete Then Throw New DataException("No current record.")
            db.Run("DELETE FROM [" & table & "] WHERE rowid=@p0", Nothing, {rowIds(position)})
            rows.RemoveAt(position)
            rowIds.RemoveAt(position)
            afterDelete = True
        End Sub

        ''' <summary>
        ''' In DAO a closed recordset can no longer be used. Here Close only drops a pending Edit or
        ''' AddNew, and the rows remain readable and movable.
        ''' </summary>
        Public Sub Close()
            editMode = 0
        End Sub

        Private Sub CheckUpdatable()
            If table Is Nothing Then Throw New DataException("Cannot update. Database or object is read-only.")
        End Sub

        Friend Function Ordinal(ByVal name As String) As Integer
            Dim i As Integer
            If Not index.TryGetValue(name, i) Then Throw New DataException("Item not found in this collection: " & name)
            Return i
        End Function

        Friend Function GetValue(ByVal col As Integer) As Object
            If editMode <> 0 Then Return buffer(col)
            If EOF OrElse position < 0 OrElse afterDelete Then Throw New DataException("No current record.")
            Return rows(position)(col)
        End Function

        Friend Sub SetValue(ByVal col As Integer, ByVal value As Object)
            If editMode = 0 Then Throw New DataException("Update or CancelUpdate without AddNew or Edit.")
            buffer(col) = If(value Is Nothing, DBNull.Value, Database.FromDb(value, Types(col)))
            changed(col) = True
        End Sub
    End Class

    ''' <summary>The fields of a recordset, of a table definition or of an index.</summary>
    Public Class Fields
        Implements IEnumerable
        Private ReadOnly recordset As Recordset
        Private ReadOnly owner As TableDef
        Friend ReadOnly List As New List(Of Field)

        Friend Sub New(ByVal recordset As Recordset)
            Me.recordset = recordset
            For i As Integer = 0 To recordset.Names.Count - 1
                List.Add(New Field(recordset, i))
            Next
        End Sub

        Friend Sub New(ByVal owner As TableDef)
            Me.owner = owner
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                If TypeOf Index Is String Then
                    Dim name As String = CStr(Index)
                    Dim found As Field = List.Find(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw New DataException("Item not found in this collection: " & name)
                    Return found
                End If
                Return List(CInt(Index))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>On a table that is in the database, appending a field adds the column.</summary>
        Public Sub Append(ByVal [Object] As Field)
            If owner IsNot Nothing AndAlso owner.Attached Then
                owner.Db.Run("ALTER TABLE [" & owner.Name & "] ADD COLUMN " & [Object].Definition())
                owner.Refresh()
            Else
                List.Add([Object])
            End If
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class Field
        Private ReadOnly recordset As Recordset
        Private ReadOnly column As Integer
        Friend Owner As TableDef
        Private _name As String
        Private _type As DataTypeEnum
        Public AllowZeroLength As Boolean
        Public DefaultValue As Object
        Public Attributes As Integer
        Friend PrimaryKey As Boolean

        Friend Sub New(ByVal recordset As Recordset, ByVal column As Integer)
            Me.recordset = recordset
            Me.column = column
            _name = recordset.Names(column)
            _type = recordset.Types(column)
        End Sub

        Friend Sub New(ByVal name As String, ByVal type As DataTypeEnum)
            _name = name
            _type = type
        End Sub

        ''' <summary>Renaming a field of a table in the database renames the column.</summary>
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                If Owner IsNot Nothing AndAlso Owner.Attached Then
                    Owner.Db.Run("ALTER TABLE [" & Owner.Name & "] RENAME COLUMN [" & _name & "] TO [" & value & "]")
                End If
                _name = value
            End Set
        End Property

        Public ReadOnly Property Type As DataTypeEnum
            Get
                Return _type
            End Get
        End Property

        Public Property Value As Object
            Get
                Return recordset.GetValue(column)
            End Get
            Set(ByVal v As Object)
                recordset.SetValue(column, v)
            End Set
        End Property

        Public ReadOnly Property Properties As Properties
            Get
                Return New Properties(Me)
            End Get
        End Property

        Friend Function Definition() As String
            Dim sql As String = "[" & _name & "] " & Database.DeclaredOf(_type)
            If (Attributes And 16) <> 0 Then
                sql = "[" & _name & "] INTEGER PRIMARY KEY AUTOINCREMENT"
            ElseIf PrimaryKey Then
                sql &= " PRIMARY KEY"
            End If
            ' DAO stores DefaultValue as an expression string, so the string "0" gives a numeric
            ' default of 0. Here a string value is used only when it begins with a double quote;
            ' any other string default is left out of the column definition.
            If DefaultValue IsNot Nothing AndAlso Not TypeOf DefaultValue Is String Then
                sql &= " DEFAULT " & Convert.ToString(DefaultValue, CultureInfo.InvariantCulture)
            ElseIf DefaultValue IsNot Nothing AndAlso CStr(DefaultValue).StartsWith("""") Then
                sql &= " DEFAULT '" & CStr(DefaultValue).Trim(""""c).Replace("'", "''") & "'"
            End If
            Return sql
        End Function
    End Class

    ''' <summary>A field's properties by name; only DefaultValue is kept.</summary>
    Public Class Properties
        Private ReadOnly field As Field
        Friend Sub New(ByVal field As Field)
            Me.field = field
        End Sub
        Default Public ReadOnly Property Item(ByVal Name As String) As [Property]
            Get
                Return New [Property](field, Name)
            End Get
        End Property
    End Class

    Public Class [Property]
        Private ReadOnly field As Field
        Private ReadOnly name As String
        Friend Sub New(ByVal field As Field, ByVal name As String)
            Me.field = field
            Me.name = name
        End Sub
        Public Property Value As Object
            Get
                ' DAO raises a Property not found error for a name it does not know. Here any name
                ' yields a property whose Value reads Nothing and ignores writes, except
                ' DefaultValue.
                If String.Equals(name, "DefaultValue", StringComparison.OrdinalIgnoreCase) Then Return field.DefaultValue
                Return Nothing
            End Get
            Set(ByVal v As Object)
                If String.Equals(name, "DefaultValue", StringComparison.OrdinalIgnoreCase) Then field.DefaultValue = v
            End Set
        End Property
    End Class
End Namespace
