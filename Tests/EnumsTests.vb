''' <summary>
''' Checks that the enum members, whose value list shows names such as permLvl_Add with values 1, 2,
''' 4 and 8, come out as "Add" in a table and "permLvl Add" in a combo box. The filter "ID &gt; 1"
''' leaves the members with values 2, 4 and 8, listed in name order. The combo holds all four with
''' none selected, and index 2 selects Add with value 4. The string tests cut trailing or
''' surrounding separators and turn value lists into lists without blanks or duplicates.
''' </summary>
Public Class EnumsTests
    <Fact>
    Public Sub EnumIntoTableComboBoxAndValueList()
        Dim dt As DataTable = clsEnums.EnumToDataTable(GetType(clsEnums.permLvlEnum), "Name", " ", "permLvl ", "ID > 1")
        Assert.Equal({"Add", "Delete", "Edit"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Name"))).ToArray)

        Dim cbo As New ComboBox With {.BindingContext = New BindingContext}
        clsEnums.EnumToComboBox(cbo, GetType(clsEnums.permLvlEnum))
        Assert.Equal(4, cbo.Items.Count)
        Assert.Equal(-1, cbo.SelectedIndex)
        cbo.SelectedIndex = 2
        Assert.Equal("permLvl Add", cbo.Text)
        Assert.Equal(4, cbo.SelectedValue)

        Assert.Equal("1;permLvl_Read;2;permLvl_Edit;4;permLvl_Add;8;permLvl_Delete", clsEnums.EnumToValueListString(GetType(clsEnums.permLvlEnum)))
    End Sub

    <Fact>
    Public Sub CutStringAndValueLists()
        Assert.Equal("3;7;12", clsString.CutString("3;7;12;", ";", clsEnums.CutStringLeftRightEnum.cutRight, True))
        Assert.Equal("a" & vbNewLine & "b", clsString.CutString("a" & vbNewLine & "b" & vbNewLine & vbNewLine, vbNewLine, clsEnums.CutStringLeftRightEnum.RightString, True, False, -1, 0))
        Assert.Equal("x", clsString.CutString(" OR x OR ", " OR ", clsEnums.CutStringLeftRightEnum.CutStringBoth))
        Assert.Equal({"ID", "Name"}, clsString.ValueListStringToList(" ID; ;Name;ID", ";", True, True, True).ToArray)
        Assert.Equal("ID;Name", clsString.ListToValueListString(New List(Of String) From {"ID", "Name"}, ";"))
    End Sub
End Class
