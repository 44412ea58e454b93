' Wraps one WebClient for COM and .NET callers, offering blocking and background downloads of
' files and strings, proxy and encoding settings, and an optional progress form. Blocking calls
' return their result directly; the Async calls only start the transfer, and the private _wc
' handlers later record progress and outcome in the status fields and forward them as this class's
' own events. Proxy and encoding are stored on _wc and apply to every later download, so set them
' before starting one. Errors are shown through clsErrHandler rather than thrown, leaving
' DownLoadError and the return values as the caller's signal.
Imports System.Net.WebClient
Imports System.Runtime.InteropServices
Imports System.Net

<ComClass()> _
<ComVisible(True)> _
Public Class clsWebClient
#Region "Properties"
    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive its progress and completion events; this
    ''' single instance is shared by every download method.
    ''' </summary>
    Private WithEvents _wc As Net.WebClient

    ''' <summary>
    ''' Nothing means a direct connection, because a WebClient whose Proxy is Nothing bypasses any
    ''' proxy.
    ''' </summary>
    Private _Proxy As IWebProxy = Nothing

    ''' <summary>
    ''' Values outside these three, possible from COM callers passing a plain integer, fall to Case
    ''' Else in SetWebClientProxyMode.
    ''' </summary>
    <ComVisible(True)> _
    Public Enum ProxyModeEnum
        noProxy = 0
        useSettingsFromIE = 1
        useGivenParameters = 2
    End Enum

    <ComVisible(True)> _
    Public ReadOnly Property DownLoadError() As Boolean
        Get
            Return _DownLoadError
        End Get
    End Property
    Private _DownLoadError As Boolean = False

    <ComVisible(True)> _
    Public ReadOnly Property DownloadedString() As String
        Get
            Return _DownloadedString
        End Get
    End Property
    ''' <summary>
    ''' Set by DownloadString on success and by the string completion handler, which stores "" after
    ''' an error or cancel; a failed DownloadString leaves the previous text.
    ''' </summary>
    Private _DownloadedString As String = ""

    <ComVisible(True)> _
    Public ReadOnly Property TotalBytesToReceive() As Integer
        Get
            ' Clamped before CInt, which would overflow: a total of 3,000,000,000 bytes reads as
            ' 2,147,483,647.
            Return CInt(Math.Min(_TotalBytesToReceive, Integer.MaxValue))
        End Get
    End Property
    Private _TotalBytesToReceive As Double = 0

    <ComVisible(True)> _
    Public ReadOnly Property BytesReceived() As Integer
        Get
            Return CInt(Math.Min(_BytesReceived, Integer.MaxValue))
        End Get
    End Property
    Private _BytesReceived As Double = 0

    <ComVisible(True)> _
    Public ReadOnly Property ProgressPercentage() As Integer
        Get
            Return _ProgressPercentage
        End Get
    End Property
    Private _ProgressPercentage As Integer = 0

    <ComVisible(True)> _
    Public ReadOnly Property DownloadCompleted() As Boolean
        Get
            Return _DownloadCompleted
        End Get
    End Property
    ''' <summary>
    ''' Reset by each Async start and set True only by the completion handlers, so a COM caller can
    ''' poll it instead of handling events.
    ''' </summary>
    Private _DownloadCompleted As Boolean = False

    <ComVisible(True)> _
    Public ReadOnly Property DownloadCancelled() As Boolean
        Get
            Return _DownloadCancelled
        End Get
    End Property
    Private _DownloadCancelled As Boolean = False

    ''' <summary>
    ''' Set by InitProgresseBar; while True, the progress and completion handlers update and close
    ''' _ProgressBarForm.
    ''' </summary>
    Private _ShowProgressBar As Boolean = False
    Private _ProgressBarForm As frmProgressBar = Nothing
#End Region

    Public Sub New()
        _wc = New Net.WebClient()
        ' Starts with no proxy, so downloads go direct until SetWebClientProxyMode picks another
        ' mode.
        SetWebClientProxyMode(ProxyModeEnum.noProxy, "", 0, "", "")
    End Sub

