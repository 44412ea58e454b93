' Wraps .NET regular expressions for COM clients: replacing, extracting digits, looking up matches
' and replacing text outside quoted sections. Each method catches its own failures and returns a
' caller-chosen error value instead of throwing.
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices

<ComClass(), ComVisible(True)>
Public Class clsRegEx

  <ComVisible(True)>
  Public Function Replace(ByVal strInput As String,
                          ByVal strPattern As String,
                          ByVal strReplacement As String,
                          Optional ByVal strRetOnError As String = "$ERROR$") As String

    Try
      Return Regex.Replace(strInput, strPattern, strReplacement)

    Catch ex As Exception
      ' An invalid pattern or Nothing input ends here.
      Return strRetOnError
    End Try

  End Function


  <ComVisible(True)>
  Public Function RemoveAllNonNumericsToIntNoList(ByVal strInput As String,
                                    Optional ByVal strFinalListSepChar As String = ",",
                                    Optional ByVal strRetOnError As String = "$ERROR$") As String

    Try
      Dim strRet As String = ""
      Dim strSearchFor As String = ""

      ' Each non-digit becomes a separator, and doubled separators are then collapsed. " a12b, 34"
      ' becomes ",12,,,34" and then ",12,34", keeping the leading separator. An empty separator
      ' makes the collapse step throw, which returns strRetOnError.
      strRet = Regex.Replace(strInput.Trim(), "[^\d]", strFinalListSepChar)
      strSearchFor = strFinalListSepChar & strFinalListSepChar

      Do While strRet.Contains(strSearchFor)
        strRet = strRet.Replace(strSearchFor, strFinalListSepChar)
      Loop

      Return strRet

    Catch ex As Exception
      Return strRetOnError
    End Try

  End Function


  <ComVisible(True)>
  Public Function Match(ByVal strInput As String,
                        ByVal strPattern As String,
                        Optional ByVal intMatchInxToReturn As Integer = 0,
                        Optional ByVal intRegExOption As Integer = 0,
                        Optional ByRef strRet_MatchValue As String = "",
                        Optional ByRef intRet_MatchStartIdx As Integer = 0,
                        Optional ByRef intRet_MatchLen As Integer = 0,
                        Optional ByVal strRetOnError As Integer = -1) As Integer

    Try
      Dim mMatches As MatchCollection = Regex.Matches(strInput, strPattern, CType(intRegExOption, RegexOptions))
      Dim intCnt As Integer = mMatches.Count

      ' intMatchInxToReturn is zero-based. Input "a1b22" with pattern "\d+" and index 1 returns 2,
      ' with start 3, length 2 and value "22". A negative index throws in Item and returns
      ' strRetOnError.
      If mMatches.Count >= intMatchInxToReturn + 1 Then
        Dim mMatch As Match = mMatches.Item(intMatchInxToReturn)
        intRet_MatchStartIdx = mMatch.Index
        intRet_MatchLen = mMatch.Length
        strRet_MatchValue = mMatch.Value
      Else
        ' When there are too few matches, start is reported as -1 while the count is still
        ' returned.
        intRet_MatchStartIdx = -1
        intRet_MatchLen = 0
        strRet_MatchValue = ""
      End If

      Return intCnt

    Catch ex As Exception
      Return strRetOnError
    End Try

  End Function


  <ComVisible(True)>
  Public Function ReplaceStringPartNotBetweenChr(strSrc As String,
                                                 strToFindAndReplace As String,
                                                 strReplaceBy As String,
                                                 Optional strBetweenChr As String = "'",
                                                 Optional strRetOnError As String = "$ERROR$") As String

    Try
      Dim strRgx As String = ""


      ' The lookahead accepts a match only if an even number of strBetweenChr follows it to the
      ' end, so the match lies outside quoted pairs. "a=1 'a=2' a=3" with "a" replaced by "b"
      ' gives "b=1 'a=2' b=3". Both arguments enter the pattern unescaped, so regex metacharacters
      ' act as syntax.
      strRgx = strToFindAndReplace & "(?=(?:(?:[^" & strBetweenChr & "]*" & strBetweenChr & "){2})*[^" & strBetweenChr & "]*$)"

      Dim rgx As New Regex(strRgx)

      ReplaceStringPartNotBetweenChr = rgx.Replace(strSrc, strReplaceBy)

    Catch ex As Exception
      clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.NoProtection, "")
      ReplaceStringPartNotBetweenChr = strRetOnError
    End Try
  End Function


End Class
