Imports System.Runtime.ExceptionServices

''' <summary>
''' Shows errors in frmErrorDisplay and rethrows them where the handling mode says so.
''' </summary>
Public Class clsErrHandler

    ''' <summary>
    ''' 0 and -1 are what CInt(False) and CInt(True) give for a "rethrow" flag; 1 is the plain
    ''' display that some callers pass as a number.
    ''' </summary>
    Public Enum ExHandlingModeEnum
        ShowMsgOnly = 0
        ShowMsgAndReThrow = -1
        StdExecRaiseOnly = -2
        DisplayMessage = 1
        DisplayMsg = DisplayMessage
        ErrMsgBox = DisplayMessage
        ShowMsg = DisplayMessage
        ShowMsgAndReturnHandled = DisplayMessage
        Standard = DisplayMessage
        StdExecDisplayOnly = DisplayMessage
        UseDefault = DisplayMessage
    End Enum

    ''' <summary>
    ''' Shows ex, after strAddText, in frmErrorDisplay. Above NoProtection the window closes only
    ''' after the code from clsToolsDiv.CreateOkProtectionCode is typed. ShowMsgAndReThrow
    ''' rethrows after the window closes, StdExecRaiseOnly rethrows without showing it.
    ''' </summary>
    Public Shared Sub DisplayError(ByVal ex As Exception,
                                   Optional ByVal strAddText As String = "",
                                   Optional ByVal intExHandlingMode As ExHandlingModeEnum = ExHandlingModeEnum.Standard,
                                   Optional ByVal intOkProtectionLevel As clsEnums.OkProtectionLevelEnum = clsEnums.OkProtectionLevelEnum.NoProtection,
                                   Optional ByVal strOkProtectionInfo As String = "")
        If intExHandlingMode <> ExHandlingModeEnum.StdExecRaiseOnly Then
            Using frm As New frmErrorDisplay
                If intOkProtectionLevel > clsEnums.OkProtectionLevelEnum.NoProtection Then
                    frm.OkProtectionLevel = intOkProtectionLevel
                    frm.OkProtectionCode = clsToolsDiv.CreateOkProtectionCode(intOkProtectionLevel)
                    frm.lblOkProtectionCodeInfo.Text = If(String.IsNullOrEmpty(strOkProtectionInfo), "Zum Schließen diesen Code eingeben:", strOkProtectionInfo)
                    frm.btnOK.Enabled = False
                End If
                frm.txtErrorString.Text = If(String.IsNullOrEmpty(strAddText), "", strAddText & vbNewLine & vbNewLine) &
                                          ex.GetType.FullName & ": " & ex.Message & vbNewLine & vbNewLine & ex.StackTrace
                frm.ShowDialog()
            End Using
        End If
        If intExHandlingMode = ExHandlingModeEnum.ShowMsgAndReThrow OrElse intExHandlingMode = ExHandlingModeEnum.StdExecRaiseOnly Then
            ExceptionDispatchInfo.Capture(ex).Throw()
        End If
    End Sub

End Class
