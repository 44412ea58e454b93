' A form that shows tabular data in a read-only grid, with a record count, clipboard copy and
' export to XML or CSV files. Data arrives in one of two ways. Either a caller sets Cnn and
' SQLSelect and calls ShowDataGrid, which runs the query and passes the result on, or a caller
' hands a table or view straight to SetDataGridDataSource. Both paths end in
' SetDataGridDataSource, which stores the table in _dt, binds the grid and shows the form. The
' exports read _dt, so a source has to be set before they can write anything.
Imports System.Runtime.InteropServices

''' <summary>
''' ComClass exposes the public members to COM clients, except SetDataGridDataSource, which is
''' marked ComVisible(False).
''' </summary>
<ComClass()> _
Public Class frmDataViewer
#Region "Objekte, Variablen, Konstante, Enumerationen .........."
    Private _cmd As System.Data.Common.DbCommand = Nothing
    ''' <summary>
    ''' The table that both exports read. It stays Nothing until a source is set.
    ''' </summary>
    Private _dt As System.Data.DataTable = Nothing
    Private _TextInWindowTitle As String = ""
#End Region
#Region "Properties .........................................."

    Public Property TextInWindowTitle() As String
        Get
            Return _TextInWindowTitle

        End Get
        Set(ByVal value As String)
            _TextInWindowTitle = value
            ' Setting the property also changes the window caption at once.
            Me.Text = _TextInWindowTitle
        End Set
    End Property


    ''' <summary>
    ''' The connection that ShowDataGrid queries. It must be set before that call.
    ''' </summary>
    Public Property Cnn() As System.Data.Common.DbConnection

    Private _SQLSelect As String
    Public Property SQLSelect() As String
        Get
            Return _SQLSelect
        End Get
        Set(ByVal value As String)
            ' Strips spaces, CR, LF and tabs at both ends. Then a leading keyword in any case is
            ' rewritten as upper-case SELECT, so " select * from t" plus a line break becomes
            ' "SELECT * from t".
            value = value.Trim({" "c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab})
            If value.StartsWith("SELECT", StringComparison.OrdinalIgnoreCase) Then
                value = "SELECT" & value.Substring(6)
            End If
            _SQLSelect = value
        End Set
    End Property


    ReadOnly Property WindowHandle() As Integer
        Get
            Return CType(Me.Handle, Integer)
        End Get
    End Property
