' Part of the DAO stand-in (see DAO.vb): table definitions over SQLite's own catalogue.
Imports System.Data
Imports System.IO

Namespace DAO
    ''' <summary>The user's tables, read afresh on each use (SQLite's own and the stand-in's bookkeeping left out).</summary>
    Public Class TableDefs
        Implements IEnumerable
        Private ReadOnly db As Database

        Friend Sub New(ByVal db As Database)
            Me.db = db
        End Sub

        Private Function Names() As List(Of String)
            Dim list As New List(Of String)
            For Each row As Object() In db.ReadQuery("SELECT name FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite%' AND name<>'" & Database.Bookkeeping & "' ORDER BY name").Rows
                list.Add(CStr(row(0)))
            Next
            Return list
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Object) As TableDef
            Get
                Dim all As List(Of String) = Names()
                If TypeOf Index Is String Then
                    Dim name As String = all.Find(Function(n) String.Equals(n, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If name Is Nothing Then Throw New DataException("Item not found in this collection: " & CStr(Index))
                    Return New TableDef(db, name, True)
                End If
                Return New TableDef(db, all(CInt(Index)), True)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Names().Count
            End Get
        End Property

        ''' <summary>
        ''' Refresh has an empty body in this stub, where DAO's Refresh re-reads the collection from
        ''' the database; here every member reads SQLite's catalogue afresh each time anyway.
        ''' </summary>
        Public Sub Refresh()
        End Sub

        Public Sub Delete(ByVal Name As String)
            db.Run("DROP TABLE [" & Name & "]")
            db.Forget(Name)
        End Sub

        Public Sub Append(ByVal [Object] As TableDef)
            Dim cols As New List(Of String)
            For Each f As Field In [Object].Fields
                cols.Add(f.Definition())
            Next
            db.Run("CREATE TABLE [" & [Object].Name & "] (" & String.Join(", ", cols) & ")")
            db.Remember([Object].Name)
            [Object].Attached = True
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim list As New List(Of TableDef)
            For Each name As String In Names()
                list.Add(New TableDef(db, name, True))
            Next
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class TableDef
        Friend ReadOnly Db As Database
        Friend Attached As Boolean
        Private _name As String
        Private _fields As Fields
        Public ReadOnly Indexes As New Indexes
        Public Connect As String
        Public SourceTableName As String

        Friend Sub New(ByVal db As Database, ByVal name As String, ByVal attached As Boolean)
            Me.Db = db
            _name = name
            Me.Attached = attached
            _fields = New Fields(Me)
            If attached Then Refresh()
        End Sub

        Friend Sub Refresh()
            _fields = New Fields(Me)
            For Each row As Object() In Db.ReadQuery("PRAGMA table_info([" & _name & "])").Rows
                Dim f As New Field(CStr(row(1)), Database.TypeOfDeclared(Convert.ToString(row(2))))
                f.Owner = Me
                _fields.List.Add(f)
            Next
        End Sub

        ''' <summary>Renaming a table that is in the database renames it there.</summary>
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                If Attached Then
                    Db.Run("ALTER TABLE [" & _name & "] RENAME TO [" & value & "]")
                    If Db.Scalar("SELECT count(*) FROM sqlite_master WHERE name=@p0", Database.Bookkeeping) > 0 Then
                        Db.Run("UPDATE " & Database.Bookkeeping & " SET name=@p0 WHERE name=@p1", Nothing, {value, _name})
                    End If
                End If
                _name = value
            End Set
        End Property

        ''' <summary>When the table was made through the stand-in; for a table made otherwise, the file's time.</summary>
        Public ReadOnly Property DateCreated As Date
            Get
                If Db.Scalar("SELECT count(*) FROM sqlite_master WHERE name=@p0", Database.Bookkeeping) > 0 Then
                    Dim created As Object = Db.Scalar("SELECT created FROM " & Database.Bookkeeping & " WHERE name=@p0", _name)
                    If created IsNot Nothing AndAlso created IsNot DBNull.Value Then Return Database.FromDb(created, DataTypeEnum.dbDate)
                End If
                Return File.GetLastWriteTime(Db.FilePath)
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return _fields
            End Get
        End Property

        ''' <summary>
        ''' Size is ignored in this stub, unlike DAO, where it sets the new field's size, such as a
        ''' text field's length.
        ''' </summary>
        Public Function CreateField(ByVal Name As String, ByVal Type As DataTypeEnum, Optional ByVal Size As Integer = 0) As Field
            Dim f As New Field(Name, Type)
            f.Owner = Me
            Return f
        End Function

        Public Function CreateIndex(ByVal Name As String) As Index
            Return New Index(Me, Name)
        End Function
    End Class

    ''' <summary>An index; a primary one marks its fields as the table's key.</summary>
    Public Class Index
        Private ReadOnly table As TableDef
        Public Name As String
        Public Primary As Boolean
        Public ReadOnly Fields As New Fields(CType(Nothing, TableDef))

        Friend Sub New(ByVal table As TableDef, ByVal name As String)
            Me.table = table
            Me.Name = name
        End Sub

        Public Function CreateField(ByVal Name As String, Optional ByVal Type As DataTypeEnum = DataTypeEnum.dbText) As Field
            Return New Field(Name, Type)
        End Function

        Friend Sub MarkKey()
            If Not Primary Then Return
            For Each f As Field In Fields
                For Each tf As Field In table.Fields
                    If String.Equals(tf.Name, f.Name, StringComparison.OrdinalIgnoreCase) AndAlso (tf.Attributes And 16) = 0 Then tf.PrimaryKey = True
                Next
            Next
        End Sub
    End Class

    Public Class Indexes
        Private ReadOnly list As New List(Of Index)
        ''' <summary>
        ''' Appending here only calls MarkKey and keeps the index in a list, with no statement run
        ''' of its own; in DAO, appending an index to a table that is in the database creates that
        ''' index there.
        ''' </summary>
        Public Sub Append(ByVal [Object] As Index)
            [Object].MarkKey()
            list.Add([Object])
        End Sub
    End Class
End Namespace
