Public Class EncodingTests
    <Fact>
    Public Sub ChangesEncodingAndFindsEncodings()
        Assert.Equal("M?ller", clsEncoding.ChangeEncoding("Müller", "utf-8", "us-ascii"))
        Assert.Equal("Müller", clsEncoding.ChangeEncoding("Müller", "utf-8", "iso-8859-1"))
        Assert.Equal("utf-8", clsEncoding.GetEncodingFromEncodingNoOrName("65001").WebName)
        Assert.Equal("iso-8859-1", clsEncoding.GetEncodingFromEncodingNoOrName("iso-8859-1").WebName)
        Assert.Same(System.Text.Encoding.Default, clsEncoding.GetEncodingFromEncodingNoOrName("ANSI"))
    End Sub
End Class
