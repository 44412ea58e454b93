' Computes MD5 digests of text or of a file and renders them as hex strings. Shared functions do
' the work and are hidden from COM, and the instance functions only forward to them for COM
' clients. The string path encodes, hashes, cases and can group the digits. The file path always
' returns 32 uppercase digits.
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Imports System.Runtime.InteropServices

<ComClass(), ComVisible(True)>
Public Class clsMD5

  <ComVisible(False)>
  Public Shared Function GetStringMD5Hash(ByRef strStringToHash As String,
                                          Optional strEncodingName As String = "utf-8", Optional ByVal strReturnUpperOrLowerCase As String = "lower", Optional ByVal intFormatBlockSize As Integer = 0, Optional ByVal strFormatChr As String = "-") As String
    ' MD5-HASH Berechnen 
    Dim mdProvider As New MD5CryptoServiceProvider
    Dim bytArrayToHash() As Byte
    Dim bytMD5 As Byte()
    Dim sBuildTheMD5Hash_STB As New StringBuilder
    Dim strMD5HashString As String = ""
    Dim strRet As String = ""

    Try
      ' An unknown encoding name throws here and ends in the "$ERROR$" result.
      Dim enc As Encoding = Encoding.GetEncoding(strEncodingName)
      bytArrayToHash = enc.GetBytes(strStringToHash)
      bytMD5 = mdProvider.ComputeHash(bytArrayToHash)

      For i As Integer = 0 To bytMD5.Length - 1
        ' "x2" writes each of the 16 digest bytes as two lowercase hex digits, 32 characters in
        ' all.
        sBuildTheMD5Hash_STB.Append(bytMD5(i).ToString("x2"))
      Next

      ' Anything but the upper forms, even an empty string, gives lowercase.
      Select Case strReturnUpperOrLowerCase.ToLower
        Case "lower", "lowercase"
          strMD5HashString = sBuildTheMD5Hash_STB.ToString.ToLower

        Case "upper", "uppercase"
          strMD5HashString = sBuildTheMD5Hash_STB.ToString.ToUpper

        Case Else
          strMD5HashString = sBuildTheMD5Hash_STB.ToString.ToLower

      End Select

      If intFormatBlockSize > 0 Then
        Select Case intFormatBlockSize
          ' Only sizes that divide 32 are grouped. Size 8 runs 4 times and gives four 8-digit
          ' blocks joined by the separator. Other sizes return the plain digits.
          Case 1, 2, 4, 8, 16
            Dim intRuns As Integer = CInt(32 / intFormatBlockSize)

            For intBlock As Integer = 1 To intRuns
              strRet = strRet & strMD5HashString.Substring(((intBlock - 1) * intFormatBlockSize), intFormatBlockSize) & strFormatChr
            Next

            ' Drops the separator appended after the last block, cut by its length so that
            ' multi-character separators work.
            strRet = strRet.Substring(0, strRet.Length - strFormatChr.Length)

          Case Else
            strRet = strMD5HashString

        End Select

      Else
        strRet = strMD5HashString

      End If

      Return strRet

    Catch ex As Exception
      MsgBox(ex.Message & vbCrLf & ex.StackTrace)
      Return "$ERROR$"

    End Try

  End Function


  <ComVisible(False)>
  Public Shared Function GetFileMD5Hash( _
                         ByVal sFile As String) As String

    Dim oMD5 As New MD5CryptoServiceProvider
    Dim bytcheck As Byte()
    Dim sHash As String = ""
    Dim sTemp As String = ""
    ' A missing or locked file throws out of this function, which has no Try block.
    Dim oIO As New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)

    oMD5.ComputeHash(oIO)
    oIO.Close()

    bytcheck = oMD5.Hash()

    For intCurrentByte As Integer = 0 To bytcheck.Length - 1
      ' Hex drops leading zeros, so byte 10 gives "A", which is padded to "0A".
      sTemp = Hex(bytcheck(intCurrentByte))

      If Len(sTemp) = 1 Then sTemp = "0" & sTemp

      sHash = sHash & sTemp

    Next

    Return sHash

  End Function


  <ComVisible(True)>
  Public Function GetFileMD5HashCOM( _
                         ByVal sFile As String) As String

    Return GetFileMD5Hash(sFile)

  End Function


  <ComVisible(True)>
  Public Function GetStringMD5HashCOM(ByRef strStringToHash As String,
                                      Optional strEncodingName As String = "utf-8", Optional ByVal strReturnUpperOrLowerCase As String = "lower", Optional ByVal intFormatBlockSize As Integer = 0, Optional ByVal strFormatChr As String = "-") As String

    Return GetStringMD5Hash(strStringToHash, strEncodingName, strReturnUpperOrLowerCase, intFormatBlockSize, strFormatChr)

  End Function


End Class
