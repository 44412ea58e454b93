''' <summary>
''' Runs clsDataSQLTools helpers on in-memory tables from CreateDataTableDfn. The first test carries
''' one data set through dependent steps: a foreign key is removed and restored, then a relation
''' over the same columns blocks removing Pos until RemoveTableRelationsAndFKConstraintsFromDataSet
''' drops it, and a row of Art feeds the conversion and text checks. The second test works on copies
''' of one table.
''' </summary>
Public Class DataSetToolsTests
    ' T9: a dataset's constraints taken off and put back, its relations and tables found and
    ' removed, values converted, SQL filled from a row, changed columns listed, column settings.
    <Fact>
    Public Sub HandlesConstraintsRelationsTablesAndColumns()
        Dim ds As New DataSet
        Dim dtArt As DataTable = clsDataSQLTools.CreateDataTableDfn({"ID", GetType(Integer), "Name", "System.String", "Preis", GetType(Decimal), "Datum", GetType(Date)}, "ID", "Art", "ID")
        Dim dtPos As DataTable = clsDataSQLTools.CreateDataTableDfn({"PosID", GetType(Integer), "ArtID", GetType(Integer)}, "PosID", "Pos")
        ds.Tables.AddRange({dtArt, dtPos})
        dtPos.Constraints.Add(New ForeignKeyConstraint("FK_Pos_Art", dtArt.Columns("ID"), dtPos.Columns("ArtID")))
        Assert.Equal(3, clsDataSQLTools.GetConstraintsFromDataSet(ds).Count)
        ' Only FK_Pos_Art is taken off; the other constraints stay.
        Dim lstRemoved As List(Of Constraint) = clsDataSQLTools.RemoveConstraintsFromDataSet(ds, True, True)
        Assert.Equal({"FK_Pos_Art"}, lstRemoved.Select(Function(c) c.ConstraintName).ToArray)
        Assert.Equal(2, clsDataSQLTools.GetConstraintsFromDataSet(ds).Count)
        ' The empty result and the same object on dtPos show that the removed constraint went back
        ' unchanged.
        Assert.Empty(clsDataSQLTools.AddContraintsToDataSet(ds, lstRemoved, False))
        Assert.Same(lstRemoved(0), dtPos.Constraints("FK_Pos_Art"))

        ' The name joins parent table and column, two underscores, then child table and column;
        ' the final False adds no constraints for the relation.
        Dim rel As DataRelation = ds.Relations.Add(clsDataSQLTools.GetRelAutoName("Art", "ID", "Pos", "ArtID"), dtArt.Columns("ID"), dtPos.Columns("ArtID"), False)
        Assert.Equal("Art_ID__Pos_ArtID", rel.RelationName)
        ' Table and column names match regardless of case.
        Assert.Same(rel, clsDataSQLTools.FindDataSetRelation(ds, "ART", "id", "Pos", "artid"))
        Assert.Null(clsDataSQLTools.FindDataSetRelation(ds, "Art", "ID", "Pos", "PosID"))
        ' A table held by a relation stays, and the refusal is shown and answered False.
        Dim lstWindows As New List(Of String)
        Using tmr As Timer = TestAccessDb.AnswerErrorWindows(lstWindows)
            Assert.False(clsDataSQLTools.RemoveTableFromDataSet(ds, "Pos"))
        End Using
        Assert.True(clsDataSQLTools.TableExistsInDataSet(ds, "Pos"))
        Assert.Single(lstWindows)
        ' The count 2 is the relation plus FK_Pos_Art; after that Pos can go.
        Assert.Equal(2, clsDataSQLTools.RemoveTableRelationsAndFKConstraintsFromDataSet(dtPos))
        Assert.Equal({"Art", "Pos"}, clsDataSQLTools.GetDataSetTableLNameList(ds).ToArray)
        Assert.True(clsDataSQLTools.RemoveTableFromDataSet(dtPos))
        Assert.False(clsDataSQLTools.TableExistsInDataSet(ds, "Pos"))
        ' Removing a table that is already gone also answers True.
        Assert.True(clsDataSQLTools.RemoveTableFromDataSet(ds, "Pos"))

        ' A target Type and its name string both work; DBNull passes through.
        Assert.Equal(1.5D, clsDataSQLTools.ChangeValueType("1.5", GetType(Decimal)))
        Assert.Equal(12, clsDataSQLTools.ChangeValueType("12", "System.Int32"))
        Assert.Same(DBNull.Value, clsDataSQLTools.ChangeValueType(DBNull.Value, GetType(Integer)))

        Dim dr As DataRow = dtArt.Rows.Add(Nothing, "O'Neil", 2.5D, New Date(2024, 3, 5))
        ' Placeholders match case-insensitively ([$preis$] fills Preis); Access mode doubles the
        ' quote in O'Neil and writes the date as #yyyy-MM-dd HH:mm:ss#, while the default mode
        ' inserts the raw values.
        Assert.Equal("Name='O''Neil' AND Preis=2.5 AND Datum=#2024-03-05 00:00:00#",
                     clsDataSQLTools.ParseTextOnDataRowFields("Name=[$Name$] AND Preis=[$preis$] AND Datum=[$Datum$]", dr, , , clsDataSQLTools.ValueToTextConvertModeEnum.ToSqlWhereExpr_Access))
        Assert.Equal("2.5 O'Neil", clsDataSQLTools.ParseTextOnDataRowFields("[$Preis$] [$Name$]", dr))
        dr.AcceptChanges()
        dr("Preis") = 3D
        dr("Name") = "Neu"
        ' Both columns changed, but Preis is excluded, leaving the name followed by its original
        ' and current value.
        Assert.Equal({"Name", "O'Neil", "Neu"}, clsDataSQLTools.GetDataRowChangedColumNamesAndValues(dr, clsDataSQLTools.DataRowChangedColumnValuesRetModeEnum.ColNameOriginalAndCurrentValue, New List(Of String) From {"Preis"}).ToArray)

        Dim tools As New clsDataSQLTools
        tools.SetAllowDBNullOnTblFlds(dtArt, False, New List(Of String) From {"Datum"})
        Assert.Equal({False, False, False, True}, dtArt.Columns.Cast(Of DataColumn).Select(Function(c) c.AllowDBNull).ToArray)
        ' The key column is returned; seed 100 and step 10 read back as Long.
        Assert.Same(dtArt.Columns("ID"), tools.SetAutoIncrementOnTblPrimKeyFld(dtArt, 100, 10))
        Assert.Equal({100L, 10L}, {dtArt.Columns("ID").AutoIncrementSeed, dtArt.Columns("ID").AutoIncrementStep})
        dtArt.Columns("Name").MaxLength = 50
        ' With no MaxLength set, an Integer column gives 11, the length of "-2147483648"; an
        ' Object column gives -1.
        Assert.Equal({50, 11, -1}, {clsDataSQLTools.GetDataColumnDataTypeMaxStringLength(dtArt.Columns("Name")),
                                    clsDataSQLTools.GetDataColumnDataTypeMaxStringLength(dtArt.Columns("ID")),
                                    clsDataSQLTools.GetDataColumnDataTypeMaxStringLength(New DataColumn("X", GetType(Object)))})
        ' Each number is the text length of the type's widest value, e.g. 3 for "255", 4 for
        ' "-128", 20 for "18446744073709551615".
        Assert.Equal({3, 4, 5, 10, 20}, {GetType(Byte), GetType(SByte), GetType(UInt16), GetType(UInt32), GetType(UInt64)}.
                         Select(Function(tp) clsDataSQLTools.GetDataColumnDataTypeMaxStringLength(New DataColumn("N", tp))).ToArray)
    End Sub

    ' T9: copies of a table: distinct values, filtered and sorted rows, a row copy, Boolean defaults.
    <Fact>
    Public Sub CopiesFiltersAndCompletesTables()
        Dim dt As DataTable = clsDataSQLTools.CreateDataTableDfn({"ID", GetType(Integer), "Ort", GetType(String), "Aktiv", GetType(Boolean)}, "ID", "Kunde")
        dt.Rows.Add(1, "Bonn", True)
        dt.Rows.Add(2, "Köln", False)
        dt.Rows.Add(3, "Bonn", False)
        Assert.Equal({"Bonn", "Köln"}, clsDataSQLTools.GetDataTableDistinctRows(dt, {"Ort"}).Rows.Cast(Of DataRow).Select(Function(r) r(0)).ToArray)
        Dim dtCopy As DataTable = clsDataSQLTools.GetFilteredSortedDataTblCopy(dt, "Ort='Bonn'", "ID DESC", "BonnerKunden")
        Assert.Equal("BonnerKunden", dtCopy.TableName)
        ' Only the two Bonn rows are copied, sorted by ID descending.
        Assert.Equal({3, 1}, dtCopy.Rows.Cast(Of DataRow).Select(Function(r) r("ID")).ToArray)
        Assert.Equal({"ID", "Ort", "Aktiv"}, clsDataSQLTools.GetDataTableColumnNamesList(dt).ToArray)
        Dim drCopy As DataRow = clsDataSQLTools.CopyDataRow(dt.Rows(1))
        ' The copy is detached but holds the same values.
        Assert.Equal(DataRowState.Detached, drCopy.RowState)
        Assert.Equal(dt.Rows(1).ItemArray, drCopy.ItemArray)
        ' The one Boolean column gets default True, so a new row starts True.
        Assert.Equal(1, clsDataSQLTools.SetDataTableBooleanColumnsDftVal(dt, True))
        Assert.Equal(True, dt.NewRow()("Aktiv"))
    End Sub
End Class
