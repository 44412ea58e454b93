Imports System.IO
Imports System.Text

Public Class clsTextFiles

    ''' <summary>
    ''' Writes strText into the file, or appends it, in the encoding named (e.g. "utf-8").
    ''' </summary>
    Public Function WriteAllTextToFile(ByVal strFileFullPath As String,
                                       ByVal strText As String,
                                       Optional ByVal blnAppend As Boolean = False,
                                       Optional ByVal strEncodingName As String = "utf-8") As Boolean
        Dim enc As Encoding = Encoding.GetEncoding(strEncodingName)

        If blnAppend Then
            File.AppendAllText(strFileFullPath, strText, enc)
        Else
            File.WriteAllText(strFileFullPath, strText, enc)
        End If
        Return True
    End Function

End Class
