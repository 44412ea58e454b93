Imports System.Data.Odbc
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Answers modal dialogs from a WinForms timer on the test thread: the first open form that fits,
''' or with blnEvery each one. While it is still open at a later tick, the last form opened is
''' closed, one a tick, and an exception in the answer disposes it, so a failing test fails and does
''' not hang. The timer gives up after 20 s without a form to answer; dispose it to stop it sooner.
''' </summary>
Public Module FormsHelpers
    Public Function AnswerForm(Of T As Form)(ByVal answer As Action(Of T), Optional ByVal blnEvery As Boolean = False) As Timer
        Return AnswerForm(Function(f) TypeOf f Is T, Sub(f) answer(DirectCast(f, T)), blnEvery)
    End Function

    Public Function AnswerForm(ByVal fits As Func(Of Form, Boolean), ByVal answer As Action(Of Form), Optional ByVal blnEvery As Boolean = False) As Timer
        Dim frmSeen As Form = Nothing
        Dim intTicks As Integer = 0
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 intTicks += 1
                                 If frmSeen IsNot Nothing AndAlso Not frmSeen.IsDisposed AndAlso frmSeen.Visible Then
                                     ' Left open, or held by a window it opened: the last form opened goes, one a tick.
                                     Dim frmLast As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                                     frmLast.Close()
                                     frmLast.Dispose()
                                     Return
                                 End If
                                 If frmSeen IsNot Nothing AndAlso Not blnEvery Then tmr.Stop() : Return
                                 Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f IsNot frmSeen AndAlso fits(f))
                                 If frm Is Nothing Then
                                     If intTicks > 100 Then tmr.Stop()
                                     Return
                                 End If
                                 frmSeen = frm
                                 intTicks = 0
                                 ' Run from the message queue, not in the tick: Mono does not tick a timer whose
                                 ' handler still runs, as it would behind a window the answer opens.
                                 frm.BeginInvoke(Sub()
                                                     Try
                                                         answer(frm)
                                                     Catch ex As Exception
                                                         frm.Dispose()
                                                     End Try
                                                 End Sub)
                             End Sub
        tmr.Start()
        Return tmr
    End Function

    ''' <summary>
    ''' The control named strName anywhere on frm.
    ''' </summary>
    Public Function Ctl(Of T As Control)(ByVal frm As Control, ByVal strName As String) As T
        Return DirectCast(frm.Controls.Find(strName, True).Single, T)
    End Function

    ''' <summary>
    ''' Lets the message loop run until done() or strTimeout_s seconds pass.
    ''' </summary>
    Public Function PumpUntil(ByVal done As Func(Of Boolean), Optional ByVal intTimeout_s As Integer = 20) As Boolean
        Dim dtmEnd As Date = Now.AddSeconds(intTimeout_s)
        Do Until done() OrElse Now > dtmEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return done()
    End Function

    ''' <summary>
    ''' An open connection to a new database file through the Access ODBC stand-in, with the
    ''' statements run on it; the file is deleted when the connection is disposed.
    ''' </summary>
    Public Function NewAccessDb(ByVal ParamArray strSQL() As String) As OdbcConnection
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & ".mdb")
        Dim cnn As New OdbcConnection("Driver={Microsoft Access Driver (*.mdb)};Dbq=" & strFile & ";")
        AddHandler cnn.Disposed, Sub() IO.File.Delete(strFile)
        cnn.Open()
        For Each strStmt As String In strSQL
            Using cmd As New OdbcCommand(strStmt, cnn)
                cmd.ExecuteNonQuery()
            End Using
        Next
        Return cnn
    End Function
End Module

''' <summary>
''' A Python server (SMTP receiver, web server) on 127.0.0.1 and a free port, with what it prints.
''' </summary>
Public Class LocalServer
    Implements IDisposable
    Public ReadOnly Port As Integer
    Private ReadOnly _prc As Process
    Private ReadOnly _sbOut As New Text.StringBuilder

    ''' <param name="strArgs">python3 arguments; {0} stands for the port.</param>
    Public Sub New(ByVal strArgs As String)
        Dim lsn As New TcpListener(IPAddress.Loopback, 0)
        lsn.Start() : Port = CType(lsn.LocalEndpoint, IPEndPoint).Port : lsn.Stop()
        _prc = New Process With {.StartInfo = New ProcessStartInfo("python3", "-u " & String.Format(strArgs, Port)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}}
        AddHandler _prc.OutputDataReceived, Sub(s, e)
                                                 SyncLock _sbOut
                                                     _sbOut.AppendLine(e.Data)
                                                 End SyncLock
                                             End Sub
        _prc.Start()
        _prc.BeginOutputReadLine() : _prc.BeginErrorReadLine()
        Assert.True(PumpUntil(Function() CanConnect(), 10), "server did not start: " & strArgs)
    End Sub

    Private Function CanConnect() As Boolean
        Try
            Using c As New TcpClient("127.0.0.1", Port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Public ReadOnly Property Output As String
        Get
            SyncLock _sbOut
                Return _sbOut.ToString
            End SyncLock
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _prc.HasExited Then _prc.Kill()
        _prc.WaitForExit(5000)
    End Sub
End Class
