' Stand-in for Microsoft DAO, the COM object library of the Jet database engine. Real DAO works on
' Access files under Windows; this is own code over SQLite (Mono.Data.Sqlite): the file given to
' OpenDatabase is an SQLite database. It holds only the members the program calls, and turns the
' Jet SQL that the program writes into SQLite's (see JetSql.vb).
Imports System.Data
Imports System.Globalization
Imports System.IO
Imports Mono.Data.Sqlite

Namespace DAO
    Public Enum RecordsetTypeEnum
        dbOpenTable = 1
        dbOpenDynaset = 2
        dbOpenSnapshot = 4
    End Enum

    Public Enum DataTypeEnum
        dbBoolean = 1
        dbInteger = 3
        dbLong = 4
        dbSingle = 6
        dbDouble = 7
        dbDate = 8
        dbText = 10
        dbMemo = 12
        dbGUID = 15
    End Enum

    Public Enum UpdateTypeEnum
        dbUpdateRegular = 1
    End Enum

    Public Class LanguageConstants
        Public Const dbLangGeneral As String = ";LANGID=0x0409;CP=1252;COUNTRY=0"
    End Class

    ''' <summary>Declared for the program's declarations; no job runs a saved query.</summary>
    Public Class QueryDef
    End Class

    Public Class DBEngine
        Shared Sub New()
            JetFunctions.Register()
        End Sub

        Public Function OpenDatabase(ByVal Name As String) As Database
            Dim path As String = Database.LocalPath(Name)
            If Not File.Exists(path) Then Throw New IOException("Could not find file '" & Name & "'.")
            Return New Database(path)
        End Function

        ''' <summary>
        ''' The Locale argument is ignored and the new file is an empty SQLite database, unlike DAO,
        ''' where the locale string sets the collating order of the new database.
        ''' </summary>
        Public Function CreateDatabase(ByVal Name As String, ByVal Locale As String) As Database
            Dim path As String = Database.LocalPath(Name)
            If File.Exists(path) Then Throw New IOException("Database '" & Name & "' already exists.")
            SqliteConnection.CreateFile(path)
            Return New Database(path)
        End Function
    End Class

    Public Class Database
        Friend Const Bookkeeping As String = "dao_tables"
        Friend Conn As SqliteConnection
        Friend FilePath As String

        Friend Shared Function LocalPath(ByVal name As String) As String
            Return name.Replace("\"c, "/"c)
        End Function

        Friend Sub New(ByVal path As String)
            FilePath = path
            Conn = New SqliteConnection("Data Source=" & path & ";Version=3")
            Conn.Open()
            Run("PRAGMA synchronous=OFF")
            Run("PRAGMA busy_timeout=30000")
        End Sub

        Public ReadOnly Property TableDefs As TableDefs
            Get
                Return New TableDefs(Me)
            End Get
        End Property

        Public Function CreateTableDef(Optional ByVal Name As String = Nothing) As TableDef
            Return New TableDef(Me, Name, False)
        End Function

        Public Sub Execute(ByVal Query As String)
            Dim jet As New JetSql(Me, Query)
            Try
                If jet.IntoTable IsNot Nothing Then
                    Dim result As QueryResult = ReadQuery(jet.Sql, Query)
                    CreateTable(jet.IntoTable, result)
                ElseIf jet.IntoFile IsNot Nothing Then
                    TextDriver.Write(jet.IntoFile, ReadQuery(jet.Sql, Query))
                ElseIf jet.AppendTable IsNot Nothing Then
                    Dim result As QueryResult = ReadQuery(jet.Sql, Query)
                    InsertRows(jet.AppendTable, result.Rows, result.Names)
                Else
                    Run(jet.Sql, Query)
                    Dim words() As String = Query.Trim().Split({" "c, vbTab, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                    If words.Length >= 3 AndAlso words(1).ToLower() = "table" Then
                        If words(0).ToLower() = "drop" Then Forget(words(2).Trim("["c, "]"c))
                        If words(0).ToLower() = "create" Then Remember(words(2).Trim("["c, "]"c).Split("("c)(0))
                    End If
                End If
            Finally
                jet.DropTextTables()
            End Try
        End Sub

        ''' <summary>
        ''' The Type argument is ignored and every call gives the same kind of recordset, unlike
        ''' DAO, where dbOpenSnapshot gives a read-only recordset and dbOpenTable a table-type one.
        ''' </summary>
        Public Function OpenRecordset(ByVal Name As String, Optional ByVal Type As RecordsetTypeEnum = RecordsetTypeEnum.dbOpenDynaset) As Recordset
            Return New Recordset(Me, Name)
        End Function

        Public Sub Close()
            If Conn IsNot Nothing Then Conn.Close() : Conn.Dispose()
            Conn = Nothing
        End Sub

        ' ---- helpers shared by the other classes ----

        Friend Function Command(ByVal sql As String, ByVal ParamArray values() As Object) As SqliteCommand
            If Conn Is Nothing Then Throw New InvalidOperationException("Object invalid or no longer set (the database is closed).")
            Dim cmd As New SqliteCommand(sql, Conn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.Add(New SqliteParameter("@p" & i, ToDb(values(i))))
            Next
            Return cmd
        End Function

        Friend Function Run(ByVal sql As String, Optional ByVal shown As String = Nothing, Optional ByVal values() As Object = Nothing) As Integer
            Try
                Using cmd As SqliteCommand = Command(sql, If(values, New Object() {}))
                    Return cmd.ExecuteNonQuery()
                End Using
            Catch ex As SqliteException
                Throw New DataException(ex.Message & " in SQL: " & If(shown, sql), ex)
            End Try
        End Function

        Friend Function Scalar(ByVal sql As String, ByVal ParamArray values() As Object) As Object
            Using cmd As SqliteCommand = Command(sql, values)
                Return cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>Reads every row of a query at once, so that no reader stays open on the file.</summary>
        Friend Function ReadQuery(ByVal sql As String, Optional ByVal shown As String = Nothing, Optional ByVal values() As Object = Nothing) As QueryResult
            Dim result As New QueryResult
            Try
                Using cmd As SqliteCommand = Command(sql, If(values, New Object() {}))
                    Using reader As SqliteDataReader = cmd.ExecuteReader()
                        For i As Integer = 0 To reader.FieldCount - 1
                            result.Names.Add(reader.GetName(i))
                            result.Declared.Add(reader.GetDataTypeName(i))
                        Next
                        While reader.Read()
                            Dim row(reader.FieldCount - 1) As Object
                            For i As Integer = 0 To reader.FieldCount - 1
                                row(i) = FromDb(reader.GetValue(i), TypeOfDeclared(result.Declared(i)))
                            Next
                            result.Rows.Add(row)
                        End While
                    End Using
                End Using
            Catch ex As SqliteException
                Throw New DataException(ex.Message & " in SQL: " & If(shown, sql), ex)
            End Try
            result.InferTypes()
            Return result
        End Function

        ''' <summary>Makes a table with the result's columns and types and fills it with its rows.</summary>
        Friend Sub CreateTable(ByVal name As String, ByVal result As QueryResult, Optional ByVal temporary As Boolean = False)
            Dim cols As New List(Of String)
            Dim used As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To result.Names.Count - 1
                Dim colName As String = result.Names(i)
                While used.Contains(colName)
                    colName = colName & "1"
                End While
                used.Add(colName)
                cols.Add("[" & colName & "] " & DeclaredOf(result.Types(i)))
            Next
            Run("CREATE " & If(temporary, "TEMP ", "") & "TABLE [" & name & "] (" & String.Join(", ", cols) & ")")
            If Not temporary Then Remember(name)
            InsertRows(name, result.Rows)
        End Sub

        ''' <summary>Adds rows to a table, by position or, given their names, into the columns of those names.</summary>
        Friend Sub InsertRows(ByVal name As String, ByVal rows As List(Of Object()), Optional ByVal columns As List(Of String) = Nothing)
            If rows.Count = 0 Then Return
            Dim marks As New List(Of String)
            For i As Integer = 0 To rows(0).Length - 1
                marks.Add("@p" & i)
            Next
            Dim into As String = If(columns Is Nothing, "", " ([" & String.Join("],[", columns) & "])")
            Using tx As SqliteTransaction = Conn.BeginTransaction()
                Using cmd As SqliteCommand = Command("INSERT INTO [" & name & "]" & into & " VALUES (" & String.Join(",", marks) & ")", New Object(rows(0).Length - 1) {})
                    For Each row As Object() In rows
                        For i As Integer = 0 To row.Length - 1
                            cmd.Parameters(i).Value = ToDb(row(i))
                        Next
                        cmd.ExecuteNonQuery()
                    Next
                End Using
                tx.Commit()
            End Using
        End Sub

        ' The time a table was made through the stand-in is kept in the file, for TableDef.DateCreated.
        Friend Sub Remember(ByVal table As String)
            Run("CREATE TABLE IF NOT EXISTS " & Bookkeeping & " (name TEXT PRIMARY KEY COLLATE NOCASE, created DATETIME)")
            Run("INSERT OR REPLACE INTO " & Bookkeeping & " VALUES (@p0, @p1)", Nothing, {table, Date.Now})
        End Sub

        Friend Sub Forget(ByVal table As String)
            If Scalar("SELECT count(*) FROM sqlite_master WHERE name=@p0", Bookkeeping) > 0 Then
                Run("DELETE FROM " & Bookkeeping & " WHERE name=@p0", Nothing, {table})
            End If
        End Sub

        ' ---- values and types ----

        Friend Shared Function TypeOfDeclared(ByVal declared As String) As DataTypeEnum
            Dim d As String = If(declared, "").ToUpperInvariant()
            If d = "" Then Return 0
            If d.Contains("BOOL") OrElse d = "BIT" OrElse d = "YESNO" Then Return DataTypeEnum.dbBoolean
            If d.Contains("SMALLINT") OrElse d = "SHORT" Then Return DataTypeEnum.dbInteger
            If d.Contains("INT") OrElse d.Contains("LONG") OrElse d = "COUNTER" Then Return DataTypeEnum.dbLong
            If d.Contains("SINGLE") Then Return DataTypeEnum.dbSingle
            If d.Contains("DOUBLE") OrElse d.Contains("REAL") OrElse d.Contains("FLOA") OrElse d.Contains("NUM") OrElse d.Contains("DEC") Then Return DataTypeEnum.dbDouble
            If d.Contains("DATE") OrElse d.Contains("TIME") Then Return DataTypeEnum.dbDate
            If d.Contains("MEMO") Then Return DataTypeEnum.dbMemo
            If d.Contains("GUID") Then Return DataTypeEnum.dbGUID
            Return DataTypeEnum.dbText
        End Function

        Friend Shared Function DeclaredOf(ByVal type As DataTypeEnum) As String
            Select Case type
                Case DataTypeEnum.dbBoolean : Return "BOOLEAN"
                Case DataTypeEnum.dbInteger : Return "SMALLINT"
                Case DataTypeEnum.dbLong : Return "INTEGER"
                Case DataTypeEnum.dbSingle : Return "SINGLE"
                Case DataTypeEnum.dbDouble : Return "DOUBLE"
                Case DataTypeEnum.dbDate : Return "DATETIME"
                Case DataTypeEnum.dbMemo : Return "MEMO"
                Case DataTypeEnum.dbGUID : Return "GUID"
                Case 0 : Return ""
                Case Else : Return "TEXT"
            End Select
        End Function

        ''' <summary>A stored value as the .NET type of its field, as DAO gives it; Null is DBNull.</summary>
        Friend Shared Function FromDb(ByVal raw As Object, ByVal type As DataTypeEnum) As Object
            If raw Is Nothing OrElse raw Is DBNull.Value Then Return DBNull.Value
            Select Case type
                Case DataTypeEnum.dbBoolean
                    If TypeOf raw Is String Then Return CBool(raw)
                    Return Convert.ToDouble(raw) <> 0
                Case DataTypeEnum.dbInteger : Return Convert.ToInt16(raw)
                Case DataTypeEnum.dbLong : Return Convert.ToInt32(raw)
                Case DataTypeEnum.dbSingle : Return Convert.ToSingle(raw)
                Case DataTypeEnum.dbDouble : Return Convert.ToDouble(raw, CultureInfo.InvariantCulture)
                Case DataTypeEnum.dbDate
                    If TypeOf raw Is Date Then Return raw
                    Return Date.Parse(CStr(raw), CultureInfo.InvariantCulture)
                Case DataTypeEnum.dbText, DataTypeEnum.dbMemo, DataTypeEnum.dbGUID
                    Return Convert.ToString(raw, CultureInfo.InvariantCulture)
                Case Else
                    If TypeOf raw Is Long Then
                        Dim l As Long = raw
                        If l >= Integer.MinValue AndAlso l <= Integer.MaxValue Then Return CInt(l)
                        Return CDbl(l)
                    End If
                    Return raw
            End Select
        End Function

        ''' <summary>A value as it is stored: Yes/No as -1/0, as Jet does; dates as ISO text.</summary>
        Friend Shared Function ToDb(ByVal value As Object) As Object
            If value Is Nothing OrElse value Is DBNull.Value Then Return DBNull.Value
            If TypeOf value Is Boolean Then Return If(CBool(value), -1L, 0L)
            If TypeOf value Is Date Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            Return value
        End Function
    End Class

    ''' <summary>The columns, their types and the rows of one query.</summary>
    Friend Class QueryResult
        Public Names As New List(Of String)
        Public Declared As New List(Of String)
        Public Types As New List(Of DataTypeEnum)
        Public Rows As New List(Of Object())

        ''' <summary>A column without a declared type takes the type of its values; without values it stays untyped.</summary>
        Public Sub InferTypes()
            For i As Integer = 0 To Names.Count - 1
                Dim t As DataTypeEnum = Database.TypeOfDeclared(Declared(i))
                If t = 0 Then
                    For Each row As Object() In Rows
                        Dim v As Object = row(i)
                        If v Is DBNull.Value Then Continue For
                        Dim vt As DataTypeEnum
                        If TypeOf v Is Integer Then
                            vt = DataTypeEnum.dbLong
                        ElseIf TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then
                            vt = DataTypeEnum.dbDouble
                        ElseIf TypeOf v Is Boolean Then
                            vt = DataTypeEnum.dbBoolean
                        ElseIf TypeOf v Is Date Then
                            vt = DataTypeEnum.dbDate
                        Else
                            vt = DataTypeEnum.dbText
                        End If
                        If t = 0 OrElse (t = DataTypeEnum.dbLong AndAlso vt = DataTypeEnum.dbDouble) Then
                            t = vt
                        ElseIf t <> vt AndAlso Not (t = DataTypeEnum.dbDouble AndAlso vt = DataTypeEnum.dbLong) Then
                            t = DataTypeEnum.dbText
                        End If
                    Next
                End If
                Types.Add(t)
            Next
        End Sub
    End Class
End Namespace
