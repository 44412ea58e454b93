' Shows a pick list in a grid and hands back the value of one configured column from the chosen
' row, or a list of such values when several rows may be selected. The caller sets the mode and
' its source, either a DataTable through SetDataByDataTable or a connection plus SQLSelect, and
' the return column and optional default value, then calls ShowForm, which loads the list and
' displays the form. Rows flow from a DataTable through one DataView and one BindingSource into
' the grid. Text typed in the search box becomes a filter that either narrows that BindingSource
' or, in search-input mode, re-runs the query. OK, double-click and Enter store RetVal and set
' DialogResult, while Cancel and Escape put RetValOnCancel back.
#Region "Imports"

Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Collections.Generic

Imports TeldaRix.clsEnums

#End Region

Public Class frmGetValueFromDialog

#Region "Global declarations"

    ''' <summary>
    ''' Values 1, 2 and 4 pick where the rows come from; ShowForm, FilterValueList and
    ''' CreateValueListDataSource each branch on the one stored in _CreateValueListMode.
    ''' </summary>
    Public Enum GetValueFromDialogCreateValueListModeEnum
        FromSqlOnFormLoad = 1
        FromSqlOnSearchInput = 2
        DataTableGiven = 4
    End Enum

    ''' <summary>
    ''' Source table: set by SetDataByDataTable, or replaced by a fresh query result each time
    ''' CreateValueListDataSource runs in the SQL modes.
    ''' </summary>
    Private _dt As System.Data.DataTable = Nothing
    ''' <summary>
    ''' Created on the first load only; later loads swap just its Table, so _bs keeps the same view
    ''' object.
    ''' </summary>
    Private _dv As System.Data.DataView = Nothing
    ''' <summary>
    ''' One binding source for the form's lifetime; it holds the filter and sort and is the grid's
    ''' DataSource.
    ''' </summary>
    Private _bs As New BindingSource

    Private _CreateValueListMode As GetValueFromDialogCreateValueListModeEnum
    Private _RetValue As Object
    ''' <summary>
    ''' RetVal is reset to this on Cancel, on Escape and at every list load, so a dialog closed
    ''' without confirming hands this value back.
    ''' </summary>
    Private _RetValOnCancel As Object
    Private _RetDataGridViewRow As DataGridViewRow
    ''' <summary>
    ''' RetDataGridViewRowList returns this same instance, so a reference the caller keeps sees it
    ''' cleared and refilled on the next multi-select confirmation.
    ''' </summary>
    Private _RetDataGridViewRowList As New List(Of DataGridViewRow)
    Private _DftVal As Object

    Private _RetValColIdxOrName As String
    Private _DialogInfoText As String
    Private _WindowTitle As String = ""
    Private _InvisibleColList As String

    Private _cnnStr As String
    Private _cnn As System.Data.Common.DbConnection
    Private _SQLSelect As String
    Private _ShowFormMode As ShowFormMode
    Private _DftSort As String = ""
    ''' <summary>
    ''' True while a first-letter row search runs; KeyDown starts no new search until it is False
    ''' again.
    ''' </summary>
    Private _IsSearchingRow As Boolean = False

#End Region

