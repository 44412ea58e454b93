Imports System.Runtime.InteropServices

''' <summary>
''' CRC calculator - main cls for CRC calcution
''' </summary>
''' <remarks>This class is COM visible because the COM test post object and
''' VBS ActiveX consumer will want to use this class to CRC check text files
''' </remarks>
<ComVisible(True), _
ComClass()> _
Public Class CrcCalculatorCOM
    Implements ICrcCalculatorCOM

#Region "Member vars"

    Private _crcAlgorithm As ICrcAlgorithm

#End Region

#Region "Constructor"

    ''' <summary>
    ''' CrcCalculator default constructor
    ''' </summary>
    ''' <remarks>Set CRC type CRC16 CCITT 0xFFFF.
    ''' </remarks>
    Public Sub New()
        ' COM creation needs this parameterless constructor. It sets the 0xFFFF variant so that an
        ' algorithm exists before any call.
        Type = CrcType.Crc16Ccitt_0xFFFF
    End Sub

#End Region

    ''' <summary>
    ''' CRC calculation method
    ''' </summary>
    ''' <param name="data">Data to calculate the CRC value</param>
    ''' <param name="encoding"></param>
    ''' <returns>CRC value</returns>
    Public Function CalculateCheckSum(ByVal data As String, Optional ByVal encoding As TextEncoding = TextEncoding.Unicode) As Integer Implements ICrcCalculatorCOM.CalculateCheckSum
        ' The checksum covers the encoded bytes, so both sides must use the same encoding. "A" is
        ' bytes 41 00 in Unicode but 41 in ASCII, which gives different checksums. The UInt16
        ' result widens to Integer, 0 to 65535.
        Return _crcAlgorithm.CalculateCheckSum(GetEncoder(encoding).GetBytes(data))
    End Function

    Public Function GetChecksumError(ByVal data As String, Optional ByVal encoding As TextEncoding = TextEncoding.Unicode) As CrcErrorType Implements ICrcCalculatorCOM.GetChecksumError
        If _crcAlgorithm.CalculateCheckSum(GetEncoder(encoding).GetBytes(data)) = 0 Then
            Return CrcErrorType.OK
        Else
            Return CrcErrorType.UnknownError
        End If
    End Function

    Private Function GetEncoder(ByVal encoding As TextEncoding) As System.Text.Encoding
        Select Case encoding
            Case TextEncoding.ASCII
                ' ASCII turns non-ASCII characters into "?", so texts differing only in those
                ' characters give the same checksum.
                Return System.Text.Encoding.ASCII
            Case TextEncoding.Unicode
                Return System.Text.Encoding.Unicode
            Case TextEncoding.UTF32
                Return System.Text.Encoding.UTF32
            Case TextEncoding.UTF8
                Return System.Text.Encoding.UTF8
            Case TextEncoding.UTF7
                Return System.Text.Encoding.UTF7
            ' Unknown encoding values fall back to Unicode, the default of both public methods.
            Case Else
                Return System.Text.Encoding.Unicode
        End Select
    End Function

#Region "PROPERTIES"
    ''' CRC algorithm type
    Public Property Type() As CrcType Implements ICrcCalculatorCOM.Type
        Set(ByVal value As CrcType)
            _crcAlgorithm = CRCAlgorithmFactory.CreateCRCAlgorithm(value)
            _type = value
        End Set
        Get
            Return _type
        End Get
    End Property

    Private _type As CrcType
#End Region
End Class
