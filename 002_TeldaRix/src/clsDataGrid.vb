''' <summary>
''' DataGridView tools of the list dialogs.
''' </summary>
Public Class clsDataGrid

    Public Enum DataGridViewCellStyleEnum
        Standard = 0
    End Enum

    ''' <summary>
    ''' Index of the first visible column in display order, -1 when none is visible.
    ''' </summary>
    Public Shared Function GetFirstVisibleColumnIdx(ByVal dgv As DataGridView) As Integer
        Dim col As DataGridViewColumn = dgv.Columns.GetFirstColumn(DataGridViewElementStates.Visible)
        Return If(col Is Nothing, -1, col.Index)
    End Function

    ''' <summary>
    ''' Lets the column fill the width of the grid.
    ''' </summary>
    Public Shared Sub SetColumnWidthToDgvControlWidth(ByVal dgv As DataGridView, ByVal intColIdx As Integer)
        If intColIdx >= 0 Then dgv.Columns(intColIdx).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    End Sub

    ''' <summary>
    ''' Makes row intRowIdx the only selected and the current row, scrolled into view, and returns
    ''' it in dgvRow.
    ''' </summary>
    Public Shared Sub SelectSpecificRow(ByVal dgv As DataGridView, ByVal intRowIdx As Integer, ByRef dgvRow As DataGridViewRow)
        dgvRow = dgv.Rows(intRowIdx)
        dgv.ClearSelection()
        dgv.CurrentCell = dgvRow.Cells(GetFirstVisibleColumnIdx(dgv))
        dgvRow.Selected = True
    End Sub

    ''' <summary>
    ''' Gives the grid the common look: font (when given), and alternating row colour.
    ''' </summary>
    Public Shared Sub ApplyDefaultCellStyle(ByVal dgv As DataGridView,
                                            ByVal intStyle As DataGridViewCellStyleEnum,
                                            Optional ByVal strFontName As String = "",
                                            Optional ByVal sngFontSize As Single = -1.0F)
        If Not String.IsNullOrEmpty(strFontName) OrElse sngFontSize > 0 Then
            dgv.DefaultCellStyle.Font = New Font(If(String.IsNullOrEmpty(strFontName), dgv.Font.FontFamily.Name, strFontName),
                                                 If(sngFontSize > 0, sngFontSize, dgv.Font.Size))
        End If
        dgv.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(240, 245, 255)
    End Sub

End Class
