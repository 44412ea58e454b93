Imports System.Data.Common

Public Class clsDBStructureInfo

    ''' <summary>
    ''' Reads the names of the primary key columns of a database table from the key information
    ''' the connection's provider gives for the table. Catalog and schema, where given, qualify
    ''' the table name.
    ''' </summary>
    Public Shared Function GetDBTablePrimKeyColumnNames(ByVal cnn As DbConnection,
                                                        ByVal strTblName As String,
                                                        Optional ByVal strCatalog As String = Nothing,
                                                        Optional ByVal strSchema As String = Nothing) As List(Of String)
        Dim lstRet As New List(Of String)
        Dim cmd As DbCommand = cnn.CreateCommand
        Dim strTblRef As String = "[" & strTblName & "]"
        Dim enmCnnOpenRet As clsDataSQLTools.CnnOpenRetEnum

        If Not String.IsNullOrEmpty(strSchema) Then strTblRef = "[" & strSchema & "]." & strTblRef
        If Not String.IsNullOrEmpty(strCatalog) Then strTblRef = "[" & strCatalog & "]." & strTblRef
        cmd.CommandText = "SELECT * FROM " & strTblRef & " WHERE 1=0"
        enmCnnOpenRet = clsDataSQLTools.OpenCnn(cnn)
        Try
            Using rdr As DbDataReader = cmd.ExecuteReader(CommandBehavior.KeyInfo Or CommandBehavior.SchemaOnly)
                For Each drCol As DataRow In rdr.GetSchemaTable.Rows
                    If True.Equals(drCol("IsKey")) Then lstRet.Add(CStr(drCol("ColumnName")))
                Next
            End Using
        Finally
            clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, enmCnnOpenRet)
        End Try
        Return lstRet
    End Function

End Class
