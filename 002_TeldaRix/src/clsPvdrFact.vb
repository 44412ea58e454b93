Imports System.Data.Common

''' <summary>
''' Holds the DbProviderFactory of one of the providers clsDataSQLTools names.
''' </summary>
Public Class clsPvdrFact

    ''' <summary>
    ''' Numbers 1 to 4 pick the provider; an enum variable holding any other value, such as the
    ''' default 0, reaches the Case Else below.
    ''' </summary>
    Public Enum PvdrFactEnum
        OleDb = 1
        SqlClient = 2
        ODBC = 3
        Oracle = 4
    End Enum

    Public Property PvdrFact As DbProviderFactory

    ''' <summary>
    ''' Replaces PvdrFact with the factory registered under the provider name that clsDataSQLTools
    ''' keeps for the chosen kind; until the first call PvdrFact is Nothing.
    ''' </summary>
    Public Sub SetProviderFactory(ByVal intPvdrID As PvdrFactEnum)
        Select Case intPvdrID
            Case PvdrFactEnum.OleDb
                PvdrFact = DbProviderFactories.GetFactory(clsDataSQLTools.conPvdrFactName_OleDB)
            Case PvdrFactEnum.SqlClient
                PvdrFact = DbProviderFactories.GetFactory(clsDataSQLTools.conPvdrFactName_SqlClient)
            Case PvdrFactEnum.ODBC
                PvdrFact = DbProviderFactories.GetFactory(clsDataSQLTools.conPvdrFactName_ODBC)
            Case PvdrFactEnum.Oracle
                PvdrFact = DbProviderFactories.GetFactory(clsDataSQLTools.conPvdrFacName_Oracle)
            Case Else
                Throw New NotImplementedException("Der Provider " & intPvdrID.ToString & " ist nicht implementiert.")
        End Select
    End Sub

End Class
