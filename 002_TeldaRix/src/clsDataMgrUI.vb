Imports System.Data.Common

''' <summary>
''' Data manager of frmDataGridEditorBasic: holds the database table shown in the grid and writes
''' its new, changed and deleted rows back through clsDataSQLTools.SaveDataTableToDB.
''' </summary>
Public Class clsDataMgrUI

    Private _cnn As DbConnection
    Private _dgv As DataGridView
    Private _dt As DataTable
    Private _colKey As DataColumn

    ''' <summary>
    ''' Reads the table strTblName with its primary key and shows it in dgv. A key that the database
    ''' fills itself (AutoIncrement) is left out of the insert and read back on saving; any other key
    ''' is typed in the grid and written as given.
    ''' </summary>
    Public Sub LoadTable(ByVal cnn As DbConnection, ByVal dgv As DataGridView, ByVal strTblName As String)
        _cnn = cnn
        _dgv = dgv
        _dt = clsDataSQLTools.GetDataTableByReader(cnn, strTblName)
        clsDataSQLTools.SetDataTablePrimKey(cnn, _dt, strTblName)
        _colKey = _dt.PrimaryKey(0)
        If Not _colKey.AutoIncrement Then
            ' A new row's key stays empty until it is typed in, so the table does not hold the key as its
            ' own; the database checks it on saving.
            _dt.PrimaryKey = Nothing
            _colKey.AllowDBNull = True
        End If
        ' New rows come from NewRecord. Mono's grid puts a row into the table each time its own new
        ' row is entered and left, and fails when one is typed in there, so it shows none.
        _dgv.AllowUserToAddRows = False
        _dgv.DataSource = _dt
    End Sub

    ''' <summary>
    ''' Adds a row to the table, its key from AutoIncrement or left empty to be typed in, and makes it
    ''' the grid's current row, to be filled in the grid.
    ''' </summary>
    Public Sub NewRecord()
        Try
            Dim dr As DataRow = _dt.NewRow
            _dt.Rows.Add(dr)
            Dim dgvRow As DataGridViewRow = _dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) TypeOf r.DataBoundItem Is DataRowView AndAlso CType(r.DataBoundItem, DataRowView).Row Is dr)
            clsDataGrid.SelectSpecificRow(_dgv, dgvRow.Index, dgvRow)
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks dr deleted; without dr the row of the grid at intRowIdx, or the current row for -1.
    ''' </summary>
    Public Sub DeleteRecord(ByVal dr As DataRow, ByVal intRowIdx As Integer)
        Try
            If dr Is Nothing Then
                Dim dgvRow As DataGridViewRow = If(intRowIdx < 0, _dgv.CurrentRow, _dgv.Rows(intRowIdx))
                dr = CType(dgvRow.DataBoundItem, DataRowView).Row
            End If
            ' Mono's grid would keep a cell of the deleted row as its current cell and fail on the
            ' next move, so the grid is left without one.
            _dgv.CurrentCell = Nothing
            dr.Delete()
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes all changes of the table to the database, first ending the edit in the grid when
    ''' blnEndEditFirst is set. Database keys of new rows come back into the rows.
    ''' </summary>
    Public Sub SaveToDB(ByVal blnEndEditFirst As Boolean)
        If blnEndEditFirst Then
            _dgv.EndEdit()
            _dgv.BindingContext(_dgv.DataSource).EndCurrentEdit()
        End If
        clsDataSQLTools.SaveDataTableToDB(_cnn, _dt, clsEnums.PermValEnum.permVal_EditAddDelete, _dt.TableName, _colKey.ColumnName,
                                          If(_colKey.AutoIncrement, clsDataSQLTools.PrimKeyFldValueGenModeEnum.DBAutoVal,
                                                                              clsDataSQLTools.PrimKeyFldValueGenModeEnum.ValueGiven))
    End Sub

    ''' <summary>
    ''' Drops the edit in the grid and every change since the last load or save.
    ''' </summary>
    Public Sub RejectAllChanges()
        _dgv.CancelEdit()
        _dgv.BindingContext(_dgv.DataSource).CancelCurrentEdit()
        _dt.RejectChanges()
    End Sub

End Class
