''' <summary>
''' Checks clsDateTime's rounding, formatting and month helpers on one instant, 14:29:30.600 on 10
''' February 2024. The Limit functions round to the nearest unit: 29 minutes 30.6 seconds gives
''' 14:30, 30.6 seconds gives 14:29:31, and with the second argument False the seconds are cut to
''' 14:29:30. NormalizeDateValue truncates instead, giving 14:29:00 on the minute and 14:00 on the
''' hour. The month helpers give 29 February for the leap year 2024 and 1 December 2023. The
''' rounding is repeated under th-TH, and the earlier culture is put back in Finally, so nothing
''' else on the thread keeps the Thai one.
''' </summary>
Public Class DateTimeTests
    <Fact>
    Public Sub RoundsFormatsAndFindsMonthEnds()
        Dim dtm As New Date(2024, 2, 10, 14, 29, 30, 600)
        Assert.Equal(New Date(2024, 2, 10, 14, 0, 0), clsDateTime.LimitDateTimeOnHours(dtm))
        Assert.Equal(New Date(2024, 2, 10, 14, 30, 0), clsDateTime.LimitDateTimeOnMinutes(dtm))
        Assert.Equal(New Date(2024, 2, 10, 14, 29, 31), clsDateTime.LimitDateTimeOnSeconds(dtm))
        Assert.Equal(New Date(2024, 2, 10, 14, 29, 30), clsDateTime.LimitDateTimeOnSeconds(dtm, False))
        Assert.Equal("10.02.2024 (14:29)", clsDateTime.FormatDateTimeIXLARO(dtm, clsDateTime.GetDateFormatString(clsDateTime.DateTimeFormatEnum.DateWithTimeOnMinuteGerman, True)))
        Assert.Equal("", clsDateTime.FormatDateTimeIXLARO(Nothing))
        Assert.Equal(New Date(2024, 2, 10, 14, 29, 0), clsDateTime.NormalizeDateValue(dtm, clsDateTime.DateTimeNowPrecisionEnum.OnMinute).Value)
        Assert.Equal(New Date(2024, 2, 10, 14, 0, 0), clsDateTime.NormalizeDateValue(dtm, clsDateTime.DateTimeNowPrecisionEnum.OnHour).Value)
        Assert.Equal(New Date(2024, 2, 29), clsDateTime.GetLastDayOfMonth(2, 2024).Value)
        Assert.Equal(New Date(2023, 12, 1), clsDateTime.GetFirstDayOfMonth(12, 2023).Value)
        Assert.Equal(New Date(2024, 2, 10), clsDateTime.GetDateOnly(dtm).Value)
        Assert.True(clsDateTime.ConfirmDateInPast(New Date(2024, 1, 2), New Date(2024, 1, 1)))
        ' Thai culture counts the Buddhist year (2567); the rounding must keep the date itself.
        Dim ciOld As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("th-TH")
        Try
            Assert.Equal(New Date(2024, 2, 10, 14, 0, 0), clsDateTime.LimitDateTimeOnHours(dtm))
            Assert.Equal(New Date(2024, 2, 10, 14, 30, 0), clsDateTime.LimitDateTimeOnMinutes(dtm))
            Assert.Equal(New Date(2024, 2, 10, 14, 29, 31), clsDateTime.LimitDateTimeOnSeconds(dtm))
            Assert.Equal(New Date(2024, 2, 10, 14, 29, 30, 600), clsDateTime.LimitDateTimeOnMilliSeconds(dtm))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = ciOld
        End Try
    End Sub
End Class
