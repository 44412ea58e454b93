''' <summary>
''' Checks clsRegEx. Match returns the number of matches and fills the chosen match's value, its
''' zero-based start and its length. Replace returns $ERROR$ when the pattern is invalid.
''' </summary>
Public Class RegExTests
    <Fact>
    Public Sub MatchesReplacesAndSkipsQuotedParts()
        Dim rgx As New clsRegEx
        Dim strVal As String = "", intStart As Integer, intLen As Integer
        Assert.Equal(3, rgx.Match("a1 b22 c333", "\d+", 1, 0, strVal, intStart, intLen))
        Assert.Equal("22", strVal)
        Assert.Equal(4, intStart)
        Assert.Equal(2, intLen)
        ' There is no match index 5, so intStart is -1. The count of 1 shows that "b" matched "B"
        ' under option 1.
        Assert.Equal(1, rgx.Match("ABC", "b", 5, 1, strVal, intStart))
        Assert.Equal(-1, intStart)
        Assert.Equal("a-b", rgx.Replace("a b", "\s", "-"))
        Assert.Equal("$ERROR$", rgx.Replace("a", "(", ""))
        Assert.Equal(",12,3", rgx.RemoveAllNonNumericsToIntNoList("a12bc3"))
        Assert.Equal("x AND y='a;b'", rgx.ReplaceStringPartNotBetweenChr("x;y='a;b'", ";", " AND "))
    End Sub
End Class
