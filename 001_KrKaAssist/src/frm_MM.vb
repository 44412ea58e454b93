' Loads two embedded XML resources into in-memory tables: Aus entries, and IK rows with name and
' address, each tied to an Aus entry. The Aus entries are shown in a checked list. The insert
' button goes through every checked entry and can find or create a partner group named after it.
' For each IK row of that entry it creates or updates a health-insurance partner, then puts the
' partner into that group and, if chosen, into the special-billing group. Two more buttons work on
' existing insurance partners: one lists IKs that fail the check-digit test, the other writes the
' IK into empty first names. All database work goes through the one connection _cnn, and progress
' reaches the label through the bound CurIKProgressInfo property.
Imports System.ComponentModel
Imports TeldaRix
Imports SBBaseLib
Imports System.Data.Common
Imports System.IO

''' <summary>
''' Main form of the assistant; binds the progress label and path box to its own properties through
''' PropertyChanged and the events DBFullPathChanged and CurIKProgressInfoChanged (Mono's binding
''' listens only to the latter).
''' </summary>
Public Class frm_MM
    Implements INotifyPropertyChanged


    Private _DBFullPath As String = ""
    ''' <summary>
    ''' Fetched once in Load and shared by every handler; the insert and first-name handlers open it
    ''' themselves and close it in Finally.
    ''' </summary>
    Private _cnn As DbConnection
    ''' <summary>
    ''' Holds both resource tables once Load has filled them; the click handler queries _dtIK_Aus
    ''' directly rather than through the set.
    ''' </summary>
    Private _ds As DataSet = New DataSet
    Private _dtAus As DataTable = New DataTable("Aus")
    Private _dtIK_Aus As DataTable = New DataTable("IK_Aus")

    ''' <summary>
    ''' Bound to txtSBDBFullPath in Load, so assign through this property rather than the field, or
    ''' the text box is not told of the change.
    ''' </summary>
    Public Property DBFullPath() As String
        Get
            Return _DBFullPath
        End Get
        Set(ByVal value As String)
            _DBFullPath = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("DBFullPath"))
            RaiseEvent DBFullPathChanged(Me, EventArgs.Empty)
        End Set
    End Property
    Public Event DBFullPathChanged As EventHandler

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' The bindings are added before DBFullPath is assigned, so a path found here appears in the
    ''' text box through the binding.
    ''' </summary>
    Private Sub frm_MM_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sReader As StringReader

        Me.Text = Me.Text & " (" & My.Application.Info.Version.ToString & ")"

        _cnn = clsDataConnect.GetSBMainDBcnn
        lblCurIKProgressInfo.DataBindings.Add("Text", Me, "CurIKProgressInfo")
        txtSBDBFullPath.DataBindings.Add("Text", Me, "DBFullPath")
        Dim sDBFullPath As String = clsDataConnect.GetDBFileFullPathFromApplDBs("", Nothing)
        ' Only a non-empty result is assigned; otherwise the property keeps its initial empty
        ' string.
        If Not String.IsNullOrEmpty(sDBFullPath) Then
            Me.DBFullPath = sDBFullPath
        End If

        'Datatable mit den Ausschreibungen anlegen
        sReader = New StringReader(My.Resources.Aus)
        _dtAus.ReadXml(sReader)
        _ds.Tables.Add(_dtAus)
        'Datatable mit den zu jeder Ausschreibung zugehörigen IKs anlegen
        sReader = New StringReader(My.Resources.IK_Aus)
        _dtIK_Aus.ReadXml(sReader)
        _ds.Tables.Add(_dtIK_Aus)

        ' The click handler reads checked items as DataRowView by column index 0 and 1, so the Aus
        ' resource must list the ID column first and the name column second.
        clbAus.DataSource = _dtAus
        clbAus.ValueMember = "AusschreibungID"
        clbAus.DisplayMember = "AusschreibungName"
    End Sub

    Private Sub btnInsertGPKrKa_Click(sender As Object, e As EventArgs) Handles btnInsertGPKrKa.Click
        Dim sAusID As String = ""
        Dim sAusName As String = ""
        Dim sGPGrName As String = ""
        Dim dr() As DataRow
        Dim lGPID As Integer = 0
        Dim lGPGrID As Integer = 0
        ' Checkbox states are read once, so changing them during a run has no effect until the
        ' next click.
        Dim bSetGPGr As Boolean = cbxSetGPGPGr.Checked
        Dim sSQL As String = ""

        Me.Cursor = Cursors.WaitCursor
        Try
            _cnn.Open()
            Dim bUpdateKrKa As Boolean = cbxUpdateKrKa.Checked
            Dim bAddKrKaToGPGrKrKaSonderabrechnung As Boolean = cbxAddKrKaToGPGrKrKaSonderabrechnung.Checked
            'ggf. Gruppe "Krankenkasse mit Sonderabrechnung" anlegen (falls nicht vorhanden)

            If bAddKrKaToGPGrKrKaSonderabrechnung Then
                ' The special-billing group is inserted only when no row has its ID. ToString("D")
                ' writes the enum's integer value into the SQL, not its name.
                Dim lCount As Long = clsDataSQLTools.CountRec(_cnn, "GPGr", "GPGrID=" & clsGlobals.GPGrEnum.KrankenkasseMitSonderAbrechnung.ToString("D"))
                If lCount = 0 Then
                    sSQL = "INSERT INTO GPGr (GPGrID, GPGruppe, GPGrBesch, SysDS) VALUES (" & _
                                            clsGlobals.GPGrEnum.KrankenkasseMitSonderAbrechnung.ToString("D") & ", " & _
                                            "'Krankenkasse mit Sonder-Taxe', " & _
                                            "'GP ist eine Krankenkasse und es besteht eine Sonder-Abrechnung (z.B. Ausschreibung', " & _
                                            "TRUE" & _
                                            ")"
                    Dim cmd As DbCommand = _cnn.CreateCommand
                    cmd.CommandText = sSQL
                    cmd.ExecuteNonQuery()
                End If
            End If

            For Each drv As DataRowView In clbAus.CheckedItems
                sAusID = CStr(drv(0))
                sAusName = CStr(drv(1))
                Debug.Print(sAusID & ", " & sAusName)
                ' The group name is the entry name plus "-Kasse", so an entry named "Nord" gives
                ' "Nord-Kasse".
                sGPGrName = sAusName & "-Kasse" 'Name erstmal hart vergeben - ohne Nachfrage
                lGPID = 0
                lGPGrID = 0
                'ggf GPGr anlegen und prüfen ob bereits vorhanden
                If bSetGPGr Then
                    ' DLookup returns the default 0 when no group has that name, and 0 is what the
                    ' next test treats as "not found".
                    lGPGrID = CInt( _
                        clsDataSQLTools.DLookup(_cnn, _
                                "SELECT GPGrID FROM GPGr WHERE GPGruppe=" & clsDataSQLTools.CreateSQLText(sGPGrName, "NULL"), _
                                0 _
                                ) _
                        )
                    If lGPGrID = 0 Then
                        'Wunsch-GPGrName erstmal hart vergeben - ohne Nachfrage 
                        If MsgBox("GP-Gruppe '" & sGPGrName & "' anlegen und Krankenkassen-GP der zugehörigen Ausschreibung dieser Gruppe zuordnen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                            lGPGrID = clsToolsDiv.GetNewIDNum(_cnn, _
                                                                "GPGrID", _
                                                                "GPGr", _
                                                                "", _
                                                                1001, _
                                                                1, _
                                                                "Pos" _
                                                                )
                            ' The ID from GetNewIDNum is passed as a manual primary key, and the
                            ' key returned by the insert replaces it.
                            lGPGrID = CInt(clsDataSQLTools.InsertRecordToDB(_cnn, _
                                                   New Object() {"GPGrID", lGPGrID, _
                                                                "GPGruppe", sGPGrName}, _
                                                                    "GPGr", _
                                                                    clsDataSQLTools.PrimKeyFldValueGenModeEnum.ManualValue, _
                                                                    "GPGrID", _
                                                                    clsErrHandler.ExHandlingModeEnum.ErrMsgBox, _
                                                                    Nothing, _
                                                                    Nothing _
                                                                    ))
                        Else
                            lGPGrID = 0
                        End If
                    End If
                Else
                    lGPGrID = 0
                End If

                'Alle IKs zur ausgewählten Ausschreibung auswählen
                dr = _dtIK_Aus.Select("AusschreibungID=" & clsDataSQLTools.CreateSQLText(sAusID, "NULL"))
                Debug.Print(CStr(dr.Length))
                Dim iRecordCount As Integer = dr.Length
                Dim iCurRecNum As Integer = 0
                For Each drIK As DataRow In dr
                    ' The counter is 1-based, so the label reads like "Nord 3/12 IK:123456789".
                    iCurRecNum += 1
                    'GP Krankenkasse gemäß der Recordinhalte anlegen bzw. ggf. updaten
                    Dim lIK_Aus As Integer = CInt(drIK.Item("IK_Aus"))

                    Me.CurIKProgressInfo = sAusName & " " & iCurRecNum.ToString & "/" & iRecordCount.ToString & " IK:" & lIK_Aus.ToString
                    ' The handler runs on the UI thread, so DoEvents is what lets the bound label
                    ' repaint between rows.
                    Application.DoEvents()

                    ' Nz turns DBNull address fields into empty strings. GPName is cast without
                    ' Nz, so a null name throws, and the Catch below ends the whole run.
                    lGPID = clsGP.InsertGPKrKa(_cnn, lIK_Aus, CStr(drIK.Item("GPName")), _
                                            CStr(clsNullAndNothing.Nz(drIK.Item("PLZ"), "")), _
                                            CStr(clsNullAndNothing.Nz(drIK.Item("Ort"), "")), _
                                            CStr(clsNullAndNothing.Nz(drIK.Item("Strasse"), "")), _
                                            "", clsGlobals.KrKaTypEnum.GKV, clsGlobals.KrKaSubTypEnum.None, _
                                            bUpdateKrKa, True, True _
                                            )
                    ' A group assignment is made only when a group exists and InsertGPKrKa
                    ' returned a positive partner ID.
                    If lGPGrID <> 0 AndAlso lGPID > 0 Then
                        'Krankenkassen-GP der entsprechenden Gruppe zuordnen
                        clsGP.PutGPToGPGr(_cnn, lGPID, lGPGrID)
                    End If
                    ' This is independent of the per-entry group, so one partner can end up in
                    ' both groups.
                    If bAddKrKaToGPGrKrKaSonderabrechnung AndAlso lGPID > 0 Then
                        clsGP.PutGPToGPGr(_cnn, lGPID, clsGlobals.GPGrEnum.KrankenkasseMitSonderAbrechnung)
                    End If


                Next drIK

            Next drv
            Me.CurIKProgressInfo = "fertig..."
            MsgBox("fertig!")
        Catch ex As Exception
            ' An exception stops all remaining entries and rows. Rows written before it stay in
            ' the database, since nothing here runs in a transaction.
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.Standard, clsEnums.OkProtectionLevelEnum.None, "")
        Finally
            Me.Cursor = Cursors.Default
            ' Close runs on success and on error alike, including when Open itself failed.
            _cnn.Close()
        End Try
    End Sub

    Private _CurIKProgressInfo As String
    ''' <summary>
    ''' Bound to lblCurIKProgressInfo in Load. The insert loop sets it once per IK row, and
    ''' "fertig..." marks the end of a run.
    ''' </summary>
    Public Property CurIKProgressInfo As String
        Get
            Return _CurIKProgressInfo
        End Get
        Set(ByVal value As String)
            _CurIKProgressInfo = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("CurIKProgressInfo"))
            RaiseEvent CurIKProgressInfoChanged(Me, EventArgs.Empty)
        End Set
    End Property
    Public Event CurIKProgressInfoChanged As EventHandler

    Private Sub btnCheckExistIK_Click(sender As Object, e As EventArgs) Handles btnCheckExistIK.Click
        Dim sInvalidList As String = ""
        Dim iCount As Integer = 0
        ' Takes only partners that have a GPKrKa row and a positive KrKaIK, so zero or missing IKs
        ' are never checked.
        Dim dt As DataTable = clsDataSQLTools.GetDataTableByReader(_cnn, "SELECT GP.GPID, GPFaName, KrKaIK FROM GP INNER JOIN GPKrKa ON GP.GPID = GPKrKa.GPID WHERE KrKaIK>0")

        For Each dr As DataRow In dt.Rows
            Dim iIK As Integer = CInt(dr.Item("KrKaIK"))
            Dim bValid As Boolean = clsRez.CheckIKNr(iIK)
            If bValid = False Then
                iCount += 1
                ' Each invalid partner adds one line of the form "IK, company name (GPID:n)".
                sInvalidList &= iIK.ToString & ", " & dr.Item("GPFaName") & " (GPID:" & dr.Item("GPID").ToString & ")" & vbNewLine
            End If
        Next dr

        ' When every IK passes, nothing is shown and txtInvalidIKList keeps the text from any
        ' earlier run.
        If iCount > 0 Then
            MsgBox("Es wurden " & iCount.ToString & " gemäß Prüfziffer-Verfahren ungültige IK's gefunden.")
            sInvalidList = clsString.CutString(sInvalidList, vbNewLine, clsEnums.CutStringLeftRightEnum.RightString, True, False, -1, 0)

            Debug.Print(sInvalidList)

            txtInvalidIKList.Text = sInvalidList
        End If
    End Sub

    Private Sub btnSetKrKaGPVornameToIK_Click(sender As Object, e As EventArgs) Handles btnSetKrKaGPVornameToIK.Click
        Dim sSQL As String
        Me.Cursor = Cursors.WaitCursor
        Try
            _cnn.Open()
            ' Only partners whose first name is NULL are selected, so running this again skips
            ' those already filled.
            sSQL = "SELECT GP.GPID, GPName, GPVorname, GPFaName, KrKaIK FROM GP INNER JOIN GPKrKa ON GP.GPID=GPKrKa.GPID WHERE GPVorname IS NULL"
            Dim dt As DataTable = clsDataSQLTools.GetDataTableByReader(_cnn, sSQL)
            ' One command object is reused for every row; only its CommandText changes.
            Dim cmd As DbCommand = _cnn.CreateCommand

            For Each dr As DataRow In dt.Rows
                ' For KrKaIK 123456789 the first name becomes "(123456789)", quoted through
                ' CreateSQLText.
                sSQL = "UPDATE GP SET GPVorname=" & _
                        clsDataSQLTools.CreateSQLText("(" & dr.Item("KrKaIK").ToString & ")", "NULL") & _
                        " WHERE GPID=" & dr.Item("GPID").ToString

                cmd.CommandText = sSQL
                cmd.ExecuteNonQuery()
                ' DoEvents keeps the form responsive during long update runs, though nothing here
                ' shows progress.
                Application.DoEvents()
            Next

            MsgBox("fertig")
        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.Standard, clsEnums.OkProtectionLevelEnum.None, "")
        Finally
            Me.Cursor = Cursors.Default
            _cnn.Close()
        End Try
    End Sub
End Class
