''' <summary>
''' StrListToStrArray splits at ";" or at a given separator and keeps empty items.
''' </summary>
Public Class COMtestTests
    <Fact>
    Public Sub SplitsListKeepingEmptyItems()
        Assert.Equal(New String() {"a", "", "b"}, New cls_COMtest().StrListToStrArray("a;;b"))
        Assert.Equal(New String() {"a", "b"}, New cls_COMtest().StrListToStrArray("a|b", "|"))
    End Sub
End Class
