Imports System.Data.Common
Imports TeldaRix.DAOsim

''' <summary>
''' xUnit creates one TestAccessDb for the class and hands it to the constructor; the test opens its
''' own connections from it.
''' </summary>
Public Class DAORecordsetTests
    Implements IClassFixture(Of TestAccessDb)

    Private ReadOnly _db As TestAccessDb

    Public Sub New(db As TestAccessDb)
        _db = db
    End Sub

    ' T28: a dynaset on the Access file: move, find, edit, add and delete, then read back from the
    ' file as a snapshot on a new connection.
    <Fact>
    Public Sub EditsAddsAndDeletesThroughDynaset()
        Dim lstWindows As New List(Of String)
        Dim intNewID As Integer
        ' Error windows raised inside this block are answered and their texts collected in
        ' lstWindows, so the test can count them.
        Using cnn As DbConnection = _db.Open(), tmr As Timer = TestAccessDb.AnswerErrorWindows(lstWindows)
            Dim rs As New DAORecordset
            rs.SetCnn(cnn)
            rs.LoadDataTable("Art", DAORecordset.OpenDaoRecordsetTypeEnum.dbOpenDynaset, "Art", "ID")
            ' Loading a dynaset asks for the column properties, which ODBC connections don't give.
            Assert.Contains("Connection-Type not implemented: OdbcConnection", lstWindows.Single)
            ' Art holds three rows at the start, with Apfel first and Kirsche last.
            Assert.Equal(3, rs.RecordCount)
            Assert.Equal("Apfel", rs.Fields("Name").Value)
            rs.MoveLast()
            Assert.Equal("Kirsche", rs.Fields(1).Value)
            ' Moving past the last record sets EOF rather than failing.
            rs.MoveNext()
            Assert.True(rs.EOF)

            rs.FindFirst("Name = 'Birne'")
            Assert.False(rs.NoMatch)
            rs.Edit()
            rs.Fields("Preis").Value = 2.25
            ' This edit is what the snapshot later reads back as Preis 2.25 for ID 2.
            rs.Update()
            ' CancelUpdate drops a record from AddNew and goes back to the record before it.
            rs.AddNew()
            rs.Fields("Name").Value = "Mispel"
            rs.CancelUpdate()
            Assert.Equal("Birne", rs.Fields("Name").Value)

            rs.AddNew()
            rs.Fields("Name").Value = "Quitte"
            rs.Update()
            intNewID = CInt(rs.Fields("ID").Value)
            Assert.Equal(5, rs.Fields("Menge").Value)

            rs.FindFirst("Name = 'Apfel'")
            ' Deleting Apfel and moving on lands on Birne, the next record.
            rs.Delete()
            rs.MoveNext()
            Assert.Equal("Birne", rs.Fields("Name").Value)
            rs.FindFirst("Name = 'Pflaume'")
            Assert.True(rs.NoMatch)
            ' A dynaset opened from this one writes its changes to the database too.
            rs.Filter = "Name = 'Kirsche'"
            Dim rsKirsche As DAORecordset = rs.OpenRecordset(DAORecordset.OpenDaoRecordsetTypeEnum.dbOpenDynaset)
            rsKirsche.Edit()
            rsKirsche.Fields("Menge").Value = 7
            rsKirsche.Update()
            ' No new error window so far: only the first load raised one.
            Assert.Single(lstWindows)

            ' Deleting and then moving, adding or closing: the deleted record leaves the table.
            Dim rsPos As New DAORecordset
            rsPos.SetCnn(cnn)
            rsPos.LoadDataTable("Pos", DAORecordset.OpenDaoRecordsetTypeEnum.dbOpenDynaset, "Pos", "PosID")
            ' Pos starts with four rows: deleting the first leaves Anz 20 in front, and the second
            ' delete, after it, leaves 20 and 40, which MoveLast and EOF confirm.
            rsPos.Delete()
            rsPos.MoveFirst()
            Assert.Equal(20, rsPos.Fields("Anz").Value)
            rsPos.MoveNext()
            rsPos.Delete()
            rsPos.MovePrevious()
            rsPos.MoveLast()
            Assert.Equal(40, rsPos.Fields("Anz").Value)
            rsPos.MoveNext()
            Assert.True(rsPos.EOF)
            rsPos.MoveFirst()
            rsPos.Delete()
            ' ValueGiven makes the insert use the PosID set below instead of generating one.
            rsPos.InsertRecPrimKeyMode = clsDataSQLTools.PrimKeyFldValueGenModeEnum.ValueGiven
            rsPos.AddNew()
            rsPos.Fields("PosID").Value = 9
            rsPos.Fields("Anz").Value = 50
            rsPos.Update()
            Assert.Equal(50, rsPos.Fields("Anz").Value)
            rsPos.MoveFirst()
            Assert.Equal(40, rsPos.Fields("Anz").Value)
            ' Rows left: Anz 40 and the new PosID 9.
            Assert.Equal(2, rsPos.RecordCount)
            rsPos.Delete()
            rsPos.LoadDataTable("Pos", DAORecordset.OpenDaoRecordsetTypeEnum.dbOpenDynaset, "Pos", "PosID")
            ' Reloading from the file, which raises the third error window, shows that the delete
            ' of Anz 40 and the insert reached the database; the middle column, never set, is
            ' NULL.
            Assert.Equal(New Object() {9, DBNull.Value, 50}, rsPos.DataTable.Rows.Cast(Of DataRow).Single.ItemArray)
            rsPos.Delete()
            rsPos.Close()
            ' One window comes from the Art load and one from each Pos load.
            Assert.Equal(3, lstWindows.Count)
        End Using

        Using cnn As DbConnection = _db.Open()
            Dim rs As New DAORecordset
            rs.SetCnn(cnn)
            ' A snapshot on a fresh connection sees only what reached the file: Apfel is gone and
            ' Quitte added, so there are still three rows.
            rs.LoadDataTable("SELECT ID, Name, Preis, Menge FROM Art ORDER BY ID", DAORecordset.OpenDaoRecordsetTypeEnum.dbOpenSnapshot, "Art", "ID")
            Assert.Equal(3, rs.RecordCount)
            rs.FindByPrimKeyValue(2)
            Assert.Equal(New Object() {2, "Birne", 2.25, 5}, rs.DataTable.Rows(rs.AbsolutePosition).ItemArray)
            rs.FindByPrimKeyValue(intNewID)
            Assert.Equal("Quitte", rs.Fields("Name").Value)
            rs.FindByPrimKeyValue(1)
            ' ID 1 was Apfel's, deleted above.
            Assert.True(rs.NoMatch)
            ' A snapshot refuses Edit.
            Assert.Throws(Of Exception)(Sub() rs.Edit())
            rs.FindFirst("Name = 'Kirsche'")
            ' The change made through rsKirsche reached the file.
            Assert.Equal(7, rs.Fields("Menge").Value)
        End Using
    End Sub
End Class
