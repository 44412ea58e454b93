Imports System.Text.RegularExpressions

Public Class RandomTests
    <Fact>
    Public Sub NumbersCodesAndOkProtectionCodes()
        For i As Integer = 1 To 50
            ' Fifty draws all stay within the inclusive bounds 1 to 6.
            Assert.InRange(clsRandom.GetRandomNo(1, 6), 1, 6)
        Next
        ' Two groups of three characters, each taken from the comma-separated list a,b and joined
        ' by the separator.
        Assert.Matches("^[ab]{3}-[ab]{3}$", clsRandom.CreateRandomCode(3, 2, "-", "a,b"))
        Assert.Equal("", clsToolsDiv.CreateOkProtectionCode(clsEnums.OkProtectionLevelEnum.NoProtection))
        Assert.InRange(CInt(clsToolsDiv.CreateOkProtectionCode(clsEnums.OkProtectionLevelEnum.TwoDigits)), 10, 99)
        Assert.Matches("^[0-9a-z]{4}$", clsToolsDiv.CreateOkProtectionCode(clsEnums.OkProtectionLevelEnum.FourCharCode))
        ' A level outside the enum, such as 99, gives a five-character code.
        Assert.Matches("^[0-9a-z]{5}$", clsToolsDiv.CreateOkProtectionCode(CType(99, clsEnums.OkProtectionLevelEnum)))
    End Sub
End Class
