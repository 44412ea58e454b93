Imports System.Xml

Public Class XmlTests
    <Fact>
    Public Sub BuildsReadsAndWritesXml()
        ' A root named Kunde with standalone given as YES gives standalone="yes" in the
        ' declaration.
        Dim doc As XmlDocument = clsXML.CreateXmlDocWithRootNode(, , "Kunde", "YES")
        Dim root As XmlElement = doc.DocumentElement
        ' An empty value gives a self-closing element, while $NULL$ is stored as plain text.
        clsXML.CreateXmlElementWithValue(doc, "Umsatz", "", root)
        clsXML.CreateXmlElementWithValue(doc, "Ort", "$NULL$", root)
        Assert.Equal("<?xml version=""1.0"" encoding=""utf-8"" standalone=""yes""?><Kunde><Umsatz /><Ort>$NULL$</Ort></Kunde>", doc.OuterXml)

        ' Values are written and read as the given TypeCode. $NULL$ reads back as DBNull, here
        ' with Int32 requested.
        Assert.True(clsXML.SetChildElementInnerTextValue(root, "Umsatz", 1.5, TypeCode.Double))
        Assert.Equal(1.5, clsXML.GetChildElementInnerTextValue(root, "Umsatz", TypeCode.Double))
        Assert.Same(DBNull.Value, clsXML.GetChildElementInnerTextValue(root, "Ort", TypeCode.Int32))
        Dim blnMissing As Boolean
        ' A missing child returns the default "-" and sets blnMissing.
        Assert.Equal("-", clsXML.GetChildElementInnerTextValue(root, "PLZ", , , "-", , , blnMissing))
        Assert.True(blnMissing)
        ' The space and the # are each replaced by an underscore.
        Assert.Equal("Order_Date_", clsXML.TrimFldNameToValidXMLElementName("Order Date#"))

        ' A comment before the root: the added declaration still comes first.
        Dim tmrErr As Timer = AnswerForm(Of frmErrorDisplay)(Sub(frm) frm.Dispose())
        Dim docC As XmlDocument = clsXML.LoadXmlStrAsXmlDocWithXmlDecl("<!-- Kunde --><a/>")
        tmrErr.Dispose()
        Assert.Equal("<?xml version=""1.0"" encoding=""utf-8""?><!-- Kunde --><a />", docC?.OuterXml)

        Dim strIn As String = IO.Path.GetTempFileName, strOut As String = IO.Path.GetTempFileName
        IO.File.WriteAllText(strIn, "<?xml version=""1.0"" encoding=""iso-8859-1""?>" & vbLf & "<a>" & vbLf & "  <b>Müller</b>" & vbLf & "</a>", Text.Encoding.GetEncoding("iso-8859-1"))
        ' Whitespace between elements is removed, while the file's iso-8859-1 declaration and
        ' encoding are kept.
        Assert.True(clsXML.UnformatXmlFile(strIn, strOut))
        Assert.Equal("<?xml version=""1.0"" encoding=""iso-8859-1""?><a><b>Müller</b></a>", IO.File.ReadAllText(strOut, Text.Encoding.GetEncoding("iso-8859-1")))
        IO.File.Delete(strIn)
        IO.File.Delete(strOut)
    End Sub
End Class
