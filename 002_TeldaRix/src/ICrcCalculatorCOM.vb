Imports System.Runtime.InteropServices

''' <summary>
''' The members of CrcCalculatorCOM for COM and script callers
''' </summary>
<ComVisible(True)> _
Public Interface ICrcCalculatorCOM
    Function CalculateCheckSum(ByVal data As String, Optional ByVal encoding As TextEncoding = TextEncoding.Unicode) As Integer
    Function GetChecksumError(ByVal data As String, Optional ByVal encoding As TextEncoding = TextEncoding.Unicode) As CrcErrorType
    Property Type() As CrcType
End Interface
