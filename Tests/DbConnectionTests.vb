Imports System.Data.Common
Imports System.Data.Odbc

Public Class DbConnectionTests
    Implements IClassFixture(Of TestAccessDb)

    Private ReadOnly _db As TestAccessDb

    Public Sub New(db As TestAccessDb)
        _db = db
    End Sub

    ' T4: opened as a caller opens it, through the ODBC provider factory, the Access file is told
    ' as MSAccess, open or closed; a connection that was open already stays open.
    <Fact>
    Public Sub OpensAccessOdbcConnectionAndTellsItsSystem()
        Dim cnn As DbConnection = Nothing
        Assert.Equal(clsDataSQLTools.CnnOpenRetEnum.Opened, clsDataSQLTools.OpenCnn(cnn, clsPvdrFact.PvdrFactEnum.ODBC, _db.CnnStr))
        Assert.IsType(Of OdbcConnection)(cnn)
        Assert.Equal(clsDataSQLTools.DBSysEnum.MSAccess, clsDataSQLTools.GetDBSystemIDFromConnectionType(cnn))

        Dim enmAgain As clsDataSQLTools.CnnOpenRetEnum = clsDataSQLTools.OpenCnn(cnn)
        Assert.Equal(clsDataSQLTools.CnnOpenRetEnum.WasOpenYet, enmAgain)
        Assert.True(clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, enmAgain))
        Assert.Equal(ConnectionState.Open, cnn.State)
        Assert.True(clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, clsDataSQLTools.CnnOpenRetEnum.Opened))
        Assert.Equal(ConnectionState.Closed, cnn.State)
        Assert.Equal(clsDataSQLTools.DBSysEnum.MSAccess, clsDataSQLTools.GetDBSystemIDFromConnectionType(cnn))

        ' A SQL Server connection is made from its parts, not opened.
        Dim com As clsCOMcnn = New clsDataSQLTools().CreateCnnCOM(clsDataSQLTools.DBSysEnum.MSSQLServer, "srv", "SBMain", "sa", "pw")
        Assert.Equal("Server=srv;Database=SBMain;Uid=sa;Pwd=pw;", com.Cnn.ConnectionString)
        Assert.Equal(clsDataSQLTools.DBSysEnum.MSSQLServer, clsDataSQLTools.GetDBSystemIDFromConnectionType(com.Cnn))
        ' A port goes into the server part, where the client library reads it.
        com = New clsDataSQLTools().CreateCnnCOM(clsDataSQLTools.DBSysEnum.MSSQLServer, "srv", "SBMain", "sa", "pw", intPort:=1433)
        Assert.Equal("Server=srv,1433;Database=SBMain;Uid=sa;Pwd=pw;", com.Cnn.ConnectionString)
    End Sub
End Class