#End Region
#Region "Public Functions ...................................."

    ''' <summary>
    ''' Füllt oder ersetzt die Data-Source des DataGrids ohne Anzeige, dann kann der Form mit weiteren Parametern manipuliert werden
    ''' </summary>
    ''' <param name="objDataSource">Datentabelle</param>
    ''' <param name="intShowForm">Zeigt die Form an oder lässt einen Vorhandenen im Hintergrund stehen</param>

    <ComVisible(False)> _
    Public Sub SetDataGridDataSource(ByVal objDataSource As Object, Optional ByVal intShowForm As clsEnums.ShowFormMode = clsEnums.ShowFormMode.dontShow)
        Try
            ' Every new source also replaces _dt, so the XML and CSV exports write what the grid
            ' shows. ShowDataGrid passes _dt itself, which is kept.
            If (_dt Is Nothing) OrElse (objDataSource IsNot _dt) Then

                _dt = New DataTable

                ' A DataTable, also a typed subclass, or a DataView's table. Any other source leaves
                ' _dt as an empty new table.
                If TypeOf objDataSource Is DataTable Then
                    _dt = CType(objDataSource, DataTable)
                ElseIf objDataSource.GetType Is GetType(DataView) Then
                    Dim dv As DataView = CType(objDataSource, DataView)
                    ' The exports then write the view's whole underlying table, not just the rows
                    ' its filter or sort shows.
                    _dt = dv.Table
                End If


            End If

            ' The grid binds to the object as passed, so a DataView keeps its filter and sort on
            ' screen.
            dgv1.DataSource = objDataSource
            ' RowCount meldet keine Änderung, daher liest die Bindung die Satzanzahl hier neu.
            lblRecCountShow.DataBindings("Text").ReadValue()
            ' Whether the form becomes visible depends on the mode. This method defaults to
            ' dontShow, while ShowDataGrid defaults to show.
            clsToolsDiv.ShowForm(Me, intShowForm)


        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
        End Try

    End Sub

    Public Sub ShowDataGrid(Optional ByVal intShowForm As clsEnums.ShowFormMode = clsEnums.ShowFormMode.show)
        Try
            _cmd = _Cnn.CreateCommand
            _cmd.CommandText = _SQLSelect
            ' Runs SQLSelect on Cnn and replaces _dt with the result before the grid is bound.
            _dt = clsDataSQLTools.GetDataTable(Cnn, _SQLSelect, "", "", "Rec", Nothing, Nothing, Nothing, False, False, False, Nothing, False, False)
            SetDataGridDataSource(_dt, intShowForm)
            ' Per-column auto-sizing runs only for results of up to 1000 rows. It measures the
            ' displayed cells, with 50 and 300 passed as its width arguments.
            If _dt.Rows.Count <= 1000 Then
                clsDataGrid.AutoResizeColumsOnMinMaxWidth(dgv1, DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader, 50, 300)
            End If

        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
        End Try
    End Sub

    <ComVisible(True)> _
    Public Sub AutoSizeDataGridColums(Optional ByVal intSizeMode As clsEnums.AutoSizeDataGridColumsEnum = clsEnums.AutoSizeDataGridColumsEnum.AllCells)
        ' A plain numeric cast, so the values of the project enum must match those of
        ' DataGridViewAutoSizeColumnsMode.
        dgv1.AutoSizeColumnsMode = CType(intSizeMode, DataGridViewAutoSizeColumnsMode)
        dgv1.AutoSize = True
        dgv1.AllowUserToResizeColumns = True
    End Sub


    <ComVisible(True)> _
    Public Sub ExportDataAsXML()
        Dim strPfadUndDateiname As String = ""
        Try
            Dim DFD As New clsFileDialogs
            ' The suggested file name is "Export-" followed by the current time as
            ' yyyyMMdd-HHmmss.
            strPfadUndDateiname = DFD.SaveFileFromDialog("", "XML-Datei speichern unter....", "Export-" & clsDateTime.FormatDateTimeIXLARO(Now, "yyyyMMdd-HHmmss", ""), "*.xml-Datei|*.xml", "xml", True, "")
            If strPfadUndDateiname <> "" Then
                ' The checkbox decides whether the table schema is written into the file along
                ' with the data.
                _dt.WriteXml(strPfadUndDateiname, IIf(cbxExportXMLWithShema.Checked, XmlWriteMode.WriteSchema, XmlWriteMode.IgnoreSchema))
            Else
                ' An empty path from the dialog means it was cancelled or failed, and nothing is
                ' written.
                MsgBox("Abbruch oder Error")
            End If
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
        End Try
    End Sub
    <ComVisible(True)> _
    Public Sub ExportDataAsCSV()
        Dim strPfadUndDateiname As String = ""
        Try
            Dim DFD As New clsFileDialogs
            Dim intRec As Integer
            strPfadUndDateiname = DFD.SaveFileFromDialog("", "CSV-Datei speichern unter....", "Export-" & clsDateTime.FormatDateTimeIXLARO(Now, "yyyyMMdd-HHmmss", ""), "*.csv-Datei|*.csv", "csv", True, "")
            If strPfadUndDateiname <> "" Then
                ' Writes _dt with ";" and "." as separator arguments, timestamps formatted as
                ' yyyy-MM-dd HH:mm:ss, and utf-8 encoding.
                intRec = clsCSV.DataTableToCSVFile(_dt, strPfadUndDateiname, ";", ".", "", "yyyy-MM-dd HH:mm:ss", True, True, "utf-8", False, "")
            Else
                MsgBox("Abbruch oder Error")
            End If
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
        End Try
    End Sub

    Private Sub btnExportAsXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportAsXML.Click
        ExportDataAsXML()
    End Sub

    Private Sub btnExportAsCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportAsCSV.Click
        ExportDataAsCSV()
    End Sub
#End Region

#Region "Konstruktor ........................................."
    ''' <summary>
    ''' The count label is bound to the grid's RowCount. Turning off user-added rows keeps the
    ''' grid's empty new-row line out of that count.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        lblRecCountShow.DataBindings.Add("Text", dgv1, "RowCount")
        clsDataGrid.ApplyDefaultCellStyle(dgv1, clsDataGrid.DataGridViewCellStyleEnum.Standard, "", -1.0F)
        dgv1.ReadOnly = True
        dgv1.AllowUserToAddRows = False
        dgv1.AllowUserToDeleteRows = False
    End Sub


#End Region

    Private Sub Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Copy.Click
        ' Copied text always starts with the column headers, even for a partial selection.
        dgv1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        ' Ohne markierte Zellen liefert das Grid Nothing, dann wird nichts kopiert.
        Dim objContent As DataObject = dgv1.GetClipboardContent()
        If objContent IsNot Nothing Then Clipboard.SetDataObject(objContent)
    End Sub
End Class
