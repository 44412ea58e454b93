' Presents an ADO.NET DataTable through a recordset interface styled after DAO, with a movable
' current row, EOF/BOF flags, Find methods and per-column DAOField objects. LoadDataTable fills
' the table through clsDataSQLTools, or a caller supplies one through SetDataTable; either way the
' fields collection is rebuilt and the position is set to the first row. Every move goes through
' the AbsolutePosition setter. That setter rebinds every DAOField to the new current row and keeps
' _MaxRowIdx, EOF and BOF consistent. Changes follow Edit or AddNew, then field Value sets, then
' Update, which writes the row to the database through clsDataSQLTools.
Namespace DAOsim

<Microsoft.VisualBasic.ComClass()> Public Class DAORecordset

    Public Enum OpenDaoRecordsetTypeEnum
        dbOpenSnapshot
        dbOpenDynaset
    End Enum

    ''' <summary>
    ''' Positions are indexes into this table's Rows, so row order here is the navigation order.
    ''' </summary>
    Private _dt As DataTable = Nothing
    Private _dvOpenRS As DataView = Nothing
    Private _dvFind As DataView = Nothing
    Private _CurDataRow As DataRow = Nothing
    ''' <summary>
    ''' Highest valid position, or -1 for an empty or closed table; -1 makes any position set end
    ''' with both EOF and BOF.
    ''' </summary>
    Private _MaxRowIdx As Int32
    Private _strTblName As String = ""
    Private _strPrimKeyFldNames As String = ""
    ''' <summary>
    ''' Set by Delete; while true, the marked row is still in _dt and is current, until the next
    ''' AbsolutePosition set or AddNew removes it.
    ''' </summary>
    Private _RowDeleted As Boolean = False

    Private _cnn As System.Data.Common.DbConnection

    Private _NoMatch As Boolean
    Private _EOF As Boolean
    Private _BOF As Boolean
    ''' <summary>
    ''' One DAOField per column, keyed by column name and stored 1-based; all of them point at the
    ''' same current row.
    ''' </summary>
    Private _Fields As New Collection
    Private _AbsolutePosition As Int32
    Private _Updatable As Boolean
    Private _InEdit As Boolean = False

    ''' <summary>
    ''' Sort and Filter are read only by OpenRecordset; they do not change navigation in this
    ''' recordset.
    ''' </summary>
    Private _Sort As String = ""
    Private _Filter As String = ""

    ''' <summary>
    ''' Passed to InsertRecordToDB when Update inserts a row from AddNew.
    ''' </summary>
    Private _InsertRecPrimKeyMode As clsDataSQLTools.PrimKeyFldValueGenModeEnum = clsDataSQLTools.PrimKeyFldValueGenModeEnum.DBAutoVal

    Public Property cnn() As System.Data.Common.DbConnection
        Get
            Return _cnn
        End Get
        Set(ByVal value As System.Data.Common.DbConnection)
            _cnn = value
        End Set
    End Property

    Public ReadOnly Property DataTable() As DataTable
        Get
            Return _dt
        End Get
    End Property

    Public ReadOnly Property RecordCount() As Int32
        Get
            Return _dt.Rows.Count
        End Get
    End Property

    Public ReadOnly Property NoMatch() As Boolean
        Get
            Return _NoMatch
        End Get
    End Property

    Public ReadOnly Property EOF() As Boolean
        Get
            Return _EOF
        End Get
    End Property

    Public ReadOnly Property BOF() As Boolean
        Get
            Return _BOF
        End Get
    End Property

    Public ReadOnly Property Fields(ByVal Item As Object) As DAOField
        Get
            ' Callers pass a 0-based number, so Fields(0) reads collection item 1, the first
            ' column; a string is used as the column-name key. Any other type, such as Int64,
            ' returns Nothing.
            Select Case Type.GetTypeCode(Item.GetType)
                Case TypeCode.Byte, TypeCode.Int16, TypeCode.Int32
                    ' 1-based Index like in DAO
                    Return DirectCast(_Fields(CInt(Item + 1)), DAOField)
                Case TypeCode.String
                    Return DirectCast(_Fields(Item.ToString), DAOField)
            End Select
            Return Nothing
        End Get
    End Property

    Public Property AbsolutePosition() As Int32
        Get
            Return _AbsolutePosition
        End Get
        Set(ByVal Value As Int32)

            ' Removal of a deleted row is put off until the next position change, because Delete
            ' only marks it. Rows after it shift down by one, so a target past the old position,
            ' or past the new last row, is lowered by one. Deleting at 3 and then calling MoveNext
            ' asks for 4 and lands on 3, the row that followed; MoveFirst after deleting at 0
            ' lands on the new first row.
            If _RowDeleted = True Then
                _dt.Rows.Remove(_CurDataRow)
                _MaxRowIdx -= 1
                If Value > _AbsolutePosition OrElse Value > _MaxRowIdx Then
                    Value -= 1
                End If
                _RowDeleted = False
            End If

            ' An in-range value makes that row current and rebinds the fields, which also clears
            ' each field's ValueWasSet flag.
            If Value >= 0 AndAlso Value <= _MaxRowIdx Then

                _AbsolutePosition = Value
                _CurDataRow = _dt.Rows(_AbsolutePosition)
                SetFieldsValues()
                _EOF = False
                _BOF = False

            Else
                ' Both ends store position -1, so a later relative move counts from -1; MoveNext
                ' from there asks for 0.
                _AbsolutePosition = -1
                _CurDataRow = Nothing

                ' On an empty table both flags are set whatever the requested value; otherwise
                ' only the side that was overrun is set.
                If Value > _MaxRowIdx OrElse _MaxRowIdx = -1 Then _EOF = True
                If Value < 0 OrElse _MaxRowIdx = -1 Then _BOF = True

            End If

        End Set
    End Property

    Public ReadOnly Property Updatable() As Boolean
        Get
            Return _Updatable
        End Get
    End Property

    Public Property Sort() As String

        Get
            Return _Sort
        End Get
        Set(ByVal Value As String)
            _Sort = Value
        End Set
    End Property

    Public Property Filter() As String

        Get
            Return _Filter
        End Get
        Set(ByVal Value As String)
            _Filter = Value
        End Set
    End Property

    Public Property InsertRecPrimKeyMode() As clsDataSQLTools.PrimKeyFldValueGenModeEnum
        Get
            Return _InsertRecPrimKeyMode
        End Get
        Set(ByVal Value As clsDataSQLTools.PrimKeyFldValueGenModeEnum)
            _InsertRecPrimKeyMode = Value
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub SetCnn(ByVal cnn As System.Data.Common.DbConnection)

        _cnn = cnn

    End Sub

    ''' <summary>
    ''' The select text or table name decides what is read, while strTblName names the table that
    ''' Update and Delete write to. Dynaset loads go through GetDataTable; every other type goes
    ''' through GetDataTableByReader with the key field names.
    ''' </summary>
    Public Sub LoadDataTable(ByVal strTblNameOrSelect As String, ByVal intOpenType As OpenDaoRecordsetTypeEnum, Optional ByVal strTblName As String = "", Optional ByVal strPrimKeyFldNames As String = "")

        Dim dt As DataTable = Nothing

        Select Case intOpenType

            Case OpenDaoRecordsetTypeEnum.dbOpenDynaset
                dt = clsDataSQLTools.GetDataTable(_cnn, strTblNameOrSelect, "", "", strTblName, Nothing, Nothing, Nothing, True, True, False, Nothing, False, False)

            Case Else
                dt = clsDataSQLTools.GetDataTableByReader(_cnn, strTblNameOrSelect, "", "", strTblName, Nothing, CType(-1, LoadOption), False, strPrimKeyFldNames)
        End Select

        SetDataTable(dt, intOpenType, strTblName, strPrimKeyFldNames)

    End Sub

    ''' <summary>
    ''' Only dbOpenDynaset makes the recordset updatable. A non-empty table starts at row 0; an
    ''' empty one goes through the setter with -1 and ends with both EOF and BOF set.
    ''' </summary>
    Public Sub SetDataTable(ByVal dt As DataTable, ByVal intOpenType As OpenDaoRecordsetTypeEnum, Optional ByVal strTblName As String = "", Optional ByVal strPrimKeyFldNames As String = "")

        Select Case intOpenType
            Case OpenDaoRecordsetTypeEnum.dbOpenDynaset
                _Updatable = True
            Case Else
                _Updatable = False
        End Select

        _strTblName = strTblName
        _strPrimKeyFldNames = strPrimKeyFldNames
        _dt = dt
        _MaxRowIdx = _dt.Rows.Count - 1
        ' A deletion still pending belongs to the table before.
        _RowDeleted = False

        CreateFieldsCollection()
        If _dt.Rows.Count >= 1 Then
            Me.AbsolutePosition = 0
        Else
            Me.AbsolutePosition = -1
        End If
    End Sub

    Private Sub CreateFieldsCollection()

        Dim dc As DataColumn
        Dim f As DAOField

        ' A recordset loaded again, or after Close, starts a new collection.
        _Fields = New Collection
        ' DataTable column names are unique, so the name keys cannot clash when added to the
        ' Collection.
        For Each dc In _dt.Columns
            f = New DAOField
            f.Name = dc.ColumnName
            f.OrdinalPosition = dc.Ordinal
            f.FieldSize = dc.MaxLength
            _Fields.Add(f, dc.ColumnName)
        Next

    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub SetFieldsValues()

        Dim f As DAOField
        Dim i As Int32

        ' 1-based Filed-Index like in DAO
        For i = 0 To _dt.Columns.Count - 1
            f = DirectCast(_Fields(i + 1), DAOField)
            f.CurDataRow = _CurDataRow
            f.Recordset = Me
        Next

    End Sub

    ''' <summary>
    ''' Only opens edit mode; values assigned through the fields go straight into the current
    ''' DataRow.
    ''' </summary>
    Public Sub Edit()
        If _Updatable = False Then Throw New Exception("This recordset was not opened as Dynaset -> Editing is not possible!")
        _InEdit = True
    End Sub

    Public Sub AddNew()
        If _Updatable = False Then Throw New Exception("This recordset was not opened as Dynaset -> Updating to database is not possible!")
        ' The new row is detached and not yet in the table. AbsolutePosition still points at the
        ' previous row until Update appends it. A row deleted just before is taken out first, as
        ' its removal needs it as the current row; the previous row is then the one after it.
        If _RowDeleted = True Then Me.AbsolutePosition = _AbsolutePosition
        ' NewRow carries the table's columns and defaults but stays detached until Update.
        Dim dr As DataRow = _dt.NewRow
        _CurDataRow = dr
        SetFieldsValues()
        _InEdit = True
    End Sub

    Public Sub Update()
        ' Columns whose field was never assigned are passed to the database calls as columns not
        ' to set. With three columns and only one assigned, the other two are listed; when all
        ' were assigned, Nothing is passed instead.
        Dim strColsNotToSet As New List(Of String)
        Dim i As Int32
        Dim f As DAOField

        If _Updatable = False Then Throw New Exception("This recordset was not opened as Dynaset -> Updating to database is not possible!")
        If _InEdit = False Then Throw New Exception("Edit-Method was not called before Update-Method!")

        ' 1-based Filed-Index like in DAO
        For i = 0 To _dt.Columns.Count - 1
            f = DirectCast(_Fields(i + 1), DAOField)
            If f.ValueWasSet = False Then strColsNotToSet.Add(f.Name)
        Next
        If strColsNotToSet.Count = 0 Then strColsNotToSet = Nothing

        ' A detached row comes from AddNew. It is appended and made current as the last position
        ' before the insert, so the fields already point at it.
        If _CurDataRow.RowState = DataRowState.Detached Then
            _dt.Rows.Add(_CurDataRow)
            _MaxRowIdx = _dt.Rows.Count - 1
            Me.AbsolutePosition = _MaxRowIdx
            If clsDataSQLTools.InsertRecordToDB(_cnn, _CurDataRow, _strTblName, _InsertRecPrimKeyMode, _strPrimKeyFldNames, False, strColsNotToSet, True, True, False, CType(2, clsErrHandler.ExHandlingModeEnum), Nothing, Nothing) Is Nothing Then
                ' The row never reached the database, so it leaves the table again.
                _dt.Rows.Remove(_CurDataRow)
                _MaxRowIdx -= 1
                Throw New Exception("Insert failed!")
            Else
                ' Marks the row unchanged, so a later Edit and Update start from the stored
                ' values. On failure _InEdit stays true, and CancelUpdate can still undo.
                _CurDataRow.AcceptChanges()
                _InEdit = False
            End If
        Else
            ' A negative result from UpdateRecordToDB counts as failure; the row keeps its unsaved
            ' values.
            If clsDataSQLTools.UpdateRecordToDB(_cnn, _CurDataRow, _strTblName, _strPrimKeyFldNames, strColsNotToSet, True, Nothing) < 0 Then
                Throw New Exception("Update failed!")
            Else
                _CurDataRow.AcceptChanges()
                _InEdit = False
            End If
        End If
    End Sub

    Public Sub CancelUpdate()
        ' For a new row, setting the position to itself rebinds the fields to the row that was
        ' current before AddNew, dropping the detached row. An existing row gets its values back
        ' through RejectChanges.
        If _CurDataRow.RowState = DataRowState.Detached Then Me.AbsolutePosition = _AbsolutePosition Else _CurDataRow.RejectChanges()
        _InEdit = False
    End Sub

    Public Sub Delete()

        If _Updatable = False Then Throw New Exception("This recordset was not opened as Dynaset -> Deleting is not possible!")
        ' A current row is required, so Delete directly after a move past either end throws.
        If _CurDataRow Is Nothing OrElse _AbsolutePosition < 0 Then Throw New Exception("No current record -> Deleting is not possible!")

        ' The database row is removed first. The in-memory row is only marked, so RecordCount
        ' still counts it until the next move or AddNew.
        If clsDataSQLTools.DeleteRecordInDB(_cnn, _CurDataRow, _strTblName, _strPrimKeyFldNames, Nothing) > 0 Then
            _CurDataRow.Delete()
            _RowDeleted = True
        Else
            Throw New Exception("Deletion of Row failed!")
        End If

    End Sub

    ''' <summary>
    ''' After Close, _dt is Nothing, so LoadDataTable or SetDataTable must run before the recordset
    ''' is used again.
    ''' </summary>
    Public Sub Close()

        _InEdit = False
        _Fields = Nothing
        _CurDataRow = Nothing
        _dt = Nothing
        ' With the maximum index at -1, the reset below sets both EOF and BOF. A pending deletion
        ' goes with the table.
        _MaxRowIdx = -1
        _RowDeleted = False
        Me.AbsolutePosition = -1

    End Sub

    Public Sub MoveNext()
        ' MoveNext and MovePrevious always go through the setter; Move, MoveFirst and MoveLast do
        ' nothing on an empty table and leave the flags as they are.
        Me.AbsolutePosition += 1
    End Sub

    Public Sub MovePrevious()
        Me.AbsolutePosition -= 1
    End Sub

    Public Sub MoveFirst()
        If _MaxRowIdx.Equals(-1) = False Then Me.AbsolutePosition = 0
    End Sub

    Public Sub MoveLast()
        If _MaxRowIdx.Equals(-1) = False Then Me.AbsolutePosition = _MaxRowIdx
    End Sub

    Public Sub Move(ByVal intRowsCnt As Int32)
        If _MaxRowIdx.Equals(-1) = False Then Me.AbsolutePosition = _AbsolutePosition + intRowsCnt
    End Sub

    ''' <summary>
    ''' The criterion uses DataTable.Select expression syntax. The first row Select returns becomes
    ''' current. Without a match, NoMatch is set and the position stays.
    ''' </summary>
    Public Sub FindFirst(ByVal strCrit As String)

        _NoMatch = True
        Dim drs As DataRow() = _dt.Select(strCrit)
        If drs.Length > 0 Then
            _NoMatch = False
            Me.AbsolutePosition = _dt.Rows.IndexOf(drs(0))
        Else
            _NoMatch = True
        End If

    End Sub

    Public Sub FindLast(ByVal strCrit As String)

        _NoMatch = True
        Dim drs As DataRow() = _dt.Select(strCrit)
        If drs.Length > 0 Then
            _NoMatch = False
            Me.AbsolutePosition = _dt.Rows.IndexOf(drs(drs.Length - 1))
        Else
            _NoMatch = True
        End If

    End Sub

    ''' <summary>
    ''' Moves to the first returned match whose index lies past the current position. With matches
    ''' at 2, 5 and 8 and the position at 5, it moves to 8. At 8, or with no current row, nothing
    ''' moves unless blnFindFirstAgainIfNoMatch is set; then it goes to 2 and reports that through
    ''' blnMatchByFindFirst.
    ''' </summary>
    Public Sub FindNext(ByVal strCrit As String, Optional ByVal blnFindFirstAgainIfNoMatch As Boolean = False, Optional ByRef blnMatchByFindFirst As Boolean = False)
        _NoMatch = True
        ' An empty or closed table ends the search with NoMatch set and no Select call.
        If _MaxRowIdx.Equals(-1) = True Then Return
        Dim drs As DataRow() = _dt.Select(strCrit)
        Dim sdrs As Int32 = drs.Length
        Dim dr As DataRow = Nothing
        Dim intIdx As Int32 = -1
        If sdrs > 0 Then
            If (_AbsolutePosition <> -1) AndAlso (_dt.Rows.IndexOf(drs(drs.Length - 1)) > _AbsolutePosition) = True Then
                ' FindNext
                For i As Int32 = 0 To sdrs - 1
                    dr = drs(i)
                    intIdx = _dt.Rows.IndexOf(dr)
                    If intIdx > _AbsolutePosition Then
                        _NoMatch = False
                        blnMatchByFindFirst = False
                        Me.AbsolutePosition = intIdx
                        Exit For
                    End If
                Next
            Else
                ' FindFirst
                _NoMatch = True
                blnMatchByFindFirst = False
                If blnFindFirstAgainIfNoMatch = True Then
                    Me.AbsolutePosition = _dt.Rows.IndexOf(drs(0))
                    _NoMatch = False
                    blnMatchByFindFirst = True
                End If
            End If
        Else
            _NoMatch = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors FindNext by scanning the matches from the end for the nearest index below the
    ''' current position. With matches at 2, 5 and 8 and the position at 5, it moves to 2. The
    ''' wrap-around option also goes to the first returned match, not the last.
    ''' </summary>
    Public Sub FindPrevious(ByVal strCrit As String, Optional ByVal blnFindFirstAgainIfNoMatch As Boolean = False, Optional ByRef blnMatchByFindFirst As Boolean = False)
        _NoMatch = True
        If _MaxRowIdx.Equals(-1) = True Then Return
        Dim drs As DataRow() = _dt.Select(strCrit)
        Dim sdrs As Int32 = drs.Length
        Dim dr As DataRow = Nothing
        Dim intIdx As Int32 = -1
        If sdrs > 0 Then
            If (_AbsolutePosition <> -1) AndAlso (_dt.Rows.IndexOf(drs(0)) < _AbsolutePosition) = True Then
                ' FindPrevious
                For i As Int32 = sdrs - 1 To 0 Step -1
                    dr = drs(i)
                    intIdx = _dt.Rows.IndexOf(dr)
                    If intIdx < _AbsolutePosition Then
                        _NoMatch = False
                        blnMatchByFindFirst = False
                        Me.AbsolutePosition = intIdx

                        Exit For
                    End If
                Next
            Else
                ' FindFirst
                _NoMatch = True
                blnMatchByFindFirst = False
                If blnFindFirstAgainIfNoMatch = True Then
                    Me.AbsolutePosition = _dt.Rows.IndexOf(drs(0))
                    _NoMatch = False
                    blnMatchByFindFirst = True
                End If
            End If
        Else
            _NoMatch = True
            blnMatchByFindFirst = False
        End If
    End Sub

    ''' <summary>
    ''' Rows.Find needs a PrimaryKey on _dt; for a compound key, pass an Object array of the key
    ''' values in key order.
    ''' </summary>
    Public Sub FindByPrimKeyValue(ByVal objPkVal As Object)
        Dim dr As DataRow = _dt.Rows.Find(objPkVal)
        If dr IsNot Nothing Then
            _NoMatch = False
            Me.AbsolutePosition = _dt.Rows.IndexOf(dr)
        Else
            _NoMatch = True
        End If
    End Sub

    Public Function OpenRecordset(ByVal intOpenType As OpenDaoRecordsetTypeEnum) As DAORecordset
        Dim dt As DataTable = Nothing
        Dim rs As New DAORecordset

        ' The child gets this connection, table name and key field names, but its
        ' InsertRecPrimKeyMode starts at the default DBAutoVal.
        rs.cnn = _cnn
        ' The child recordset is built from this table with the current Filter and Sort. ToTable
        ' copies the rows, so changes made through the child do not reach this table. The copies
        ' come as added rows; accepted, they keep the key in their original version, which Update
        ' and Delete read.
        _dvOpenRS = New DataView(_dt)

        ' A DataView shows current rows by default, so a row marked by Delete and not yet removed
        ' is not copied.
        _dvOpenRS.RowFilter = _Filter
        _dvOpenRS.Sort = _Sort

        dt = _dvOpenRS.ToTable(_strTblName)
        dt.AcceptChanges()

        rs.SetDataTable(dt, intOpenType, _strTblName, _strPrimKeyFldNames)

        Return rs

    End Function

