Imports System.Data.Common
Imports System.Data.Odbc

Public Class DbRowKeyTests
    ' T7: the DataRow forms of update and delete find a row by a primary key of two columns; a
    ' sync that fails on a value closes the connection it opened.
    <Fact>
    Public Sub WritesRowsByTwoColumnKeyAndClosesAfterFailedSync()
        Dim lstWindows As New List(Of String)
        Using cnn As OdbcConnection = NewAccessDb("CREATE TABLE Zeile (BelegNr INTEGER, ZeilenNr INTEGER, Anz INTEGER, PRIMARY KEY (BelegNr, ZeilenNr))",
                                                  "INSERT INTO Zeile (BelegNr, ZeilenNr, Anz) VALUES (1, 1, 10), (1, 2, 20), (2, 1, 30)"),
              tmr As Timer = TestAccessDb.AnswerErrorWindows(lstWindows)
            Dim dt As DataTable = clsDataSQLTools.GetDataTable(cnn, "Zeile", "", "BelegNr, ZeilenNr")
            dt.PrimaryKey = {dt.Columns("BelegNr"), dt.Columns("ZeilenNr")}
            dt.Rows(1)("Anz") = 25
            Assert.Equal(1, clsDataSQLTools.UpdateRecordToDB(cnn, dt.Rows(1)))
            dt.Rows(2).Delete()
            Assert.Equal(1, clsDataSQLTools.DeleteRecordInDB(cnn, dt.Rows(2)))
            Assert.Equal({"1 1 10", "1 2 25"}, clsDataSQLTools.GetDataTable(cnn, "Zeile", "", "BelegNr, ZeilenNr").Rows.Cast(Of DataRow).
                                                   Select(Function(dr) String.Join(" ", dr.ItemArray)).ToArray)
            Assert.Empty(lstWindows)

            ' Anz holds numbers, not dates: the sync fails on it, shows the error and returns -1.
            Dim dtWrong As DataTable = clsDataSQLTools.CreateDataTableDfn({"BelegNr", GetType(Integer), "Anz", GetType(Date)}, "BelegNr", "Zeile")
            Using cnnClosed As New OdbcConnection(cnn.ConnectionString)
                Assert.Equal(-1, clsDataSQLTools.SyncDataRowToDBValues(cnnClosed, dtWrong.Rows.Add(1, Date.Today), "Zeile", "BelegNr"))
                Assert.Equal(ConnectionState.Closed, cnnClosed.State)
            End Using
            Assert.Single(lstWindows)
        End Using
    End Sub
End Class