#Region "Methods1"

    <ComVisible(True)> _
    Public Function SetWebClientProxyMode(ByVal intProxyMode As ProxyModeEnum, Optional ByVal strProxyAddress As String = "", Optional ByVal intProxyPort As Integer = 0, Optional ByVal strUserName As String = "", Optional ByVal strUserPWD As String = "") As Boolean
        Try
            Select Case intProxyMode
                Case ProxyModeEnum.noProxy
                    _Proxy = Nothing
                Case ProxyModeEnum.useSettingsFromIE
                    _Proxy = WebRequest.GetSystemWebProxy()
                Case ProxyModeEnum.useGivenParameters
                    ' A port above zero is combined with the address; otherwise the address alone,
                    ' which can carry its own port, is used.
                    If (intProxyPort > 0) Then
                        _Proxy = New WebProxy(strProxyAddress, intProxyPort)
                    Else
                        _Proxy = New WebProxy(strProxyAddress)
                    End If

                    ' Credentials are attached only when a user name is given; the password may be
                    ' empty.
                    If (strUserName.Length > 0) Then
                        Dim cred As ICredentials = New NetworkCredential(strUserName, strUserPWD)
                        _Proxy.Credentials = cred
                    End If
                Case Else
                    MsgBox("Ungültige Angaben für Proxy-Modus!")
                    _Proxy = Nothing
            End Select

            ' Assigned after every branch, including the unknown mode, which clears the proxy and
            ' still returns True.
            _wc.Proxy = _Proxy

            Return True
        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.ShowMsgOnly, clsEnums.OkProtectionLevelEnum.NoProtection, "")
            Return False
        End Try
    End Function

    <ComVisible(True)> _
    Public Function DownloadFile(ByVal strURL As String, ByVal strLocalFileName As String, Optional ByVal blnShowProgressBarAnim As Boolean = False) As Boolean
        Dim ProgressBarForm As frmProgressBar = Nothing

        Try
            _DownLoadError = False
            ' The form only shows a fixed notice; Refresh and DoEvents let it paint before the
            ' blocking DownloadFile call holds the UI thread until the transfer ends.
            If (blnShowProgressBarAnim) Then
                ProgressBarForm = New frmProgressBar()
                ProgressBarForm.Init1(0, 100, 1, "Download", "Download läuft..." & vbNewLine & "Es muss gewartet werden, bis der Download beendet ist! Da der Download synchron ausgeführt wird, ist keine Fortschrittsanzeige möglich.", False, clsEnums.ShowFormMode.show)
                ProgressBarForm.Refresh()
                Application.DoEvents()
            End If

            _wc.DownloadFile(strURL, strLocalFileName)

            If (blnShowProgressBarAnim) Then
                ProgressBarForm.CloseForm()
            End If

            Return True
        Catch ex As Exception
            ' The flag is set and False returned together; the form is closed here too, since the
            ' success path that closes it was skipped.
            _DownLoadError = True
            If Not (ProgressBarForm Is Nothing) Then
                ProgressBarForm.CloseForm()
            End If
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.ShowMsgOnly, clsEnums.OkProtectionLevelEnum.NoProtection, "")
            Return False
        End Try
    End Function

    <ComVisible(True)> _
    Public Sub DownloadFileAsync(ByVal strURL As String, ByVal strLocalFileName As String, Optional ByVal blnShowProgressBar As Boolean = False)
        Dim objURI As Uri
        Try
            ' Flags are reset before the transfer starts, so polling callers do not see the
            ' previous download's result.
            _DownLoadError = False
            _DownloadCompleted = False
            _DownloadCancelled = False
            ' Building the Uri here makes a malformed URL fail at once in this Catch rather than
            ' later in the completion handler.
            objURI = New Uri(strURL)

            If (blnShowProgressBar = True) Then
                InitProgresseBar()
            End If
            ' Returns immediately; the outcome arrives through _wc_DownloadFileCompleted.
            ' WebClient accepts only one transfer at a time, so starting another while one runs
            ' throws and lands in the Catch.
            _wc.DownloadFileAsync(objURI, strLocalFileName)
        Catch ex As Exception
            _DownLoadError = True
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.ShowMsgOnly, clsEnums.OkProtectionLevelEnum.NoProtection, "")
        End Try
    End Sub

    <ComVisible(True)> _
    Public Function DownloadString(ByVal strURL As String, Optional ByVal strEncodingNoOrName As String = "", Optional ByVal strRetOnError As String = "$ERROR$", Optional ByVal blnShowProgressBarAnim As Boolean = False) As String
        Dim objURI As Uri
        Dim ProgressBarForm As frmProgressBar = Nothing

        Try
            _DownLoadError = False
            If (blnShowProgressBarAnim) Then
                ProgressBarForm = New frmProgressBar()
                ProgressBarForm.Init1(0, 100, 1, "Download", "Download läuft..." & vbNewLine & "Es muss gewartet werden, bis der Download beendet ist! Da der Download synchron ausgeführt wird, ist keine Fortschrittsanzeige möglich.", False, clsEnums.ShowFormMode.show)
                ProgressBarForm.Refresh()
                Application.DoEvents()
            End If

            ' Set before the request because WebClient.Encoding decodes the response bytes into
            ' the string; an empty argument keeps whatever encoding _wc already has.
            SetWebClientEncoding(strEncodingNoOrName)

            objURI = New Uri(strURL)

            _DownloadedString = _wc.DownloadString(objURI)

            If (blnShowProgressBarAnim) Then
                ProgressBarForm.CloseForm()
            End If

            Return _DownloadedString
        Catch ex As Exception
            _DownLoadError = True
            If Not (ProgressBarForm Is Nothing) Then
                ProgressBarForm.CloseForm()
            End If
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.ShowMsgOnly, clsEnums.OkProtectionLevelEnum.NoProtection, "")
            ' The caller tells failure from content by comparing with strRetOnError, "$ERROR$" by
            ' default, or by reading DownLoadError.
            Return strRetOnError
        End Try
    End Function

    <ComVisible(True)> _
    Public Sub DownloadStringAsync(ByVal strURL As String, Optional ByVal strEncodingNoOrName As String = "", Optional ByVal blnShowProgressBar As Boolean = False)
        Dim objURI As Uri
        Try
            _DownLoadError = False
            _DownloadCompleted = False
            _DownloadCancelled = False
            SetWebClientEncoding(strEncodingNoOrName)

            If (blnShowProgressBar = True) Then
                InitProgresseBar()
            End If

            objURI = New Uri(strURL)

            ' The text arrives later through _wc_DownloadStringCompleted and the
            ' AsyncDownloadStringCompledet event.
            _wc.DownloadStringAsync(objURI)
        Catch ex As Exception
            _DownLoadError = True
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.ShowMsgOnly, clsEnums.OkProtectionLevelEnum.NoProtection, "")
        End Try
    End Sub

    <ComVisible(True)> _
    Public Sub CancleAsyncDownload()
        ' The completion handler then runs with Cancelled set, which suppresses the error message
        ' and reports cancellation to the caller.
        _wc.CancelAsync()
    End Sub

    <ComVisible(True)> _
    Public Function SetWebClientEncoding(Optional ByVal strEncodingNoOrName As String = "") As Boolean
        Try
            ' Empty means keep the current encoding; a non-empty value is resolved as a name or
            ' number by clsEncoding, and a failure there returns False.
            If (strEncodingNoOrName.Length > 0) Then
                Dim enc As Text.Encoding = clsEncoding.GetEncodingFromEncodingNoOrName(strEncodingNoOrName)
                _wc.Encoding = enc
            End If

            Return True
        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.ShowMsgOnly, clsEnums.OkProtectionLevelEnum.NoProtection, "")
            Return False
        End Try
    End Function

    <ComVisible(True)> _
    Public Sub InitProgresseBar()
        Try
            _ShowProgressBar = True
            ' Each call creates a new form and replaces the reference; the handlers poll its
            ' CancelIndicator and close it when the transfer ends.
            _ProgressBarForm = New frmProgressBar()
            _ProgressBarForm.Init1(0, 100, 1, "Downloader", "Download läuft...", True, clsEnums.ShowFormMode.show)

        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.ShowMsgOnly, clsEnums.OkProtectionLevelEnum.NoProtection, "")
        End Try
    End Sub

    <ComVisible(True)> _
    Public Sub CloseProgressBar()
        Try
            If Not (_ProgressBarForm Is Nothing) Then
                _ProgressBarForm.CloseForm()
            End If

        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.ShowMsgOnly, clsEnums.OkProtectionLevelEnum.NoProtection, "")
        End Try
    End Sub

