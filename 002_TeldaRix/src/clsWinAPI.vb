Imports System.Runtime.InteropServices
Imports System.String
Imports System.Threading

''' <summary>
''' user32 declarations that pass window handles as Integer. GetWindowThreadProcessId returns the
''' thread id and writes the process id into lpdwProcessId.
''' </summary>
Public Class clsWinAPI
    'Holt die aktive Exe
    Public Declare Auto Function GetActiveWindow Lib "user32" Alias "GetActiveWindow" () As Integer
    'Holt die aktive Exe und aktiviert diese:
    Public Declare Auto Function SetActiveWindow Lib "user32" _
    Alias "SetActiveWindow" (ByVal hwnd As Integer) As Integer
    'Zeigt an, in welchem Thread diese exe gestartet ist.
    Public Declare Auto Function GetWindowThreadProcessId Lib "user32" _
    Alias "GetWindowThreadProcessId" (ByVal hwnd As Integer, ByRef lpdwProcessId As Integer) As Integer
End Class
