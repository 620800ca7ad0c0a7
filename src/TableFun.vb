' DAO helpers for an Access database: existence and field lookups, reading a field into a 1-based
' Double array, updating or deleting rows by a link field in a second table, building tables field
' by field, and importing or linking delimited text files. Name checks compare through UCase, so
' case is ignored. Functions that take a database leave it open. The path overload of
' myGetMDBValue opens its own database through myGetMDB and closes it. myCreateSchema writes the
' schema.ini that the Text driver reads from the folder used by the import and link helpers.
Imports System.Data
Imports DAO
Module TableFun
#Region "Annex Functions"
    Function ReturnDateCreated(ByVal dbase As DAO.Database, ByVal TableName As String) As String
        ' The date becomes a string in the current culture's format.
        ReturnDateCreated = dbase.TableDefs(TableName).DateCreated.ToString
    End Function

    Function IsFieldExist(ByVal pTable As DAO.TableDef, ByVal FieldName As String) As Boolean
        Dim blnReturn As Boolean = False
        For Each pFields As DAO.Field In pTable.Fields
            If UCase(pFields.Name) = UCase(FieldName) Then blnReturn = True : Exit For
        Next
        Return blnReturn
    End Function

    Function IsTableExist(ByVal dbase As DAO.Database, ByVal TableName As String) As Boolean
        Dim i As Integer
        Dim blnReturn As Boolean = False
        For i = 0 To dbase.TableDefs.Count - 1
            If UCase(dbase.TableDefs(i).Name) = UCase(TableName) Then blnReturn = True : Exit For
        Next
        Return blnReturn
    End Function

    Function myGetMDB(ByVal InputPathName As String) As DAO.Database
        ' Each call makes a new engine; the caller owns the returned database and has to close it.
        Dim dbEngine As New DAO.DBEngine
        myGetMDB = dbEngine.OpenDatabase(InputPathName)
    End Function

