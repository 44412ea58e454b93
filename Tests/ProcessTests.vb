Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' T22: processes started through clsDiagnostics, and the open command of a file type from the
''' registry (Mono emulates HKEY_CLASSES_ROOT). ShowWinExplorer starts explorer.exe, which only
''' Windows has.
''' </summary>
Public Class ProcessTests
    <Fact>
    Public Sub StartProcessWaitsOrGivesIdAndShowsMissingProgram()
        Dim strFile As String = Path.GetTempFileName()
        Environment.SetEnvironmentVariable("T22_WERT", "aus T22")
        Try
            ' The shell has written the file by the time this call returns 0, as the read on the
            ' next line shows. /bin/sh does not expand %T22_WERT%, so the value must be filled in
            ' before the shell runs.
            Assert.Equal(0, clsDiagnostics.StartProcess("/bin/sh", "-c ""echo %T22_WERT% > '" & strFile & "'""", clsDiagnostics.ProcessWindowStyleEnum.windowStyle_Hidden, 0))
            Assert.Equal("aus T22", File.ReadAllText(strFile).Trim)

            File.Delete(strFile)
            ' With no further arguments the call returns at once with the process id. The shell
            ' writes its own pid through $$, so the test waits until the line with its closing LF
            ' is there.
            Dim intId As Integer = clsDiagnostics.StartProcess("/bin/sh", "-c ""echo $$ > '" & strFile & "'""")
            Assert.True(PumpUntil(Function() File.Exists(strFile) AndAlso File.ReadAllText(strFile).EndsWith(vbLf), 5))
            Assert.Equal(intId.ToString, File.ReadAllText(strFile).Trim)

            ' A missing program makes StartProcess return -1 and open the error window, whose text
            ' names the Win32Exception. The handler reads that text and clicks OK.
            Dim strErr As String = ""
            AnswerForm(Of frmErrorDisplay)(Sub(frm)
                                               strErr = Ctl(Of TextBox)(frm, "txtErrorString").Text
                                               Ctl(Of Button)(frm, "btnOK").PerformClick()
                                           End Sub)
            Assert.Equal(-1, clsDiagnostics.StartProcess("/bin/gibt-es-nicht"))
            Assert.Contains("Win32Exception", strErr)
        Finally
            File.Delete(strFile)
        End Try
    End Sub

    <Fact>
    Public Sub OpenCommandOfFileExtensionFromRegistry()
        ' Registers a file type in the usual way: the extension key's default value names the
        ' type, and that type's shell\open\command holds the command line with %1.
        Using k As RegistryKey = Registry.ClassesRoot.CreateSubKey(".t22test")
            k.SetValue(Nothing, "T22Datei")
        End Using
        Using k As RegistryKey = Registry.ClassesRoot.CreateSubKey("T22Datei\shell\open\command")
            k.SetValue(Nothing, "/usr/bin/t22view %1 -x")
        End Using
        Try
            Dim strApp As String = "", strCmd As String = ""
            ' The extension given without a dot is found. The app is the command's first token,
            ' and in the command line %1 becomes the quoted file path while the trailing -x is
            ' dropped.
            Assert.True(clsToolsDiv.GetApplicationOnFileExtension("t22test", strApp, "/tmp/mein text.t22test", strCmd))
            Assert.Equal("/usr/bin/t22view", strApp)
            Assert.Equal("/usr/bin/t22view ""/tmp/mein text.t22test""", strCmd)
            ' An extension with no registry key gives False.
            Assert.False(clsToolsDiv.GetApplicationOnFileExtension(".t22unbekannt", strApp))
        Finally
            Registry.ClassesRoot.DeleteSubKeyTree(".t22test")
            Registry.ClassesRoot.DeleteSubKeyTree("T22Datei")
        End Try
    End Sub
End Class
