Imports System.Text

Public Class CrcTests
    ''' <summary>
    ''' Each variant's expected sum for the ASCII text "123456789" must come both from CrcCalculator
    ''' on bytes and from CrcCalculatorCOM on a string.
    ''' </summary>
    <Theory>
    <InlineData(CrcType.Crc16Ccitt_XModem, &H31C3)>
    <InlineData(CrcType.Crc16Ccitt_0xFFFF, &H29B1)>
    <InlineData(CrcType.Crc16Ccitt_0x1D0F, &HE5CC)>
    Public Sub KnownCheckValuesOf123456789(type As CrcType, expected As Integer)
        Assert.Equal(expected, CInt(New CrcCalculator(type).CalculateCheckSum(Encoding.ASCII.GetBytes("123456789"))))
        Dim com As New CrcCalculatorCOM With {.Type = type}
        Assert.Equal(expected, com.CalculateCheckSum("123456789", TextEncoding.ASCII))
    End Sub

    <Fact>
    Public Sub TextInTwoEncodingsGivesDifferentSums()
        Dim com As New CrcCalculatorCOM
        ' Without an encoding argument the same text becomes different bytes than in ASCII, so the
        ' sum changes.
        Assert.NotEqual(com.CalculateCheckSum("123456789", TextEncoding.ASCII), com.CalculateCheckSum("123456789"))
    End Sub

    <Fact>
    Public Sub ChecksumErrorIsOkOnlyForDataEndingInItsChecksumHighByteFirst()
        Dim calc As New CrcCalculator(CrcType.Crc16Ccitt_XModem)
        Dim data As Byte() = Encoding.ASCII.GetBytes("123456789")
        ' The XModem sum of this text is &H31C3, so appending &H31 then &HC3 checks OK and the
        ' swapped pair does not.
        Assert.Equal(CrcErrorType.OK, calc.GetChecksumError(data.Concat({CByte(&H31), CByte(&HC3)}).ToArray()))
        Assert.Equal(CrcErrorType.UnknownError, calc.GetChecksumError(data.Concat({CByte(&HC3), CByte(&H31)}).ToArray()))

        ' In UTF-16LE one character is its low byte then its high byte, so the swapped sum puts the high byte first.
        Dim com As New CrcCalculatorCOM
        Dim crc As Integer = com.CalculateCheckSum("ABC")
        ' E.g. a sum of &H1234 gives the character &H3412, whose bytes are &H12 then &H34.
        Dim text As String = "ABC" & ChrW(((crc And &HFF) << 8) Or (crc >> 8))
        Assert.Equal(CrcErrorType.OK, com.GetChecksumError(text))
        Assert.Equal(CrcErrorType.UnknownError, com.GetChecksumError("ABC"))
    End Sub
End Class