#End Region

    Function FILLbyMDB(ByVal dbase As DAO.Database, ByVal TableName As String, _
                ByVal FieldName As String, Optional ByVal startrow As Integer = 1, _
                Optional strSQL As String = Nothing) As Double()
        Dim rsMDB As DAO.Recordset
        ' Without strSQL the whole table is read; with it, the query result is read instead.
        If strSQL Is Nothing Then
            rsMDB = dbase.OpenRecordset(TableName)
        Else
            rsMDB = dbase.OpenRecordset(strSQL)
        End If
        Dim value() As Double = Nothing
        ' An empty recordset returns Nothing, because the overload below starts with MoveLast,
        ' which needs a current record.
        If (Not (rsMDB.EOF)) Then value = FILLbyMDB(rsMDB, FieldName, startrow)
        rsMDB.Close()
        rsMDB = Nothing
        Return value
    End Function

    Function FILLbyMDB(ByVal rsMDB As DAO.Recordset, ByVal FieldName As String, _
                       Optional ByVal startrow As Integer = 1) As Double()
        ' Moving to the last record makes RecordCount cover every row, not only the rows visited
        ' so far; the cursor then goes back to the first row.
        rsMDB.MoveLast()
        Dim i As Integer
        Dim numrows As Integer = rsMDB.RecordCount
        rsMDB.MoveFirst()
        ' Slots run from 0 to numrows; slot 0 stays 0 and data starts at Value(1).
        Dim Value(numrows) As Double
        rsMDB.MoveFirst()
        If startrow > 1 Then
            For i = 1 To startrow - 1
                rsMDB.MoveNext()
            Next
        End If
        ' Only the rows from startrow on are read; the rest of the array stays 0.
        For i = 1 To numrows - startrow + 1
            ' Example: with 5 rows, startrow 3 skips two rows and reads rows 3 to 5 into Value(1)
            ' to Value(3). Null fields become -99.
            If rsMDB.Fields(FieldName).Value Is System.DBNull.Value Then
                Value(i) = -99
            Else : Value(i) = rsMDB.Fields(FieldName).Value
            End If
            rsMDB.MoveNext()
        Next
        Return Value
    End Function

    ''' <summary>
    ''' Replaces the old field (A) with the corresponding field value of an antoher table (B). The relationship is determined by another field both 
    ''' in the old table (A) and the new table (B) with the same field name and data type.
    ''' </summary>
    Sub ReplaceValue(ByVal dbase As DAO.Database, ByVal TableName1 As String, ByVal FieldName1Link As String, _
                     ByVal FieldNameOld As String, ByVal TableName2 As String, ByVal FieldName2Link As String, _
                     ByVal FieldNameNew As String)
        Dim rs1 As DAO.Recordset = dbase.OpenRecordset(TableName1, RecordsetTypeEnum.dbOpenDynaset)
        Dim rs2 As DAO.Recordset = dbase.OpenRecordset(TableName2, RecordsetTypeEnum.dbOpenDynaset)
        Do Until rs1.EOF
            ' The link value is joined into the criterion without quotes, so it is read as a
            ' number or expression, not as text. Only the first matching row of the second table
            ' supplies the new value.
            rs2.FindFirst(FieldName2Link & "=" & rs1.Fields(FieldName1Link).Value)
            If Not rs2.NoMatch Then
                rs1.Edit()
                rs1.Fields(FieldNameOld).Value = rs2.Fields(FieldNameNew).Value
                rs1.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            End If
            If Not rs2.EOF Then rs2.MoveFirst()
            rs1.MoveNext()
        Loop
        rs1.Close()
        rs1 = Nothing
        rs2.Close()
        rs2 = Nothing
    End Sub

    ''' <summary>
    ''' Delete some records in the table A with the corresponding field value of an antoher table (B) as the reference. The relationship is determined 
    ''' by fields both in the old table (A) and the new table (B) with the same field name and data type.
    ''' After the deletion, table (A) = table (A) - table (B).
    ''' </summary>
    Sub DeleteRecordbyLink(ByVal dbase As DAO.Database, ByVal TableName1 As String, ByVal FieldName1Link As String, _
                     ByVal TableName2 As String, ByVal FieldName2Link As String)
        Dim rs1 As DAO.Recordset = dbase.OpenRecordset(TableName1, RecordsetTypeEnum.dbOpenDynaset)
        Dim rs2 As DAO.Recordset = dbase.OpenRecordset(TableName2, RecordsetTypeEnum.dbOpenDynaset)
        Do Until rs1.EOF
            ' Uses the same unquoted criterion as ReplaceValue; any match deletes the current row,
            ' and MoveNext then steps past the deleted record.
            rs2.FindFirst(FieldName2Link & "=" & rs1.Fields(FieldName1Link).Value)
            If Not rs2.NoMatch Then
                rs1.Delete()
            End If
            If Not rs2.EOF Then rs2.MoveFirst()
            rs1.MoveNext()
        Loop
        rs1.Close()
        rs1 = Nothing
        rs2.Close()
        rs2 = Nothing
    End Sub

    Sub Dissolve(ByVal dbase As DAO.Database, ByVal TableName As String)
        ' Refreshing lets the collection show tables created by earlier SQL before the rename.
        dbase.TableDefs.Refresh()
        dbase.CreateTableDef()

        ' The table and its use field are renamed out of the way, so the grouped result can take
        ' the original name: one row per chem_code, with use summed. The table needs chem_code and
        ' use fields, and no other table may already be named temp.
        dbase.TableDefs(TableName).Name = "temp"
        dbase.TableDefs("temp").Fields("use").Name = "use1"
        Dim strSQL As String
        strSQL = "select chem_code,sum(use1) as use into " & TableName & " from temp group by chem_code"
        dbase.Execute(strSQL)
        ' The renamed source is dropped, so only the totals remain.
        dbase.Execute("drop table temp")
    End Sub

#Region "DAO"
    ''' <summary>
    ''' strSQL is a criterion for FindFirst, not a full statement; without it, the value comes from
    ''' the first record. A criterion that matches no record returns Nothing.
    ''' </summary>
    Public Function myGetMDBValue(ByVal dbase As DAO.Database, ByVal TableName As String, ByVal FieldName As String, _
                    Optional ByVal strSQL As String = Nothing) As Object
        Dim rs As DAO.Recordset = dbase.OpenRecordset(TableName, RecordsetTypeEnum.dbOpenDynaset)
        If strSQL IsNot Nothing Then rs.FindFirst(strSQL)
        ' When nothing matches, the return value is never assigned and the function returns
        ' Nothing.
        If strSQL Is Nothing OrElse Not rs.NoMatch Then myGetMDBValue = rs.Fields(FieldName).Value
        rs.Close()
        rs = Nothing
    End Function

    Public Function myGetMDBValue(ByVal InputPathName As String, ByVal TableName As String, ByVal FieldName As String, _
                            Optional ByVal strSQL As String = Nothing) As Object
        Dim mdb As DAO.Database = myGetMDB(InputPathName)
        myGetMDBValue = myGetMDBValue(mdb, TableName, FieldName, strSQL)
        mdb.Close()
        mdb = Nothing
    End Function

    Public Sub myCreateTable(ByVal dbase As DAO.Database, ByVal TableName As String, ByVal arrFieldNames As ArrayList, _
                             ByVal arrFieldTypes As ArrayList, Optional ByVal blnDeleteExisted As Boolean = False, _
                             Optional ByVal arrFieldDefaultValue As ArrayList = Nothing)
        ' An existing table is kept, and the call returns silently, unless blnDeleteExisted is
        ' True; in that case the user has to confirm the delete.
        Dim blnExist As Boolean = IsTableExist(dbase, TableName)
        If blnExist Then
            If blnDeleteExisted Then
                If MsgBox("Are you sure to delete the table:" & TableName, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    dbase.TableDefs.Delete(TableName)
                Else
                    MsgBox("The existing table is not deleted.")
                    Exit Sub
                End If

            Else
                Exit Sub
            End If
        End If

        Dim pDAOTabledef As DAO.TableDef = dbase.CreateTableDef(TableName)
        ' The first name becomes a primary-key AutoNumber field with no default. The loop adds the
        ' rest, so arrFieldDefaultValue(0) is never read, and the type and default lists have to
        ' be at least as long as arrFieldNames.
        myAddField(pDAOTabledef, arrFieldNames(0), arrFieldTypes(0), , True, True)

        Dim i As Integer
        For i = 1 To arrFieldNames.Count - 1
            If arrFieldDefaultValue Is Nothing Then
                myAddField(pDAOTabledef, arrFieldNames(i), arrFieldTypes(i))
            Else
                myAddField(pDAOTabledef, arrFieldNames(i), arrFieldTypes(i), , , , arrFieldDefaultValue(i))
            End If
        Next
        ' Appending stores the table in the database; until then the fields and the index exist
        ' only in the TableDef.
        dbase.TableDefs.Append(pDAOTabledef)
        pDAOTabledef = Nothing
    End Sub

    Public Sub myAddField(ByVal pDAOTable As DAO.TableDef, ByVal FieldName As String, ByVal FieldType As DAO.DataTypeEnum, Optional ByVal FieldSize As Integer = 0 _
                          , Optional ByVal PrimaryKey As Boolean = False, Optional ByVal AutoNumber As Boolean = False, Optional ByVal DefaultValue As Object = Nothing)
        Dim pDAOfield As DAO.Field
        ' A size of 0 leaves the size to DAO's default for the type.
        If FieldSize = 0 Then
            pDAOfield = pDAOTable.CreateField(FieldName, FieldType)
        Else
            pDAOfield = pDAOTable.CreateField(FieldName, FieldType, FieldSize)
        End If
        ' Text fields accept empty strings.
        If FieldType = DataTypeEnum.dbText Then pDAOfield.AllowZeroLength = True

        ' Numbers become the default as written. Strings are wrapped in double quotes, so DAO
        ' reads them as a text literal. Other types set no default.
        If TypeOf DefaultValue Is Double Or TypeOf DefaultValue Is Integer Then
            pDAOfield.DefaultValue = DefaultValue
        ElseIf TypeOf DefaultValue Is String Then
            pDAOfield.DefaultValue = """" + DefaultValue + """"
        End If

        If FieldType = DataTypeEnum.dbGUID Then
            pDAOfield.Attributes = 8192
            ' GUID fields get a GenGUID() default, so each new row receives a generated value.
            pDAOfield.Properties("DefaultValue").Value = "GenGUID()"
        End If

        ' This assignment replaces any Attributes value set above rather than adding to it.
        If AutoNumber = True Then pDAOfield.Attributes = 16

        pDAOTable.Fields.Append(pDAOfield)
        If PrimaryKey Then
            Dim pDAOIndex As DAO.Index
            ' The index is named PrimaryKey and holds only this field; myCreateTable asks for it
            ' only on its first field.
            pDAOIndex = pDAOTable.CreateIndex("PrimaryKey")
            pDAOfield = pDAOIndex.CreateField(FieldName, FieldType)
            pDAOIndex.Fields.Append(pDAOfield)
            pDAOIndex.Primary = True
            pDAOTable.Indexes.Append(pDAOIndex)
        End If
    End Sub

    Function myGetFieldID(ByVal dbase As DAO.Database, ByVal TableName As String, ByVal FieldName As String) As Integer
        ' Looks up the definition and passes it to the TableDef overload.
        Dim pTable As DAO.TableDef = dbase.TableDefs(TableName)
        myGetFieldID = myGetFieldID(pTable, FieldName)
        pTable = Nothing
    End Function

    Function myGetFieldID(ByVal rs As DAO.Recordset, ByVal FieldName As String) As Integer
        'The index starts from zero.
        Dim i As Integer
        ' Returns the zero-based position of the first case-insensitive match, or -1 when the
        ' field is absent.
        myGetFieldID = -1
        For i = 0 To rs.Fields.Count - 1
            If UCase(rs.Fields(i).Name) = UCase(FieldName) Then
                myGetFieldID = i
                Exit For
            End If
        Next
    End Function

    Function myGetFieldID(ByVal pTableDef As DAO.TableDef, ByVal FieldName As String) As Integer
        'The index starts from zero.
        Dim i As Integer
        ' Searches a table definition's fields in the same way as the recordset overload searches
        ' an open recordset.
        myGetFieldID = -1
        For i = 0 To pTableDef.Fields.Count - 1
            If UCase(pTableDef.Fields(i).Name) = UCase(FieldName) Then
                myGetFieldID = i
                Exit For
            End If
        Next
    End Function

    Public Sub myImportTablefromCSV(ByVal dbase As DAO.Database, ByVal TableName As String, ByVal blnNewTable As Boolean _
                               , ByVal FilePath As String, ByVal FileNameWOextension As String, ByVal Extension As String)
        Dim strSQL As String
        If blnNewTable Then
            ' The Text driver takes the folder as Database and the file as name#extension, because
            ' a dot is not allowed in the table name; for example, pur.csv becomes [pur#csv].
            ' HDR=Yes reads column names from the first line.
            strSQL = "SELECT * INTO " & TableName & " FROM [Text;HDR=Yes;Database=" & FilePath & ";].[" & FileNameWOextension & "#" & Extension & "]"
        Else
            ' Appending with SELECT * needs the file's columns to line up with the existing
            ' table's columns.
            strSQL = "INSERT INTO " & TableName & " SELECT * FROM [Text;HDR=Yes;Database=" & FilePath & ";].[" & FileNameWOextension & "#" & Extension & "]"

        End If
        dbase.Execute(strSQL)
    End Sub

    Public Sub myLinkTablefromCSV(ByVal dbase As DAO.Database, ByVal TableName As String _
                                  , ByVal FilePath As String, ByVal FileName As String)

        Dim tdf As DAO.TableDef
        tdf = dbase.CreateTableDef(TableName)
        ' The linked table keeps its data in the text file, and DAO reaches the file through this
        ' connect string.
        tdf.Connect = "Text;DATABASE=" & FilePath & ";TABLE=" & FileName
        tdf.SourceTableName = FileName
        dbase.TableDefs.Append(tdf)
        dbase.TableDefs.Refresh()
        tdf = Nothing
    End Sub

    Public Sub myCreateSchema(ByVal FilePath As String, ByVal arrFileNames As ArrayList, ByVal blnHeader As Boolean, ByVal strDelimited As String)
        Dim blnExist As Boolean
        ' FilePath is joined directly to the file name, so it has to end with a separator.
        blnExist = My.Computer.FileSystem.FileExists(FilePath & "schema.ini")
        If blnExist Then My.Computer.FileSystem.DeleteFile(FilePath & "schema.ini")
        Dim Writer As IO.StreamWriter
        Writer = New System.IO.StreamWriter(FilePath & "schema.ini")
        Dim i As Integer
        Dim strTemp As String
        Dim strTemp2 As String
        If blnHeader Then
            strTemp2 = "True"
        Else : strTemp2 = "False"
        End If

        ' Writes one section per file: its name, whether the first line holds column names, and
        ' the delimiter passed in strDelimited.
        For Each strTemp In arrFileNames
            Writer.WriteLine("[" & strTemp & "]")
            Writer.WriteLine("ColNameHeader=" & strTemp2)
            Writer.WriteLine("Format=Delimited(" & strDelimited & ")")
            Writer.WriteLine("")
        Next
        Writer.Close()
        Writer = Nothing
    End Sub

#End Region

End Module
