Imports System.IO

''' <summary>
''' T26: the data viewer shows a query with its columns sized to 50..300 and exports it as CSV to
''' the file chosen in the save dialog (Mono's dialog: file name box, then its Save button).
''' </summary>
Public Class DataViewerTests
    <Fact>
    Public Sub ShowsQuerySizedAndExportsCsvToChosenFile()
        ' A random name in the temp folder, so the path can only hold what the exporter writes
        ' there.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".csv")
        ' 120 characters, too wide for any column limit of 300 pixels, so the Name column shows
        ' the cap.
        Dim strLong As String = New String("x"c, 120)
        Using cnn = NewAccessDb("CREATE TABLE Artikel (ID INTEGER PRIMARY KEY, Name TEXT(200), Preis DOUBLE, Stand DATETIME)",
                                "INSERT INTO Artikel VALUES (1, 'Schraube; M4', 0.25, '2024-05-01 08:30:00'), (2, '" & strLong & "', 12, NULL)")
            ' The query keeps its leading blank, lowercase keyword and trailing line break, and
            ' the viewer runs it like that.
            Dim frm As New frmDataViewer With {.Cnn = cnn, .SQLSelect = " select * from Artikel ORDER BY ID" & vbCrLf}
            Dim intMsgs As Integer = 0
            ' Every error display or message box handed to the handler is counted and disposed, so
            ' any error window makes intMsgs nonzero and cannot block the test.
            Dim tmrMsg As Timer = AnswerForm(Function(f) TypeOf f Is frmErrorDisplay OrElse f.GetType.Name = "MessageBoxForm",
                                             Sub(f)
                                                 intMsgs += 1
                                                 f.Dispose()
                                             End Sub, blnEvery:=True)
            Try
                frm.ShowDataGrid()
                Dim dgv As DataGridView = Ctl(Of DataGridView)(frm, "dgv1")
                Assert.True(frm.Visible)
                Assert.Equal(2, dgv.Rows.Count)
                ' The short ID values are raised to the lower bound of 50.
                Assert.Equal(50, dgv.Columns("ID").Width)
                ' The 120-character name is capped at the upper bound of 300.
                Assert.Equal(300, dgv.Columns("Name").Width)

                ' Builds the answer to the save dialog; it is armed anew before each export.
                Dim answerSave As Action = Sub() AnswerForm(Function(f) f.Text = "CSV-Datei speichern unter....",
                                                            Sub(f)
                                                                ' The file name box is the one combo box whose text
                                                                ' starts with "Export-"; Single fails if there is
                                                                ' none or more than one.
                                                                f.Controls.OfType(Of ComboBox).Single(Function(c) c.Text.StartsWith("Export-")).Text = strFile
                                                                DirectCast(f.AcceptButton, Button).PerformClick()
                                                            End Sub)
                ' Armed before the click that opens the dialog.
                answerSave()
                Ctl(Of Button)(frm, "btnExportAsCSV").PerformClick()
                ' The separator inside "Schraube; M4" becomes a space, giving two spaces, rather
                ' than being quoted; Preis keeps its dot, and the NULL Stand leaves an empty last
                ' field.
                Assert.Equal("ID;Name;Preis;Stand" & vbCrLf &
                             "1;Schraube  M4;0.25;2024-05-01 08:30:00" & vbCrLf &
                             "2;" & strLong & ";12;" & vbCrLf, File.ReadAllText(strFile))
                Assert.Equal(0, intMsgs)

                ' A second table, here a typed one, replaces the first in the grid, its count and
                ' the export; Copy with no cell marked copies nothing.
                Dim dt2 As New NrTabelle
                dt2.Columns.Add("Nr", GetType(Integer)) : dt2.Rows.Add(7)
                frm.SetDataGridDataSource(dt2, clsEnums.ShowFormMode.show)
                Assert.Equal("1", Ctl(Of Label)(frm, "lblRecCountShow").Text)
                answerSave()
                ' Deleting first means the content read back comes only from the second export,
                ' whether the exporter appends or overwrites.
                File.Delete(strFile)
                Ctl(Of Button)(frm, "btnExportAsCSV").PerformClick()
                Assert.Equal("Nr" & vbCrLf & "7" & vbCrLf, File.ReadAllText(strFile))
                dgv.ClearSelection()
                dgv.ContextMenuStrip.Items("Copy").PerformClick()
                Assert.Equal(0, intMsgs)
            Finally
                tmrMsg.Dispose()
                frm.Dispose()
                File.Delete(strFile)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' A type derived from DataTable, so the viewer is handed a typed table rather than a plain
    ''' one.
    ''' </summary>
    Private Class NrTabelle : Inherits DataTable : End Class

    <Fact>
    Public Sub CsvQuotesTextDoublingQualifierAndAppendsWithoutDeletedRows()
        Dim dt As New DataTable
        dt.Columns.Add("Text", GetType(String)) : dt.Columns.Add("Betrag", GetType(Decimal)) : dt.Columns.Add("Tag", GetType(Date))
        dt.Rows.Add("weg", 1D, Now)
        ' AcceptChanges makes the first row stored, so Delete marks it Deleted; on an Added row
        ' Delete would remove it outright and no deleted row would be left to skip.
        dt.AcceptChanges()
        dt.Rows(0).Delete()
        dt.Rows.Add("sagt ""Hallo""" & vbCrLf & "; zwei", 1234.5D, #5/1/2024#)
        dt.Rows.Add(DBNull.Value, DBNull.Value, DBNull.Value)
        Dim strFile As String = Path.GetTempFileName()
        Try
            File.WriteAllText(strFile, "alt" & vbCrLf)
            ' The return value 2 counts the written rows: the deleted row is skipped and no header
            ' line is written with these arguments.
            Assert.Equal(2, clsCSV.DataTableToCSVFile(dt, strFile, ";", ",", """", "dd.MM.yyyy", False, False, "utf-8", True, "NULL"))
            ' "alt" stays at the top because the file is appended to. Text is quoted, with each
            ' quote doubled and the line break and separator kept inside the quotes; 1234.5 gets
            ' the comma; the date uses dd.MM.yyyy; each DBNull becomes unquoted NULL.
            Assert.Equal("alt" & vbCrLf &
                         """sagt """"Hallo""""" & vbCrLf & "; zwei"";1234,5;01.05.2024" & vbCrLf &
                         "NULL;NULL;NULL" & vbCrLf, File.ReadAllText(strFile))
        Finally
            File.Delete(strFile)
        End Try
    End Sub
End Class
