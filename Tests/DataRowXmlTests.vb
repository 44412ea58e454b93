Imports System.Xml

Public Class DataRowXmlTests
    ' T10: a DataRow to XML and back, and a table's key and field values cut into blocks.
    <Fact>
    Public Sub RowToXmlAndBackAndValueBlocks()
        ' The array alternates column name and type; "ID" becomes the key and "Art" the table
        ' name, which the XML element takes.
        Dim dt As DataTable = clsDataSQLTools.CreateDataTableDfn({"ID", GetType(Integer), "Name", GetType(String), "Preis", GetType(Double), "Datum", GetType(Date)}, "ID", "Art")
        Dim dr As DataRow = dt.Rows.Add(7, "", 1.5, New Date(2024, 5, 6, 7, 8, 9, 250))
        Dim el As XmlElement = clsDataSQLTools.DataRowToXmlElement(dr)
        Assert.Equal("Art", el.Name)
        Assert.Equal({"1.5", "System.Double"}, {el("Preis").InnerText, el("Preis").GetAttribute("DataType")})
        Dim drBack As DataRow = dt.NewRow
        Assert.True(clsDataSQLTools.XmlElementToDataRow(el, drBack))
        ' Reading back, the empty Name turns into DBNull and the date keeps its 250 milliseconds.
        Assert.Equal(New Object() {7, DBNull.Value, 1.5, New Date(2024, 5, 6, 7, 8, 9, 250)}, drBack.ItemArray)

        For i As Integer = 10 To 14
            dt.Rows.Add(i, "N" & i, If(i Mod 2 = 0, 2.5, 1.5))
        Next
        Assert.Equal({"7,10,11", "12,13", "14"}, clsDataSQLTools.CreateDataTblPrimKeyCritBlockList(dt, "ID", clsDataSQLTools.DBSysEnum.MSAccess, "", 6).ToArray)
        ' Name values are quoted for Access, and the filter ID > 11 keeps only rows 12 to 14.
        Assert.Equal({"'N12','N13','N14'"}, clsDataSQLTools.CreateDataTblPrimKeyCritBlockList(dt, "Name", clsDataSQLTools.DBSysEnum.MSAccess, "ID > 11").ToArray)
        Dim lstIDs As List(Of Object()) = clsDataSQLTools.CreateDataTblFldValuesBlockList(dt, "ID", intMaxValesPerBlock:=4)
        ' At four values per block, the six IDs split 4 and 2, in row order.
        Assert.Equal({New Object() {7, 10, 11, 12}, New Object() {13, 14}}, lstIDs.ToArray)
        ' Preis values are listed once each, so six rows give only 1.5 and 2.5.
        Assert.Equal({New Object() {1.5, 2.5}}, clsDataSQLTools.CreateDataTblFldValuesBlockList(dt, "Preis").ToArray)
    End Sub
End Class
