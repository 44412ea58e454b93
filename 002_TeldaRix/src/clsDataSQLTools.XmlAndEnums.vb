' Moves DataRow values to and from XmlElements, copies and reshapes DataTables, tests whether text
' starts as a SELECT statement, and splits a column's values into size-limited blocks.
' DataRowToXmlElement writes one child element per column, and XmlElementToDataRow reads those
' elements back by column name, so both must use the same null key string and culture.
' CreateDataTblFldValuesBlockList relies on GetDataTableDistinctRows for its distinct values. Most
' methods catch exceptions, pass them to DisplayError and return Nothing, False, -1 or an empty
' list instead of throwing. The enumerations at the end give named codes for database systems, key
' generation and data actions.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Data.SqlClient

Imports System.Runtime.InteropServices

Imports System.Globalization
Imports System.Xml
Imports System.Text

Imports TeldaRix.clsErrHandler

Partial Public Class clsDataSQLTools

#Region " Xml to data row "
    ''' <summary>
    ''' Converts DataRow to XmlElement.
    ''' </summary>
    <ComVisible(False)> _
    Public Overloads Shared Function DataRowToXmlElement(ByRef dr As DataRow, _
                                                          Optional ByVal strNodeName As String = "$AutoFromTblName$", _
                                                          Optional ByVal strDBNullKeyStr As String = "", _
                                                          Optional ByVal blnNullStrToDBNull As Boolean = True, _
                                                          Optional ByVal ci As CultureInfo = Nothing _
                                                         ) As XmlElement
        Dim nRecNode As XmlElement = Nothing
        Dim nFldNode As XmlElement = Nothing
        Dim nFldAttr As XmlAttribute = Nothing
        Dim oXmlDoc As New XmlDocument
        Dim strFldName As String = ""
        Dim strFldTypeName As String = ""
        Dim strVal As String = ""
        Dim drCol As DataColumn
        Dim tp As Type
        Dim i As Integer
        Try
            ' The invariant culture is the default so that numbers are written with a dot whatever
            ' the machine's settings, matching the default XmlElementToDataRow reads with.
            If ci Is Nothing Then ci = CultureInfo.InvariantCulture
            ' The sentinel is compared ignoring case; a detached row, such as one fresh from
            ' NewRow, is named "Rec" instead of after its table.
            If strNodeName.Equals("$AutoFromTblName$", StringComparison.OrdinalIgnoreCase) Then
                If dr.RowState <> DataRowState.Detached Then
                    strNodeName = dr.Table.TableName
                Else
                    strNodeName = "Rec"
                End If
            Else
                'take given strNodeName
            End If
            'create Rec node
            nRecNode = oXmlDoc.CreateElement(strNodeName)

            ' The index i serves both the column collection and the row's items, since ItemArray
            ' has one entry per column.
            For i = 0 To dr.ItemArray.Length - 1
                drCol = dr.Table.Columns(i)
                tp = drCol.DataType
                strFldName = drCol.ColumnName

                ' The DataType attribute holds the full type name, e.g. "System.Int32";
                ' XmlElementToDataRow ignores it and converts with the destination column's own
                ' type.
                strFldTypeName = tp.FullName


                'create field node 
                nFldNode = oXmlDoc.CreateElement(strFldName)
                'append field type info
                nFldAttr = oXmlDoc.CreateAttribute("DataType")
                nFldAttr.InnerText = strFldTypeName
                nFldNode.Attributes.Append(nFldAttr)
                'append field maxlength info
                nFldAttr = oXmlDoc.CreateAttribute("MaxLength")
                ' MaxLength is -1 for columns without a length limit, so most non-string columns
                ' write "-1".
                nFldAttr.InnerText = CStr(drCol.MaxLength)
                nFldNode.Attributes.Append(nFldAttr)

                ' A null is written as the null key string; with the default empty key, a null and
                ' an empty string produce the same empty element.
                If dr.IsNull(i) Then
                    strVal = strDBNullKeyStr
                ElseIf tp Is GetType(Date) Then
                    ' The general date text keeps whole seconds only. This form keeps the
                    ' fraction of a second and reads back under any culture.
                    strVal = CDate(dr.Item(i)).ToString("yyyy-MM-dd\THH\:mm\:ss.FFFFFFF", CultureInfo.InvariantCulture)
                Else
                    ' The culture decides the text, e.g. Decimal 1234.5 gives "1234.5" under the
                    ' invariant culture and "1234,5" under de-DE. A column type that does not
                    ' implement IConvertible makes this call throw, and the whole row then yields
                    ' Nothing.
                    strVal = CStr(System.Convert.ChangeType(dr.Item(i), GetType(String), ci))

                    'convert string null values to DBNull in case of string
                    If blnNullStrToDBNull Then
                        ' With the flag set, an empty string is written as the null key so that it
                        ' reads back as DBNull.
                        If tp Is GetType(String) Then
                            If strVal.Length = 0 Then
                                strVal = strDBNullKeyStr
                            End If
                        Else
                        End If
                    Else
                    End If

                End If
                ' InnerText escapes characters such as < and &, so any value text is kept.
                nFldNode.InnerText = strVal
                'add node of field tp RecNode
                nRecNode.AppendChild(nFldNode)
            Next i

            ' The element belongs to the local XmlDocument; a caller must import it before
            ' appending it to another document.
            Return nRecNode
        Catch ex As Exception
            Call DisplayError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies values from src xml node to dest datarow.
    ''' </summary>
    <ComVisible(False)> _
    Public Overloads Shared Function XmlElementToDataRow(ByRef nRecElementNode_src As XmlElement, _
                                                          ByRef dr_dest As DataRow, _
                                                          Optional ByVal strDBNullKeyStr As String = "", _
                                                          Optional ByVal blnMissingFldToDBNull As Boolean = False, _
                                                          Optional ByVal blnNullStrToDBNull As Boolean = True, _
                                                          Optional ByVal blnRejectChangesOnException As Boolean = False, _
                                                          Optional ByVal ci As CultureInfo = Nothing _
                                                         ) As Boolean
        Dim nFldNode As XmlElement = Nothing
        Dim strFldName As String = ""
        Dim strFldTypeName As String = ""
        Dim strVal As String = Nothing
        Dim valObj As Object = Nothing
        Try
            ' Same invariant default as DataRowToXmlElement, so "1234.5" parses back into 1234.5.
            If ci Is Nothing Then ci = CultureInfo.InvariantCulture
            ' Columns are walked by ordinal while source elements are found by name, so element
            ' order in the XML does not matter.
            For i As Integer = 0 To dr_dest.ItemArray.Length - 1
                strFldName = dr_dest.Table.Columns(i).ColumnName
                strFldTypeName = dr_dest.Table.Columns(i).DataType.FullName


                ' The column name is used as a relative XPath, picking the first child element of
                ' that name; a name that is not a valid XPath name makes the call throw and the
                ' method return False.
                nFldNode = CType(nRecElementNode_src.SelectSingleNode(strFldName), XmlElement)
                If Not nFldNode Is Nothing Then
                    strVal = nFldNode.InnerText

                    'convert InnerText to value
                    If strVal.Equals(strDBNullKeyStr, StringComparison.OrdinalIgnoreCase) Then
                        valObj = DBNull.Value
                    Else
                        If blnNullStrToDBNull Then
                            If strVal.Length = 0 Then
                                valObj = DBNull.Value
                            Else
                                ' Type.GetType resolves the column's full name, e.g.
                                ' "System.Decimal"; the date text written by DataRowToXmlElement
                                ' parses back under the invariant culture.
                                valObj = System.Convert.ChangeType(strVal, System.Type.GetType(strFldTypeName), ci)
                            End If
                        Else
                            valObj = System.Convert.ChangeType(strVal, System.Type.GetType(strFldTypeName), ci)
                        End If
                    End If
                    ' Assignment can throw on a read-only column or a null in a column that
                    ' disallows DBNull; the Catch then handles it.
                    dr_dest.Item(i) = valObj
                Else
                    ' A column with no element is either set to DBNull or left at its current
                    ' value.
                    If blnMissingFldToDBNull Then
                        valObj = DBNull.Value
                        dr_dest.Item(i) = valObj
                    Else
                        'nothing
                    End If
                End If
            Next i
            ' True is returned only after every column has been handled.
            Return True
        Catch ex As Exception
            ' Columns assigned before the failure keep their new values unless RejectChanges is
            ' asked for; for an added row RejectChanges removes the row from its table.
            If blnRejectChangesOnException Then dr_dest.RejectChanges()
            Call DisplayError(ex)
            Return False
        End Try
    End Function
