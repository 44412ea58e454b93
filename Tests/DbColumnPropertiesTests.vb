Imports System.Data.Common

''' <summary>
''' IClassFixture makes xUnit share one TestAccessDb instance among all tests of this class.
''' </summary>
Public Class DbColumnPropertiesTests
    Implements IClassFixture(Of TestAccessDb)

    Private ReadOnly _db As TestAccessDb

    Public Sub New(db As TestAccessDb)
        _db = db
    End Sub

    ' T8: default expressions as Access and SQL Server give them, evaluated for a column; the
    ' primary key read through the ODBC connection; SetDataTableColumPropertiesOnDB's answers here.
    <Fact>
    Public Sub EvaluatesDefaultsAndSetsPrimaryKey()
        Dim colBool As New DataColumn("Aktiv", GetType(Boolean)), colInt As New DataColumn("Menge", GetType(Integer))
        Dim colText As New DataColumn("Name", GetType(String)), colDate As New DataColumn("Datum", GetType(Date))
        ' Access gives Yes for true; SQL Server wraps defaults in parentheses, which are stripped,
        ' so "((0))" becomes False and "((5))" becomes 5.
        Assert.Equal(True, clsDataSQLTools.EvalColumnDefaultVal(clsDataSQLTools.DBSysEnum.MSAccess, "Yes", colBool))
        Assert.Equal(False, clsDataSQLTools.EvalColumnDefaultVal(clsDataSQLTools.DBSysEnum.MSSQLServer, "((0))", colBool))
        Assert.Equal(5, clsDataSQLTools.EvalColumnDefaultVal(clsDataSQLTools.DBSysEnum.MSSQLServer, "((5))", colInt))
        ' The N prefix and outer quotes are dropped and the doubled quote is made single:
        ' "(N'it''s')" gives "it's".
        Assert.Equal("it's", clsDataSQLTools.EvalColumnDefaultVal(clsDataSQLTools.DBSysEnum.MSSQLServer, "(N'it''s')", colText))
        Assert.Equal(Date.Today, clsDataSQLTools.EvalColumnDefaultVal(clsDataSQLTools.DBSysEnum.MSAccess, "=Date()", colDate))
        ' A decimal default is read with its dot, also where the comma separates decimals.
        Dim ciBefore As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim colDouble As New DataColumn("Preis", GetType(Double))
        Try
            For Each strCulture As String In {"de-DE", "fr-FR"}
                Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(strCulture)
                ' Compared as a boxed Double; under de-DE or fr-FR a culture-bound parse would
                ' read "1.5" wrongly.
                Assert.Equal(CObj(1.5), clsDataSQLTools.EvalColumnDefaultVal(clsDataSQLTools.DBSysEnum.MSSQLServer, "((1.5))", colDouble))
                Assert.Equal(CObj(1.5), clsDataSQLTools.EvalColumnDefaultVal(clsDataSQLTools.DBSysEnum.MSAccess, "1.5", colDouble))
            Next
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = ciBefore
        End Try
        Dim blnFailed As Boolean
        ' "=Now()" is not parsed for a text column: DBNull comes back and the flag reports the
        ' failure.
        Assert.Same(DBNull.Value, clsDataSQLTools.EvalColumnDefaultVal(clsDataSQLTools.DBSysEnum.MSAccess, "=Now()", colText, blnRetInfo_ParseFailed:=blnFailed))
        Assert.True(blnFailed)
        Dim dtLocal As New DataTable
        dtLocal.Columns.AddRange({colInt, colText})
        Dim drLocal As DataRow = dtLocal.NewRow
        ' Asking to apply sets both the column's DefaultValue and the given row's field, so both
        ' read 7.
        clsDataSQLTools.EvalColumnDefaultVal(clsDataSQLTools.DBSysEnum.MSAccess, "7", colInt, blnApplyValOnParseSuccess:=True, ApplyToThisDataRow:=drLocal)
        Assert.Equal({7, 7}, {colInt.DefaultValue, drLocal(colInt)})
        dtLocal.PrimaryKey = {colInt, colText}
        drLocal("Name") = "x"
        ' With a key of two columns an array comes back in key order, {7, "x"}.
        Assert.Equal(New Object() {7, "x"}, clsDataSQLTools.GetDataRowPrimKeyVal(drLocal))

        Dim lstWindows As New List(Of String)
        Using cnn As DbConnection = _db.Open(), tmr As Timer = TestAccessDb.AnswerErrorWindows(lstWindows)
            Dim dt As DataTable = clsDataSQLTools.GetDataTable(cnn, "Art")
            ' GetDataTable alone leaves PrimaryKey empty; SetDataTablePrimKey reads the key from
            ' the database.
            Assert.Empty(dt.PrimaryKey)
            Assert.True(clsDataSQLTools.SetDataTablePrimKey(cnn, dt))
            Assert.Equal("ID", dt.PrimaryKey.Single.ColumnName)
            ' With a key of one column the plain value 2 comes back, not an array of one.
            Assert.Equal(2, clsDataSQLTools.GetDataRowPrimKeyVal(dt.Rows.Find(2)))

            ' A Nothing connection gives 0 and shows no window.
            Assert.Equal(0, clsDataSQLTools.SetDataTableColumPropertiesOnDB(Nothing, dt, "", clsDataSQLTools.SetDataTableColumDftValModeEnum.DontSet, False, False, False, False))
            Assert.Empty(lstWindows)
            ' Only OleDb and SqlClient connections are read; an ODBC one is answered with the error.
            Assert.Equal(-1, clsDataSQLTools.SetDataTableColumPropertiesOnDB(cnn, dt))
            Assert.Contains("Connection-Type not implemented: OdbcConnection", lstWindows.Single)
        End Using
    End Sub
End Class
