''' <summary>
''' Checks MD5 hashes of a string and a temp file: lowercase hex by default, and uppercase hex split
''' by dashes into groups of eight characters.
''' </summary>
Public Class MD5Tests
    <Fact>
    Public Sub HashesStringsAndFiles()
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", clsMD5.GetStringMD5Hash("abc"))
        Assert.Equal("90015098-3CD24FB0-D6963F7D-28E17F72", clsMD5.GetStringMD5Hash("abc", "utf-8", "upper", 8))
        Dim strFile As String = IO.Path.GetTempFileName
        IO.File.WriteAllText(strFile, "abc")
        Assert.Equal("900150983CD24FB0D6963F7D28E17F72", clsMD5.GetFileMD5Hash(strFile))
        IO.File.Delete(strFile)
    End Sub
End Class
