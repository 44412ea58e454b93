Imports System.IO

Public Class clsIO

    ''' <summary>
    ''' True for a path from a drive ("C:\db\x.mdb"), a UNC path ("\\srv\share\x.mdb") or, on a
    ''' system whose paths start with "/", a rooted path; False for a relative path.
    ''' </summary>
    Public Shared Function PathIsFullQualifiedPath(ByVal strPath As String) As Boolean
        If String.IsNullOrEmpty(strPath) Then Return False
        Return strPath Like "[A-Za-z]:[\/]*" OrElse strPath.StartsWith("\\") OrElse
               (Path.DirectorySeparatorChar = "/"c AndAlso strPath.StartsWith("/"))
    End Function

End Class
