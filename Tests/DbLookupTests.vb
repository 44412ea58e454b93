Imports System.Data.Common

Public Class DbLookupTests
    Implements IClassFixture(Of TestAccessDb)

    Private ReadOnly _db As TestAccessDb

    Public Sub New(db As TestAccessDb)
        _db = db
    End Sub

    ' T5: look-ups, counts, value lists and actions on the Access file.
    <Fact>
    Public Sub LooksUpCountsListsAndActs()
        Using cnn As DbConnection = _db.Open()
            Assert.Equal("Birne", clsDataSQLTools.DLookup("Name", "Art", "ID=2", cnn))
            Assert.Equal("Apfel", clsDataSQLTools.DLookup(cnn, "Art", "Name", "ID", 1))
            Assert.Equal(0, clsDataSQLTools.DLookup(cnn, "SELECT ID FROM Art WHERE Name='Pflaume'", 0))
            Assert.Equal(3, clsDataSQLTools.CountRec(cnn, "Art", ""))
            Assert.Equal(2, clsDataSQLTools.CountRec(cnn, "SELECT * FROM Art", "Preis >= 2"))
            Assert.True(clsDataSQLTools.RecordExists(cnn, "Art", "Name='Kirsche'"))
            Assert.False(clsDataSQLTools.RecordExists(cnn, "Art", "ID", CObj(99)))
            Assert.Equal({1, 2, 3}, clsDataSQLTools.GetListOfValuesInteger(cnn, "ID", "Art").ToArray)
            Assert.Equal({"Birne"}, clsDataSQLTools.GetListOfValuesString(cnn, "Name", "Art", "ID=2").ToArray)
            Assert.Equal({1.5, 2.0, 3.5}, clsDataSQLTools.GetListOfValuesObject(cnn, "Preis", "Art").ToArray)

            Assert.Equal(1, clsDataSQLTools.SQLAction(cnn, "UPDATE Art SET Preis = @Preis WHERE Name = @Name", 9.5, "Kirsche"))
            Assert.Equal(9.5, clsDataSQLTools.DLookup("Preis", "Art", "Name='Kirsche'", cnn))
            Assert.Equal(0, clsDataSQLTools.SQLAction(cnn, "DELETE FROM Art WHERE ID=99"))

            ' Criteria on a SELECT with its own WHERE, and one number as the statement's parameter;
            ' a window that opens on a failure is closed, so the test fails and does not hang.
            Using tmr As Timer = AnswerForm(Function(f) TypeOf f Is frmErrorDisplay OrElse f.GetType.Name = "MessageBoxForm", Sub(f) f.Close(), blnEvery:=True)
                Assert.Equal(1, clsDataSQLTools.CountRec(cnn, "SELECT * FROM Art WHERE ID > 1", "Preis >= 3"))
                Assert.Equal(1, clsDataSQLTools.SQLAction(cnn, "UPDATE Art SET Menge = 7 WHERE ID = @ID", 2))
            End Using
        End Using
    End Sub
End Class
