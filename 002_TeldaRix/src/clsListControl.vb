Public Class clsListControl

    ''' <summary>
    ''' Binds a ComboBox or ListBox to a DataTable. Value and display member are column names or
    ''' column indexes given as text ("0", "1"). A selected value other than Nothing is selected,
    ''' else the index intSelectedIndex (-1: none).
    ''' </summary>
    Public Shared Sub SetDataSource(ByVal ctl As ListControl,
                                    ByVal dt As DataTable,
                                    ByVal strValueMemberColIdxOrName As String,
                                    ByVal strDisplayMemberColIdxOrName As String,
                                    Optional ByVal objSelectedValue As Object = Nothing,
                                    Optional ByVal intSelectedIndex As Integer = -1)
        ctl.DataSource = Nothing
        ctl.ValueMember = GetColumnName(dt, strValueMemberColIdxOrName)
        ctl.DisplayMember = GetColumnName(dt, strDisplayMemberColIdxOrName)
        ctl.DataSource = dt
        If objSelectedValue IsNot Nothing Then
            ctl.SelectedValue = objSelectedValue
        Else
            ctl.SelectedIndex = intSelectedIndex
        End If
    End Sub

    Private Shared Function GetColumnName(ByVal dt As DataTable, ByVal strColIdxOrName As String) As String
        If IsNumeric(strColIdxOrName) Then Return dt.Columns(CInt(strColIdxOrName)).ColumnName
        Return strColIdxOrName
    End Function

End Class
