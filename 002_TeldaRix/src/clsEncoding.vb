' Converts text between encodings named by code page number or by name.
' GetEncodingFromEncodingNoOrName turns such a string into an Encoding, ChangeEncoding uses it for
' both sides and round-trips the text through bytes, and ChangeEncodingCOM exposes the same call
' to COM clients. Errors are shown in a message box and replaced by a caller-chosen return value
' or by Nothing.
Imports System.Text
Imports System.Runtime.InteropServices

<Microsoft.VisualBasic.ComClass()> <System.Runtime.InteropServices.ComVisible(True)> _
Public Class clsEncoding

    ''' <summary>
    ''' Ready-made names for the name parameters; any name or code page number that
    ''' Encoding.GetEncoding accepts works as well.
    ''' </summary>
    Public Const conEncodingName_utf_8 As String = "utf-8"
    Public Const conEncodingName_Win_1250 = "windows-1250"
    Public Const conEncodingName_Win_1252 = "windows-1252"
    Public Const conEncodingName_iso_8859_2 = "iso-8859-2"
    Public Const conEncodingName_iso_8859_1 = "iso-8859-1"
    Public Const conEncodingName_ASCII = "US-ASCII"
    ''' <summary>
    ''' GetEncodingFromEncodingNoOrName maps this empty name to Encoding.Default. ChangeEncoding
    ''' calls it and so does the same.
    ''' </summary>
    Public Const conEncodingName_Default_ANSI = "" 'default Encoding der Sprache in Windows Settings


    ''' <summary>
    ''' ändert das Encoding eines strings
    '''  RÜckgabewert ist string im bereits vom GetEncoding strEncodingNoOrNameOUT
    '''  decodierten Format
    ''' </summary>
    ''' <param name="strEncodingNoOrNameIN"></param>
    ''' <param name="strEncodingNoOrNameOUT"></param>
    ''' <param name="strRetOnError"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComVisible(False)>
    Public Shared Function ChangeEncoding(
        strTextIN As String,
        strEncodingNoOrNameIN As String,
        strEncodingNoOrNameOUT As String,
        Optional strRetOnError As String = "$ERROR$") _
         As String

        ' The text is encoded with the input encoding, converted to the output encoding's bytes
        ' and decoded with that same encoding, so characters both encodings can represent come
        ' back unchanged and others are replaced, e.g. "Ä" from "utf-8" to "US-ASCII" comes back
        ' as "?".
        Try

            ' An unknown name makes the lookup return Nothing after its own message box; GetBytes
            ' then fails, and a second message box comes before the strRetOnError result.
            Dim objEncodingIn As Encoding = GetEncodingFromEncodingNoOrName(strEncodingNoOrNameIN)
            Dim objEncodingOut As Encoding = GetEncodingFromEncodingNoOrName(strEncodingNoOrNameOUT)

            Dim bytIn As Byte() = objEncodingIn.GetBytes(strTextIN)
            Dim bytOut As Byte() = [Encoding].Convert(objEncodingIn, objEncodingOut, bytIn)

            Dim chrOut As Char() = objEncodingOut.GetChars(bytOut)

            Return New String(chrOut)

        Catch exE As Exception
            MsgBox(exE.Message & vbNewLine & exE.StackTrace)
            Return strRetOnError
        End Try

    End Function

    <ComVisible(True)>
    Public Function ChangeEncodingCOM(
        strTextIN As String,
        strEncodingNoOrNameIN As String,
        strEncodingNoOrNameOUT As String,
        Optional strRetOnError As String = "$ERROR$") _
         As String

        Try
            ' ChangeEncoding already catches its own errors, so this Catch only sees failures of
            ' the call itself.
            Return ChangeEncoding(strTextIN, strEncodingNoOrNameIN, strEncodingNoOrNameOUT, strRetOnError)
        Catch exE As Exception
            MsgBox(exE.Message & vbNewLine & exE.StackTrace)
            Return strRetOnError
        End Try


    End Function

    <ComVisible(False)>
    Public Shared Function GetEncodingFromEncodingNoOrName(strEncodingNoOrName As String) As Encoding

        Try

            'ANSI is eingetragen
            If strEncodingNoOrName = "ANSI" Then strEncodingNoOrName = ""

            Dim objEncoding As Encoding

            ' "" and "ANSI" give Encoding.Default, a numeric string such as "1252" is taken as a
            ' code page, and anything else as a name such as "utf-8". A numeric text that is not a
            ' whole number, e.g. "1.5", passes IsNumeric but fails Integer.Parse, so the Catch
            ' returns Nothing.
            If strEncodingNoOrName.Length > 0 Then
                If IsNumeric(strEncodingNoOrName) Then
                    'CodePage
                    objEncoding = Encoding.GetEncoding(Integer.Parse(strEncodingNoOrName))
                Else
                    'Name
                    objEncoding = Encoding.GetEncoding(strEncodingNoOrName)
                End If
            Else
                'empty: default of the current culture used by the system
                objEncoding = Encoding.Default
            End If

            Return objEncoding

        Catch exEH As Exception
            MsgBox(exEH.Message & vbNewLine & exEH.StackTrace)
            Return Nothing
        End Try

    End Function

End Class
