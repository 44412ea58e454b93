Imports System.IO

''' <summary>
''' T26: the data viewer shows a query with its columns sized to 50..300 and exports it as CSV to
''' the file chosen in the save dialog (Mono's dialog: file name box, then its Save button).
''' </summary>
Public Class DataViewerTests
    <Fact>
    Public Sub ShowsQuerySizedAndExportsCsvToChosenFile()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".csv")
        Dim strLong As String = New String("x"c, 120)
        Using cnn = NewAccessDb("CREATE TABLE Artikel (ID INTEGER PRIMARY KEY, Name TEXT(200), Preis DOUBLE, Stand DATETIME)",
                                "INSERT INTO Artikel VALUES (1, 'Schraube; M4', 0.25, '2024-05-01 08:30:00'), (2, '" & strLong & "', 12, NULL)")
            Dim frm As New frmDataViewer With {.Cnn = cnn, .SQLSelect = " select * from Artikel ORDER BY ID" & vbCrLf}
            Try
                frm.ShowDataGrid()
                Dim dgv As DataGridView = Ctl(Of DataGridView)(frm, "dgv1")
                Assert.True(frm.Visible)
                Assert.Equal(2, dgv.Rows.Count)
                Assert.Equal(50, dgv.Columns("ID").Width)
                Assert.Equal(300, dgv.Columns("Name").Width)

                AnswerForm(Function(f) f.Text = "CSV-Datei speichern unter....",
                           Sub(f)
                               f.Controls.OfType(Of ComboBox).Single(Function(c) c.Text.StartsWith("Export-")).Text = strFile
                               DirectCast(f.AcceptButton, Button).PerformClick()
                           End Sub)
                Ctl(Of Button)(frm, "btnExportAsCSV").PerformClick()
                Assert.Equal("ID;Name;Preis;Stand" & vbCrLf &
                             "1;Schraube  M4;0.25;2024-05-01 08:30:00" & vbCrLf &
                             "2;" & strLong & ";12;" & vbCrLf, File.ReadAllText(strFile))
            Finally
                frm.Dispose()
                File.Delete(strFile)
            End Try
        End Using
    End Sub
End Class
