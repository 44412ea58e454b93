Imports System.Data.Odbc

''' <summary>
''' T27: the grid editor's buttons, through clsDataMgrUI, write new, changed and deleted rows to the
''' database; its cancel button restores the grid.
''' </summary>
Public Class GridEditorTests
    ''' <summary>
    ''' Returns "key=Name" pairs in key order. The table and key names are placed into the SQL, and
    ''' the tests pass only fixed names.
    ''' </summary>
    Private Function Names(ByVal cnn As OdbcConnection, Optional ByVal strTbl As String = "Farbe", Optional ByVal strKey As String = "ID") As String
        Using cmd As New OdbcCommand("SELECT " & strKey & ", Name FROM " & strTbl & " ORDER BY " & strKey, cnn), rdr = cmd.ExecuteReader
            Dim lst As New List(Of String)
            While rdr.Read
                lst.Add(rdr(0) & "=" & rdr(1))
            End While
            Return String.Join(",", lst)
        End Using
    End Function

    <Fact>
    Public Sub NewEditDeleteSaveReachDatabaseAndCancelRestores()
        ' AUTOINCREMENT gives Rot, Grün and Blau the IDs 1, 2 and 3.
        Using cnn = NewAccessDb("CREATE TABLE Farbe (ID INTEGER PRIMARY KEY AUTOINCREMENT, Name TEXT(50))",
                                "INSERT INTO Farbe (Name) VALUES ('Rot'), ('Grün'), ('Blau')")
            Dim frm As New frmDataGridEditorBasic
            Dim strErr As String = ""
            ' Error windows are disposed instead of confirmed, and their text is collected for the
            ' assertions.
            Dim tmrErr As Timer = AnswerForm(Of frmErrorDisplay)(Sub(f)
                                                                     strErr &= Ctl(Of TextBox)(f, "txtErrorString").Text
                                                                     f.Dispose()
                                                                 End Sub, blnEvery:=True)
            Try
                ' Loads the table into the grid before the form is shown.
                frm.DataMgr.LoadTable(cnn, frm.dgvMyGrid, "Farbe")
                frm.Show()
                Dim dgv As DataGridView = frm.dgvMyGrid
                dgv.Rows(0).Cells("Name").Value = "Rosa"
                ' Delete acts on the current row, so moving here makes Blau (ID 3) the one
                ' removed.
                dgv.CurrentCell = dgv.Rows(2).Cells("Name")
                frm.btnDeleteRecord.PerformClick()
                frm.btnNewRecord.PerformClick()
                dgv.CurrentRow.Cells("Name").Value = "Gelb"
                ' Saving writes the rename, the delete and the insert. Gelb gets ID 4 because 3
                ' was already used.
                frm.btnSaveToDatabase.PerformClick()
                Assert.Equal("", strErr)
                Assert.Equal("1=Rosa,2=Grün,4=Gelb", Names(cnn))
                ' The grid shows key 4 for the new row, so the generated key is read back into the
                ' grid after saving.
                Assert.Equal("1=Rosa,2=Grün,4=Gelb", String.Join(",", dgv.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells("ID").Value & "=" & r.Cells("Name").Value)))

                dgv.Rows(1).Cells("Name").Value = "Weiß"
                frm.btnDeleteRecord.PerformClick()
                frm.btnNewRecord.PerformClick()
                dgv.CurrentRow.Cells("Name").Value = "Lila"
                ' Rejecting drops the rename, the delete and the new row, so the following save
                ' writes nothing.
                frm.btnRejectAllChanges.PerformClick()
                frm.btnSaveToDatabase.PerformClick()
                Assert.Equal("1=Rosa,2=Grün,4=Gelb", String.Join(",", dgv.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells("ID").Value & "=" & r.Cells("Name").Value)))
                Assert.Equal("1=Rosa,2=Grün,4=Gelb", Names(cnn))

                ' Into the grid's last row (its new row, where it shows one) and out again adds nothing.
                frm.btnNewRecord.PerformClick()
                dgv.CurrentRow.Cells("Name").Value = "Pink"
                ' Leaving the row for the grid's last row and then moving back to row 0 commits
                ' Pink once. The untouched last row adds nothing, so Pink gets ID 5.
                dgv.CurrentCell = dgv.Rows(dgv.Rows.Count - 1).Cells("Name")
                dgv.CurrentCell = dgv.Rows(0).Cells("Name")
                frm.btnSaveToDatabase.PerformClick()
                Assert.Equal("", strErr)
                Assert.Equal("1=Rosa,2=Grün,4=Gelb,5=Pink", Names(cnn))
            Finally
                ' Finally stops the answerer and closes the form even when an assertion fails.
                tmrErr.Dispose()
                frm.Dispose()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NewRowOfATableWithTypedKeyIsSavedWithTheKeyTypedIn()
        ' The key is typed text, not generated, so a new row needs a value for it before it can be
        ' saved.
        Using cnn = NewAccessDb("CREATE TABLE Laender (Code VARCHAR(5) NOT NULL PRIMARY KEY, Name VARCHAR(50))",
                                "INSERT INTO Laender VALUES ('DE', 'Deutschland'), ('AT', 'Österreich')")
            Dim frm As New frmDataGridEditorBasic
            Dim intErr As Integer = 0
            ' Error windows are confirmed with OK and counted.
            Dim tmrErr As Timer = AnswerForm(Of frmErrorDisplay)(Sub(f)
                                                                     intErr += 1
                                                                     Ctl(Of Button)(f, "btnOK").PerformClick()
                                                                 End Sub, blnEvery:=True)
            Try
                frm.DataMgr.LoadTable(cnn, frm.dgvMyGrid, "Laender")
                frm.Show()
                Dim dgv As DataGridView = frm.dgvMyGrid
                frm.btnNewRecord.PerformClick()
                dgv.CurrentRow.Cells("Name").Value = "Schweiz"
                ' Saved with the key left empty: an error window, nothing written, the row kept to be mended.
                frm.btnSaveToDatabase.PerformClick()
                ' Exactly one error window, and the table is unchanged.
                Assert.Equal(1, intErr)
                Assert.Equal("AT=Österreich,DE=Deutschland", Names(cnn, "Laender", "Code"))
                ' The key is typed into the same row, which the failed save kept as the current
                ' row.
                dgv.CurrentRow.Cells("Code").Value = "CH"
                frm.btnSaveToDatabase.PerformClick()
                Assert.Equal("AT=Österreich,CH=Schweiz,DE=Deutschland", Names(cnn, "Laender", "Code"))
                ' The grid keeps load order with the new row at the end, unlike Names, which sorts
                ' by key.
                Assert.Equal("DE,AT,CH", String.Join(",", dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Code").Value)))
                ' Still 1: the second save raised no error.
                Assert.Equal(1, intErr)
            Finally
                tmrErr.Dispose()
                frm.Dispose()
            End Try
        End Using
    End Sub
End Class
