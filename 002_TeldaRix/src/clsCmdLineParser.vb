' Turns command-line tokens into a name-to-value dictionary and answers lookups on it for .NET and
' COM callers. Both convenience overloads of ParseArguments reduce their input to a string array
' for the array overload, which rebuilds the dictionary on each call. A token starting with -, --
' or / opens a parameter; its value follows = or : in the same token or comes as the next bare
' token, and a parameter without one is stored as "true". ParseArguments must run before the
' lookups, since the dictionary is created only there.
Imports System.Text.RegularExpressions
Imports System.Collections.Specialized
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices

<ComClass()> _
<ComVisible(True)> _
Public Class clsCmdLineParser

    ''' <summary>
    ''' StringDictionary compares keys case-insensitively, so /File and /file are one parameter, and
    ''' only its first value is kept.
    ''' </summary>
    Private ParametersColl As StringDictionary

    <ComVisible(False)> _
    Public Sub ParseArguments(ByVal strCmdLineArgs As ReadOnlyCollection(Of String))
        ' An empty collection gives an upper bound of -1, which VB turns into a zero-length array,
        ' so the loop simply runs no times.
        Dim cmdLineArgsArr(strCmdLineArgs.Count - 1) As String
        strCmdLineArgs.CopyTo(cmdLineArgsArr, 0)
        Me.ParseArguments(cmdLineArgsArr)
    End Sub

    <ComVisible(True)> _
    Public Sub ParseArguments(ByVal strCmdLineArgs As String)
        Dim cmdLineArgsArr() As String
        ' Splits at each single space only: quoted values containing spaces are cut into pieces,
        ' and doubled spaces yield empty tokens that are taken as values.
        cmdLineArgsArr = strCmdLineArgs.Split(New Char() {" "c})
        Me.ParseArguments(cmdLineArgsArr)
    End Sub

    <ComVisible(False)> _
    Public Sub ParseArguments(ByVal cmdLineArgsArr() As String)
        ParametersColl = New StringDictionary()
        ' Splitting into at most three pieces: "-name=a:b" gives "", "name", "a:b", so a value may
        ' still hold = or :, while "/s" gives "", "s" and a bare word gives one piece.
        Dim regSplitParam As New Regex("^-{1,2}|^/|=|:", (RegexOptions.IgnoreCase Or RegexOptions.Compiled))
        ' Removes one optional leading and one trailing quote, single or double, e.g. 'abc'
        ' becomes abc; the lazy group leaves the closing quote to the optional part.
        Dim regTrimParam As New Regex("^['""]?(.*?)['""]?$", (RegexOptions.IgnoreCase Or RegexOptions.Compiled))

        Dim CurParam As String = Nothing
        Dim Parts() As String

        Try
            For Each Txt As String In cmdLineArgsArr
                Parts = regSplitParam.Split(Txt, 3)
                ' A token that does not start with -, -- or / is a bare value, even when it holds
                ' ":" or "=", e.g. C:\x.mdb.
                If Parts(0).Length > 0 Then Parts = New String() {Txt}

                ' A pending name in CurParam waits for the next token; a bare value fills it,
                ' while a new name first stores it as "true". Example: /a /b x gives a=true, b=x.
                Select Case Parts.Length
                    ' A bare value with no pending name, such as the first token of "x /a", is
                    ' ignored.
                    Case 1
                        ' Found a value (for the last parameter found (space separator))
                        If CurParam IsNot Nothing Then
                            ' A repeated name keeps its first value; the new value is dropped but
                            ' the pending name is still cleared.
                            If Not ParametersColl.ContainsKey(CurParam) Then
                                Parts(0) = regTrimParam.Replace(Parts(0), "$1")
                                ParametersColl.Add(CurParam, Parts(0))
                            End If
                            CurParam = Nothing
                        End If
                    Case 2
                        ' Found a parameter (forward slash)
                        If CurParam IsNot Nothing Then
                            ' Parameter (like /s or /switch) with no value
                            If Not ParametersColl.ContainsKey(CurParam) Then
                                ParametersColl.Add(CurParam, "true")
                            End If
                        End If

                        CurParam = Parts(1)
                    Case 3
                        ' Parameter with enclosed value
                        If CurParam IsNot Nothing Then
                            If Not ParametersColl.ContainsKey(CurParam) Then
                                ParametersColl.Add(CurParam, "true")
                            End If
                        End If

                        CurParam = Parts(1)

                        If Not ParametersColl.ContainsKey(CurParam) Then
                            Parts(2) = regTrimParam.Replace(Parts(2), "$1")
                            ParametersColl.Add(CurParam, Parts(2))
                        End If

                        CurParam = Nothing
                End Select
            Next
            ' In case a parameter is still waiting
            If CurParam IsNot Nothing Then
                If Not ParametersColl.ContainsKey(CurParam) Then
                    ParametersColl.Add(CurParam, "true")
                End If
            End If
        Catch ex As Exception
            ' Entries added before the failure stay in the dictionary; the error is shown but not
            ' rethrown.
            MsgBox(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns strReturnIfNotFound when the name is absent; a switch given without a value returns
    ''' the string "true", not a Boolean.
    ''' </summary>
    Public ReadOnly Property GetParamValueByName(ByVal strParamName As String, Optional ByVal strReturnIfNotFound As String = Nothing) As String
        Get
            Dim strRet As String = Nothing
            strRet = ParametersColl.Item(strParamName)

            If strRet Is Nothing Then
                strRet = strReturnIfNotFound
            End If

            Return strRet
        End Get
    End Property

    <ComVisible(True)> _
    Public ReadOnly Property ParamCount() As Integer
        Get
            Return ParametersColl.Count()
        End Get
    End Property

    <ComVisible(True)> _
    Public Function ListAllParam() As String
        Dim strParamName As String
        Dim strRet As String


        strRet = ""
        strParamName = ""

        Try
            For Each strParamName In ParametersColl.Keys
                ' Builds one "name: value" line per entry, each ending in CRLF; StringDictionary
                ' hands keys back in lower case.
                strRet = strRet & strParamName & ": " & ParametersColl.Item(strParamName) & vbCrLf
            Next
        Catch ex As Exception
            strRet = ""
        End Try

        Return strRet
    End Function


End Class
