''' <summary>
''' Fills in the flow order of subbasins in the HUC14 table of an Access database that the user
''' picks. It first adds any missing FROM_NODE, TO_NODE and FLOWSEQ long fields. Then it loads every
''' record into the shared TopoStream array and links each record to the row of its downstream
''' subbasin. A recursive walk numbers the subbasins from upstream to downstream, and the results
''' are written back in read order. totSubbasins and StoreID are module state, so FillTopoStream has
''' to run before TraversalStream.
''' </summary>
Module FLOWSEQ

    Dim totSubbasins As Integer
    Dim StoreID As Integer
    ''' <summary>
    ''' Row i is the i-th record, and row 0 is unused. Column 0 holds TOHUC (0 if null), 1 holds
    ''' HUC, 2 holds the downstream row (0 for none), 3 holds the row number itself, and 5 holds the
    ''' flow sequence.
    ''' </summary>
    Dim TopoStream(,) As Integer

    Sub FillFLOWSEQ()
        'Fill in flow stream order from upstream to downstream.

        Dim filename As String

        filename = SysFun.DialogOpenFile("Microsoft Access database (*.mdb)|*.mdb", "SWMP database")
        If filename = "" Then
            Exit Sub
        End If

        Dim Dbe As New DAO.DBEngine
        Dim db As DAO.Database

        db = Dbe.OpenDatabase(filename)

        Dim tbldef As DAO.TableDef
        Dim rsstream As DAO.Recordset
        Dim fldname(2) As String
        Dim fld As String

        fldname(0) = "FROM_NODE"
        fldname(1) = "TO_NODE"
        fldname(2) = "FLOWSEQ"

        tbldef = db.TableDefs("HUC14")
        For Each fld In fldname
            If Not TableFun.IsFieldExist(tbldef, fld) Then
                ' If field does not exist, add field
                TableFun.myAddField(tbldef, fld, DAO.DataTypeEnum.dbLong, 0, False, False, Nothing)
            End If
        Next
        db.TableDefs.Refresh()

        rsstream = db.OpenRecordset("HUC14", DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' On a dynaset, RecordCount counts only the records visited so far, so moving to the last
        ' record makes it the full count.
        rsstream.MoveLast()
        totSubbasins = rsstream.RecordCount
        rsstream.MoveFirst()

        FillTopoStream(rsstream)

        StoreID = 1
        TraversalStream(0)

        ' Records are updated in the same order they were read, so record i receives row i of
        ' TopoStream.
        rsstream.MoveFirst()

        For i = 1 To totSubbasins
            rsstream.Edit()

            rsstream.Fields("FROM_NODE").Value = TopoStream(i, 3)
            rsstream.Fields("TO_NODE").Value = TopoStream(i, 2)
            rsstream.Fields("FLOWSEQ").Value = TopoStream(i, 5)

            rsstream.Update()
            rsstream.MoveNext()
        Next

        rsstream.Close()
        rsstream = Nothing

        db.Close()
        db = Nothing

        MsgBox("Done!")
    End Sub

    Private Sub FillTopoStream(ByVal rsstream As DAO.Recordset)
        Dim tmpHUCID, tmpToHUCID, tmpMatchID, tmpFROM_NODE As Integer

        ReDim TopoStream(totSubbasins, 5)

        Dim indx1, indx2 As Integer

        indx1 = 1
        Do Until rsstream.EOF
            tmpHUCID = rsstream.Fields("HUC").Value
            tmpToHUCID = 0
            If Not rsstream.Fields("TOHUC").Value Is System.DBNull.Value Then
                tmpToHUCID = rsstream.Fields("TOHUC").Value
            End If

            ' The record's 1-based position becomes its FROM_NODE id.
            tmpFROM_NODE = indx1

            TopoStream(indx1, 1) = tmpHUCID
            TopoStream(indx1, 0) = tmpToHUCID
            TopoStream(indx1, 3) = tmpFROM_NODE

            rsstream.MoveNext()
            indx1 = indx1 + 1
        Loop

        For indx1 = 1 To totSubbasins
            tmpToHUCID = TopoStream(indx1, 0)

            If tmpToHUCID = 0 Then
                TopoStream(indx1, 2) = 0
            Else
                For indx2 = 1 To totSubbasins
                    If TopoStream(indx2, 1) = tmpToHUCID Then
                        Exit For
                    End If
                Next

                ' If no HUC matched, the loop ends with indx2 equal to totSubbasins + 1, so the
                ' record is treated like an outlet.
                If indx2 <= totSubbasins Then
                    tmpMatchID = TopoStream(indx2, 3)
                Else
                    tmpMatchID = 0
                End If

                TopoStream(indx1, 2) = tmpMatchID
            End If
        Next

    End Sub

    ''' <summary>
    ''' Works in post-order. It first numbers every subbasin that drains into TopNode, and only then
    ''' numbers TopNode itself. For example, with A (row 1) flowing to B (row 2) flowing to the
    ''' outlet, the walk numbers A as 1 and B as 2.
    ''' </summary>
    Private Sub TraversalStream(ByVal TopNode As Integer)
        Dim indx, matchid, towaterid As Integer

        For indx = 1 To totSubbasins
            matchid = TopoStream(indx, 3)
            towaterid = TopoStream(indx, 2)

            If towaterid = TopNode Then
                Call TraversalStream(matchid)
            End If
        Next

        ' A TopNode of 0 matches no row, because row ids start at 1, so the starting call uses no
        ' number.
        For indx = 1 To totSubbasins
            matchid = TopoStream(indx, 3)
            towaterid = TopoStream(indx, 2)

            If matchid = TopNode Then
                TopoStream(indx, 5) = StoreID

                StoreID = StoreID + 1
                Exit For
            End If
        Next

    End Sub
End Module
