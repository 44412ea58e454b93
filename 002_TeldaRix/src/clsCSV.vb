Imports System.Globalization
Imports System.Text

''' <summary>
''' CSV export of a DataTable, as frmDataViewer uses it.
''' </summary>
Public Class clsCSV

    ''' <summary>
    ''' Writes the rows of dt as CSV lines (CrLf) into the file in the encoding named, with the
    ''' column names first when blnWriteColumnNames is set, and returns the number of rows written,
    ''' -1 on error. Numbers use strDecimalSep, dates strDateTimeFormat, DBNull strNullValue; text
    ''' is framed in strTextQualifier, which is doubled inside it. blnReplaceSepAndLineBreaks
    ''' turns separators and line breaks inside a value into spaces, so that each row stays one
    ''' line of the same fields. E.g. 1.5, "a;b" and DBNull with ";" and "," give: 1,5;a b;
    ''' </summary>
    Public Shared Function DataTableToCSVFile(ByVal dt As DataTable,
                                              ByVal strFileFullPath As String,
                                              Optional ByVal strColSep As String = ";",
                                              Optional ByVal strDecimalSep As String = ".",
                                              Optional ByVal strTextQualifier As String = "",
                                              Optional ByVal strDateTimeFormat As String = "yyyy-MM-dd HH:mm:ss",
                                              Optional ByVal blnWriteColumnNames As Boolean = True,
                                              Optional ByVal blnReplaceSepAndLineBreaks As Boolean = True,
                                              Optional ByVal strEncodingName As String = "utf-8",
                                              Optional ByVal blnAppend As Boolean = False,
                                              Optional ByVal strNullValue As String = "") As Integer
        Try
            Dim sb As New StringBuilder
            Dim lstFields As New List(Of String)
            Dim intRows As Integer = 0

            Dim FormatValue = Function(objVal As Object) As String
                                  Dim strVal As String
                                  If objVal Is DBNull.Value OrElse objVal Is Nothing Then
                                      strVal = strNullValue
                                  ElseIf TypeOf objVal Is Date Then
                                      strVal = CDate(objVal).ToString(strDateTimeFormat, CultureInfo.InvariantCulture)
                                  ElseIf TypeOf objVal Is Double OrElse TypeOf objVal Is Single OrElse TypeOf objVal Is Decimal Then
                                      strVal = Convert.ToString(objVal, CultureInfo.InvariantCulture).Replace(".", strDecimalSep)
                                  Else
                                      strVal = Convert.ToString(objVal, CultureInfo.InvariantCulture)
                                  End If
                                  If blnReplaceSepAndLineBreaks Then
                                      strVal = strVal.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ")
                                      If strColSep.Length > 0 Then strVal = strVal.Replace(strColSep, " ")
                                  End If
                                  If TypeOf objVal Is String AndAlso strTextQualifier.Length > 0 Then
                                      strVal = strTextQualifier & strVal.Replace(strTextQualifier, strTextQualifier & strTextQualifier) & strTextQualifier
                                  End If
                                  Return strVal
                              End Function

            If blnWriteColumnNames Then
                For Each col As DataColumn In dt.Columns
                    lstFields.Add(FormatValue(col.ColumnName))
                Next
                sb.Append(String.Join(strColSep, lstFields) & vbCrLf)
            End If

            For Each dr As DataRow In dt.Rows
                If dr.RowState = DataRowState.Deleted Then Continue For
                lstFields.Clear()
                For Each objVal As Object In dr.ItemArray
                    lstFields.Add(FormatValue(objVal))
                Next
                sb.Append(String.Join(strColSep, lstFields) & vbCrLf)
                intRows += 1
            Next

            Call (New clsTextFiles).WriteAllTextToFile(strFileFullPath, sb.ToString, blnAppend, strEncodingName)
            Return intRows

        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return -1
        End Try
    End Function

End Class
