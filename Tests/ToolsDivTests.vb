''' <summary>
''' Checks clsToolsDiv helpers: list membership, any/all checks on booleans, ParamArray to typed
''' array, deep cloning, and a busy flag that handles nested calls.
''' </summary>
Public Class ToolsDivTests
    <Fact>
    Public Sub ListChecksArraysCloneAndFlags()
        Assert.True(clsToolsDiv.IsAnyValueFromList(CObj(2), 1, 2, 3))
        ' A boxed Long 2 does not match the Integer values 1, 2 and 3, so the comparison takes the
        ' type into account.
        Assert.False(clsToolsDiv.IsAnyValueFromList(CObj(2L), 1, 2, 3))
        Assert.True(clsToolsDiv.IsAnyValueFromList("abc", StringComparison.OrdinalIgnoreCase, "x", "ABC"))
        Assert.True(clsToolsDiv.IsAnyValueTrue(False, True))
        Assert.False(clsToolsDiv.IsAnyValueFalse(True, True))
        Assert.False(clsToolsDiv.AreAllValuesTrue(True, False))
        Assert.True(clsToolsDiv.AreAllValuesFalse(False, False))
        Assert.Equal({"a", "b"}, clsToolsDiv.ParamArrayToArray("a", "b"))
        Assert.Equal({1, 2}, clsToolsDiv.ParamArrayToArray(1, 2))

        Dim lstSrc As New List(Of String) From {"a"}
        Dim lstClone As List(Of String) = CType(clsToolsDiv.CloneMeDeep(lstSrc), List(Of String))
        lstSrc.Add("b")
        Assert.Equal({"a"}, lstClone.ToArray)

        Dim blnBusy As Boolean = False
        ' Only the call that found the flag False may reset it. The inner SetFlagToFalse leaves it
        ' True, and the outer one clears it.
        Dim enmOuter As clsToolsDiv.SetFlagToTrueRetEnum = clsToolsDiv.SetFlagToTrue(blnBusy)
        Dim enmInner As clsToolsDiv.SetFlagToTrueRetEnum = clsToolsDiv.SetFlagToTrue(blnBusy)
        Assert.Equal(clsToolsDiv.SetFlagToTrueRetEnum.WasTrueYet, enmInner)
        clsToolsDiv.SetFlagToFalse(blnBusy, enmInner)
        Assert.True(blnBusy)
        clsToolsDiv.SetFlagToFalse(blnBusy, enmOuter)
        Assert.False(blnBusy)
    End Sub
End Class
