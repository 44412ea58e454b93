''' <summary>
''' String tools: cutting a string off the ends of a text, and value lists such as "a;b;c".
''' </summary>
Public Class clsString

    ''' <summary>
    ''' Cuts strCut off the left, right or both ends of strText, where it stands there; e.g.
    ''' "3;7;12;" with ";" and CutStringRight gives "3;7;12". intMaxCuts = -1 cuts as often as it
    ''' stands there; no cut leaves fewer than intMinLen characters.
    ''' </summary>
    Public Shared Function CutString(ByVal strText As String,
                                     ByVal strCut As String,
                                     Optional ByVal intCutMode As clsEnums.CutStringLeftRightEnum = clsEnums.CutStringLeftRightEnum.CutStringBoth,
                                     Optional ByVal blnIgnoreCase As Boolean = False,
                                     Optional ByVal blnTrimFirst As Boolean = False,
                                     Optional ByVal intMaxCuts As Integer = 1,
                                     Optional ByVal intMinLen As Integer = 0) As String
        Dim cmp As StringComparison = If(blnIgnoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
        Dim intCuts As Integer

        If String.IsNullOrEmpty(strText) OrElse String.IsNullOrEmpty(strCut) Then Return strText
        If blnTrimFirst Then strText = strText.Trim
        If (intCutMode And clsEnums.CutStringLeftRightEnum.CutStringLeft) <> 0 Then
            intCuts = 0
            Do While (intMaxCuts < 0 OrElse intCuts < intMaxCuts) AndAlso strText.Length - strCut.Length >= intMinLen AndAlso strText.StartsWith(strCut, cmp)
                strText = strText.Substring(strCut.Length)
                intCuts += 1
            Loop
        End If
        If (intCutMode And clsEnums.CutStringLeftRightEnum.CutStringRight) <> 0 Then
            intCuts = 0
            Do While (intMaxCuts < 0 OrElse intCuts < intMaxCuts) AndAlso strText.Length - strCut.Length >= intMinLen AndAlso strText.EndsWith(strCut, cmp)
                strText = strText.Substring(0, strText.Length - strCut.Length)
                intCuts += 1
            Loop
        End If
        Return strText
    End Function

    ''' <summary>
    ''' Splits "a; b;;c" at strSepChar into a list, e.g. {"a", "b", "c"} with trimming and empty
    ''' values skipped.
    ''' </summary>
    Public Shared Function ValueListStringToList(ByVal strValueList As String,
                                                 Optional ByVal strSepChar As String = ";",
                                                 Optional ByVal blnTrimValues As Boolean = False,
                                                 Optional ByVal blnSkipEmptyValues As Boolean = False,
                                                 Optional ByVal blnDistinct As Boolean = False) As List(Of String)
        Dim lstRet As New List(Of String)

        If String.IsNullOrEmpty(strValueList) Then Return lstRet
        For Each strVal As String In Split(strValueList, strSepChar)
            If blnTrimValues Then strVal = strVal.Trim
            If blnSkipEmptyValues AndAlso strVal.Length = 0 Then Continue For
            If blnDistinct AndAlso lstRet.Contains(strVal) Then Continue For
            lstRet.Add(strVal)
        Next
        Return lstRet
    End Function

    ''' <summary>
    ''' Joins a list into one value list string, e.g. {"ID", "Name"} and ";" give "ID;Name".
    ''' </summary>
    Public Shared Function ListToValueListString(ByVal lstValues As List(Of String),
                                                 Optional ByVal strSepChar As String = ";") As String
        If lstValues Is Nothing Then Return ""
        Return String.Join(strSepChar, lstValues)
    End Function

End Class