#End Region

#Region "Properties_WebClient"
#Region "Events"
    Public Event AsyncDownloadFileCompleted(ByVal blnCancelled As Boolean)
    Public Event AsyncDownloadStringCompledet(ByVal blnCancelled As Boolean, ByVal strDownloadedString As String)
    Public Event DownloadProgressChanged(ByVal intPercent As Integer, ByVal intBytesReceived As Integer, ByVal intTotalBytesToReceive As Integer)

#End Region

    Private Sub _wc_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs) Handles _wc.DownloadProgressChanged
        ' Fields are updated before the event is raised, so handlers reading the properties see
        ' the same values.
        _TotalBytesToReceive = e.TotalBytesToReceive
        _BytesReceived = e.BytesReceived
        _ProgressPercentage = e.ProgressPercentage

        ' When the server sends no length, TotalBytesToReceive is -1. Counts above Integer.MaxValue,
        ' about 2 GB, are passed as Integer.MaxValue; the percentage stays right.
        RaiseEvent DownloadProgressChanged(e.ProgressPercentage, CInt(Math.Min(e.BytesReceived, Integer.MaxValue)), CInt(Math.Min(e.TotalBytesToReceive, Integer.MaxValue)))

        If (_ShowProgressBar = True) Then
            _ProgressBarForm.pgb1.Value = e.ProgressPercentage
            ' Bytes are shown in MB of 1,048,576 bytes with two decimals, e.g. 5,242,880 received
            ' of 10,485,760 gives "5.00 / 10.00 MB".
            _ProgressBarForm.lblValueInfoText1.Text = (e.BytesReceived / 1048576).ToString("0.00") & " / " & (e.TotalBytesToReceive / 1048576).ToString("0.00") & " MB"
            ' Cancel on the form is noticed only here, so it takes effect at the next progress
            ' report.
            If _ProgressBarForm.CancelIndicator = True Then
                CancleAsyncDownload()
            End If
        End If
    End Sub

    Private Sub _wc_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles _wc.DownloadFileCompleted
        ' Flags are set before the event, so handlers reading the properties see the final state;
        ' the form is closed only after the event.
        _DownloadCompleted = True
        _DownloadCancelled = e.Cancelled

        ' Errors are reported only for transfers that were not cancelled.
        If Not e.Cancelled AndAlso Not (e.Error Is Nothing) Then
            _DownLoadError = True
            clsErrHandler.DisplayError(e.Error, "", clsErrHandler.ExHandlingModeEnum.ShowMsgOnly, clsEnums.OkProtectionLevelEnum.NoProtection, "")
        End If

        RaiseEvent AsyncDownloadFileCompleted(e.Cancelled)

        If (_ShowProgressBar = True) Then
            CloseProgressBar()
        End If
    End Sub

    Private Sub _wc_DownloadStringCompleted(sender As Object, e As DownloadStringCompletedEventArgs) Handles _wc.DownloadStringCompleted
        Dim strResult As String = ""
        ' e.Result throws when the download failed or was cancelled, so it is read only on
        ' success; otherwise "" is passed on.
        If Not e.Cancelled AndAlso e.Error Is Nothing Then
            strResult = e.Result
        ElseIf Not e.Cancelled Then
            _DownLoadError = True
            clsErrHandler.DisplayError(e.Error, "", clsErrHandler.ExHandlingModeEnum.ShowMsgOnly, clsEnums.OkProtectionLevelEnum.NoProtection, "")
        End If

        _DownloadedString = strResult
        _DownloadCompleted = True
        _DownloadCancelled = e.Cancelled

        RaiseEvent AsyncDownloadStringCompledet(e.Cancelled, strResult)

        If (_ShowProgressBar = True) Then
            CloseProgressBar()
        End If
    End Sub
#End Region
End Class
