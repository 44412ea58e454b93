#Region "Imports"

Imports System
Imports System.Globalization
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.Text
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Windows.Forms


#End Region 'Imports

#Region "clsDataSQLTools"


#Region "Constants"

#End Region  'Constants

Partial Public Class clsDataSQLTools

#Region "Classenvariablen, private"

#End Region 'Classenvariablen members (private)

#Region "Eigenschaften (private)"

#End Region 'Eigenschaften (private)

#Region " Eigenschaften (public)"

#End Region 'Eigenschaften (public)

#Region "Methods (public)"

	''' --------------------------------------------------------------------------------
	''' <summary>
	''' Collects all constraints of a dataset in a list of Constraint.
	''' </summary>
	''' <param name="ds">Das DataSet von dem die Constraints in die Liste zu übertragen sind.</param>
	''' <returns>Liste der Constraints.</returns>
	''' --------------------------------------------------------------------------------
	<ComVisible(False)> _
	Public Shared Function GetConstraintsFromDataSet(ByVal ds As DataSet) As List(Of Constraint)
		' The list holds the same constraint objects, still attached to their tables. A
		' DataSet without tables gives an empty list.
		Dim csList As New List(Of Constraint)

		For Each dt As DataTable In ds.Tables
			For Each c As Constraint In dt.Constraints
				csList.Add(c)
			Next
		Next

		Return csList
	End Function

	''' --------------------------------------------------------------------------------
	''' <summary>
	''' Entfernt Constraints aus einem Dataset und übergibt die Liste der entfernten Constraints.
	'''Separat für ForeignKeys und Uniques. Ein PrimKey wird in beiden Fällen ignoriert (diieser wird NICHT entfernt).
	''' </summary>
	''' <param name="ds">Das DataSet aus dem die Constraints zu entfernen sind.</param>
	''' <param name="blnRemoveForeignKeys">
	''' ( Die Vorgabe ist True )
	''' True: Alle FKs werden entfernt (außer ein in derselben Klausel angegebener Fld ist einem bestehenden PrimKey zugeordnet).
	''' False: Die FKs werden NICHT entfern.
	''' </param>
	''' <param name="blnRemoveUniques">
	''' ( Die Vorgabe ist False )
	''' True: Alle Uniques werden entfernt (außer ein in derselben Klausel angegebener
	'''   Fld ist einem bestehenden PrimKey zugeordnet).
	''' False: Die Uniques werden NICHT entfern.
	''' </param>
	''' <returns>Liste der Constraints oder Nothing (nicht Empty).</returns>
	''' --------------------------------------------------------------------------------
	<ComVisible(False)> _
	Public Shared Function RemoveConstraintsFromDataSet(ByVal ds As DataSet, Optional ByVal blnRemoveForeignKeys As Boolean = True, Optional ByVal blnRemoveUniques As Boolean = False) As List(Of Constraint)
		Try
			Dim csList As New List(Of Constraint), iNumRemoved As Integer
			Dim fkcsList As New List(Of Constraint), unicsList As New List(Of Constraint)

			' Constraints are first collected into lists and removed only afterwards, so no
			' ConstraintCollection is changed while it is being enumerated.
			For Each dt As DataTable In ds.Tables
				For Each c As Constraint In dt.Constraints
					' The match is on the exact type, so a subclass of either constraint type
					' is neither collected nor removed.
					Select Case c.GetType
						Case GetType(ForeignKeyConstraint)
							fkcsList.Add(c)
						Case GetType(UniqueConstraint)
							unicsList.Add(c)
					End Select
				Next
			Next

			' Foreign keys are removed before uniques because a unique constraint that a
			' foreign key still depends on cannot be removed from its table.
			If blnRemoveForeignKeys Then
				For Each cs As ForeignKeyConstraint In fkcsList
					ds.Tables(cs.Table.TableName).Constraints.Remove(cs)
					iNumRemoved += 1
					csList.Add(cs)
				Next
			End If

			If blnRemoveUniques Then
				For Each cs As UniqueConstraint In unicsList
					' The primary key is kept even when uniques are removed.
					If cs.IsPrimaryKey Then Continue For
					ds.Tables(cs.Table.TableName).Constraints.Remove(cs)
					iNumRemoved += 1
					csList.Add(cs)
				Next
			End If

			Return csList
		Catch ex As Exception
			clsErrHandler.DisplayError(ex)
			' On error the result is Nothing, not an empty list.
			Return Nothing
		End Try
	End Function

	''' --------------------------------------------------------------------------------
	''' <summary>
	''' Fügt Constraints (in einer übergebenen Liste von Constraints)
	''' zu Tabellen in einem Dataset hinzu.
	''' Wenn m Constraints übergeben werden, wird jeder einzelne zu der im ConstraintName
	''' (Eigenschaft) definierten Tabelle hinzugefügt. Wenn eine Tabelle gar nicht im Dataset
	''' vorhanden ist, wird der Constraint nicht hinzugefügt und injede Liste der persistent
	''' nicht hinzugefügten Constraints eingetragen. Derartige persistent nicht hinzugefügte
	''' Constraints werden nach Vergleich mit der Liste der nicht hinzufügbaren Constraints
	''' übergeben.
	''' </summary>
	''' <param name="csList">Liste der Constraints oder Nothing</param>
	''' <param name="blnDisplayErrorOnEachProblem">
	''' ( Die Vorgabe ist True )
	''' False: Keine Fehleranzeige bei der Verarbeitung. Fehlerhafte Constraint-
	'''   angeben werden in strRet nach der Verarbeitung angegeben.
	''' True: Die Fehler, die bei dem Hinzufügen der Constraints zum Dataset auftreten,
	'''   werden jeweils sofort angezeigt.
	''' </param>
	''' <param name="blnNoErrorIfTblNotInDataSet">
	''' (Die Vorgabe ist True.)
	''' False: Es wir eine Exception ausgelöset, wenn die Tabelle, in die ein Constraint
	'''   übernommen werden soll, noch nicht vorhanden ist.
	''' True: Wenn die Tabelle, in die ein Constraint übernommen werden soll, noch nicht vorhanden ist,
	'''   wird darin kein Fehler gesehen (soll danach auf eine andere Weise sichergestellt werden,
	'''   daß die Tabelle im DataSet vorhanden ist).
	''' </param>
	''' <param name="strRet_ErrMsg">Die Liste der fehlgeschlagenen Constraint-Hinzufügungen als textliste.</param>
	''' <returns>Liste der nicht hinzufügbaren Constraints oder Nothing (!nicht Empty).</returns>
	''' --------------------------------------------------------------------------------
	<ComVisible(False)> _
	Public Shared Function AddContraintsToDataSet(ByVal ds As DataSet, _
												  ByVal csList As List(Of Constraint), _
												  Optional ByVal blnDisplayErrorOnEachProblem As Boolean = True, _
												  Optional ByVal blnNoErrorIfTblNotInDataSet As Boolean = True, _
												  Optional ByRef strRet_ErrMsg As String = "" _
												  ) As List(Of Constraint)
		Try
			Dim csTypeList As New List(Of Type), cTyp As Type
			Dim iNumAdded As Integer, csNotAdded As New List(Of Constraint), dt As DataTable = Nothing
			Dim strTblName As String = ""

			'Zuerst die Uniques und Pkeys
			'Dann die ForeignKeys
			csTypeList.Add(GetType(UniqueConstraint))
			csTypeList.Add(GetType(ForeignKeyConstraint))

			For Each cTyp In csTypeList
				For Each c As Constraint In csList
					If c.GetType Is cTyp Then
						Try
							' The target table is found by the name of the constraint's own
							' table, so the DataSet must hold a table of that name.
							strTblName = c.Table.TableName

							dt = ds.Tables(strTblName)
							If Not dt Is Nothing Then
								dt.Constraints.Add(c)
								iNumAdded += 1
							Else
								If blnNoErrorIfTblNotInDataSet Then
									' With the flag set, a constraint whose table is missing
									' is skipped silently: it is neither added nor listed in
									' the returned list or in strRet_ErrMsg.
									Continue For
								Else
									' Thrown into the inner Catch, so the constraint is listed
									' as not added and the loop goes on with the next one.
									Throw New Exception("Tabelle " & strTblName & " ist nicht im DataSet vorhanden")
								End If
							End If
						Catch ex As Exception
							csNotAdded.Add(c)
							Dim strAllText As String = "Der Constraint " & c.ConstraintName & " kann nicht hinzugefügt werden! (" & ex.GetType.FullName & " / " & ex.Message & ")"
							If cTyp Is GetType(ForeignKeyConstraint) Then
								With CType(c, ForeignKeyConstraint)
									strAllText &= vbCrLf _
										& "Table: " & .Table.TableName & "; " _
										& "Columns: " & clsString.ListToValueListString(DataColumnArrToColumnNamesList(.Columns), ";") & "; " _
										& "RelatedTable: " & .RelatedTable.TableName & "; " _
										& "RelatedColumns: " & clsString.ListToValueListString(DataColumnArrToColumnNamesList(.RelatedColumns), ";") _
										& ""
								End With
							Else
								With CType(c, UniqueConstraint)
									strAllText &= vbCrLf _
										& "IsPrimKey:" & .IsPrimaryKey.ToString & "; " _
										& "Columns:" & clsString.ListToValueListString(DataColumnArrToColumnNamesList(.Columns), ";") _
										& ""
								End With
							End If
							' Messages are appended to whatever strRet_ErrMsg already holds;
							' pass an empty string to get only this call's failures.
							strRet_ErrMsg &= strAllText & vbCrLf & vbCrLf
							If blnDisplayErrorOnEachProblem Then clsErrHandler.DisplayError(ex, strAllText)
						End Try
					End If
				Next
			Next

			Return csNotAdded
		Catch ex As Exception
			clsErrHandler.DisplayError(ex)
			' On error the result is Nothing, not an empty list.
			Return Nothing
		End Try
	End Function

	''' --------------------------------------------------------------------------------
	''' <summary>
	''' Übergibt eine Liste aller Datensätze einer Kindtabelle, die von einer Selektion
	''' in einer Elterntabelle abhängt.
	''' </summary>
	''' <param name="cnn">Verbindung zu DB.</param>
	''' <param name="dt_Parent">Enthält die bisher zur Elterntabelle geladenen Datensätze.</param>
	''' <param name="strParentFldName">PrimaryKey-Fldname der Elterntabelle.</param>
	''' <param name="strChildTblName">Name der Kindtabelle.</param>
	''' <param name="strChildFldName">Fldname in der Kindtabelle, der mit dem strParentFldName
	''' verknüpft ist.</param>
	''' <param name="strParentTblCrit">(Die Vorgabe ist "".)</param>
	''' <param name="strChildTblCrit">(Die Vorgabe ist "".)</param>
	''' <param name="strChildTblOrderBy">(Die Vorgabe ist "".)</param>
	''' <param name="strTblFldNameSelect">(Die Vorgabe ist "*".)</param>
	''' <returns>Datatable mit den Kindtabellendatensätzen oder Nothing</returns>
	''' --------------------------------------------------------------------------------
	<ComVisible(False)> _
	Public Shared Function GetChildTblDataOnParentTblData(ByVal cnn As DbConnection, _
														  ByVal dt_Parent As DataTable, _
														  ByVal strParentFldName As String, _
														  ByVal strChildTblName As String, _
														  ByVal strChildFldName As String, _
														  Optional ByVal strParentTblCrit As String = "", _
														  Optional ByVal strChildTblCrit As String = "", _
														  Optional ByVal strChildTblOrderBy As String = "", _
														  Optional ByVal strTblFldNameSelect As String = "*" _
														  ) As DataTable
		'Stellt aus übergebenen Daten eine Liste der in einer Kindtabelle passenden Daten zusammen.
		'Es sind also alle Ds in der Kindtbl anzugeben, die von der Selektion in der Elterentabelle
		'abhängig sind.
		Dim strSQL As String = "", strSQLWhere As String = ""
		Dim dt_child As DataTable = Nothing
		Dim dra_Parent As DataRow() = Nothing
		Dim icount As Int32
		Dim sb As New StringBuilder
		Dim listOfChildFldValueLists As New List(Of String)
		Dim intCnnWasOpenedBeforeCallingThisProc As CnnOpenRetEnum

		Try
			Dim iFieldTypeCode As TypeCode
			Dim iParentFldOrdinal As Integer
			Dim icFieldOrdinal As Integer

			Try
				' An unknown column name makes Columns(...) return Nothing, and .Ordinal then
				' throws; this is turned into a Nothing result.
				iParentFldOrdinal = dt_Parent.Columns(strParentFldName).Ordinal
			Catch ex As Exception
				Return Nothing
			End Try

			' The parent key's type code decides below whether values enter the IN list as
			' plain text or through CreateSQLWhereForm.
			iFieldTypeCode = Type.GetTypeCode(dt_Parent.Columns(iParentFldOrdinal).DataType)

			strSQL = "SELECT " & strTblFldNameSelect & _
				" FROM " & strChildTblName

			intCnnWasOpenedBeforeCallingThisProc = OpenCnn(cnn)

			dt_child = clsDataSQLTools.GetDataTable(cnn, strSQL, , , strChildTblName, blnGetShemaOnly:=True)

			Try
				icFieldOrdinal = dt_child.Columns(strChildFldName).Ordinal
			Catch ex As Exception
				clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, intCnnWasOpenedBeforeCallingThisProc, False)
				Return Nothing
			End Try

			' An empty criterion selects every row of dt_Parent.
			dra_Parent = dt_Parent.Select(strParentTblCrit)
			icount = dra_Parent.Length

			Dim dbSys As DBSysEnum = GetDBSystemIDFromConnectionType(cnn)

			'------------------------------------------------------------------------------
			'Liste der zu sucheden Werte im Feld der Kindtabelle vorbereiten.
			For i As Int32 = 0 To icount - 1

				Dim strTempParentFldValueAsSQLListItem As String = ""

				Select Case iFieldTypeCode
					' Integer keys go into the IN list unquoted, e.g. 5, 7, 12 becomes
					' "5,7,12". Every other type is formatted by CreateSQLWhereForm for the
					' database system found above.
					Case TypeCode.Int32
						strTempParentFldValueAsSQLListItem = dra_Parent(i).Item(iParentFldOrdinal).ToString
					Case TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64
						strTempParentFldValueAsSQLListItem = dra_Parent(i).Item(iParentFldOrdinal).ToString()
					Case Else
						strTempParentFldValueAsSQLListItem = CreateSQLWhereForm(dra_Parent(i).Item(iParentFldOrdinal), dbSys, iFieldTypeCode)
				End Select

				' Every value is followed by a comma, so a finished batch always ends with
				' one, which is cut off before the batch is stored.
				sb.Append(strTempParentFldValueAsSQLListItem).Append(",")

				Dim iParentFldValueListMaxLen As Integer = 0
				Select Case dbSys
					Case DBSysEnum.MSSQLServer
						iParentFldValueListMaxLen = 1000
					Case Else
						iParentFldValueListMaxLen = 500
				End Select

				If _
						i = icount - 1 OrElse _
						sb.Length >= iParentFldValueListMaxLen _
						Then

					sb.Remove(sb.Length - ",".Length, ",".Length)
					listOfChildFldValueLists.Add(sb.ToString)
					sb.Clear()
				End If
			Next

			'------------------------------------------------------------------------------
			'Zurückgelieferte Kindtabellendaten zusammenstellen.
			Dim dt_tempChild As DataTable = dt_child.Clone
			Dim strSQLSelect As String = "SELECT " & strTblFldNameSelect & " FROM " & strChildTblName

			' One query per stored batch. Each result goes into the empty clone and is then
			' merged into dt_child.
			For Each tmpFldValuesList As String In listOfChildFldValueLists
				strSQLWhere = strChildFldName & " IN (" & tmpFldValuesList & ")"
				If Not String.IsNullOrEmpty(strChildTblCrit) Then
					strSQLWhere = clsDataSQLTools.AppendSQLCrit(strSQLWhere, strChildTblCrit)
				End If
				strSQL = strSQLSelect & " WHERE " & strSQLWhere
				If Not String.IsNullOrEmpty(strChildTblOrderBy) Then strSQL &= " ORDER BY " & strChildTblOrderBy

				clsDataSQLTools.GetDataTableByReader(cnn, strSQL, , , strChildTblName, dt_tempChild)
				dt_child.Merge(dt_tempChild)
				' Cleared after each merge so the rows of one batch are not merged again with
				' the next batch.
				dt_tempChild.Clear()
			Next

			' Passes on the state returned by OpenCnn above.
			clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, intCnnWasOpenedBeforeCallingThisProc, False)
			Return dt_child
		Catch ex As Exception
			clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, intCnnWasOpenedBeforeCallingThisProc, False)
			clsErrHandler.DisplayError(ex)
			Return Nothing
		End Try
	End Function

	''' --------------------------------------------------------------------------------
	''' <summary>
	''' Entfern eine Datentabelle aus der rel. Hierarchie des übergeordneten DataSets.
	''' </summary>
	''' --------------------------------------------------------------------------------
	<ComVisible(False)> _
	Public Shared Function RemoveTableFromDataSet(ByVal dt As DataTable) As Boolean
		Dim ds As DataSet = Nothing

		Try
			ds = dt.DataSet
			' A table that belongs to no DataSet counts as removed.
			If ds Is Nothing Then Return True
			' DataTableCollection.Remove throws while the table still takes part in relations
			' or foreign keys. In that case the Catch strips them and tries once more.
			ds.Tables.Remove(dt)
			Return True
		Catch ex As Exception
			Try
				RemoveTableRelationsAndFKConstraintsFromDataSet(dt)
				ds.Tables.Remove(dt)
				Return True
			Catch exEx As Exception
				clsErrHandler.DisplayError(exEx)
				Return False
			End Try
		End Try
	End Function

	''' --------------------------------------------------------------------------------
	''' <summary>
	''' Entfernt von einer Datatable sowohl die zugeordneten rel. Childtables bzw.
	''' rel. ParentTables wie auch zugehörige ForeignKey-Constraints.
	''' </summary>
	''' <param name="dt">Die zu bearbeitende Datatable.</param>
	''' <returns>Anzahl der entfernten rel. ParentTables, Childtables und FKConstraints.</returns>
	''' --------------------------------------------------------------------------------
	<ComVisible(False)> _
	Public Shared Function RemoveTableRelationsAndFKConstraintsFromDataSet(ByVal dt As DataTable) As Integer
		Dim ds As DataSet = Nothing, iNumRemovals As Integer = 0

		Try
			'DataRelations und Constraints entfernen!
			ds = dt.DataSet
			If ds Is Nothing Then Return 0

			' Runs backwards so that removing an entry does not shift the entries still to be
			' visited. Only foreign keys held by dt itself are removed here.
			For i As Integer = dt.Constraints.Count - 1 To 0 Step -1
				Dim cs As Constraint = dt.Constraints(i)
				If TypeOf cs Is ForeignKeyConstraint Then
					dt.Constraints.Remove(cs)
					iNumRemovals += 1
				End If
			Next

			' Relations where dt is parent or child are removed; each removal adds one to the
			' returned count. -1 means an error was shown.
			For i As Integer = ds.Relations.Count - 1 To 0 Step -1
				Dim rel As DataRelation = ds.Relations.Item(i)

				If rel.ParentTable Is dt Then
					ds.Relations.Remove(rel)
					iNumRemovals += 1
				ElseIf rel.ChildTable Is dt Then
					ds.Relations.Remove(rel)
					iNumRemovals += 1
				End If

			Next

			Return iNumRemovals
		Catch ex As Exception
			clsErrHandler.DisplayError(ex)
			Return -1
		End Try
	End Function

	''' --------------------------------------------------------------------------------
	''' <summary>
	''' Ersetzt Feldinhalte aus der dt.Row in einem Text (bei klass. SQL-Statements)
	''' </summary>
	''' <param name="strText">Der Text aus dem und in den die Feldwerte aus dt usetzt werden.</param>
	''' <param name="dr">Die datatable in der die Felder abegelegt sind.</param>
	''' <param name="strFldEnclStartStr">Der Start der Fld-Ersetzungs-Marker.</param>
	''' <param name="strFldEnclEndStr">Das Ende der Fld-Ersetzungs-Marker.</param>
	''' <param name="intValueToTextConvertModeEnum">Die Methode gemäß der Inhalte aus den Flds in Text umgewandelt werden.</param>
	''' <returns>Text mit gesetzten Flds oder Nothing.</returns>
	''' --------------------------------------------------------------------------------
	<ComVisible(False)> _
	Public Shared Function ParseTextOnDataRowFields(ByVal strText As String, ByVal dr As DataRow, _
													Optional ByVal strFldEnclStartStr As String = "[$", _
													Optional ByVal strFldEnclEndStr As String = "$]", _
													Optional intValueToTextConvertModeEnum As ValueToTextConvertModeEnum = clsDataSQLTools.ValueToTextConvertModeEnum.ToString, _
													Optional ByVal ci As System.Globalization.CultureInfo = Nothing _
													) As String
		Try
			If ci Is Nothing Then ci = System.Globalization.CultureInfo.InvariantCulture

			Dim dt As DataTable = dr.Table

			For Each dc As DataColumn In dt.Columns
				Dim strFieldEncl As String = strFldEnclStartStr & dc.ColumnName & strFldEnclEndStr
				' Marker search is case-insensitive, and so is the replacement below. Columns
				' without a marker in the text are not converted at all.
				If strText.IndexOf(strFieldEncl, StringComparison.OrdinalIgnoreCase) < 0 Then
					'Wenn der zu ersetzende Markierungstext gar nicht vorhanden ist: überspringen.
					Continue For
				End If

				Dim strTempFieldText As String = ""

				Select Case intValueToTextConvertModeEnum
					Case ValueToTextConvertModeEnum.ToString
						' With the invariant culture by default, a decimal 1.5 becomes "1.5"
						' whatever the user's locale. DBNull becomes an empty string.
						strTempFieldText = Convert.ToString(dr.Item(dc.Ordinal), ci)
					Case ValueToTextConvertModeEnum.ToSqlWhereExpr_Access, ValueToTextConvertModeEnum.ToSqlWhereExpr_SqlServer
						' Any other mode leaves the text empty, and the marker is removed.
						strTempFieldText = _
							CreateSQLWhereForm( _
							dr.Item(dc.Ordinal), _
							If(intValueToTextConvertModeEnum = ValueToTextConvertModeEnum.ToSqlWhereExpr_SqlServer, DBSysEnum.MSSQLServer, DBSysEnum.MSAccess), _
							Type.GetTypeCode(dc.DataType))
				End Select

				'Fields into the text
				strText = Replace(strText, strFieldEncl, strTempFieldText, , , CompareMethod.Text)
			Next

			Return strText
		Catch ex As Exception
			MsgBox(ex.Message & vbNewLine & ex.Source)
			Return Nothing
		End Try
	End Function

	''' --------------------------------------------------------------------------------
	''' <summary>
	''' Ändert den "DataType" einer Value auf einen anderen Typ.
	''' </summary>
	''' <param name="objValue">Das Objekt, das in einen anderen Typ umzuwandeln ist.</param>
	''' <param name="ToType">Der neue Typ des Objekts.</param>
	''' <param name="ci">Die Datumsform für die Umwandlung, z. Bsp. System.Globalization.CultureInfo.CurrentCulture.</param>
	''' <param name="blnPreserveNothing">(Die Vorgabe ist True.)
	''' Wenn True, wird Nothing (bei Vorgabe) als Nothing zurückgegeben.
	''' Wenn False, wird Nothing (bei Vorgabe) in das durch strNewTypeName beschriebene Objekt umgewandelt und zurückgegeben.</param>
	''' <param name="blnPreserveDBNull">True: DbNull wird als DbNull erhalten zurückgegeben - unabhängig vom Ziel-Type als DbNull zurückgegeben. Ist die Eingangs-Value DBNull ist Nothing nicht El "Preserve".
	''' False: DbNULL wird in den objRetOnError-Wei umgewandelt und zurückgegeben.</param>
	''' <param name="objRetOnError">(Die Vorgabe ist Nothing.)
	''' Der Wert, der bei Umwandlungsproblemen zurückzugeben ist.</param>
	''' <returns>Den umgewandelten Wert oder objRetOnError (bzw. wenn nicht angegeben: Nothing).</returns>
	''' --------------------------------------------------------------------------------
	<ComVisible(False)> _
	Public Shared Function ChangeValueType(ByVal objValue As Object, ToType As Type, _
										   Optional ByVal ci As CultureInfo = Nothing, _
										   Optional ByVal blnPreserveNothing As Boolean = True, _
										   Optional ByVal blnPreserveDBNull As Boolean = True, _
										   Optional ByVal objRetOnError As Object = Nothing _
										   ) As Object
		Try
			If ci Is Nothing Then ci = CultureInfo.InvariantCulture

			' The Nothing check comes before the DBNull check. With blnPreserveNothing False,
			' converting Nothing to a value type throws, and objRetOnError is returned.
			If blnPreserveNothing AndAlso objValue Is Nothing Then
				Return Nothing
			End If

			If blnPreserveDBNull AndAlso objValue Is DBNull.Value Then
				Return DBNull.Value
			End If

			' Any conversion failure, including DBNull when it is not preserved, is shown and
			' answered with objRetOnError.
			Return System.Convert.ChangeType(objValue, ToType, ci)
		Catch ex As Exception
			clsErrHandler.DisplayError(ex)
			Return objRetOnError
		End Try
	End Function

	''' --------------------------------------------------------------------------------
	''' <summary>
	''' Ändert den "DataType" einer Value auf einen anderen Typ.
	''' </summary>
	''' <param name="objValue">Das Objekt, das in einen anderen Typ umzuwandeln ist.</param>
	''' <param name="strTypeName">Den Typennamen, in den das Objekt umzuwandeln ist.</param>
	''' <returns>Den umgewandelten Wert oder strRetOnError (bzw. wenn nicht angegeben: Nothing).</returns>
	''' --------------------------------------------------------------------------------
	<ComVisible(False)> _
	Public Shared Function ChangeValueType(ByVal objValue As Object, ByVal strTypeName As String, _
										   Optional ByVal ci As CultureInfo = Nothing, _
										   Optional ByVal blnPreserveNothing As Boolean = True, _
										   Optional ByVal blnPreserveDBNull As Boolean = True, _
										   Optional ByVal objRetOnError As Object = Nothing _
										   ) As Object
		' Type.GetType needs a resolvable name such as "System.Int32". A name it cannot
		' resolve yields Nothing, the conversion then fails, and objRetOnError is returned.
		Return clsDataSQLTools.ChangeValueType(objValue, Type.GetType(strTypeName), ci, blnPreserveNothing, blnPreserveDBNull, objRetOnError)
	End Function

	''' --------------------------------------------------------------------------------
	''' <summary>
	''' Fügt Kriterien zusammen (strCritExist + strCritToAdd) zu einem Kriterium.
	''' Wird eine (bzw. beide) Kriterium mit einem SQL-Schlüsselwort begonnen,
	''' wird dieses berücksichtigt und beibehalten.
	''' </summary>
	''' <param name="strCritExist">Das bereits vorhandene Kriterium oder ""; max. 254 Zeichen.</param>
	''' <param name="strCritToAdd">Das hinzzufügende Kriterium oder ""; max. 254 Zeichen.</param>
	''' <param name="useAND_OR">(Die Vorgabe ist "AND".)
	''' True: AND wird verwendet,
	''' False: OR wird verwendet.</param>
	''' <param name="blnUseBrackets">(Die Vorgabe ist True.)
	''' True: Die Kriterien werden in Klammern zusammengefügt.
	''' False: Die Kriterien werden nicht geklammert.</param>
	''' <param name="blnOnlyIfThisIsTrue">(Die Vorgabe ist True.)
	''' Wenn True, wird ein Kriterium zugefügt, sonst nicht.
	''' Dadurch kann die Funktionalität der Funktion als eine "AppendSQLCritOnlyIf" benutzt werden.</param>
	''' --------------------------------------------------------------------------------
	<ComVisible(False)> _
	<System.Diagnostics.DebuggerStepThrough()> _
	Public Shared Function AppendSQLCrit(ByVal strCritExist As String, ByVal strCritToAdd As String, _
										 Optional ByVal useAND_OR As sqlANDorOREnum = sqlANDorOREnum.sqlAND, _
										 Optional ByVal blnUseBrackets As Boolean = True, _
										 Optional ByVal blnOnlyIfThisIsTrue As Boolean = True _
										 ) As String
		Dim strRet As String = "", strLogOp As String = ""

		Try
			' With blnOnlyIfThisIsTrue False, the existing criterion is returned as given.
			If Not blnOnlyIfThisIsTrue Then
				strRet = strCritExist
				Return strRet
			End If

			' If either side is empty, the other side is returned unchanged and without
			' brackets.
			If String.IsNullOrEmpty(strCritExist) Then
				strRet = strCritToAdd
				Return strRet
			End If

			If String.IsNullOrEmpty(strCritToAdd) Then
				strRet = strCritExist
				Return strRet
			End If

			' Example: "A=1" and "B=2" give "(A=1) AND (B=2)"; without brackets they give "A=1
			' AND B=2".
			If blnUseBrackets Then
				strCritExist = "(" & Trim(strCritExist) & ")"
				strCritToAdd = "(" & Trim(strCritToAdd) & ")"
			End If

			Select Case useAND_OR
				Case sqlANDorOREnum.sqlAND
					strLogOp = " AND "
				Case sqlANDorOREnum.sqlOR
					strLogOp = " OR "
			End Select

			strRet = strCritExist & strLogOp & strCritToAdd

			Return strRet
		Catch ex As Exception
			clsErrHandler.DisplayError(ex)
			' Callers get this marker text instead of a criterion when combining fails.
			Return "$ERROR$"
		End Try
	End Function

	''' --------------------------------------------------------------------------------
	''' <summary>
	''' Eigenschaft AllowDBNull für alle Flds des in dt egebenen table setzen.
	''' </summary>
	''' <param name="dt">Das DataTable-Obj, in dem die Flds v"on alleDBNull zu betreffen sind.</param>
	''' <param name="blnAllow">(Die Vorgabe ist True.)
	''' True: Setzt DbNull nzulässig.
	''' False: Setzt DbNull nicht zulässig.</param>
	''' <param name="strFldNameExceptionList">(Die Vorgabe ist Nothing.)
	''' In dieser List aufgefühte FldNamen sind von der Änderung auszunehmen.
	''' Die Namen sind entweder ohne Punkte (".") oder Anführungszeichen oder ohne Punkte
	''' aber mit Anführungszeichen gemäß ihrem Gebrauch im SQL einzugeben.
	''' </param>
	''' --------------------------------------------------------------------------------
	<ComVisible(False)> _
	Public Sub SetAllowDBNullOnTblFlds(ByVal dt As DataTable, _
									   Optional ByVal blnAllow As Boolean = True, _
									   Optional ByVal strFldNameExceptionList As List(Of String) = Nothing _
									   )
		Try
			If strFldNameExceptionList Is Nothing Then strFldNameExceptionList = New List(Of String)

			For Each c As DataColumn In dt.Columns
				' Exception names are matched by exact, case-sensitive column name.
				If Not strFldNameExceptionList.Contains(c.ColumnName) Then
					' Setting False on a column that already holds nulls throws. Columns
					' handled before that point keep the new setting.
					c.AllowDBNull = blnAllow
				End If
			Next
		Catch ex As Exception
			clsErrHandler.DisplayError(ex)
		End Try
	End Sub

	''' --------------------------------------------------------------------------------
	''' <summary>
	''' Eigenschaften AutoIncrement und IncrementSeed für das einzige PrimaryKey-Feld
	''' setzen.
	''' Ist das PK in der Entity enthalten, ist es mit den angegebenen Werten als
	''' autoincremental zu setzen und der Seed- und Step-Wert einzutragen und der Zähler
	''' zu starten.
	''' Ist das Fld in der Entity nicht enthalten, wird es nicht als autoincrement
	''' gewertet (z. Bsp. in M:M-tabellen die i. d. R. zwei Fremdschlüsselfelder als PK
	''' haben und deswegen nicht PK-autoincrement sein können).
	''' </summary>
	''' <param name="dt">Das DataTable-Obj, in dem die Flds v"on alleDBNull zu betreffen sind.</param>
	''' <param name="intAutoIncrementSeed">(Die Vorgabe ist 1.)
	''' Der Ausgangswert für die autoincrement-Zählung.</param>
	''' <param name="intAutoIncrementStep">(Die Vorgabe ist 1.)
	''' Die Schrittweite für die autoincrement-Zählung.</param>
	''' <remarks>Übergibt das PK-Data-Column-Obj.</remarks>
	''' --------------------------------------------------------------------------------
	<ComVisible(False)> _
	Public Function SetAutoIncrementOnTblPrimKeyFld(ByVal dt As DataTable, _
													Optional ByVal intAutoIncrementSeed As Integer = 1, _
													Optional ByVal intAutoIncrementStep As Integer = 1 _
													) As DataColumn
		Dim strPKFieldName As String = ""
		Dim dc As DataColumn = Nothing

		Try
			Dim dcPKArr() As DataColumn = dt.PrimaryKey
			' Only a single-column primary key is handled; with no key or a composite key,
			' Nothing is returned.
			If dcPKArr.Length = 1 Then
				strPKFieldName = dt.PrimaryKey(0).ColumnName
				dc = dt.Columns(strPKFieldName)

				' Seed and step are applied only to a column already marked AutoIncrement;
				' AutoIncrement itself is never switched on here.
				If dc.AutoIncrement Then
					dc.AutoIncrementSeed = intAutoIncrementSeed
					dc.AutoIncrementStep = intAutoIncrementStep
				End If
			End If

			Return dc
		Catch ex As Exception
			clsErrHandler.DisplayError(ex)
			Return Nothing
		End Try
	End Function

	''' --------------------------------------------------------------------------------
	''' <summary>
	''' Übergibt die maximal (v"om in Chars) darzustellende Anzahl von Chars,
	''' die aus der Form des Datentyps einer datatable Feldes abgeleitet abgelesen
	''' werden kann. Das Format kann in der Form an c.Caption übergeben werden.
	''' Wurden kein Format und keine MaxLength definiert, wird -1 übergeben.
	''' </summary>
	''' <param name="c">Die DataColumn für die die Länge abzulesen ist.</param>
	''' <param name="intRetIfDataTypeIsObject">(Die Vorgabe ist -1.)
	''' Der Wert, der übergeben werden soll, wenn der DataType des angegebenen Feldes "Object"
	''' ist.</param>
	''' <returns>Max. Länge der Daten in Chars oder intRetIfDataTypeIsObject, wenn der Datentyp
	''' es nicht hergibt bzw. -1 bei einem Fehler.</returns>
	''' --------------------------------------------------------------------------------
	<ComVisible(False)> _
	<System.Diagnostics.DebuggerStepThrough()> _
	Public Shared Function GetDataColumnDataTypeMaxStringLength(ByRef c As DataColumn, _
																Optional ByVal intRetIfDataTypeIsObject As Integer = -1 _
																) As Integer
		Try
			Dim iChars As Integer

			Select Case Type.GetTypeCode(c.DataType)
				Case TypeCode.String
					' For strings this is MaxLength, which is -1 when no limit was set.
					iChars = c.MaxLength
				Case TypeCode.Int32
					' Uses the minimum value so that the minus sign is counted: "-2147483648"
					' has 11 characters.
					iChars = Int32.MinValue.ToString.Length 'Um negatives Vorzeichen
				Case TypeCode.Int16
					' "-32768" has 6 characters.
					iChars = Int16.MinValue.ToString.Length 'Um negatives Vorzeichen
				Case TypeCode.Int64
					' "-9223372036854775808" has 20 characters.
					iChars = Int64.MinValue.ToString.Length 'Um negatives Vorzeichen
				Case TypeCode.SByte
					' "-128" has 4 characters.
					iChars = SByte.MinValue.ToString.Length 'Um negatives Vorzeichen
				Case TypeCode.Byte
					iChars = Byte.MaxValue.ToString.Length
				Case TypeCode.UInt32
					iChars = UInt32.MaxValue.ToString.Length
				Case TypeCode.UInt16
					iChars = UInt16.MaxValue.ToString.Length
				Case TypeCode.UInt64
					iChars = UInt64.MaxValue.ToString.Length
				Case TypeCode.Boolean
					iChars = 4
				Case TypeCode.DateTime
					iChars = 33
				Case TypeCode.Decimal
					iChars = 30
				Case TypeCode.Double
					iChars = 24
				Case TypeCode.Single
					iChars = 15
				Case TypeCode.Object
					' A Guid in the hyphenated form has 32 hex digits and 4 hyphens, which
					' makes 36 characters.
					If c.DataType.FullName = "System.Guid" Then
						iChars = 36
					Else
						iChars = intRetIfDataTypeIsObject
					End If
				Case Else
					iChars = intRetIfDataTypeIsObject
			End Select

			Return iChars
		Catch ex As Exception
			clsErrHandler.DisplayError(ex)
			Return -1
		End Try
	End Function

#End Region 'Methods (public)

#Region "Methods (shared)"
#End Region 'Methods (shared)

#Region "Methoden-Member (Klasse) (private, shared)"
#End Region  'Methoden-Member (Klasse) (private, shared)

End Class

#End Region  '#Region "clsDataSQLTools"
