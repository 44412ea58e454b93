Imports System.Runtime.InteropServices
Imports System.Diagnostics

''' <summary>
''' ComVisible(False) keeps this class and its shared helpers out of what COM clients can see, even
''' if the assembly itself is exposed to COM.
''' </summary>
<ComVisible(False)>
Public Class clsNullAndNothing

  ''' <summary>
  ''' DebuggerStepThrough makes the debugger step over these small helpers.
  ''' </summary>
  <DebuggerStepThrough()>
  Public Shared Function NullStrOrNothing2DBNull(ByRef strIn As String,
                                                 Optional ByVal blnDoIt As Boolean = True) As Object

    ' With blnDoIt False the input comes back untouched, so callers can switch the mapping off.
    ' Otherwise both Nothing and a zero-length string become DBNull.Value, which suits a database
    ' parameter.
    If blnDoIt Then
      If String.IsNullOrEmpty(strIn) Then
        Return DBNull.Value
      Else
        Return strIn
      End If
    Else
      Return strIn
    End If

  End Function


  <DebuggerStepThrough()>
  Public Shared Function NullStr2Nothing(ByRef strIn As String,
                                         Optional ByVal blnDoIt As Boolean = True) As String

    ' A zero-length string is folded into Nothing, so later "Is Nothing" tests also catch "".
    If blnDoIt Then
      If String.IsNullOrEmpty(strIn) Then
        Return Nothing
      Else
        Return strIn
      End If
    Else
      Return strIn
    End If

  End Function


  <DebuggerStepThrough()>
  Public Shared Function NullStrOrNothing2Value(ByRef strIn As String,
                                                ByRef strRetIfNull As String) As String

    ' The fallback is returned as given, without any check. For example, strIn "" with
    ' strRetIfNull "n/a" gives "n/a".
    If String.IsNullOrEmpty(strIn) Then
      Return strRetIfNull
    Else
      Return strIn
    End If

  End Function


  <DebuggerStepThrough()>
  Public Shared Function Nothing2Value(ByRef objIn As Object,
                                       ByRef objRetValIfNothing As Object) As Object

    ' Only Nothing selects the fallback; DBNull.Value passes straight through.
    ' NothingOrDBNull2Value covers both cases.
    If objIn Is Nothing Then
      Return objRetValIfNothing
    Else
      Return objIn
    End If

  End Function


  <DebuggerStepThrough()>
  Public Shared Function NothingOrDBNull2Value(ByRef objIn As Object,
                                               ByRef objRetValIfNothing As Object) As Object

    ' Both Nothing and DBNull.Value pick the fallback. For example, a DBNull column value with
    ' fallback 0 returns 0, boxed as Object.
    If objIn Is Nothing Then
      Return objRetValIfNothing
    ElseIf objIn Is DBNull.Value Then
      Return objRetValIfNothing
    Else
      Return objIn
    End If

  End Function


  <DebuggerStepThrough()>
  Public Shared Function NN2V(ByRef objIn As Object,
                              ByRef objRetValIfNothing As Object) As Object

    ' NN2V and Nz both delegate here, so all three names give identical results.
    Return NothingOrDBNull2Value(objIn, objRetValIfNothing)

  End Function


  <DebuggerStepThrough()>
  Public Shared Function Nz(ByRef objIn As Object,
                            ByRef objRetValIfNothing As Object) As Object

    Return NothingOrDBNull2Value(objIn, objRetValIfNothing)

  End Function


  <DebuggerStepThrough()>
  Public Shared Function Nothing2DBNull(ByRef objIn As Object) As Object

    ' Unlike NullStrOrNothing2DBNull, a zero-length string is not Nothing here and is returned as
    ' is.
    If objIn Is Nothing Then
      Return DBNull.Value
    Else
      Return objIn
    End If

  End Function


  <DebuggerStepThrough()>
  Public Shared Function Nothing2DBNullOnString(ByRef strIn As String) As Object

    ' Only a Nothing reference maps to DBNull.Value, so "" stays "".
    If strIn Is Nothing Then
      Return DBNull.Value
    Else
      Return strIn
    End If

  End Function


  ''' <summary>
  ''' A String argument binds to the overload below, which returns String.
  ''' </summary>
  <DebuggerStepThrough()>
  Public Shared Function Nothing2NullStr(ByVal objIn As Object) As Object

    ' Any other value, including DBNull.Value, is returned unchanged as Object.
    If objIn Is Nothing Then
      Return String.Empty
    Else
      Return objIn
    End If

  End Function


  <DebuggerStepThrough()>
  Public Shared Function Nothing2NullStr(ByVal strIn As String) As String

    If strIn Is Nothing Then
      Return String.Empty
    Else
      Return strIn
    End If

  End Function


  ''' <summary>
  ''' Returns True for any non-Nothing value, including DBNull.Value and a Boolean False.
  ''' </summary>
  <DebuggerStepThrough()>
  Public Shared Function Nothing2Bool(ByVal objIn As Object) As Boolean

    If objIn Is Nothing Then
      Return False
    Else
      Return True
    End If

  End Function


  <DebuggerStepThrough()>
  Public Shared Function DBNull2NullStr(ByRef objIn As Object) As Object

    ' Only DBNull.Value is replaced; Nothing is returned as Nothing, not as String.Empty.
    If objIn Is DBNull.Value Then
      Return String.Empty
    Else
      Return objIn
    End If

  End Function


  <DebuggerStepThrough()>
  Public Shared Function DBNull2Value(ByRef objIn As Object,
                                      ByRef objRetValIfDBNull As Object) As Object

    ' The test compares references with the shared DBNull.Value instance, so Nothing and every
    ' other value pass through.
    If objIn Is DBNull.Value Then
      Return objRetValIfDBNull
    Else
      Return objIn
    End If

  End Function


  <DebuggerStepThrough()>
  Public Shared Function DBNull2Nothing(ByRef objIn As Object) As Object

    Try
      ' If an exception reaches the handler, it is shown through clsErrHandler in DisplayMessage
      ' mode, and the input is returned unchanged instead of being rethrown.
      If objIn Is DBNull.Value Then
        Return Nothing
      Else
        Return objIn
      End If
    Catch ex As Exception
      clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.NoProtection, "")
      Return objIn
    End Try

  End Function


  <DebuggerStepThrough()>
  Public Shared Function DBNull2NothingString(ByRef objIn As Object) As String

    Try
      If objIn Is DBNull.Value Then
        Return Nothing
      Else
        ' Any non-DBNull value is converted with CStr. For example, an Integer 5 yields "5".
        Return CStr(objIn)
      End If
    Catch ex As Exception
      ' The handling mirrors DBNull2Nothing: the error is displayed, then the CStr conversion of
      ' the input is returned.
      clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.NoProtection, "")
      Return CStr(objIn)
    End Try

  End Function


End Class
