Imports System.Data.SqlClient

Public Class SqlTextTests
    <Fact>
    Public Sub LiteralsForAccessAndSqlServer()
        ' Text is put in single quotes with inner quotes doubled, and DBNull becomes the bare
        ' keyword NULL.
        Assert.Equal("'it''s'", clsDataSQLTools.CreateSQLText("it's"))
        Assert.Equal("NULL", clsDataSQLTools.CreateSQLText(CObj(DBNull.Value)))
        ' 1.234,56 becomes 1234.56: the dot is dropped as a group separator and the comma becomes
        ' the decimal point.
        Assert.Equal("1234.56", clsDataSQLTools.CreateSQLNo("1.234,56"))
        ' Access gets #yyyy-MM-dd HH:mm:ss# literals and SQL Server a quoted ISO 8601 string with
        ' milliseconds. Booleans are TRUE for Access, and False is 0 for SQL Server.
        Assert.Equal("#2024-03-05 14:30:00#", clsDataSQLTools.CreateSQLDate(New Date(2024, 3, 5, 14, 30, 0), clsDataSQLTools.DBSysEnum.MSAccess))
        Assert.Equal("'2024-03-05T14:30:00.000'", clsDataSQLTools.CreateSQLDate(New Date(2024, 3, 5, 14, 30, 0), clsDataSQLTools.DBSysEnum.MSSQLServer))
        Assert.Equal("TRUE", clsDataSQLTools.CreateSQLBoolean(True, clsDataSQLTools.DBSysEnum.MSAccess))
        Assert.Equal("0", clsDataSQLTools.CreateSQLBoolean(False, clsDataSQLTools.DBSysEnum.MSSQLServer))
        Assert.Equal("'O''Neil'", clsDataSQLTools.CreateSQLWhereForm(CObj("O'Neil"), clsDataSQLTools.DBSysEnum.MSAccess))
        Assert.Equal("2.5", clsDataSQLTools.CreateSQLWhereForm(CObj(2.5D), clsDataSQLTools.DBSysEnum.MSAccess))
    End Sub

    <Fact>
    Public Sub CriteriaAndSelectCommand()
        ' When two criteria are joined, each one is put in parentheses. With blnOnlyIfThisIsTrue
        ' False, the first criterion comes back unchanged.
        Assert.Equal("(A=1) OR (B=2)", clsDataSQLTools.AppendSQLCrit("A=1", "B=2", clsDataSQLTools.sqlANDorOREnum.sqlOR))
        Assert.Equal("A=1", clsDataSQLTools.AppendSQLCrit("A=1", "B=2", blnOnlyIfThisIsTrue:=False))
        ' The primary key value becomes @PrimKeyFldCritVal. Further criteria come as name/value
        ' pairs, each with a numbered parameter, and a DBNull value turns into IS NULL with no
        ' parameter.
        Assert.Equal("ID = @PrimKeyFldCritVal AND (Name = @Name_CritVal_1 AND Ort IS NULL)",
                     clsDataSQLTools.BuildCritString("ID", 5, , New Object() {"Name", "Meier", "Ort", DBNull.Value}))
        Assert.Equal("(Jahre > 50)", clsDataSQLTools.BuildCritString(strMoreCrit:="Jahre > 50"))

        Dim cmd As System.Data.Common.DbCommand = clsDataSQLTools.BuildSelectCommand(New SqlConnection, "Kunden", "ID", New Object() {"ID", 7, "Ort", "Bonn"})
        Assert.Equal("SELECT * FROM Kunden WHERE ID = @PrimKeyFldCritVal AND (ID = @ID_CritVal_1 AND Ort = @Ort_CritVal_2)", cmd.CommandText)
        ' Three parameters: one for the primary key and one for each pair, even though ID appears
        ' twice.
        Assert.Equal(3, cmd.Parameters.Count)
        Assert.Equal("Bonn", cmd.Parameters("@Ort_CritVal_2").Value)

        ' A name/value/operator triple is read in steps of three, without an error window.
        Dim lstWindows As New List(Of String)
        Using tmr As Timer = TestAccessDb.AnswerErrorWindows(lstWindows)
            cmd = clsDataSQLTools.BuildSelectCommand(New SqlConnection, "Kunden", "", New Object() {"Name", "M%", "LIKE"})
        End Using
        Assert.Empty(lstWindows)
        ' LIKE is taken as the operator, so there is just one criterion and its parameter gets the
        ' number 1.
        Assert.Equal("M%", cmd.Parameters("@Name_CritVal_1").Value)
    End Sub
End Class