#End Region

    <ComVisible(False)> _
    Public Overloads Shared Function CopyDataRow(ByVal drSrc As DataRow) As DataRow
        ' The copy comes from NewRow, so it has the same columns but is detached; the caller must
        ' add it to a table and only current values are copied.
        If Not drSrc Is Nothing Then
            Dim drDest As DataRow = drSrc.Table.NewRow
            For Each col As DataColumn In drSrc.Table.Columns
                drDest.Item(col.Ordinal) = drSrc.Item(col.Ordinal)
            Next
            Return drDest
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Converts data column array to columnname list
    ''' </summary>
    <ComVisible(False)> _
    Public Overloads Shared Function DataColumnArrToColumnNamesList(ByVal colArr() As DataColumn) As List(Of String)
        Dim strColName As String = ""

        Dim lstColNames As New List(Of String)

        ' A Nothing array makes the loop throw, and the Catch answers with an empty list.
        Try
            For Each dc As DataColumn In colArr
                lstColNames.Add(dc.ColumnName)
            Next
            Return lstColNames
        Catch ex As Exception
            Call DisplayError(ex)
            Return New List(Of String)
        End Try
    End Function


    ''' <summary>
    ''' Delivers a list with column names of a datatable.
    ''' </summary>
    <DebuggerStepThrough()> _
    Public Overloads Shared Function GetDataTableColumnNamesList(ByRef dt As DataTable) As List(Of String)

        Try
            Dim lstCOlNames As New List(Of String)
            ' Unlike DataColumnArrToColumnNamesList, a Nothing table gives Nothing rather than an
            ' empty list.
            If Not dt Is Nothing Then
                For Each col As DataColumn In dt.Columns
                    lstCOlNames.Add(col.ColumnName)
                Next
            Else
                lstCOlNames = Nothing
            End If
            Return lstCOlNames
        Catch ex As Exception
            Call DisplayError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Generates new DataTable containing distinct rows with unique values of given columns in colnamearr
    ''' </summary>
    <ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Overloads Shared Function GetDataTableDistinctRows(ByVal dt_src As DataTable, _
                                                              ByVal strColNameArr() As String, _
                                                              Optional ByVal strTblName As String = "" _
                                                             ) As DataTable
        Dim dtResult As New DataTable

        Try
            ' An empty name takes over the source table's name.
            If String.IsNullOrEmpty(strTblName) Then strTblName = dt_src.TableName
            ' ToTable with distinct True keeps only the listed columns, in that order, and drops
            ' repeated combinations; the default view's current filter and sort also apply.
            ' Example: rows (A,1), (A,2), (B,1) distinct on the first column give A and B.
            dtResult = dt_src.DefaultView.ToTable(strTblName, True, strColNameArr)
            Return dtResult
        Catch ex As Exception
            Call DisplayError(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Filters and sorts a datatable copy based on criteria and sort expressions.
    ''' Returns nothing if dtUnfiltered is nothing.
    ''' </summary>
    <ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Overloads Shared Function GetFilteredSortedDataTblCopy(ByVal dtUnfiltered As DataTable, _
                                                                  ByVal strCrit As String, _
                                                                  Optional ByVal strSort As String = "", _
                                                                  Optional ByVal strTblName As String = "" _
                                                                 ) As DataTable
        Dim dtResult As New DataTable

        Try
            If dtUnfiltered Is Nothing Then Return Nothing
            ' With neither filter nor sort the plain copy keeps the source table's name and
            ' schema, and strTblName is not applied on this path.
            If String.IsNullOrEmpty(strCrit) AndAlso String.IsNullOrEmpty(strSort) Then
                dtResult = dtUnfiltered.Copy
                Return dtResult
            End If
            Dim dv As New DataView(dtUnfiltered)
            ' The filter uses DataColumn expression syntax, e.g. "Qty > 5 AND Name LIKE 'A*'"; an
            ' invalid expression throws and the method returns Nothing.
            If Not String.IsNullOrEmpty(strCrit) Then dv.RowFilter = strCrit
            If Not String.IsNullOrEmpty(strSort) Then dv.Sort = strSort
            dtResult = dv.ToTable
            If Not String.IsNullOrEmpty(strTblName) Then dtResult.TableName = strTblName
            Return dtResult
        Catch ex As Exception
            Call DisplayError(ex)
            Return Nothing
        End Try
    End Function

#Region " test SELECT statement "
    ''' <summary>
    ''' Checks if the given stringis a SELECT statement.
    ''' </summary>
    <ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Overloads Shared Function IsSelectStatement(ByVal strSELECT As String, _
                                                       Optional ByVal intMinLen As Integer = 8, _
                                                       Optional ByVal blnFROMmustBeContained As Boolean = False _
                                                      ) As Boolean
        Dim intPos As Integer

        Try
            If String.IsNullOrEmpty(strSELECT) Then Return False
            strSELECT = strSELECT.Trim
            ' intMinLen must be at least 7 for the Substring below; shorter text that passes this
            ' check throws, and the Catch turns that into False.
            If strSELECT.Length < intMinLen Then Return False
            ' The first seven characters, with trailing whitespace trimmed, must be SELECT:
            ' "SELECT *" passes, while "SELECTED" and "SELECT*" fail.
            If strSELECT.Substring(0, 7).TrimEnd.Equals("SELECT", StringComparison.OrdinalIgnoreCase) Then
                If Not blnFROMmustBeContained Then
                    Return True
                Else
                    'test if "FROM" is contained
                    intPos = strSELECT.IndexOf("FROM", 7, StringComparison.OrdinalIgnoreCase)
                    ' Every "FROM" after position 7 is checked until one stands alone, so
                    ' "SELECT FROMDATE FROM T" returns True. A "FROM" at the very end makes
                    ' Substring(intPos + 4, 1) throw, and the Catch turns that into False.
                    Do Until intPos = -1
                        ' intPos is at least 7, so the character before the match always exists;
                        ' line breaks and tabs count as whitespace.
                        If Char.IsWhiteSpace(CChar(strSELECT.Substring(intPos - 1, 1))) AndAlso _
                                Char.IsWhiteSpace(CChar(strSELECT.Substring(intPos + 4, 1))) Then
                            Return True
                        End If
                        ' The search restarts one character past the last match, so overlapping
                        ' matches are found too.
                        intPos = strSELECT.IndexOf("FROM", intPos + 1, StringComparison.OrdinalIgnoreCase)
                    Loop
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Call DisplayError(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Checks if the given stringis a SELECT statement.
    ''' </summary>
    <ComVisible(True)> _
    <DebuggerStepThrough()> _
    Public Function IsSelectStatementCOM(ByVal strSELECT As String, _
                                         Optional ByVal intMinLen As Integer = 8, _
                                         Optional ByVal blnFROMmustBeContained As Boolean = False _
                                        ) As Boolean

        Try
            ' An instance wrapper exists because COM clients cannot call Shared members; arguments
            ' pass through unchanged.
            Return IsSelectStatement(strSELECT, intMinLen, blnFROMmustBeContained)
        Catch ex As Exception
            Call DisplayError(ex)
            Return False
        End Try
    End Function

#End Region


    ''' <summary>
    ''' Sets the default value of all boolean columns in DataTable whose default value is DBNull
    ''' </summary>
    ''' <param name="dt">DataTable to process</param>
    ''' <returns>Count of columns whose default value was set</returns>
    ''' -1 = Error
    <ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Overloads Shared Function SetDataTableBooleanColumnsDftVal(ByRef dt As DataTable, _
                                                                      Optional ByVal DftValIfIsDBNull As Boolean = False _
                                                                     ) As Integer
        Dim intResult As Integer

        Try
            ' A Nothing table counts as zero columns changed, not as an error.
            If dt Is Nothing Then Return 0
            For Each col As DataColumn In dt.Columns
                If Type.GetTypeCode(col.DataType) = TypeCode.Boolean Then
                    ' Only columns still on the DataColumn default of DBNull are changed; an
                    ' explicit default such as True is kept. Example: three boolean columns, one
                    ' defaulting to True, return 2.
                    If col.DefaultValue Is DBNull.Value Then
                        ' New rows then get this Boolean instead of DBNull in those columns.
                        col.DefaultValue = DftValIfIsDBNull
                        intResult += 1
                    Else
                    End If
                End If
            Next
            Return intResult
        Catch ex As Exception
            Call DisplayError(ex)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Creates DataTable definition base on given arguments
    ''' </summary>
    <ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Overloads Shared Function CreateDataTableDfn(ByVal objColNameColTypeOrNameArr() As Object, _
                                                        Optional ByVal strPrimKeyColNames As String = "", _
                                                        Optional ByVal strTblName As String = "", _
                                                        Optional ByVal strAutoIncrementColName As String = "" _
                                                       ) As DataTable
        Dim dtResult As New DataTable
        Dim strColName As String
        Dim typObjVal As Object
        Dim typObj As Type
        Dim drColumn As DataColumn


        Try
            If Not String.IsNullOrEmpty(strTblName) Then dtResult.TableName = strTblName

            ' The array holds name/type pairs, e.g. {"ID", GetType(Integer), "Name",
            ' "System.String"} gives i = 0 and 2; with an odd length the last element is skipped
            ' because the loop stops at Length - 2.
            For i As Integer = 0 To objColNameColTypeOrNameArr.Length - 2 Step 2
                strColName = CStr(objColNameColTypeOrNameArr(i))
                typObjVal = objColNameColTypeOrNameArr(i + 1)
                If typObjVal.GetType Is GetType(String) Then
                    ' Type names are resolved by Type.GetType, so types outside the core library
                    ' need an assembly-qualified name.
                    typObj = Type.GetType(typObjVal.ToString)
                Else
                    ' Any element that is neither a String nor a Type throws here, and the method
                    ' returns Nothing.
                    typObj = CType(typObjVal, Type)
                End If
                drColumn = New DataColumn(strColName, typObj)
                dtResult.Columns.Add(drColumn)
            Next
            'AutoIncrement settings
            If Not String.IsNullOrEmpty(strAutoIncrementColName) Then
                ' An unknown column name yields Nothing, so the With block throws and the method
                ' returns Nothing.
                drColumn = dtResult.Columns(strAutoIncrementColName)
                With drColumn
                    .AutoIncrement = True
                    ' Seed and step of 1 number new rows 1, 2, 3 and so on.
                    .AutoIncrementSeed = 1
                    .AutoIncrementStep = 1
                End With
            End If
            'Primary key fields
            If Not String.IsNullOrEmpty(strPrimKeyColNames) Then
                Dim lstPrimKeyCols As New List(Of DataColumn)
                ' Commas and semicolons both separate names, e.g. "ID, Sub" becomes "ID;Sub" and
                ' then the trimmed names ID and Sub.
                For Each strPrimKeyColName As String In Replace(strPrimKeyColNames, ",", ";").Split(";"c)
                    lstPrimKeyCols.Add(dtResult.Columns(strPrimKeyColName.Trim))
                Next
                ' Setting the primary key also makes those columns unique and disallows DBNull in
                ' them.
                dtResult.PrimaryKey = lstPrimKeyCols.ToArray
            End If

            Return dtResult
        Catch ex As Exception
            Call DisplayError(ex)
            Return Nothing
        End Try
    End Function


#Region " Sub-Blocks Lists "
    ''' <summary>
    ''' Builds comma-separated lists of key values for SQL IN criteria, starting a new list once the
    ''' current one reaches the length limit.
    ''' </summary>
    Public Shared Function CreateDataTblPrimKeyCritBlockList(ByVal dt As DataTable, _
                                                             ByVal strPrimKeyFldName As String, _
                                                             ByVal intDBSysID As DBSysEnum, _
                                                             Optional ByVal strTblCrit As String = "", _
                                                             Optional ByVal intKeyValueSqlCritInListMaxLen As Integer = 500 _
                                                            ) As List(Of String)
        Dim drSel As DataRow() = Nothing
        Dim lstResult As New List(Of String)
        Dim strbCrit As New Text.StringBuilder
        Dim intRowCount, intRow As Integer
        Dim intColOrdinal As Integer
        Dim drCol As DataColumn
        Dim typCode As TypeCode
        Dim strWhere As String

        Try
            ' An unknown key column yields Nothing and the next line throws, so the method returns
            ' Nothing.
            drCol = dt.Columns(strPrimKeyFldName)
            intColOrdinal = drCol.Ordinal
            typCode = Type.GetTypeCode(drCol.DataType)

            ' An empty criterion selects every row; zero rows give an empty list.
            drSel = dt.Select(strTblCrit)
            intRowCount = drSel.Length
            For intRow = 0 To intRowCount - 1
                strWhere = ""
                Select Case typCode
                    ' Integer types are written bare by ToString; other types go through
                    ' CreateSQLWhereForm with the database system, which shapes them for that
                    ' system.
                    Case TypeCode.Int32
                        strWhere = drSel(intRow)(intColOrdinal).ToString()
                    Case TypeCode.Byte, TypeCode.Int16, _
                         TypeCode.UInt16, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64
                        strWhere = drSel(intRow)(intColOrdinal).ToString()
                    Case Else
                        strWhere = CreateSQLWhereForm(drSel(intRow)(intColOrdinal), intDBSysID, typCode)
                End Select
                strbCrit.Append(strWhere).Append(",")
                ' The limit is checked after appending, so a list can run past it by one value.
                ' Example: limit 10 and keys 1234, 5678, 9012: after 5678 the text "1234,5678,"
                ' has 10 characters and closes, then "9012" closes as the last row.
                If intRow = intRowCount - 1 OrElse strbCrit.Length >= intKeyValueSqlCritInListMaxLen Then
                    ' Drops the trailing comma before the list is stored.
                    strbCrit.Remove(strbCrit.Length - ",".Length, ",".Length)
                    lstResult.Add(strbCrit.ToString)
                    strbCrit.Clear()
                End If
            Next
            'Return string with table primary keyvalues
            Return lstResult
        Catch ex As Exception
            Call DisplayError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Extracts the (distinct) values of a field as blocks of value arrays
    ''' </summary>
    Public Shared Function CreateDataTblFldValuesBlockList(ByVal dt As DataTable, _
                                                           ByVal strFldName As String, _
                                                           Optional ByVal blnGetDistinctValues As Boolean = True, _
                                                           Optional ByVal strTblCrit As String = "", _
                                                           Optional ByVal intMaxValesPerBlock As Integer = 100, _
                                                           Optional ByVal intMaxLenStringPerBlock As Integer = 500, _
                                                           Optional ByVal strStringValSepChar As String = "," _
                                                          ) As List(Of Object())
        Dim drSel As DataRow() = Nothing
        Dim lstFldValuesResult As New List(Of Object)
        Dim strbCrit As New Text.StringBuilder
        Dim lstResults As New List(Of Object())
        Dim intRowCount, intRow As Integer
        Dim intFldValuesPerBlockCount As Integer = 0
        Dim intColOrdinal As Integer
        Dim dtTblFld As DataTable = Nothing
        Dim drCol As DataColumn


        Try
            ' Without a criterion the caller's table is used directly; it is only read, never
            ' changed.
            If String.IsNullOrEmpty(strTblCrit) Then
                dtTblFld = dt
            Else
                dtTblFld = dt.Clone
                ' CopyToDataTable throws when no row matches, so an empty selection makes the
                ' method return Nothing.
                dtTblFld = dt.Select(strTblCrit).CopyToDataTable
            End If

            ' AndAlso binds tighter than OrElse, so the distinct step is skipped when the field is
            ' the table's only key column or when distinct values are not asked for.
            If dtTblFld.PrimaryKey.Length = 1 AndAlso dtTblFld.PrimaryKey.Contains(dtTblFld.Columns(strFldName)) _
                    OrElse Not blnGetDistinctValues _
                    Then
            Else
                ' The distinct table holds only this field's column.
                dtTblFld = GetDataTableDistinctRows(dtTblFld, {strFldName})
            End If
            drCol = dtTblFld.Columns(strFldName)
            intColOrdinal = drCol.Ordinal

            drSel = dtTblFld.Select
            intRowCount = drSel.Length
            intFldValuesPerBlockCount = 0
            For intRow = 0 To intRowCount - 1
                Dim strFldValue As String = ""

                intFldValuesPerBlockCount += 1
                ' The raw value goes into the block; its text is built only to measure the block
                ' length.
                lstFldValuesResult.Add(drSel(intRow)(intColOrdinal))
                strFldValue = drSel(intRow)(intColOrdinal).ToString
                strbCrit.Append(strFldValue).Append(strStringValSepChar)

                ' A block closes on the last row, at the length limit or at the count limit.
                ' Example: with the defaults, 250 one-digit values need 200 characters per
                ' hundred, so the count limit closes blocks of 100, 100 and 50.
                If intRow = intRowCount - 1 OrElse Not strbCrit.Length < intMaxLenStringPerBlock OrElse Not intFldValuesPerBlockCount < intMaxValesPerBlock Then
                    Dim objFldValuesSubBlockArr() As Object = Nothing
                    ' The array is sized to the values gathered, so every block array is full.
                    ReDim objFldValuesSubBlockArr(lstFldValuesResult.Count - 1)
                    lstFldValuesResult.CopyTo(objFldValuesSubBlockArr)
                    lstResults.Add(objFldValuesSubBlockArr)
                    lstFldValuesResult.Clear()
                    strbCrit.Clear()
                    intFldValuesPerBlockCount = 0
                End If
            Next
            Return lstResults
        Catch ex As Exception
            Call DisplayError(ex)
            Return Nothing
        End Try
    End Function
#End Region

#Region " Blob - store "

#End Region


#Region " Enumerations "
    ''' <summary>
    ''' The values are not sequential, and ErrorOccured is 0, the value of an unset variable of this
    ''' type.
    ''' </summary>
    Public Enum CnnOpenRetEnum
        WasOpenYet = 1
        Opened = 3
        ErrorOccured = 0
    End Enum

    ''' <summary>
    ''' Lists relevant DBSystems for this class
    ''' </summary>
    Public Enum DBSysEnum
        NotImplemented = -1
        NotDefined = 0
        MSAccess = 1
        MSSQLServer = 2
        MySQL = 3
    End Enum

    Public Enum ValueToTextConvertModeEnum
        ToString = 1
        ToSqlWhereExpr_Access = 2
        ToSqlWhereExpr_SqlServer = 3
    End Enum

    Public Enum PrimKeyFldValueGenModeEnum
        NotDefined = 0
        DBAutoVal = 1
        MaxPlusX = 2
        MinMinusX = 3
        ValueGiven = 4
        ''' <summary>
        ''' The negative of ValueGiven.
        ''' </summary>
        ValueGivenByOne2OneMaster = -4
        NewGuid = 5
        NewString = 6
        ''' <summary>
        ''' An alias with the same value 4 as ValueGiven, so converting 4 back to a name may give
        ''' either.
        ''' </summary>
        ManualValue = ValueGiven
    End Enum

    Public Enum SetDataTableColumDftValModeEnum
        DontSet = 0
        TryEvalDBColumnExpr = 1
        SetDBColulumnExprToExtendedProp = 2
        TryEvalDBColumnExprAndSetExpToExtendedProp = 3
    End Enum

    Public Enum GetRecOnDataRowFldListValuesRetModeEnum
        DataTable = 1
        FldValOfFirstFoundRec = 2
    End Enum

    Public Enum DataTableGetByEnum
        DataReaderLoad = 1
        DataAdapterFill = 2
    End Enum

    Public Enum DataActionEnum
        NoAction = 0
        Insert = 1
        Update = 2
        Delete = 3
        ''' <summary>
        ''' The only negative action code.
        ''' </summary>
        ReceiverRecordOnPrimKeyNotExists = -1
    End Enum

    ''' <summary>
    ''' Without explicit values the members are numbered 0 to 3 in order.
    ''' </summary>
    <ComVisible(False)> _
    Public Enum DataRowChangedColumnValuesRetModeEnum
        ColumnNameOnly
        ColNameOriginalValue
        ColNameCurrentValue
        ColNameOriginalAndCurrentValue
    End Enum

    Public Enum sqlANDorOREnum
        sqlAND = 1
        sqlOR = 2
    End Enum

#End Region

End Class
