''' <summary>
''' Prescription (Rezept) data checks.
''' </summary>
Public Class clsRez

    ''' <summary>
    ''' Checks a 9-digit Institutionskennzeichen (IK): the sum of the digit sums of digits 3 to 8,
    ''' weighted 2,1,2,1,2,1, modulo 10 must equal digit 9.
    ''' </summary>
    Public Shared Function CheckIKNr(ByVal lIK As Integer) As Boolean
        If lIK < 100000000 OrElse lIK > 999999999 Then Return False
        Dim sIK As String = lIK.ToString

        Dim iSum As Integer = 0
        For i As Integer = 2 To 7
            ' Index 2 (digit 3) is weighted 2, index 3 is weighted 1, and so on.
            Dim iProduct As Integer = CInt(sIK.Substring(i, 1)) * If(i Mod 2 = 0, 2, 1)
            iSum += iProduct \ 10 + iProduct Mod 10
        Next
        Return iSum Mod 10 = CInt(sIK.Substring(8, 1))
    End Function

End Class
