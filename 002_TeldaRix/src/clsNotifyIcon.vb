' Shows a balloon notification from a tray icon that one instance keeps and reuses, so repeated
' calls update the same icon rather than adding new ones.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing

<ComClass(), ComVisible(True)>
Public Class clsNotifyIcon

  Private _ni As NotifyIcon = Nothing


  <ComVisible(True)>
  Public Enum ToolTipIconEnum As Integer
    ''' <summary>
    ''' Values match ToolTipIcon (None 0, Info 1, Warning 2, Error 3), which the cast in
    ''' ShowBaloonTipInfo relies on.
    ''' </summary>
    infoIco = 1
    noneIco = 0
    errorIco = 3
    warningIco = 2
  End Enum


  <ComVisible(True)>
  Public Sub ShowBaloonTipInfo(ByVal strText As String,
                                 ByVal strTitle As String,
                                 Optional ByVal intShowTimeout_s As Integer = 10,
                                 Optional ByVal intBalloonTipIcon As ToolTipIconEnum = ToolTipIconEnum.infoIco,
                                 Optional ByVal strIconFullPath As String = "")

    Try
      ' Created on the first call and kept for later ones.
      If _ni Is Nothing Then
        _ni = New NotifyIcon
      End If

      Dim ico As Icon

      ' A missing path, including the default empty one, or a file that fails to load falls back
      ' to the shared information icon.
      If IO.File.Exists(strIconFullPath) Then
        Try
          ico = New Icon(strIconFullPath)
        Catch ex As Exception
          clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.NoProtection, "")
          ico = SystemIcons.Information
        End Try

      Else
        ico = SystemIcons.Information

      End If

      ' An icon loaded from a file by an earlier call is freed once it is replaced; the
      ' shared system icon is not.
      Dim icoOld As Icon = _ni.Icon
      _ni.Icon = ico
      If icoOld IsNot Nothing AndAlso icoOld IsNot ico AndAlso icoOld IsNot SystemIcons.Information Then icoOld.Dispose()
      _ni.BalloonTipTitle = strTitle
      _ni.BalloonTipText = strText
      _ni.BalloonTipIcon = CType(intBalloonTipIcon, ToolTipIcon)
      _ni.Visible = True
      ' The timeout is given in seconds and converted to milliseconds, so the default 10 passes
      ' 10000.
      _ni.ShowBalloonTip(intShowTimeout_s * 1000)

    Catch ex As Exception
      clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.NoProtection, "")

    Finally
    End Try

  End Sub
End Class