#Region "Properties"

    Public Property CreateValueListMode() As GetValueFromDialogCreateValueListModeEnum
        Set(value As GetValueFromDialogCreateValueListModeEnum)
            _CreateValueListMode = value
        End Set
        Get
            Return _CreateValueListMode
        End Get
    End Property

    Public Property RetVal() As Object
        Set(value As Object)
            _RetValue = value
        End Set
        Get
            Return _RetValue
        End Get
    End Property

    Public Property RetValOnCancel() As Object
        Set(value As Object)
            _RetValOnCancel = value
        End Set
        Get
            Return _RetValOnCancel
        End Get
    End Property

    Public ReadOnly Property RetDataGridViewRow() As DataGridViewRow
        Get
            Return _RetDataGridViewRow
        End Get
    End Property

    Public ReadOnly Property RetDataGridViewRowList() As List(Of DataGridViewRow)
        Get
            Return _RetDataGridViewRowList
        End Get
    End Property

    Public Property DftVal() As Object
        Set(value As Object)
            _DftVal = value
        End Set
        Get
            Return _DftVal
        End Get
    End Property

    ''' <summary>
    ''' Text that IsNumeric accepts is read as a column index, any other text as a column name: "2"
    ''' means the third grid column, "Id" the column named Id. SetRetVal and SetValueListDftVal both
    ''' resolve it this way.
    ''' </summary>
    Public Property RetValColIdxOrName() As String
        Set(value As String)
            _RetValColIdxOrName = value
        End Set
        Get
            Return _RetValColIdxOrName
        End Get
    End Property

    Public Property DialogInfoText() As String
        Set(value As String)
            _DialogInfoText = value
            lblDialogInfoText.Text = _DialogInfoText
        End Set
        Get
            Return _DialogInfoText
        End Get
    End Property

    Public Property WindowTitle() As String
        Set(value As String)
            _WindowTitle = value
            Me.Text = _WindowTitle
        End Set
        Get
            Return _WindowTitle
        End Get
    End Property

    Public Property InvisibleColList() As String
        Set(value As String)
            _InvisibleColList = value
        End Set
        Get
            Return _InvisibleColList
        End Get
    End Property

    Public Property MultiSelect() As Boolean
        Set(value As Boolean)
            ' The grid's own MultiSelect is the stored value; SetRetVal reads it to choose between
            ' a single value and a List(Of Object) in RetVal.
            dgvValueList.MultiSelect = value
            lblMultiSelectInfo.Visible = value
        End Set
        Get
            Return dgvValueList.MultiSelect
        End Get
    End Property

    Public Property cnnStr() As String
        Set(value As String)
            ' Setting this replaces _cnn with a new OleDbConnection, so between cnnStr and cnn the
            ' one set last decides which connection the SQL modes use.
            _cnnStr = value
            _cnn = New System.Data.OleDb.OleDbConnection
            _cnn.ConnectionString = _cnnStr
        End Set
        Get
            Return _cnnStr
        End Get
    End Property

    Public Property cnn() As System.Data.Common.DbConnection
        Set(value As System.Data.Common.DbConnection)
            _cnn = value
        End Set
        Get
            Return _cnn
        End Get
    End Property

    Public Property SQLSelect() As String
        Set(value As String)
            ' Leading and trailing spaces, CR, LF and tabs are cut before the text is nested in
            ' the derived table built by CreateValueListDataSource; assigning Nothing throws on
            ' Trim.
            _SQLSelect = value.Trim(New Char() {" "c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab})
        End Set
        Get
            Return _SQLSelect
        End Get
    End Property

    Public Property ShowFormMode() As ShowFormMode
        Set(value As ShowFormMode)
            _ShowFormMode = value
        End Set
        Get
            Return _ShowFormMode
        End Get
    End Property

    Public Property DftSort() As String
        Set(value As String)
            ' Every call of CreateValueListDataSource passes an empty sort, so this is the sort
            ' each load applies; an empty text sets no sort.
            _DftSort = value
        End Set
        Get
            Return _DftSort
        End Get
    End Property

    Public ReadOnly Property WindowHandle() As Integer
        Get
            ' Reading Handle creates the window handle if the form has none yet.
            Return Me.Handle
        End Get
    End Property

#End Region

#Region "Methods"


    ''' <summary>
    ''' macht das externe füllen einer value-list mgl.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Sub SetDataByDataTable(dt As System.Data.DataTable)
        ' The mode is switched here as well, so a later CreateValueListMode assignment overrides
        ' the given table.
        _dt = dt
        _CreateValueListMode = GetValueFromDialogCreateValueListModeEnum.DataTableGiven
    End Sub

    ''' <summary>
    ''' The list is loaded before the form is shown, so mode, source, return column, default value
    ''' and hidden columns must already be set. Search-input mode starts with the filter 1=2, which
    ''' matches no row, so the grid stays empty until a search is entered. Returns the window
    ''' handle, or -1 after the error is shown.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)>
    Public Function ShowForm() As Long
        Try
            Select Case _CreateValueListMode
                Case GetValueFromDialogCreateValueListModeEnum.DataTableGiven, GetValueFromDialogCreateValueListModeEnum.FromSqlOnFormLoad
                    CreateValueListDataSource("", "")
                Case GetValueFromDialogCreateValueListModeEnum.FromSqlOnSearchInput
                    CreateValueListDataSource("1=2", "")
            End Select

            ' In modal mode the minimize and maximize boxes are removed from the caption bar.
            If _ShowFormMode = clsEnums.ShowFormMode.showDialog Then
                Me.MinimizeBox = False
                Me.MaximizeBox = False
            End If

            clsToolsDiv.ShowForm(Me, ShowFormMode)
            Return Me.Handle
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' For a given table only the BindingSource filter changes; in the SQL modes the query is run
    ''' again with the filter as WHERE clause. Either way the grid is rebound, and the hidden
    ''' columns, the default-row position and the cancel return value are applied again after each
    ''' load.
    ''' </summary>
    Private Sub CreateValueListDataSource(Optional ByVal strFilter As String = "",
                                          Optional ByVal strSort As String = "")

        Dim strSQL As String

        If _CreateValueListMode = GetValueFromDialogCreateValueListModeEnum.DataTableGiven Then
            If (_dt Is Nothing) OrElse (_dt.Columns.Count = 0) Then
                Throw New Exception("Es wurde noch keine Datentabelle übergeben bzw. die Tabelle hat keine Spalten!")
            End If
            _bs.Filter = strFilter
        Else
            ' The configured query becomes a derived table, so the WHERE clause can refer to its
            ' output columns. Example: SQLSelect "SELECT Id, Name FROM Customer" with filter "Name
            ' LIKE 'Ber*'" gives "SELECT * FROM (SELECT Id, Name FROM Customer) AS A WHERE Name
            ' LIKE 'Ber%'".
            strSQL = "SELECT * FROM (" & _SQLSelect & ") AS A"

            If strFilter.Length > 0 Then
                ' Every * in the filter, inside literals too, becomes the SQL wildcard %; the
                ' table-mode BindingSource filter keeps * unchanged.
                strFilter = Replace(strFilter, "*", "%")
                strSQL = strSQL & " WHERE " & strFilter
            End If
            ' Named, since the DataView below takes a new table only when it has a name.
            _dt = clsDataSQLTools.GetDataTableByReader(cnn, strSQL, strTableName:="A")
        End If

        If _dv Is Nothing Then
            _dv = New DataView(_dt)
        Else
            _dv.Table = _dt
        End If

        _bs.DataSource = _dv

        'Sort-Kriterum anwenden
        If strSort.Length = 0 Then strSort = _DftSort

        If strSort.Length > 0 Then
            _bs.Sort = strSort
        End If

        dgvValueList.DataSource = _bs

        '------
        SetInvisibleColums()

        'DftVal einstellen
        SetValueListDftVal()

        'ev. sicherstellen, dass bei Cancel wirklich kein Wert zurückgegeben wird (leicht doppelt gemoppelt)
        RetVal = RetValOnCancel
    End Sub

    ''' <summary>
    ''' blendet Spalten als unsichtbar
    ''' </summary>
    Private Sub SetInvisibleColums()
        Dim arrInvisibleCols As String()
        Dim intColCount As Integer
        Dim intVisibleColCount As Integer
        Dim strInvisibleCol As String

        '----- unsichtbare Spalten vorbereiten
        If Not String.IsNullOrEmpty(_InvisibleColList) Then
            ' Commas and semicolons both separate entries, so "0, Name;3" hides column 0, the
            ' column named Name and column 3. Each entry is trimmed; an entry matching no column,
            ' or numeric text that Integer.Parse rejects such as "1.5", throws and is skipped.
            arrInvisibleCols = Split(_InvisibleColList.Replace(",", ";"), ";")

            For intColCount = 0 To arrInvisibleCols.GetUpperBound(0) Step 1
                strInvisibleCol = arrInvisibleCols(intColCount).Trim
                Try
                    If IsNumeric(strInvisibleCol) Then
                        dgvValueList.Columns(Integer.Parse(strInvisibleCol)).Visible = False
                    Else
                        dgvValueList.Columns(strInvisibleCol).Visible = False
                    End If
                Catch ex As Exception
                    'do nothing
                End Try
            Next intColCount
        End If
        '----- unsichtbare Spalten vorbereiten -- ENDE

        '-----
        For Each Col As DataGridViewColumn In dgvValueList.Columns
            If Col.Visible Then
                intVisibleColCount = intVisibleColCount + 1
            End If
        Next

        'size nach fill nur, wenn keine andere Priorität bestimmt ist!
        If intVisibleColCount = 1 Then
            ' With exactly one visible column, that column alone is widened to fill the grid.
            Dim firstVisibleColIdx As Integer = clsDataGrid.GetFirstVisibleColumnIdx(dgvValueList)
            clsDataGrid.SetColumnWidthToDgvControlWidth(dgvValueList, firstVisibleColIdx)
        Else
            ' With no visible column or several, every column is sized to its content.
            dgvValueList.AutoResizeColumns()
        End If
    End Sub

    ''' <summary>
    ''' Moves the binding source to the first row whose return column equals DftVal, so the grid
    ''' opens on the default row; an empty or Nothing DftVal leaves the position unchanged.
    ''' </summary>
    Private Sub SetValueListDftVal()
        Dim ValColIdx As Integer = -1
        Dim ValColName As String = ""
        Dim CurrentCol As DataGridViewColumn

        Try
            'DftVal einstellen
            If (_DftVal Is Nothing) OrElse (_DftVal.ToString() = "") Then
                Exit Sub
            End If

            If IsNumeric(_RetValColIdxOrName) Then
                ValColIdx = Integer.Parse(_RetValColIdxOrName)
            Else
                ' A name that no column has gives Nothing here, and reading Index then throws into
                ' the outer handler, which shows the error.
                ValColIdx = dgvValueList.Columns(_RetValColIdxOrName).Index
            End If

            ' A negative index from the text, such as "-1", skips the preselection.
            If ValColIdx < 0 Then
                Exit Sub
            End If

            CurrentCol = dgvValueList.Columns(ValColIdx)
            ValColName = CurrentCol.Name

            Try
                Dim intFoundRowIdx As Integer
                ' The grid column's Name is passed as the property to search, so it must also name
                ' a field of the bound view; if Find throws, the message below is shown and the
                ' position stays.
                intFoundRowIdx = _bs.Find(ValColName, _DftVal)
                If intFoundRowIdx >= 0 Then
                    _bs.Position = intFoundRowIdx
                End If
            Catch ex As Exception
                MsgBox("Suche nach dem übergebenen Default-Value fehlgeschlagen!")
            End Try
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        SetRetVal()
    End Sub

    Private Sub dgvValueList_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvValueList.CellDoubleClick
        ' Header clicks report row index -1 and confirm nothing.
        If e.RowIndex < 0 Then
            Exit Sub
        Else
            SetRetVal()
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        RetVal = _RetValOnCancel
        ' Setting DialogResult closes the form when it was shown modally.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub dgvValueList_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvValueList.KeyDown
        Select Case e.KeyCode
            ' Enter and Escape are consumed so the grid does not also act on them, for example by
            ' moving down a row on Enter.
            Case Keys.Enter, Keys.Return
                e.SuppressKeyPress = True
                e.Handled = True
                btnOK_Click(Nothing, Nothing)
            Case Keys.Escape
                e.SuppressKeyPress = True
                e.Handled = True
                btnCancel_Click(Nothing, Nothing)
            Case Else
                'allow search by starting char
                If _IsSearchingRow = False Then
                    If e.KeyCode >= Keys.A AndAlso e.KeyCode <= Keys.Z Then
                        ' Keys.A to Keys.Z carry the codes of the capital letters, so Chr gives
                        ' "A" to "Z"; the comparison in the search ignores case.
                        GotoRowThatStartWithChar(Chr(e.KeyCode))
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Selects the next row whose first visible column starts with the letter, searching below the
    ''' current row and wrapping to the top once. Example: current row 3 of 10 and letter M; rows 4
    ''' to 9 are checked, a second pass then scans from row 0, and a match at row 1 is selected.
    ''' </summary>
    Private Sub GotoRowThatStartWithChar(strStartChr As String)
        Try
            Try
                Dim intColIdx As Integer
                Dim intNextStartRowIdx As Integer
                Dim dgvrow As DataGridViewRow
                Dim blnSearchSuccess As Boolean = False
                Dim intSearchSequenceCount As Integer = 1
                _IsSearchingRow = True

                ' Exit Sub here still runs the Finally block, so the flag is cleared.
                If dgvValueList.CurrentRow Is Nothing Then Exit Sub

                'First visible column
                intColIdx = clsDataGrid.GetFirstVisibleColumnIdx(Me.dgvValueList)

                'Next possible Index to start search at
                intNextStartRowIdx = dgvValueList.CurrentRow.Index + 1
                dgvrow = Nothing

                Do
                    For i As Integer = intNextStartRowIdx To dgvValueList.Rows.Count - 1 Step 1
                        ' A cell whose Value is Nothing throws on ToString and ends the search in
                        ' the error display.
                        If dgvValueList.Rows(i).Cells(intColIdx).Value.ToString.StartsWith(strStartChr, StringComparison.OrdinalIgnoreCase) Then
                            blnSearchSuccess = True
                            clsDataGrid.SelectSpecificRow(Me.dgvValueList, i, dgvrow)
                            Exit For
                        End If
                    Next

                    ' The search stops after a hit, after the second pass, or when the first pass
                    ' already began at row 1, since then only the current row 0 was left out.
                    If blnSearchSuccess OrElse intNextStartRowIdx = 1 OrElse intSearchSequenceCount = 2 Then
                        Exit Do
                    Else
                        intNextStartRowIdx = 0
                        intSearchSequenceCount = intSearchSequenceCount + 1
                    End If
                Loop Until intSearchSequenceCount > 2
            Catch ex As Exception
                clsErrHandler.DisplayError(ex)
            End Try
        Finally
            _IsSearchingRow = False
        End Try
    End Sub

    ''' <summary>
    ''' Stores the confirmed choice and sets DialogResult OK; with no selected row it only asks for
    ''' a selection and the form stays open.
    ''' </summary>
    Private Sub SetRetVal()
        Dim colIdx As Integer

        Try
            ' SelectedRows counts only rows selected as a whole; a single selected cell does not
            ' count.
            If dgvValueList.SelectedRows.Count <= 0 Then
                MsgBox("Bitte markieren Sie zunächst eine Datenzeile für Ihre Auswahl!")
                Exit Sub
            End If

            If IsNumeric(Me._RetValColIdxOrName) Then
                colIdx = Integer.Parse(Me._RetValColIdxOrName)
            Else
                colIdx = dgvValueList.Columns(Me._RetValColIdxOrName).Index
            End If

            If dgvValueList.Rows.Count > 0 Then
                If Not dgvValueList.MultiSelect Then
                    ' Single select: RetVal is the return-column cell of the selected row, and the
                    ' current row object is kept as RetDataGridViewRow.
                    RetVal = dgvValueList.SelectedRows(0).Cells(colIdx).Value
                    _RetDataGridViewRow = dgvValueList.CurrentRow
                Else
                    ' Multi-select: RetVal becomes a List(Of Object) with one value per selected
                    ' row, in SelectedRows order, so callers must handle a list here.
                    Dim retValList As New List(Of Object)
                    Dim dgvr As DataGridViewRow
                    ' The row list holds this confirmation's rows only.
                    _RetDataGridViewRowList.Clear()
                    For Each dgvr In dgvValueList.SelectedRows
                        retValList.Add(dgvr.Cells(colIdx).Value)
                        _RetDataGridViewRowList.Add(dgvr)
                    Next
                    RetVal = retValList
                End If
                Me.DialogResult = DialogResult.OK
            Else
                RetVal = _RetValOnCancel
                _RetDataGridViewRow = Nothing
                Me.DialogResult = DialogResult.Cancel
            End If
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a search criterion by mode. For a given table, empty, "*", "%" and "$RESET$" all
    ''' clear the BindingSource filter, and any other text is used as the filter expression
    ''' unchanged. In search-input mode the same four inputs become 1=2, an empty list, and any
    ''' other text re-runs the query with it as WHERE clause.
    ''' </summary>
    Public Sub FilterValueList(strSQLWhere As String)
        Try
            Select Case _CreateValueListMode
                Case GetValueFromDialogCreateValueListModeEnum.DataTableGiven
                    If (Not String.IsNullOrEmpty(strSQLWhere)) AndAlso strSQLWhere <> "*" AndAlso strSQLWhere <> "%" Then
                        'make nothing = last filter set before
                    Else
                        strSQLWhere = ""
                    End If

                    ' A Nothing input has already become "" above, so ToUpper cannot fail here.
                    If strSQLWhere.ToUpper() = "$RESET$" Then
                        strSQLWhere = ""
                    End If

                    _bs.Filter = strSQLWhere

                Case GetValueFromDialogCreateValueListModeEnum.FromSqlOnFormLoad
                    ' Filters only the rows loaded at start, without a new query. "$RESET$" clears
                    ' the filter, as for a given table.
                    If strSQLWhere.ToUpper() = "$RESET$" Then
                        strSQLWhere = ""
                    End If

                    _bs.Filter = strSQLWhere

                Case GetValueFromDialogCreateValueListModeEnum.FromSqlOnSearchInput
                    If (Not String.IsNullOrEmpty(strSQLWhere)) AndAlso strSQLWhere <> "*" AndAlso strSQLWhere <> "%" Then
                        'same here
                    Else
                        strSQLWhere = "1=2"
                    End If

                    If strSQLWhere.ToUpper() = "$RESET$" Then
                        strSQLWhere = "1=2"
                    End If

                    ' Re-querying also rebinds the grid, reapplies hidden columns and the default
                    ' row, and resets RetVal to the cancel value.
                    CreateValueListDataSource(strSQLWhere, "")
            End Select
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the search text into a filter over every visible column whose value type matches that
    ''' of the first visible column. Empty, "*" or "$RESET$" input, an unsupported column type or
    ''' any error returns "$RESET$", which FilterValueList turns into no filter or an empty list, by
    ''' mode.
    ''' </summary>
    Private Function CreateFilterCrit(strSearchValInput As String) As String
        Dim strFilterCrit As String = ""

        Try
            'für erste sichtbare Spalte den Vergleichstext erstellen
            Dim col As DataGridViewColumn
            Dim ColType As Type = Nothing
            Dim strBooleanFilter As String = ""

            'Like-Suche nur für string
            If strSearchValInput.Length = 0 OrElse strSearchValInput = "*" OrElse strSearchValInput.ToUpper = "$RESET$" Then
                'Filter zurücksetzen
                strFilterCrit = "$RESET$"
            Else
                col = dgvValueList.Columns(clsDataGrid.GetFirstVisibleColumnIdx(dgvValueList))
                'spaltentyp für sichtbare spalten feststellen
                ColType = col.ValueType
                'muss im Visual Studio über das Aktionsmenü des DataGridViews angelegt worden sein!

                'Anführungszeichen hinzufügen
                Select Case ColType
                    Case Is = GetType(String)
                        ' Text columns get a prefix match: "*" is appended to the input before
                        ' CreateSQLText, and CreateValueListDataSource turns it into % for SQL.
                        strFilterCrit = " LIKE " & clsDataSQLTools.CreateSQLText(strSearchValInput & "*", "NULL")
                    Case Is = GetType(Int16), GetType(Int32), GetType(Int64)
                        strFilterCrit = " = " & clsDataSQLTools.CreateSQLNo(strSearchValInput)
                    Case Is = GetType(UInt16), GetType(UInt32), GetType(UInt64)
                        strFilterCrit = " = " & clsDataSQLTools.CreateSQLNo(strSearchValInput)
                    Case Is = GetType(Double), GetType(Single), GetType(Decimal)
                        strFilterCrit = " = " & clsDataSQLTools.CreateSQLNo(strSearchValInput)
                    Case Is = GetType(DateTime)
                        strFilterCrit = " = " & clsDataSQLTools.CreateSQLDate(strSearchValInput, clsDataSQLTools.GetDBSystemIDFromConnectionType(_cnn), "NULL")
                    Case Else
                        MsgBox("Datentyp der Spalte " & col.Name & " kann nicht gesucht werden.")
                        strFilterCrit = "$RESET$"
                End Select
            End If

            'bei Fehler
            If strFilterCrit = "$RESET$" Then
                Return "$RESET$"
            End If

            ' Example: visible text columns Name and City give " OR Name LIKE … OR City LIKE …",
            ' which starts with " OR " and is passed to CutString with the left mode before it is
            ' returned. Columns are referenced by their grid column Name.
            For Each col In dgvValueList.Columns
                If col.Visible Then
                    If col.ValueType Is ColType Then
                        strBooleanFilter = strBooleanFilter & " OR " & col.Name & strFilterCrit
                    End If
                End If
            Next

            strBooleanFilter = clsString.CutString(strBooleanFilter, " OR ", clsEnums.CutStringLeftRightEnum.CutStringLeft)

            Return strBooleanFilter
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return "$RESET$"
        End Try
    End Function

    ''' <summary>
    ''' Runs once the search box has passed validation, when focus leaves it, and applies the
    ''' resulting criterion to the list.
    ''' </summary>
    Private Sub txtSearchEntry_1_Validated(sender As Object, e As EventArgs) Handles txtSearchEntry_1.Validated
        Dim strSearchValInput As String = ""
        Dim strFilterCrit As String = ""
        Try
            strSearchValInput = Me.txtSearchEntry_1.Text
            strFilterCrit = CreateFilterCrit(strSearchValInput)
            FilterValueList(strFilterCrit)
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
        End Try
    End Sub

    Private Sub txtSearchEntry_1_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSearchEntry_1.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            e.Handled = True
            ' Moving focus to the next control validates the search box, so Enter applies the
            ' filter through Validated; the key itself is swallowed.
            Me.SelectNextControl(Me.ActiveControl, True, True, False, True)
        End If
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        clsDataGrid.ApplyDefaultCellStyle(dgvValueList, clsDataGrid.DataGridViewCellStyleEnum.Standard)
        ' Rows are made 1.3 times the template height, so 20 becomes 26; the product is converted
        ' back to Integer.
        dgvValueList.RowTemplate.Height = dgvValueList.RowTemplate.Height * 1.3
    End Sub

    Private Sub frmGetValueFromDialog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Hiding and sizing run again once the form is on screen, so the single-column stretch
        ' uses the grid's displayed width.
        SetInvisibleColums()
    End Sub

#End Region

End Class
