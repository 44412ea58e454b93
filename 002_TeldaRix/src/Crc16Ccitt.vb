Imports System.Runtime.InteropServices

''' <summary>
''' CRC-16/CCITT: polynomial 0x1021, most significant bit first, no final XOR
''' </summary>
<ComVisible(False)> _
Public Class Crc16Ccitt
    Implements ICrcAlgorithm

    Public Enum InitialCrcValue
        Zeros = &H0
        NonZero1 = &HFFFF
        NonZero2 = &H1D0F
    End Enum

    Private Const Poly As Integer = &H1021
    Private _initialValue As Integer

    Public Sub New(ByVal initialValue As InitialCrcValue)
        _initialValue = initialValue
    End Sub

    ''' <summary>
    ''' CRC calculation method
    ''' </summary>
    ''' <param name="bytes">Data to calculate the CRC value</param>
    ''' <returns>CRC value</returns>
    Public Function CalculateCheckSum(ByVal bytes() As Byte) As UInt16 Implements ICrcAlgorithm.CalculateCheckSum
        Dim crc As Integer = _initialValue
        For Each b As Byte In bytes
            crc = crc Xor (CInt(b) << 8)
            For i As Integer = 1 To 8
                If (crc And &H8000) <> 0 Then
                    crc = ((crc << 1) Xor Poly) And &HFFFF
                Else
                    crc = (crc << 1) And &HFFFF
                End If
            Next
        Next
        Return CUShort(crc)
    End Function
End Class
