' Exposes to COM one helper that splits a delimited string into an array.
Imports System.Runtime.InteropServices

<ComClass()> _
<ComVisible(True)> _
Public Class cls_COMtest
#Region "Methods"
    <ComVisible(True)> _
    Public Function StrListToStrArray(ByVal strList As String, Optional ByVal strSepChar As String = ";") As String()

        Try
            Return (Split(strList, strSepChar))
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            ' After reporting the error, it returns an array of one empty string, never Nothing.
            Return {""}

        End Try

    End Function
#End Region
End Class
