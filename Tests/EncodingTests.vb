Public Class EncodingTests
    <Fact>
    Public Sub ChangesEncodingAndFindsEncodings()
        Assert.Equal("M?ller", clsEncoding.ChangeEncoding("Müller", "utf-8", "us-ascii"))
        Assert.Equal("Müller", clsEncoding.ChangeEncoding("Müller", "utf-8", "iso-8859-1"))
        ' Code page numbers: 1252 has the euro sign, 28591 (Latin-1) has not. A refused one shows a
        ' message box.
        Using tmr As Timer = AnswerForm(Function(f) f.GetType.Name = "MessageBoxForm", Sub(f) f.Close())
            Assert.Equal("? Grüße", clsEncoding.ChangeEncoding("€ Grüße", "1252", "28591"))
        End Using
        Assert.Equal("utf-8", clsEncoding.GetEncodingFromEncodingNoOrName("65001").WebName)
        Assert.Equal("iso-8859-1", clsEncoding.GetEncodingFromEncodingNoOrName("iso-8859-1").WebName)
        Assert.Same(System.Text.Encoding.Default, clsEncoding.GetEncodingFromEncodingNoOrName("ANSI"))
    End Sub
End Class
