Imports System.Data.Common

''' <summary>
''' Shares the fixture's Access file; every read here goes through a DbConnection from _db.Open.
''' </summary>
Public Class DbReadTests
    Implements IClassFixture(Of TestAccessDb)

    Private ReadOnly _db As TestAccessDb

    Public Sub New(db As TestAccessDb)
        _db = db
    End Sub

    ' T6: tables, single records and child rows read from the Access file.
    <Fact>
    Public Sub ReadsTablesRecordsAndChildRows()
        Using cnn As DbConnection = _db.Open()
            ' Preis > 1 keeps all three rows, and Name DESC orders them Kirsche, Birne, Apfel.
            Dim dt As DataTable = clsDataSQLTools.GetDataTable(cnn, "Art", "Preis > 1", "Name DESC")
            Assert.Equal("Art", dt.TableName)
            Assert.Equal({"Kirsche", "Birne", "Apfel"}, dt.Rows.Cast(Of DataRow).Select(Function(dr) dr("Name")).ToArray)
            ' Rows(2) is Apfel after the descending sort; its date and time come back whole.
            Assert.Equal(New Date(2024, 5, 6, 7, 8, 9), dt.Rows(2)("Datum"))

            ' The given key column becomes the table's PrimaryKey, which Rows.Find needs.
            Dim dtByReader As DataTable = clsDataSQLTools.GetDataTableByReader(cnn, "Art", "ID > 1", "ID", strPrimKeyColNames:="ID")
            Assert.Equal(2, dtByReader.Rows.Count)
            Assert.Equal("Kirsche", dtByReader.Rows.Find(3)("Name"))

            Dim ht As Hashtable = clsDataSQLTools.GetRecAsHashTableByReader(cnn, "Art", "ID=2")
            Assert.Equal("Birne", ht("Name"))
            Assert.Equal(2.0, ht("Preis"))
            ' Only the listed columns Name and Preis are returned, in that order.
            Dim dtRec As DataTable = clsDataSQLTools.GetRecAsDataTableByReader(cnn, "Art", "ID", 3, "Name, Preis")
            Assert.Equal({"Kirsche", 3.5}, dtRec.Rows.Cast(Of DataRow).Single.ItemArray)

            ' The record matching a row's values, whole or one field of it.
            Dim drKirsche As DataRow = dt.Rows(0)
            ' The semicolon-separated field list names the fields matched against drKirsche's
            ' values; in the default mode the found records come back as a DataTable.
            Dim dtFound As DataTable = CType(clsDataSQLTools.GetRecOnDataRowFldListValues(cnn, "Art", "ID", drKirsche, "ID; Name"), DataTable)
            Assert.Equal(3, dtFound.Rows.Cast(Of DataRow).Single()("ID"))
            ' Matching on Name alone and asking for the first found record's Preis returns the
            ' single value 3.5.
            Assert.Equal(3.5, clsDataSQLTools.GetRecOnDataRowFldListValues(cnn, "Art", "ID", drKirsche, "Name",
                                                                        clsDataSQLTools.GetRecOnDataRowFldListValuesRetModeEnum.FldValOfFirstFoundRec, "Preis"))

            ' Only the child rows of the parents the criterion selects, in the order asked for.
            Dim dtPos As DataTable = clsDataSQLTools.GetChildTblDataOnParentTblData(cnn, dt, "ID", "Pos", "ArtID", "Name IN ('Apfel', 'Kirsche')", , "Anz DESC")
            ' Only positions of Apfel and Kirsche, sorted by Anz descending, give PosID 4, 2, 1.
            Assert.Equal({4, 2, 1}, dtPos.Rows.Cast(Of DataRow).Select(Function(dr) CInt(dr("PosID"))).ToArray)
        End Using
    End Sub
End Class
