Imports System.Data.Common

''' <summary>
''' All tests here write to the one shared fixture file, so the rows they add stay for the tests of
''' this class that run after them.
''' </summary>
Public Class DbWriteTests
    Implements IClassFixture(Of TestAccessDb)

    Private ReadOnly _db As TestAccessDb

    Public Sub New(db As TestAccessDb)
        _db = db
    End Sub

    ' T7: inserts with each key mode, then update and delete, as name/value pairs on the Access file.
    <Fact>
    Public Sub InsertsWithEachKeyModeUpdatesAndDeletes()
        Using cnn As DbConnection = _db.Open()
            ' DBAutoVal lets the database assign ID and returns it; the look-up and
            ' GetDBLastIdentity must both agree with it.
            Dim objAuto As Object = clsDataSQLTools.InsertRecordToDB(cnn, New Object() {"Name", "Dattel", "Preis", 4.0}, "Art",
                                                                    clsDataSQLTools.PrimKeyFldValueGenModeEnum.DBAutoVal, "ID")
            Assert.Equal(clsDataSQLTools.DLookup(cnn, "SELECT ID FROM Art WHERE Name='Dattel'"), objAuto)
            Assert.Equal(CInt(objAuto), clsDataSQLTools.GetDBLastIdentity(cnn))
            ' Two criteria as name/value/operator triples (six elements) are read as triples.
            Assert.Equal(objAuto, clsDataSQLTools.BuildSelectCommand(cnn, "SELECT ID FROM Art", "", New Object() {"Name", "Dattel", "=", "Preis", 3, ">"}).ExecuteScalar)
            ' MaxPlusX takes one more than the largest ID so far, here objAuto + 1.
            Dim objMax As Object = clsDataSQLTools.InsertRecordToDB(cnn, New Object() {"Name", "Feige"}, "Art",
                                                                   clsDataSQLTools.PrimKeyFldValueGenModeEnum.MaxPlusX, "ID")
            Assert.Equal(CInt(objAuto) + 1, CInt(objMax))
            ' ValueGiven takes the key from the pairs and returns it as written.
            Assert.Equal(50, clsDataSQLTools.InsertRecordToDB(cnn, New Object() {"ID", 50, "Name", "Guave"}, "Art",
                                                              clsDataSQLTools.PrimKeyFldValueGenModeEnum.ValueGiven, "ID"))
            ' The last argument is a floor: the largest ID is 50 and the next would be 51, but
            ' 1001 is returned.
            Assert.Equal(1001, clsToolsDiv.GetNewIDNum(cnn, "ID", "Art", "", 1001))
            ' Without a floor the result is the largest ID plus one, 50 + 1 = 51.
            Assert.Equal(51, clsToolsDiv.GetNewIDNum(cnn, "ID", "Art"))

            ' DBNull in the pairs is written as NULL, as the read-back shows.
            Assert.Equal(1, clsDataSQLTools.UpdateRecordToDB(cnn, New Object() {"Preis", 6.5, "Menge", DBNull.Value}, "Art", "ID", 50))
            Assert.Equal({6.5, DBNull.Value}, clsDataSQLTools.GetRecAsDataTableByReader(cnn, "Art", "ID", 50, "Preis, Menge").Rows(0).ItemArray)
            ' Removes the MaxPlusX row (Feige) by the key its insert returned.
            Assert.Equal(1, clsDataSQLTools.DeleteRecordInDB(cnn, "Art", "ID", objMax))
            Assert.False(clsDataSQLTools.RecordExists(cnn, "Art", "Name='Feige'"))
        End Using
    End Sub

    ' T7: a Decimal (sent as Currency for Access) and a new GUID key are written and read back as
    ' they were written; InsertRecordToDB returns the GUID it wrote.
    <Fact>
    Public Sub WritesDecimalAndNewGuidKey()
        Dim intWindows As Integer = 0
        Using cnn As DbConnection = _db.Open(),
              tmr As Timer = AnswerForm(Function(f) TypeOf f Is frmErrorDisplay OrElse f.GetType.Name = "MessageBoxForm",
                                        Sub(f)
                                            intWindows += 1
                                            f.Dispose()
                                        End Sub, blnEvery:=True)
            ' The Decimal 12.34 is written and reads back as the Double 12.34.
            Assert.Equal(1, clsDataSQLTools.UpdateRecordToDB(cnn, New Object() {"Preis", 12.34D}, "Art", "ID", 3))
            Assert.Equal(12.34, clsDataSQLTools.DLookup(cnn, "Art", "Preis", "ID", 3))

            clsDataSQLTools.SQLAction(cnn, "CREATE TABLE Los (LosID GUID PRIMARY KEY, Name TEXT(50))")
            ' NewGuid makes the key in code, writes it and returns it as a Guid.
            Dim objGuid As Object = clsDataSQLTools.InsertRecordToDB(cnn, New Object() {"Name", "Charge"}, "Los",
                                                                    clsDataSQLTools.PrimKeyFldValueGenModeEnum.NewGuid, "LosID")
            Assert.IsType(Of Guid)(objGuid)
            ' The look-up by SQL returns the key in its string form.
            Assert.Equal(objGuid.ToString, clsDataSQLTools.DLookup(cnn, "SELECT LosID FROM Los WHERE Name='Charge'"))
            ' A Guid object is accepted as the key value for the look-up.
            Assert.Equal("Charge", clsDataSQLTools.DLookup(cnn, "Los", "Name", "LosID", objGuid))

            ' SaveDataTableToDB in its default key mode writes a new row whose key is typed in.
            Dim dtLos As DataTable = clsDataSQLTools.GetDataTable(cnn, "Los", "", blnFillShema:=True)
            Dim drLos As DataRow = dtLos.NewRow
            ' The key is set as a string; SaveDataTableToDB must write it as the GUID column.
            drLos("LosID") = Guid.NewGuid.ToString
            drLos("Name") = "Probe"
            dtLos.Rows.Add(drLos)
            Dim intIns As Integer
            ' Writes the added row, counts it in intIns and leaves the row Unchanged.
            clsDataSQLTools.SaveDataTableToDB(cnn, dtLos, clsEnums.PermValEnum.permVal_EditAddDelete, intCntIns:=intIns)
            Assert.Equal(1, intIns)
            Assert.Equal(DataRowState.Unchanged, drLos.RowState)
            Assert.Equal("Probe", clsDataSQLTools.DLookup(cnn, "Los", "Name", "LosID", drLos("LosID")))
            Assert.Equal(0, intWindows)
        End Using
    End Sub

    ' T7: the DataRow forms write a row and take back what the database set.
    <Fact>
    Public Sub WritesDataRowsAndSyncsThemBack()
        Using cnn As DbConnection = _db.Open()
            Dim dt As DataTable = clsDataSQLTools.GetDataTable(cnn, "Art", "ID <= 3")
            Dim drNew As DataRow = dt.NewRow
            drNew("Name") = "Mango"
            dt.Rows.Add(drNew)
            ' Menge is skipped, so the database fills its default, 5. The assigned ID is set into
            ' the row, and the sync afterwards reads 5 back into it.
            Dim objID As Object = clsDataSQLTools.InsertRecordToDB(cnn, drNew, "Art", clsDataSQLTools.PrimKeyFldValueGenModeEnum.DBAutoVal, "ID",
                                                                  SkipColumnNameList:=New List(Of String) From {"Menge"},
                                                                  blnSetInsertedIdValue:=True, blnSyncDataRowToDBValuesAfterIns:=True)
            Assert.Equal(objID, drNew("ID"))
            Assert.Equal(5, drNew("Menge"))
            ' Makes the row Unchanged, so the Preis edit below is a change to a stored row.
            drNew.AcceptChanges()
            ' A row of a table without PrimaryKey and no key name given is written, and AcceptChanges
            ' asked for makes it Unchanged though no key value was set.
            Dim dtNoKey As New DataTable("Art")
            dtNoKey.Columns.Add("Name")
            Dim drNoKey As DataRow = dtNoKey.Rows.Add("Papaya")
            ' The table name comes from the DataTable's name, Art. StdExecRaiseOnly raises an
            ' error instead of showing a window.
            Assert.NotNull(clsDataSQLTools.InsertRecordToDB(cnn, drNoKey, blnDoAcceptChanges:=True, intExDisplModeID:=clsErrHandler.ExHandlingModeEnum.StdExecRaiseOnly))
            Assert.Equal(DataRowState.Unchanged, drNoKey.RowState)
            Assert.True(clsDataSQLTools.RecordExists(cnn, "Art", "Name='Papaya'"))

            drNew("Preis") = 7.25
            Assert.Equal(1, clsDataSQLTools.UpdateRecordToDB(cnn, drNew, "Art", "ID"))
            Assert.Equal(7.25, clsDataSQLTools.DLookup(cnn, "Art", "Preis", "ID", objID))
            ' Changed behind the row's back, so the sync has something to fetch.
            clsDataSQLTools.SQLAction(cnn, "UPDATE Art SET Menge = 8 WHERE ID = " & CInt(objID))
            ' The sync reads the record by ID and copies its values into the row: Menge becomes 8.
            Assert.Equal(1, clsDataSQLTools.SyncDataRowToDBValues(cnn, drNew, "Art", "ID"))
            Assert.Equal(8, drNew("Menge"))

            ' The delete form is handed a row already marked Deleted.
            drNew.Delete()
            Assert.Equal(1, clsDataSQLTools.DeleteRecordInDB(cnn, drNew, "Art", "ID"))
            Assert.False(clsDataSQLTools.RecordExists(cnn, "Art", "Name='Mango'"))
        End Using
    End Sub

    ' T7: SaveDataTableToDB writes what the permission allows and leaves the rest pending.
    <Fact>
    Public Sub SaveDataTableToDBRefusesWhatThePermissionLacks()
        Using cnn As DbConnection = _db.Open()
            Dim dt As DataTable = clsDataSQLTools.GetDataTable(cnn, "Art", "ID <= 3", blnFillShema:=True)
            dt.Rows.Find(1)("Preis") = 1.75
            Dim drBirne As DataRow = dt.Rows.Find(2)
            drBirne.Delete()
            Dim drNew As DataRow = dt.NewRow
            drNew("Name") = "Quitte"
            dt.Rows.Add(drNew)

            Dim blnError, blnPermMissing As Boolean
            Dim intDel, intIns, intUpd As Integer
            ' permVal_EditAdd lacks delete rights: the update of Apfel and the insert of Quitte
            ' are written, the delete of Birne is refused without a message, giving {0, 1, 1}.
            clsDataSQLTools.SaveDataTableToDB(cnn, dt, clsEnums.PermValEnum.permVal_EditAdd, "Art", "ID", clsDataSQLTools.PrimKeyFldValueGenModeEnum.DBAutoVal,
                                              blnError:=blnError, blnPermMissing:=blnPermMissing, blnShowPermMissingMsg:=False,
                                              intCntDel:=intDel, intCntIns:=intIns, intCntUpd:=intUpd)
            Assert.False(blnError)
            Assert.True(blnPermMissing)
            Assert.Equal({0, 1, 1}, {intDel, intIns, intUpd})
            Assert.True(clsDataSQLTools.RecordExists(cnn, "Art", "ID", CObj(2)))
            ' The refused delete stays pending on the row and the record stays in the database.
            Assert.Equal(DataRowState.Deleted, drBirne.RowState)
            Assert.Equal(1.75, clsDataSQLTools.DLookup("Preis", "Art", "ID=1", cnn))
            ' The new row holds the ID the database assigned, so the look-up by it finds Quitte.
            Assert.Equal("Quitte", clsDataSQLTools.DLookup(cnn, "Art", "Name", "ID", drNew("ID")))
        End Using
    End Sub

    ' A delete the database refuses (here a trigger) puts the row back, marked, and the next
    ' deleted row is still deleted.
    <Fact>
    Public Sub SaveDataTableToDBKeepsARowWhoseDeleteFails()
        Dim lstWindows As New List(Of String)
        Using cnn As DbConnection = NewAccessDb("CREATE TABLE Sperre (ID INTEGER PRIMARY KEY, Name TEXT(50))",
                                                "INSERT INTO Sperre (ID, Name) VALUES (1, 'fest'), (2, 'frei')",
                                                "CREATE TRIGGER SperreFest BEFORE DELETE ON Sperre WHEN OLD.ID = 1 BEGIN SELECT RAISE(ABORT, 'gesperrt'); END"),
              tmr As Timer = TestAccessDb.AnswerErrorWindows(lstWindows)
            Dim dt As DataTable = clsDataSQLTools.GetDataTable(cnn, "Sperre", "", blnFillShema:=True)
            Dim drFest As DataRow = dt.Rows.Find(1)
            drFest.Delete()
            dt.Rows.Find(2).Delete()

            Dim blnError As Boolean
            Dim intDel As Integer
            ' The trigger aborts only the delete of ID 1; ID 2 is still deleted, so intDel is 1.
            clsDataSQLTools.SaveDataTableToDB(cnn, dt, clsEnums.PermValEnum.permVal_EditAddDelete, blnError:=blnError, intCntDel:=intDel)
            Assert.True(blnError)
            Assert.Equal(1, intDel)
            ' The failed row is restored to Unchanged and marked through RowError, and one error
            ' window is shown.
            Assert.Equal(DataRowState.Unchanged, drFest.RowState)
            Assert.Equal("Delete to Database failed!", drFest.RowError)
            Assert.Equal(1, clsDataSQLTools.CountRec(cnn, "Sperre", ""))
            Assert.Single(lstWindows)
        End Using
    End Sub

    ' Error paths the writing jobs rest on: a failed insert is rethrown without a window when the
    ' caller asks so (as SaveDataTableToDB does), and handed back through ex; an update or delete
    ' without any criterion is refused.
    <Fact>
    Public Sub FailedOrUnguardedWritesChangeNothing()
        Dim lstWindows As New List(Of String)
        Using cnn As DbConnection = _db.Open(), tmr As Timer = TestAccessDb.AnswerErrorWindows(lstWindows)
            Dim intCount As Integer = clsDataSQLTools.CountRec(cnn, "Art", "")
            Dim exOut As Exception = Nothing
            ' Inserting a NULL Name fails here. StdExecRaiseOnly rethrows without a window, and
            ' the exception is the same instance passed back through exOut.
            Dim exThrown As Exception = Assert.ThrowsAny(Of Exception)(
                Sub() clsDataSQLTools.InsertRecordToDB(cnn, New Object() {"Name", DBNull.Value}, "Art", clsDataSQLTools.PrimKeyFldValueGenModeEnum.DBAutoVal, "ID",
                                                       clsErrHandler.ExHandlingModeEnum.StdExecRaiseOnly, exOut))
            Assert.Same(exThrown, exOut)
            Assert.Empty(lstWindows)
            ' A connection opened by the failing insert is closed again.
            cnn.Close()
            ' Started on a closed connection, the insert fails and leaves the connection closed
            ' again.
            Assert.ThrowsAny(Of Exception)(Sub() clsDataSQLTools.InsertRecordToDB(cnn, New Object() {"Name", DBNull.Value}, "Art", clsDataSQLTools.PrimKeyFldValueGenModeEnum.DBAutoVal, "ID",
                                                                               clsErrHandler.ExHandlingModeEnum.StdExecRaiseOnly))
            Assert.Equal(ConnectionState.Closed, cnn.State)
            cnn.Open()

            ' Neither call is given a key or criterion: each returns -1 with one window, two in
            ' all, and the table keeps its row count with no Preis set to 0.
            Assert.Equal(-1, clsDataSQLTools.UpdateRecordToDB(cnn, New Object() {"Preis", 0}, "Art"))
            Assert.Equal(-1, clsDataSQLTools.DeleteRecordInDB(cnn, "Art"))
            Assert.Equal(2, lstWindows.Count)
            Assert.Equal(intCount, clsDataSQLTools.CountRec(cnn, "Art", ""))
            Assert.False(clsDataSQLTools.RecordExists(cnn, "Art", "Preis = 0"))
        End Using
    End Sub
End Class
