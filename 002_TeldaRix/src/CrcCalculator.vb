Imports System.Runtime.InteropServices

''' <summary>
''' CRC calculator - main cls for CRC calcution
''' </summary>
<ComVisible(False)> _
Public Class CrcCalculator
#Region "Member vars"


    Private _crcAlgorithm As ICrcAlgorithm
    Private _type As CrcType
#End Region

#Region "Constructor"

    ''' <summary>
    ''' CrcCalculator constructor
    ''' </summary>
    ''' <param name="type">Crc type</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal type As CrcType)
        ' The type is assigned through the property so that the algorithm is built. _crcAlgorithm
        ' is therefore never Nothing after construction.
        Me.Type = type
    End Sub

#End Region

    ''' <summary>
    ''' CRC calculation method
    ''' </summary>
    ''' <param name="data">Data to calculate the CRC value</param>
    ''' <returns>CRC value</returns>
    Public Function CalculateCheckSum(ByVal data() As Byte) As UInt16
        Return _crcAlgorithm.CalculateCheckSum(data)
    End Function

    ''' <summary>
    ''' Returns a checksum error or no error
    ''' </summary>
    ''' <param name="data">Data to calculate the CRC value</param>
    ''' <returns>Checksum error type</returns>
    Public Function GetChecksumError(ByVal data() As Byte) As CrcErrorType
        ' Only a zero checksum counts as OK. Every other result is UnknownError, so no other error
        ' kinds are distinguished.
        If _crcAlgorithm.CalculateCheckSum(data) = 0 Then
            Return CrcErrorType.OK
        End If
        Return CrcErrorType.UnknownError
    End Function

#Region "PROPERTIES"

    ''' <summary>
    ''' CRC algorithm type
    ''' </summary>
    Public Property Type() As CrcType
        Set(ByVal value As CrcType)
            ' Changing Type replaces the algorithm object, so the new type applies to every later
            ' calculation.
            _crcAlgorithm = CRCAlgorithmFactory.CreateCRCAlgorithm(value)
            _type = value
        End Set
        Get
            Return _type
        End Get
    End Property

#End Region
End Class