End Class

''' <summary>
''' Reads and writes one column of its recordset's current row by ordinal position. SetFieldsValues
''' supplies both the row and the recordset.
''' </summary>
<Microsoft.VisualBasic.ComClass()> Public Class DAOField

    Private _Recordset As DAORecordset = Nothing
    Private _CurDataRow As DataRow = Nothing
    Private _Name As String = ""
    Private _OrdinalPosition As Int32
    Private _FieldSize As Int32
    Private _ValueWasSet As Boolean = False

    Public Property Recordset() As DAORecordset
        Get
            Return _Recordset
        End Get
        Set(ByVal Value As DAORecordset)
            _Recordset = Value
        End Set
    End Property

    ''' <summary>
    ''' Clearing the flag here is what limits Update to values assigned since the row was bound.
    ''' </summary>
    Public Property CurDataRow() As DataRow
        Get
            Return _CurDataRow
        End Get
        Set(ByVal Value As DataRow)
            _CurDataRow = Value
            _ValueWasSet = False
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public Property Value() As Object
        Get
            ' Reads by ordinal from whichever row is bound, including the detached row from
            ' AddNew.
            Return CurDataRow.Item(OrdinalPosition)
        End Get
        Set(ByVal Value As Object)
            ' Only Updatable is checked. On a Dynaset an assignment changes the in-memory row at
            ' once, but it reaches the database only through Update after Edit or AddNew.
            If _Recordset.Updatable = False Then Throw New Exception("Value can not be set without AddNew- or Edit-Method call before!")
            CurDataRow.Item(OrdinalPosition) = Value
            _ValueWasSet = True
        End Set
    End Property

    Public Sub SetValue(ByVal objValue As Object)
        Me.Value = objValue
    End Sub

    Public Property OrdinalPosition() As Int32
        Get
            Return _OrdinalPosition
        End Get
        Set(ByVal Value As Int32)
            _OrdinalPosition = Value
        End Set
    End Property

    Public Property FieldSize() As Int32
        Get
            Return _FieldSize
        End Get
        Set(ByVal Value As Int32)
            _FieldSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by Update to decide which columns are written.
    ''' </summary>
    Public ReadOnly Property ValueWasSet() As Boolean
        Get
            Return _ValueWasSet
        End Get
    End Property

End Class

End Namespace
