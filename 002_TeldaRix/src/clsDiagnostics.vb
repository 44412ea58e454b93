' Starts external programs for .NET and COM callers. StartProcess fills a ProcessStartInfo from
' its arguments, optionally expanding environment variables first, starts the process and then
' either waits for it or returns its process ID. StartProcessCOM forwards unchanged to
' StartProcess, and ProcessWindowStyleEnum gives COM clients the window styles. Errors are shown
' through clsErrHandler.DisplayError and reported as -1.
Option Strict On
Option Explicit On

Imports System.Diagnostics
Imports System.Runtime.InteropServices

<Microsoft.VisualBasic.ComClass()> <System.Runtime.InteropServices.ComVisible(True)> _
Public Class clsDiagnostics

    ''' <summary>
    ''' Each member has the numeric value of the matching ProcessWindowStyle member, so the CType in
    ''' StartProcess maps them one to one.
    ''' </summary>
    <ComVisible(True)>
    Public Enum ProcessWindowStyleEnum
        windowStyle_Normal = ProcessWindowStyle.Normal
        windowStyle_Hidden = ProcessWindowStyle.Hidden
        windowStyle_Minimized = ProcessWindowStyle.Minimized
        windowStyle_Maximized = ProcessWindowStyle.Maximized
    End Enum

    ''' <summary>
    ''' startet ein executable
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComVisible(False)>
    Public Shared Function StartProcess(
                ByVal strFileName As String,
                Optional ByVal strArguments As String = "",
                Optional ByVal intWindowStyle As ProcessWindowStyleEnum = ProcessWindowStyleEnum.windowStyle_Normal,
                Optional ByVal intWaitForExit_ms As Integer = -1,
                Optional ByVal blnExpandEnvironmentStrings As Boolean = True) _
     As Integer

        Dim prcs As New System.Diagnostics.Process
        Dim prvInfo As New System.Diagnostics.ProcessStartInfo

        Try

            ' Expansion replaces %NAME% parts with environment variable values, e.g. %TEMP%
            ' becomes the temp folder path; names that are not defined stay as written.
            If blnExpandEnvironmentStrings Then
                strFileName = Environment.ExpandEnvironmentVariables(strFileName)
                strArguments = Environment.ExpandEnvironmentVariables(strArguments)
            End If

            prvInfo.FileName = strFileName
            prvInfo.Arguments = strArguments
            prvInfo.WindowStyle = CType(intWindowStyle, System.Diagnostics.ProcessWindowStyle)

            prcs.StartInfo = prvInfo
            prcs.Start()

            ' Result by intWaitForExit_ms: below 0 there is no wait and the result is the process
            ' ID; 0 waits until the process ends and gives 0; above 0, e.g. 5000, waits at most
            ' five seconds and gives 0 even if the process is still running.
            If intWaitForExit_ms >= 0 Then
                If intWaitForExit_ms = 0 Then
                    prcs.WaitForExit()
                Else
                    prcs.WaitForExit(intWaitForExit_ms)
                End If
                Return 0
            Else
                ' Id is read here, before the Finally disposes the Process object.
                Return prcs.Id
            End If

        Catch ex As Exception

            ' Any failure, such as a file that cannot be found, ends here; -1 differs from both
            ' the wait result 0 and any process ID.
            clsErrHandler.DisplayError(ex)
            Return -1

        Finally
            ' Frees the process handle; the started process runs on.
            prcs.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' startet ein executable
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComVisible(True)>
    Public Function StartProcessCOM(
                ByVal strFileName As String,
                Optional ByVal strArguments As String = "",
                Optional ByVal intWindowStyle As ProcessWindowStyleEnum = ProcessWindowStyleEnum.windowStyle_Normal,
                Optional ByVal intWaitForExit_ms As Integer = -1,
                Optional ByVal blnExpandEnvironmentStrings As Boolean = True) _
     As Integer
        ' COM clients call this instance method, because StartProcess itself is Shared and marked
        ' ComVisible(False).
        Return StartProcess(strFileName, strArguments, intWindowStyle, intWaitForExit_ms, blnExpandEnvironmentStrings)
    End Function

    ''' <summary>
    ''' gibt den FullName des aktuellen Exe-Files zu Testzwecken den compiled/nicht compiled Projekten aus
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComVisible(True)>
    Private Function GetCurrentExeFullPath() As String
        ' MainModule is the module the process was started from, so this gives the full path of
        ' the host executable.
        Return Process.GetCurrentProcess().MainModule.FileName
    End Function


End Class
