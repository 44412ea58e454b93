Imports System.Runtime.InteropServices

''' <summary>
''' A CRC algorithm as built by CRCAlgorithmFactory
''' </summary>
<ComVisible(False)> _
Public Interface ICrcAlgorithm
    Function CalculateCheckSum(ByVal bytes() As Byte) As UInt16
End Interface

''' <summary>
''' CRC algorithm types
''' </summary>
Public Enum CrcType
    Crc16Ccitt_XModem
    Crc16Ccitt_0xFFFF
    Crc16Ccitt_0x1D0F
End Enum

''' <summary>
''' Result of a checksum check
''' </summary>
Public Enum CrcErrorType
    OK
    UnknownError
End Enum

''' <summary>
''' Text encodings for the CRC of a string
''' </summary>
Public Enum TextEncoding
    ASCII
    Unicode
    UTF32
    UTF8
    UTF7
End Enum
