Imports System.IO

''' <summary>
''' T21: downloads from Python's http.server on 127.0.0.1, serving a temporary folder.
''' </summary>
Public Class WebClientTests
    Implements IDisposable
    ''' <summary>
    ''' Each test instance gets its own random temp folder. The local server serves it and Dispose
    ''' deletes it.
    ''' </summary>
    Private ReadOnly _strDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private ReadOnly _srv As LocalServer
    ''' <summary>
    ''' 300000 bytes of the values 0 to 250, repeating. The byte-by-byte comparisons below check the
    ''' whole downloaded file.
    ''' </summary>
    Private ReadOnly _bytBig As Byte() = Enumerable.Range(0, 300000).Select(Function(i) CByte(i Mod 251)).ToArray

    Public Sub New()
        ' Written as UTF-8 without a BOM, so the file holds exactly the text's UTF-8 bytes, which
        ' the Latin-1 checks depend on.
        File.WriteAllText(Path.Combine(_strDir, "gruss.txt"), "Grüße aus T21", New Text.UTF8Encoding(False))
        File.WriteAllBytes(Path.Combine(_strDir, "gross.bin"), _bytBig)
        ' The server serves _strDir, and Url reads its port back from _srv.Port.
        _srv = New LocalServer("-m http.server --bind 127.0.0.1 --directory " & _strDir & " {0}")
    End Sub

    ''' <summary>
    ''' Builds a loopback URL for a file in the served folder.
    ''' </summary>
    Private Function Url(ByVal strFile As String) As String
        Return "http://127.0.0.1:" & _srv.Port & "/" & strFile
    End Function

    <Fact>
    Public Sub FileAndStringAtOnceWithProgressForm()
        Dim wc As New clsWebClient
        Dim strLocal As String = Path.Combine(_strDir, "geladen.bin")
        ' True shows the progress form during the download. The check below shows the form is gone
        ' again afterwards.
        Assert.True(wc.DownloadFile(Url("gross.bin"), strLocal, True))
        Assert.Equal(_bytBig, File.ReadAllBytes(strLocal))
        ' The third argument is the value returned on failure, as the missing-file case in the
        ' proxy test shows.
        Assert.Equal("Grüße aus T21", wc.DownloadString(Url("gruss.txt"), "utf-8", "$ERROR$", True))
        ' The encoding named decodes the text: the same bytes read as Latin-1.
        Dim strLatin1 As String = Text.Encoding.GetEncoding("iso-8859-1").GetString(Text.Encoding.UTF8.GetBytes("Grüße aus T21"))
        Assert.Equal(strLatin1, wc.DownloadString(Url("gruss.txt"), "iso-8859-1"))
        Assert.Empty(Application.OpenForms.OfType(Of frmProgressBar))
        Assert.False(wc.DownLoadError)
    End Sub

    <Fact>
    Public Sub FileAndStringAsyncWithProgressForm()
        Dim wc As New clsWebClient
        Dim strLocal As String = Path.Combine(_strDir, "async.bin")
        Dim blnFileDone As Boolean = False
        ' The completed event passes the cancel flag, so the file counts as done only when the
        ' download was not cancelled.
        AddHandler wc.AsyncDownloadFileCompleted, Sub(blnCancelled) blnFileDone = Not blnCancelled
        wc.DownloadFileAsync(Url("gross.bin"), strLocal, True)
        ' The progress form is already open when DownloadFileAsync returns, so its controls can be
        ' found before the download ends.
        Dim frm As frmProgressBar = Application.OpenForms.OfType(Of frmProgressBar).Single
        Dim pgb As ProgressBar = Ctl(Of ProgressBar)(frm, "pgb1"), lbl As Label = Ctl(Of Label)(frm, "lblValueInfoText1")
        Assert.True(PumpUntil(Function() blnFileDone))
        Assert.Equal(_bytBig, File.ReadAllBytes(strLocal))
        Assert.Equal(100, pgb.Value)
        ' 300000 / 1048576 ≈ 0.286, shown as 0.29 MB. Replacing the comma makes the check work
        ' whatever decimal separator the culture uses.
        Assert.Equal("0.29 / 0.29 MB", lbl.Text.Replace(",", "."))
        ' Once the async download completes, the form is closed without the test doing it.
        Assert.Empty(Application.OpenForms.OfType(Of frmProgressBar))

        Dim wcString As New clsWebClient
        Dim strGot As String = Nothing
        ' The event passes the downloaded text. strGot stays Nothing until the event fires, which
        ' ends the wait below.
        AddHandler wcString.AsyncDownloadStringCompledet, Sub(blnCancelled, strDownloaded) strGot = strDownloaded
        wcString.DownloadStringAsync(Url("gruss.txt"), "utf-8", True)
        Assert.True(PumpUntil(Function() strGot IsNot Nothing))
        Assert.Equal("Grüße aus T21", strGot)
        Assert.Equal("Grüße aus T21", wcString.DownloadedString)
        Assert.True(wcString.DownloadCompleted)
        Assert.Empty(Application.OpenForms.OfType(Of frmProgressBar))
    End Sub

    <Fact>
    Public Sub ProxyAndCodePageGivenAndMissingFilesGiveErrors()
        ' Asked as a proxy, http.server serves the full URL as a path below its folder.
        Directory.CreateDirectory(Path.Combine(_strDir, "http:", "t21.invalid"))
        File.WriteAllText(Path.Combine(_strDir, "http:", "t21.invalid", "seite.txt"), "über den Proxy")
        Dim strErr As String = ""
        ' Every error window is read and closed, and its text is added to strErr so the checks
        ' below can look for 404.
        Using tmr As Timer = AnswerForm(Of frmErrorDisplay)(Sub(frm)
                                                                strErr &= Ctl(Of TextBox)(frm, "txtErrorString").Text
                                                                frm.Dispose()
                                                            End Sub, blnEvery:=True)
            Dim wc As New clsWebClient
            ' The local server itself is set as the proxy, so requests for t21.invalid reach the
            ' files made above.
            Assert.True(wc.SetWebClientProxyMode(clsWebClient.ProxyModeEnum.useGivenParameters, "127.0.0.1", _srv.Port))
            Assert.Equal("über den Proxy", wc.DownloadString("http://t21.invalid/seite.txt", "utf-8"))
            ' An encoding given by its code page number: the UTF-8 bytes read as Latin-1.
            Assert.Equal("Ã¼ber den Proxy", wc.DownloadString("http://t21.invalid/seite.txt", "28591"))
            Assert.False(wc.DownLoadError)

            ' At once with the progress form: the form is closed when the download fails.
            Assert.Equal("$ERROR$", wc.DownloadString("http://t21.invalid/fehlt.txt", "", "$ERROR$", True))
            Assert.False(New clsWebClient().DownloadFile(Url("fehlt.bin"), Path.Combine(_strDir, "nichts.bin"), True))
            Assert.Empty(Application.OpenForms.OfType(Of frmProgressBar))
            ' The failed DownloadString set DownLoadError on wc, and it stays set until wc's next
            ' download.
            Assert.True(wc.DownLoadError)
            Assert.Contains("404", strErr)
            ' A later download that works clears the error.
            Assert.Equal("über den Proxy", wc.DownloadString("http://t21.invalid/seite.txt", "utf-8"))
            Assert.False(wc.DownLoadError)

            ' No proxy means a direct connection, even where the system names one (Mono reads
            ' http_proxy): t21.invalid is not found.
            Dim strProxyEnv As String = Environment.GetEnvironmentVariable("http_proxy")
            Try
                Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & _srv.Port)
                ' With no encoding or error text given, the failed download still returns $ERROR$.
                Assert.Equal("$ERROR$", New clsWebClient().DownloadString("http://t21.invalid/seite.txt"))
            Finally
                ' Puts back the earlier value, even Nothing, so other tests see the environment as
                ' it was.
                Environment.SetEnvironmentVariable("http_proxy", strProxyEnv)
            End Try

            ' Async, a missing file is an error as at once: DownLoadError and the error window.
            strErr = ""
            Dim wcFile As New clsWebClient, wcString As New clsWebClient
            wcFile.DownloadFileAsync(Url("fehlt.bin"), Path.Combine(_strDir, "leer.bin"))
            ' DownloadCompleted also turns True when a download fails, so waiting on it ends in
            ' both cases.
            Assert.True(PumpUntil(Function() wcFile.DownloadCompleted))
            wcString.DownloadStringAsync(Url("fehlt.txt"))
            Assert.True(PumpUntil(Function() wcString.DownloadCompleted))
            Assert.True(wcFile.DownLoadError)
            Assert.True(wcString.DownLoadError)
            Assert.Contains("404", strErr)

            ' A second async download on the same client starts with fresh flags.
            wcFile.DownloadFileAsync(Url("gross.bin"), Path.Combine(_strDir, "leer.bin"))
            ' Checked right after the start, before any messages are pumped, so the flag from the
            ' failed run must have been reset by the new start.
            Assert.False(wcFile.DownloadCompleted)
            Assert.True(PumpUntil(Function() wcFile.DownloadCompleted))
            Assert.False(wcFile.DownLoadError)
            Assert.Equal(_bytBig, File.ReadAllBytes(Path.Combine(_strDir, "leer.bin")))
        End Using
    End Sub

    ''' <summary>
    ''' Closes any progress form that a failed test left open, then stops the server before deleting
    ''' its folder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each frm In Application.OpenForms.OfType(Of frmProgressBar).ToList
            frm.Dispose()
        Next
        _srv.Dispose()
        Directory.Delete(_strDir, True)
    End Sub
End Class
