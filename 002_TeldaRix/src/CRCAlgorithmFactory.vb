' Builds a new CRC-16 CCITT calculator for a CrcType, choosing its initial register value by type,
' and returns it as Object.
Imports System.Runtime.InteropServices

''' <summary>
''' This factory create all necessary CRC algorithms
''' </summary>
<ComVisible(False)> _
Friend Class CRCAlgorithmFactory
    Public Shared Function CreateCRCAlgorithm(ByVal type As CrcType) As Object
        Select Case type
           
            Case CrcType.Crc16Ccitt_XModem
                Return New Crc16Ccitt(Crc16Ccitt.InitialCrcValue.Zeros)
            Case CrcType.Crc16Ccitt_0xFFFF
                Return New Crc16Ccitt(Crc16Ccitt.InitialCrcValue.NonZero1)
            Case CrcType.Crc16Ccitt_0x1D0F
                Return New Crc16Ccitt(Crc16Ccitt.InitialCrcValue.NonZero2)
            ' Any other CrcType gets the same initial value as Crc16Ccitt_0xFFFF.
            Case Else
                Return New Crc16Ccitt(Crc16Ccitt.InitialCrcValue.NonZero1)
        End Select
    End Function
End Class
