Imports System.Data.Common
Imports System.Data.Odbc
Imports System.IO

' Error windows are found through Application.OpenForms, which all threads share, so the tests run
' one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh database file, reached through the Access ODBC stand-in (stubs/access-odbc), in its own
''' temp folder: tables Art and Pos with a few rows. Used as an xunit class fixture, so each test
''' class gets its own file.
''' </summary>
Public Class TestAccessDb
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath, "TeldaRixDb_" & Guid.NewGuid.ToString("N"))

    Public ReadOnly Property CnnStr As String
        Get
            Return "Driver={Microsoft Access Driver (*.mdb)};Dbq=" & Path.Combine(Folder, "Test.mdb") & ";"
        End Get
    End Property

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Using cnn As DbConnection = Open()
            For Each strSQL As String In {
                "CREATE TABLE Art (ID INTEGER PRIMARY KEY AUTOINCREMENT, Name TEXT(50) NOT NULL DEFAULT 'x', Preis DOUBLE, Menge INTEGER DEFAULT 5, Datum DATETIME)",
                "CREATE TABLE Pos (PosID INTEGER PRIMARY KEY, ArtID INTEGER, Anz INTEGER)",
                "INSERT INTO Art (Name, Preis, Datum) VALUES ('Apfel', 1.5, #2024-05-06 07:08:09#)",
                "INSERT INTO Art (Name, Preis) VALUES ('Birne', 2)",
                "INSERT INTO Art (Name, Preis) VALUES ('Kirsche', 3.5)",
                "INSERT INTO Pos (PosID, ArtID, Anz) VALUES (1, 1, 10), (2, 1, 20), (3, 2, 30), (4, 3, 40)"}
                Dim cmd As DbCommand = cnn.CreateCommand
                cmd.CommandText = strSQL
                cmd.ExecuteNonQuery()
            Next
        End Using
    End Sub

    ''' <summary>An open connection to the file.</summary>
    Public Function Open() As DbConnection
        Dim cnn As New OdbcConnection(CnnStr)
        cnn.Open()
        Return cnn
    End Function

    ''' <summary>
    ''' Answers each error window (frmErrorDisplay, modal) that opens while the returned timer runs,
    ''' typing its OK-protection code, and keeps its text in lstTexts (FormsHelpers.AnswerForm).
    ''' </summary>
    Public Shared Function AnswerErrorWindows(lstTexts As List(Of String)) As Timer
        Return AnswerForm(Of frmErrorDisplay)(Sub(frm)
                                                  lstTexts.Add(Ctl(Of TextBox)(frm, "txtErrorString").Text)
                                                  Ctl(Of TextBox)(frm, "txtOkProtectionCodeInp").Text = frm.OkProtectionCode
                                                  Ctl(Of Button)(frm, "btnOK").PerformClick()
                                              End Sub, blnEvery:=True)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub
End Class
