''' <summary>
''' Base form of the library's forms, such as frm1: it gives them the common look (font, colour,
''' centred start), set in the designer part.
''' </summary>
Public Class frmBase

End Class
