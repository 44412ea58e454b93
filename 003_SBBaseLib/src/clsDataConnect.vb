Imports System.Configuration
Imports System.Data.Common
Imports System.Data.Odbc
Imports System.IO

''' <summary>
''' Connections to the main database, an Access file whose path the running program's
''' settings give.
''' </summary>
Public Class clsDataConnect

    ''' <summary>appSettings key of the main database's file path.</summary>
    Private Const MAIN_DB_SETTING As String = "SBMainDB"

    ''' <summary>
    ''' A new, closed connection to the main database through the Access ODBC driver; the caller
    ''' opens and closes it.
    ''' </summary>
    Public Shared Function GetSBMainDBcnn() As DbConnection
        Return New OdbcConnection("Driver={Microsoft Access Driver (*.mdb)};Dbq=" & GetDBFileFullPathFromApplDBs("", Nothing) & ";")
    End Function

    ''' <summary>
    ''' Full path of an application database file as the running program's appSettings give it:
    ''' "" names the main database (key SBMainDB), any other name is its own key. A relative path is
    ''' taken from the program's folder; "" when the setting is missing. cnn is not needed while
    ''' the paths come from the settings.
    ''' </summary>
    Public Shared Function GetDBFileFullPathFromApplDBs(ByVal sApplDBName As String, ByVal cnn As DbConnection) As String
        Dim sPath As String = ConfigurationManager.AppSettings(If(String.IsNullOrEmpty(sApplDBName), MAIN_DB_SETTING, sApplDBName))
        If String.IsNullOrEmpty(sPath) Then Return ""
        Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sPath))
    End Function

End Class
