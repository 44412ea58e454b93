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
        ' Mono's Columns.GetFirstColumn finds no column, so the visible ones are ordered here.
        Dim col As DataGridViewColumn = dgv.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).FirstOrDefault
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

    ''' <summary>
    ''' Sizes every column by intAutoSizeMode once, then keeps each width within intMinWidth and
    ''' intMaxWidth.
    ''' </summary>
    Public Shared Sub AutoResizeColumsOnMinMaxWidth(ByVal dgv As DataGridView,
                                                    ByVal intAutoSizeMode As DataGridViewAutoSizeColumnMode,
                                                    ByVal intMinWidth As Integer, ByVal intMaxWidth As Integer)
        For Each col As DataGridViewColumn In dgv.Columns
            dgv.AutoResizeColumn(col.Index, intAutoSizeMode)
            col.Width = Math.Min(Math.Max(col.Width, intMinWidth), intMaxWidth)
        Next
    End Sub

End Class
