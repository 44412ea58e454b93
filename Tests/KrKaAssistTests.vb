Imports System.Data.Common
Imports System.IO
Imports System.Reflection
Imports KrKaAssist

''' <summary>
''' K1-K6 through frm_MM's own handlers, on a fresh database file made from SBMainDB.sql where the
''' setting SBMainDB (Tests/App.config) points. A Forms timer answers each message box (Yes only for
''' the group named in _sYesFor) and each error window.
''' </summary>
Public Class KrKaAssistTests
    Implements IDisposable

    ''' <summary>
    ''' The database path comes from the application settings. Dispose deletes its whole folder.
    ''' </summary>
    Private ReadOnly _sDB As String = clsDataConnect.GetDBFileFullPathFromApplDBs("", Nothing)
    ''' <summary>
    ''' Each test instance has its own timer. Start hooks AnswerOpenForms to it.
    ''' </summary>
    Private ReadOnly _tmr As New Timer With {.Interval = 100}
    ''' <summary>
    ''' Each entry is the box text, then "|", then the main form's progress label at that moment. An
    ''' example is "fertig!|fertig...".
    ''' </summary>
    Private ReadOnly _lstBoxes As New List(Of String)   ' message box text | progress label text then
    Private ReadOnly _lstErrors As New List(Of String)
    Private ReadOnly _lstSeen As New List(Of Form)
    ''' <summary>
    ''' A question box whose text contains this value is answered Yes; other question boxes are
    ''' answered No.
    ''' </summary>
    Private _sYesFor As String = "-"
    Private _frm As frm_MM

    ''' <summary>Makes the database file (unless bNoDB) and shows the form; the timer starts on this thread.</summary>
    Private Sub Start(Optional ByVal bNoDB As Boolean = False)
        If Not bNoDB Then
            Directory.CreateDirectory(Path.GetDirectoryName(_sDB))
            ' The sqlite3 command line reads SBMainDB.sql into a new file. WaitForExit makes sure
            ' the tables exist before the form loads.
            Process.Start("sqlite3", """" & _sDB & """ "".read '" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SBMainDB.sql") & "'""").WaitForExit()
        End If
        AddHandler _tmr.Tick, AddressOf AnswerOpenForms
        ' The timer must run before the form's handlers open modal boxes. Those boxes run their
        ' own message loop, in which the timer keeps ticking.
        _tmr.Start()
        _frm = New frm_MM
        _frm.Show()
    End Sub

    Private Sub AnswerOpenForms(sender As Object, e As EventArgs)
        ' ToList takes a copy because disposing forms changes OpenForms during the loop.
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
            ' Only buttons placed directly on the form, which is where these windows keep theirs.
            Dim btns As List(Of Button) = frm.Controls.OfType(Of Button).ToList
            If _lstSeen.Contains(frm) Then
                frm.Dispose()   ' a window that its button left open: the test fails, not hangs
            ElseIf TypeOf frm Is frmErrorDisplay Then
                _lstSeen.Add(frm)
                _lstErrors.Add(frm.Controls("txtErrorString").Text)
                ' Typing the window's own code unlocks OK, as in the error handler tests.
                frm.Controls("txtOkProtectionCodeInp").Text = DirectCast(frm, frmErrorDisplay).OkProtectionCode
                btns.First(Function(b) b.Name = "btnOK").PerformClick()
            ElseIf frm.GetType.Name = "MessageBoxForm" Then
                _lstSeen.Add(frm)
                ' The box text is read from its non-public field msgbox_text by reflection.
                Dim sText As String = CStr(frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm))
                _lstBoxes.Add(sText & "|" & Ctl(Of Label)("lblCurIKProgressInfo").Text)
                ' A box with one button gets that button pressed. Otherwise the answer is Yes or
                ' No, depending on _sYesFor.
                Dim sAnswer As String = If(btns.Count = 1, btns(0).Text, If(sText.Contains(_sYesFor), "Yes", "No"))
                btns.First(Function(b) b.Text = sAnswer).PerformClick()
            End If
        Next
    End Sub

    Private Function Ctl(Of T As Control)(ByVal sName As String) As T
        ' Searches the main form only, takes the first match and shadows the module's Ctl inside
        ' this class.
        Return DirectCast(_frm.Controls.Find(sName, True)(0), T)
    End Function

    Private Sub Check(ByVal ParamArray sTenders() As String)
        Dim clb As CheckedListBox = Ctl(Of CheckedListBox)("clbAus")
        For i As Integer = 0 To clb.Items.Count - 1
            ' Checks exactly the named tenders, by display text, and unchecks all others.
            clb.SetItemChecked(i, sTenders.Contains(clb.GetItemText(clb.Items(i))))
        Next
    End Sub

    Private Sub Click(ByVal sButton As String)
        Ctl(Of Button)(sButton).PerformClick()
    End Sub

    ''' <summary>Runs sSQL on the database file; its rows as "a|b; c|d".</summary>
    Private Function Sql(ByVal sSQL As String) As String
        ' Opens its own connection for each call, so it can also run before or between button
        ' clicks.
        Using cnn As DbConnection = clsDataConnect.GetSBMainDBcnn, cmd As DbCommand = cnn.CreateCommand
            cnn.Open()
            cmd.CommandText = sSQL
            Dim lst As New List(Of String)
            Using rdr As DbDataReader = cmd.ExecuteReader
                While rdr.Read
                    ' Each field is turned into a string, so a NULL appears as empty text, as in
                    ' "1001|Süd-Kasse|".
                    lst.Add(String.Join("|", Enumerable.Range(0, rdr.FieldCount).Select(Function(i) rdr(i).ToString)))
                End While
            End Using
            Return String.Join("; ", lst)
        End Using
    End Function

    <Fact>
    Public Sub K1_LoadShowsVersionTendersAndDBPath()
        Start()
        ' The form title ends with the assembly version in parentheses.
        Assert.EndsWith(" (" & GetType(frm_MM).Assembly.GetName.Version.ToString & ")", _frm.Text)
        Dim clb As CheckedListBox = Ctl(Of CheckedListBox)("clbAus")
        Assert.Equal({"Nord", "Süd", "Ost"}, clb.Items.Cast(Of Object).Select(Function(o) clb.GetItemText(o)))
        Assert.Equal(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "KrKaTest", "SBMain.mdb"), Ctl(Of TextBox)("txtSBDBFullPath").Text)
        Assert.StartsWith("Dieser Assistent legt", Ctl(Of Label)("Label2").Text)
    End Sub

    <Fact>
    Public Sub K2toK4_InsertPutsInsurersIntoTenderGroupAfterYesOnlyAndIntoSystemGroup()
        Start()
        Check("Nord", "Süd")
        _sYesFor = "'Süd-Kasse'"   ' No for Nord declines Nord's group only
        Click("btnInsertGPKrKa")

        ' Two group questions, one each for Nord and Süd, then the closing box.
        Assert.Equal(3, _lstBoxes.Count)
        Assert.StartsWith("GP-Gruppe 'Nord-Kasse' anlegen", _lstBoxes(0))
        Assert.StartsWith("GP-Gruppe 'Süd-Kasse' anlegen", _lstBoxes(1))
        ' When the Süd question appears, the progress label shows Nord done at 3/3 with its last
        ' IK.
        Assert.EndsWith("|Nord 3/3 IK:103723180", _lstBoxes(1))
        Assert.Equal("fertig!|fertig...", _lstBoxes(2))
        Assert.Equal("1|102830100|hkk Krankenkasse|(102830100); 2|101431252|Techniker Krankenkasse|(101431252); 3|103723180|DAK-Gesundheit|(103723180); " &
                     "4|105921447|AOK Bayern - Die Gesundheitskasse|(105921447); 5|104806251|BARMER|(104806251)",
                     Sql("SELECT GP.GPID, KrKaIK, GPName, GPVorname FROM GP INNER JOIN GPKrKa ON GP.GPID=GPKrKa.GPID ORDER BY GP.GPID"))
        ' Group 10 exists with SysDS 1 even though Nord's group was declined. Group 1001 exists
        ' only for Süd, which got Yes.
        Assert.Equal("10|Krankenkasse mit Sonder-Taxe|1; 1001|Süd-Kasse|", Sql("SELECT GPGrID, GPGruppe, SysDS FROM GPGr ORDER BY GPGrID"))
        ' Group 10 holds all five insurers, while 1001 holds only Süd's 2, 4 and 5.
        Assert.Equal("10|1; 10|2; 10|3; 10|4; 10|5; 1001|2; 1001|4; 1001|5", Sql("SELECT GPGrID, GPID FROM GPGPGr ORDER BY GPGrID, GPID"))
        Assert.Empty(_lstErrors)
    End Sub

    <Fact>
    Public Sub K2_RerunUpdatesFoundInsurerOnlyWithUpdateChecked()
        Start()
        Check("Süd")
        Ctl(Of CheckBox)("cbxSetGPGPGr").Checked = False
        Click("btnInsertGPKrKa")
        Sql("UPDATE GP SET GPName='Alt', Ort='Altort' WHERE GPID=2")
        Ctl(Of CheckBox)("cbxUpdateKrKa").Checked = False
        Click("btnInsertGPKrKa")
        ' With update unchecked, the rerun leaves the changed name and town in place.
        Assert.Equal("2|Alt|Altort", Sql("SELECT GPID, GPName, Ort FROM GP WHERE GPID=2"))
        Ctl(Of CheckBox)("cbxUpdateKrKa").Checked = True
        ' With update checked, the rerun writes the original values back.
        Click("btnInsertGPKrKa")

        Assert.Equal("1|AOK Bayern - Die Gesundheitskasse|München; 2|Techniker Krankenkasse|Hamburg; 3|BARMER|Wuppertal", Sql("SELECT GPID, GPName, Ort FROM GP ORDER BY GPID"))
        ' Still three links after three runs, so a rerun adds no duplicates.
        Assert.Equal("3", Sql("SELECT COUNT(*) FROM GPKrKa"))
        Assert.Equal("10", Sql("SELECT GPGrID FROM GPGr"))
        Assert.Equal("10|1; 10|2; 10|3", Sql("SELECT GPGrID, GPID FROM GPGPGr ORDER BY GPID"))
        Assert.Equal({"fertig!|fertig...", "fertig!|fertig...", "fertig!|fertig..."}, _lstBoxes)
        Assert.Empty(_lstErrors)
    End Sub

    Private Sub AddInsurers()
        ' 101431252 has the right check digit, and the other two IKs do not. GPID 3 already has a
        ' Vorname.
        Sql("INSERT INTO GP (GPID, GPFaName, GPVorname) VALUES (1, 'Gute BKK', NULL), (2, 'Falsche BKK', NULL), (3, 'Falsche IKK', 'Frei')")
        Sql("INSERT INTO GPKrKa (GPID, KrKaIK) VALUES (1, 101431252), (2, 101431257), (3, 108310401)")
    End Sub

    <Fact>
    Public Sub K5_CheckIKListsInvalidCheckDigits()
        Start()
        AddInsurers()
        Click("btnCheckExistIK")
        ' Only the two wrong IKs are counted. The progress label is empty at that moment.
        Assert.Equal("Es wurden 2 gemäß Prüfziffer-Verfahren ungültige IK's gefunden.|", _lstBoxes.Single)
        Assert.Equal("101431257, Falsche BKK (GPID:2)" & vbNewLine & "108310401, Falsche IKK (GPID:3)", Ctl(Of TextBox)("txtInvalidIKList").Text)
    End Sub

    <Fact>
    Public Sub K6_FillsOnlyNullVornameWithIK()
        Start()
        AddInsurers()
        Click("btnSetKrKaGPVornameToIK")
        Assert.Equal("fertig|", _lstBoxes.Single)
        ' Only NULL Vornamen are set to the IK in parentheses, and "Frei" stays.
        Assert.Equal("1|(101431252); 2|(101431257); 3|Frei", Sql("SELECT GPID, GPVorname FROM GP ORDER BY GPID"))
    End Sub

    <Fact>
    Public Sub MissingDatabaseFolderShowsErrorWindow()
        ' Neither the database file nor its folder is made.
        Start(bNoDB:=True)
        Check("Nord")
        Click("btnInsertGPKrKa")
        ' The failed connection shows an error window and no message box, and the main form stays
        ' open.
        Assert.Contains("connect failed", _lstErrors.Single)
        Assert.Empty(_lstBoxes)
        Assert.True(_frm.Visible)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer is disposed first so that it cannot tick while the forms are disposed.
        _tmr.Dispose()
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
            frm.Dispose()
        Next
        ' Deletes the folder recursively, together with the database file the test made.
        If Directory.Exists(Path.GetDirectoryName(_sDB)) Then Directory.Delete(Path.GetDirectoryName(_sDB), True)
    End Sub
End Class
