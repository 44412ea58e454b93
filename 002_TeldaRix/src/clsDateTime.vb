Option Strict On
Option Explicit On
''' <summary>
''' Sammlung von statischen Methoden bzw. Funktionen für die verschiedenen Bereiche, 
''' wie z.B.: die Behandlung/Handhabung/Transformation von Datum/Zeit; 
''' </summary>
<ComClass()>
<System.Runtime.InteropServices.ComVisible(True)>
Public Class clsDateTime
    ''' <summary>
    ''' Formatvarianten, die bei Datums/Zeit-Konvertierung Verwendung finden können.
    ''' </summary>
    Enum DateTimeFormatEnum
        'DATUM UND ZEIT
        'ISO-Format für Datum und Zeit mit Abtrennung von Datum/Zeitanteil durch 'T' zur Speicherung und Kommunikation eindeutiger Datum/Zeit Informationen
        IsoDateOnMinute = 1 '"yyyy-MM-ddTHH:mm" 
        IsoDateOnSecond = 2 '"yyyy-MM-ddTHH:mm:ss"
        IsoDateOnMillisecond = 3 '"yyyy-MM-ddTHH:mm:ss.fff" 
        'DATUM OHNE ZEIT
        DateOnlyGerman = 11 '"dd.MM.yyyy"
        DateOnlyInternat = 12 '"yyyy-MM-dd"
        'DATUM MIT ZEIT
        DateWithTimeOnMinuteInternat = 22 '"yyyy-MM-dd HH:mm" 
        DateWithTimeOnMinuteGerman = 21 '"dd.MM.yyyy HH:mm"
        DateWithTimeOnHourInternat = 23 '"dd.MM.yyyy HH:00" 
        DateWithTimeOnSecondGerman = 31 '"dd.MM.yyyy HH:mm:ss"
        DateWithTimeOnSecondInternat = 32 '"yyyy-MM-dd HH:mm:ss" 
        DateWithTimeOnMillisecondInternat = 33 '"yyyy-MM-dd HH:mm:ss.fff"
        'DATUM FÜR DATEI BZW. DATEINAME
        FileNameOnMillisecond = 101 '"yyyyMMdd-HHmmss-fff"
        FileNameOnSecond = 102 '"yyyyMMdd-HHmmss"
        FileNameOnMinute = 103 '"yyyyMMdd-HHmm"
    End Enum
    ''' <summary>
    ''' Präzisionsvarianten, die bei NOW() Aktualisierung berücksichtigt werden können.
    ''' </summary>
    Enum DateTimeNowPrecisionEnum
        ''' <summary>
        ''' Means no reduction in NowOnPrecision; NormalizeDateValue rejects it with an exception.
        ''' </summary>
        OnMaxMaxPrecision = -1
        OnYear = 1
        OnMonth = 2
        OnDay = 3
        OnHour = 4
        OnMinute = 5
        OnSecond = 6
        OnMillisecond = 7
    End Enum

    ''' <summary>
    ''' Nullable Date parameters cannot be exposed to COM, so this member is hidden from COM
    ''' clients.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function FormatDateTimeIXLARO(ByVal dtmIn As Date?, Optional strFormat As String = "dd.MM.yyyy", Optional ByVal strRetIfNothing As String = "") As String
        Try
            If dtmIn.HasValue Then
                ' An invalid strFormat throws. The error is then displayed and "$ERROR$" is
                ' returned, so callers that parse the result must expect that text.
                FormatDateTimeIXLARO = Convert.ToDateTime(dtmIn).ToString(strFormat)
            Else
                FormatDateTimeIXLARO = strRetIfNothing
            End If
        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.None, "")
            Return "$ERROR$"
        End Try
    End Function
    ''' <summary>
    ''' Baut einen festgelegten Datum-Uhrzeit-String in Abhängigkeit der ID zusammen und setzt zusätzlich die Uhrzeit 
    ''' optional in Klammern.
    ''' </summary>
    Public Shared Function GetDateFormatString(ByVal intDateTimeFormatID As DateTimeFormatEnum, Optional ByVal blnTimeInBrackets As Boolean = False) As String
        Select Case intDateTimeFormatID
            Case DateTimeFormatEnum.DateOnlyGerman : Return "dd.MM.yyyy"
            Case DateTimeFormatEnum.DateOnlyInternat : Return "yyyy-MM-dd"
            ' A day-first pattern whose minutes are always the literal 00.
            Case DateTimeFormatEnum.DateWithTimeOnHourInternat : Return If(blnTimeInBrackets, "dd.MM.yyyy (HH:00)", "dd.MM.yyyy HH:00")
            Case DateTimeFormatEnum.DateWithTimeOnMinuteGerman : Return If(blnTimeInBrackets, "dd.MM.yyyy (HH:mm)", "dd.MM.yyyy HH:mm")
            Case DateTimeFormatEnum.DateWithTimeOnMinuteInternat : Return If(blnTimeInBrackets, "yyyy-MM-dd (HH:mm)", "yyyy-MM-dd HH:mm")
            Case DateTimeFormatEnum.DateWithTimeOnSecondGerman : Return If(blnTimeInBrackets, "dd.MM.yyyy (HH:mm:ss)", "dd.MM.yyyy HH:mm:ss")
            Case DateTimeFormatEnum.DateWithTimeOnSecondInternat : Return If(blnTimeInBrackets, "yyyy-MM-dd (HH:mm:ss)", "yyyy-MM-dd HH:mm:ss")
            Case DateTimeFormatEnum.DateWithTimeOnMillisecondInternat : Return If(blnTimeInBrackets, "yyyy-MM-dd (HH:mm:ss.fff)", "yyyy-MM-dd HH:mm:ss.fff")
            ' 'T' is not a format specifier, so it is written literally between the date and the
            ' time.
            Case DateTimeFormatEnum.IsoDateOnMinute : Return "yyyy-MM-ddTHH:mm"
            Case DateTimeFormatEnum.IsoDateOnSecond : Return "yyyy-MM-ddTHH:mm:ss"
            Case DateTimeFormatEnum.IsoDateOnMillisecond : Return "yyyy-MM-ddTHH:mm:ss.fff"
            Case DateTimeFormatEnum.FileNameOnMinute : Return "yyyyMMdd-HHmm"
            Case DateTimeFormatEnum.FileNameOnSecond : Return "yyyyMMdd-HHmmss"
            Case DateTimeFormatEnum.FileNameOnMillisecond : Return "yyyyMMdd-HHmmss-fff"
            ' Unknown IDs fall back to the ISO millisecond pattern. blnTimeInBrackets only affects
            ' the date-with-time cases above.
            Case Else : Return "yyyy-MM-ddTHH:mm:ss.fff"
        End Select
    End Function
    ''' <summary>
    ''' Diese Methode glättet den aktuellen Zeitwert (NOW()) auf das übergebene Zeitglättungsniveau.
    ''' </summary>
    ''' <param name="intDateTimeNowPrecision">Entscheidet über das Niveau, ab welchem der Zeitwert reduziert wird</param>
    ''' <param name="blnDoRoundFromNextPrecisionLevel">Aufrunden auf das nächste Niveau (true) oder Abrunden auf das aktuelle Niveau (false)</param>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function NowOnPrecision(Optional ByVal intDateTimeNowPrecision As DateTimeNowPrecisionEnum = DateTimeNowPrecisionEnum.OnSecond, _
                                          Optional ByVal blnDoRoundFromNextPrecisionLevel As Boolean = True) As DateTime
        ' Read once; only the year, month and maximum-precision cases use this value.
        Dim dtmNow As Date = Now
        Try
            Select Case intDateTimeNowPrecision
                Case DateTimeNowPrecisionEnum.OnYear
                    Dim dtmRet As Date = DateSerial(dtmNow.Year, 1, 1)
                    ' From July on, the result is 1 January of the next year. June and earlier
                    ' give 1 January of this year.
                    If blnDoRoundFromNextPrecisionLevel AndAlso dtmNow.Month > 6 Then dtmRet = dtmRet.AddYears(1)
                    dtmNow = dtmRet
                Case DateTimeNowPrecisionEnum.OnMonth
                    Dim dtmRet As Date = DateSerial(dtmNow.Year, dtmNow.Month, 1)
                    ' From the 16th on, the result is the first of the next month. The 15th or
                    ' earlier stays at the first of this month.
                    If blnDoRoundFromNextPrecisionLevel AndAlso dtmNow.Day > 15 Then dtmRet = dtmRet.AddMonths(1)
                    dtmNow = dtmRet
                ' Today has no time part and ignores blnDoRoundFromNextPrecisionLevel. The four
                ' cases below also ignore it: their helpers are called with their default True, so
                ' they always round, and they read the clock again.
                Case DateTimeNowPrecisionEnum.OnDay : dtmNow = Today
                Case DateTimeNowPrecisionEnum.OnHour : dtmNow = clsDateTime.GetDateTimeOnHour()
                Case DateTimeNowPrecisionEnum.OnMinute : dtmNow = clsDateTime.GetDateTimeOnMinute()
                Case DateTimeNowPrecisionEnum.OnSecond : dtmNow = clsDateTime.GetDateTimeOnSecond()
                Case DateTimeNowPrecisionEnum.OnMillisecond : dtmNow = clsDateTime.GetDateTimeOnMilliSecond()
                ' Leaves the raw Now unchanged. Values outside the enum fall through in the same
                ' way.
                Case DateTimeNowPrecisionEnum.OnMaxMaxPrecision
            End Select
            Return dtmNow
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Gibt die aktuelle Zeit auf Stundengenauigkeit zurück.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function GetDateTimeOnHour(Optional ByVal blnRoundHourValOnMinutes As Boolean = True) As DateTime
        Return LimitDateTimeOnHours(Now, blnRoundHourValOnMinutes)
    End Function
    ''' <summary>
    ''' Gibt die aktuelle Zeit auf Minutengenauigkeit zurück.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function GetDateTimeOnMinute(Optional ByVal blnRoundMinValOnSeconds As Boolean = True) As DateTime
        Return LimitDateTimeOnMinutes(Now, blnRoundMinValOnSeconds)
    End Function
    ''' <summary>
    ''' Gibt die aktuelle Zeit auf Sekundengenauigkeit zurück.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function GetDateTimeOnSecond(Optional ByVal blnRoundSecValOnMilliseconds As Boolean = True) As DateTime
        Return LimitDateTimeOnSeconds(Now, blnRoundSecValOnMilliseconds)
    End Function
    ''' <summary>
    ''' Gibt die aktuelle Zeit auf Millisekundengenauigkeit zurück.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function GetDateTimeOnMilliSecond(Optional ByVal blnRoundMilliSecValOnMicroseconds As Boolean = True) As DateTime
        ' Passes True by default, although LimitDateTimeOnMilliSeconds itself defaults to False.
        Return LimitDateTimeOnMilliSeconds(Now, blnRoundMilliSecValOnMicroseconds)
    End Function
    ''' <summary>
    ''' Gibt das übergebene Datum ohne die Zeitinfo zurück; Liegt kein Datum vor, so wird auch kein Rückgabewert produziert;
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function GetDateOnly(ByVal dtmIn As Date?, Optional ByVal objRetIfNothing As Object = Nothing) As Date?
        Try
            If dtmIn.HasValue Then
                Return dtmIn.Value.Date
            Else
                ' Nothing stays Nothing. A value that is neither Nothing nor a Date throws, and
                ' the catch then shows the error and also returns Nothing.
                Return CType(objRetIfNothing, Date?)
            End If
        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.None, "")
            ' The return type is Date?, so this is a real null, unlike the Limit methods below.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Gibt die übergebene Zeit ohne die Tagesinfo zurück; Liegt keine Zeit vor, so wird auch kein Rückgabewert produziert;
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Shared Function GetTimeOnly(ByVal dtmIn As Date?, Optional ByVal objRetIfNothing As Object = Nothing) As TimeSpan?
        Try
            If dtmIn.HasValue Then
                Return dtmIn.Value.TimeOfDay
            Else
                Return CType(objRetIfNothing, TimeSpan?)
            End If
        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.None, "")
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Setzt die übergebene Datum-Zeit-Info auf die gewünschte Stundengenauigkeit (90h =&gt; 90;00:00min)
    ''' </summary>
    ''' <param name="dtmIn">Zeitwert, von dem ausgegangen wird.</param>
    ''' <param name="blnRoundHourValOnMinutes">abrunden, wenn false;(true ist Standard)</param>
    <System.Runtime.InteropServices.ComVisible(False)>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function LimitDateTimeOnHours(ByVal dtmIn As Date?, Optional ByVal blnRoundHourValOnMinutes As Boolean = True, Optional ByVal objRetIfNothing As Object = Nothing) As Date
        Try
            If dtmIn.HasValue Then
                Dim dtmRet As Date = dtmIn.Value
                ' Read before truncation, because the truncated value always has minute 0.
                Dim intMinutes As Integer = dtmRet.Minute
                ' Written and read back in the invariant culture, here and in the three methods
                ' below: the current one may count years in another calendar (th-TH) or write
                ' another time separator.
                dtmRet = Convert.ToDateTime(dtmRet.ToString("yyyy-MM-ddTHH:00", Globalization.CultureInfo.InvariantCulture), Globalization.CultureInfo.InvariantCulture)
                ' Half an hour rounds up: 14:30 gives 15:00 and 14:29:59 gives 14:00. 23:45 moves
                ' to 00:00 of the next day.
                If blnRoundHourValOnMinutes AndAlso Not intMinutes < 30 Then dtmRet = dtmRet.AddHours(1)
                Return dtmRet
            Else
                ' The return type is a plain Date, so a missing input without objRetIfNothing
                ' becomes 01.01.0001 00:00 rather than Nothing. The error branch below returns the
                ' same value.
                Return CDate(objRetIfNothing)
            End If
        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.None, "")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Setzt die übergebene Datum-Zeit-Info auf die gewünschte Minutengenauigkeit (15:00;22 =&gt; 15:00min)
    ''' </summary>
    ''' <param name="dtmIn">Zeitwert, von dem ausgegangen wird.</param>
    ''' <param name="blnRoundMinValOnSeconds">Auf volle Minute aufrunden, wenn Sekundenanteil größer &gt;= 30 ist, ansonsten abrunden (true ist Standard)</param>
    <System.Runtime.InteropServices.ComVisible(False)>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function LimitDateTimeOnMinutes(ByVal dtmIn As Date?, Optional ByVal blnRoundMinValOnSeconds As Boolean = True, Optional ByVal objRetIfNothing As Object = Nothing) As Date
        Try
            If dtmIn.HasValue Then
                Dim dtmRet As Date = dtmIn.Value
                Dim intSeconds As Integer = dtmRet.Second
                dtmRet = Convert.ToDateTime(dtmRet.ToString("yyyy-MM-ddTHH:mm", Globalization.CultureInfo.InvariantCulture), Globalization.CultureInfo.InvariantCulture)
                ' 15:00:30 gives 15:01 and 15:00:29 gives 15:00. Rounding up can carry into the
                ' next hour or day.
                If blnRoundMinValOnSeconds AndAlso Not intSeconds < 30 Then dtmRet = dtmRet.AddMinutes(1)
                Return dtmRet
            Else
                Return CDate(objRetIfNothing)
            End If
        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.None, "")
            Return Nothing
        End Try
    End Function
    '''<summary>
    '''Setzt die übergebene Datum-Zeit-Info auf die gewünschte Sekundengenauigkeit (12:38:52,888 =&gt; 12:38:53.000msec)
    '''Setzt die übergebene Datum-Zeit-Info auf die gewünschte Sekundengenauigkeit (12:38:52,499 =&gt; 12:38:52.000msec)
    '''</summary>
    '''<param name="dtmIn">Zeitwert, von dem ausgegangen wird.</param>
    <System.Runtime.InteropServices.ComVisible(False)>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function LimitDateTimeOnSeconds(ByVal dtmIn As Date?, Optional ByVal blnRoundSecValOnMilliseconds As Boolean = True, Optional ByVal objRetIfNothing As Object = Nothing) As Date
        Try
            If dtmIn.HasValue Then
                Dim dtmRet As Date = dtmIn.Value
                Dim intMillis As Integer = dtmRet.Millisecond
                dtmRet = Convert.ToDateTime(dtmRet.ToString("yyyy-MM-ddTHH:mm:ss", Globalization.CultureInfo.InvariantCulture), Globalization.CultureInfo.InvariantCulture)
                ' 12:38:52.500 gives 12:38:53 and 12:38:52.499 gives 12:38:52.
                If blnRoundSecValOnMilliseconds AndAlso Not intMillis < 500 Then dtmRet = dtmRet.AddSeconds(1)
                Return dtmRet
            Else
                Return CDate(objRetIfNothing)
            End If
        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.None, "")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Diese Methode legt die Millisekunden der übergebene Datum-Zeit-Info auf die Mikrosekunden &lt; 500 = herunter, 
    ''' &gt; 500 aufgerechnet auf die nächste Millisekunde.
    ''' </summary>
    ''' <param name="dtmIn">Legt die auszulesende Zeit fest</param>
    ''' <param name="blnRoundMilliSecValOnMicroseconds">Legt fest, ob gerundet bzw. Abgerundet werden soll</param>
    <System.Runtime.InteropServices.ComVisible(False)>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function LimitDateTimeOnMilliSeconds(ByVal dtmIn As Date?, Optional ByVal blnRoundMilliSecValOnMicroseconds As Boolean = False, Optional ByVal objRetIfNothing As Object = Nothing) As DateTime
        Try
            If dtmIn.HasValue Then
                Dim dtmRet As Date = dtmIn.Value
                Dim intMicroSeconds As Integer
                ' Only read when rounding is requested. "ffffff" yields six fractional digits, and
                ' characters 4 to 6 are the microseconds inside the current millisecond: .123456
                ' gives 456.
                If blnRoundMilliSecValOnMicroseconds Then intMicroSeconds = Integer.Parse(dtmRet.ToString("ffffff").Substring(3, 3))
                ' Formatting and parsing back drops everything below the millisecond, so the
                ' microseconds have to be taken out before this line.
                dtmRet = Convert.ToDateTime(dtmRet.ToString("yyyy-MM-ddTHH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture), Globalization.CultureInfo.InvariantCulture)
                If blnRoundMilliSecValOnMicroseconds Then
                    ' This uses strictly greater than 500, unlike the second, minute and hour
                    ' rounding, which round up at the half. So .123500 stays .123 and .123501
                    ' becomes .124.
                    If intMicroSeconds > 500 Then dtmRet = dtmRet.AddMilliseconds(1)
                End If
                Return dtmRet
            Else
                Return CDate(objRetIfNothing)
            End If
        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.None, "")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Gibt die angeforderte String Repräsentation des aktuellen Zeitpunkts zurück;
    ''' </summary>
    ''' <param name="strFormat">String Format der Aktuellen Zeit</param>
    ''' <remarks>Ruft Now() Funktion auf;</remarks>
    <System.Runtime.InteropServices.ComVisible(False)>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function GetDateTimeNowAsString(Optional strFormat As String = "yyyy-MM-ddTHH:mm:ss.fff") As String
        Try : Return Now.ToString(strFormat)
        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.None, "")
            Return "$ERROR$"
        End Try
    End Function
    ''' <summary>
    ''' Gibt die angeforderte String Repräsentation des aktuellen Zeitpunkts für COM-Aufrufer zurück;
    ''' </summary>
    ''' <param name="strFormat">String Format der Aktuellen Zeit</param>
    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Function GetDateTimeNowAsStringCOM(Optional strFormat As String = "yyyy-MM-ddTHH:mm:ss.fff") As String
        Try : Return Now.ToString(strFormat)
        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.None, "")
            Return "$ERROR$"
        End Try
    End Function

    ''' <summary>
    ''' Diese Methode stellt eine Möglichkeit zur Verfügung, wenn ein Datum in die Vergangenheit forciert werden soll
    ''' (z.B. Ortszeit =&gt; GMT, bzw. manuelles Umsetzen des NOWs());
    '''         => Überprüft, ob ein gewisses Datum vor einem gewissen "neueren" Bezugsdatum liegt;
    '''         => Botschaft an User, bei Minusdifferenz;
    ''' <example><code>
    ''' If Not blnIsOk AndAlso clsDateTime.ConfirmDateInPast(dtmVorgangsBeginnCachedSaved, dtmVorgangsEndeCachedSaved) Then blnIsOk = True
    ''' If Not blnIsOk Then Throw New System.Exception("Das Validierungsdatum des Vorgangsdurchlaufs 'dtmValidationStamp'" &amp; _
    '''                                           " liegt zeitlich vor der Vorgangsbildung -> Vorgangsbeginn (" &amp; dtmVorgangsBeginnCachedSaved.ToString &amp; ")! ")
    ''' </code></example>
    ''' </summary>
    ''' <returns>True, wenn das Datum nicht vor dem Bezugsdatum liegt oder der Nutzer das Datum in der Vergangenheit bestätigt</returns>
    Public Shared Function ConfirmDateInPast(vDate As Date, Optional vRefDate As Date? = Nothing) As Boolean
        'Default now=NOW() if vRefDate is not set
        If Not vRefDate.HasValue Then vRefDate = GetDateTimeOnMinute()
        'Check for Date in the Past
        If vDate >= vRefDate Then
            'is not in the Past
            Return True
        Else
            'Date vDate is in the Past
            If MsgBox("Das Datum (" & vDate.ToString & ") liegt in der Vergangenheit!" & vbNewLine & _
                      "Ist die Eingabe dennoch korrekt?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then Return False
            ' Reached only when the user answers Yes, since No is the default button and returns
            ' False above. Without vRefDate the reference is now rounded to the minute: at
            ' 10:00:40 the reference is 10:01, so a vDate of 10:00:50 already counts as past and
            ' prompts.
            Return True
        End If
    End Function
    ''' <summary>
    ''' Diese Methode normalisiert die übergebenen Datum- und Zeitwert-Information auf die angeforderte Präzision;
    ''' </summary>
    ''' <param name="vDate">Datum/Zeit-Wert der zu normalisieren ist</param>
    ''' <param name="vPrecision">Angeforderte Genauigkeit; Default = Sekunden; 
    ''' nicht unterstützte Präzisionsangaben lösen eine Ausnahme aus.
    ''' </param>
    Public Shared Function NormalizeDateValue(ByVal vDate As DateTime?, Optional ByRef vPrecision As DateTimeNowPrecisionEnum = DateTimeNowPrecisionEnum.OnSecond) As DateTime?
        Dim strDateFormat As String = ""
        If vDate.HasValue Then
            Select Case vPrecision
                Case DateTimeNowPrecisionEnum.OnMillisecond : strDateFormat = GetDateFormatString(DateTimeFormatEnum.DateWithTimeOnMillisecondInternat)
                Case DateTimeNowPrecisionEnum.OnSecond : strDateFormat = GetDateFormatString(DateTimeFormatEnum.DateWithTimeOnSecondInternat)
                Case DateTimeNowPrecisionEnum.OnMinute : strDateFormat = GetDateFormatString(DateTimeFormatEnum.DateWithTimeOnMinuteInternat)
                Case DateTimeNowPrecisionEnum.OnHour : strDateFormat = GetDateFormatString(DateTimeFormatEnum.DateWithTimeOnHourInternat)
                Case DateTimeNowPrecisionEnum.OnDay : strDateFormat = GetDateFormatString(DateTimeFormatEnum.DateOnlyInternat)
                ' OnYear, OnMonth and OnMaxMaxPrecision end here. A missing vDate never reaches
                ' this check and comes back as Nothing whatever the precision.
                Case Else : Throw New System.Exception("Die übergebenen Präzisionsangabe für Datum/Zeit wird in dieser Methode nicht unterstützt!")
            End Select
            ' This truncates and never rounds: 12:38:52.888 at OnSecond gives 12:38:52. If
            ' formatting fails, the text "$ERROR$" reaches DateTime.ParseExact, and the resulting
            ' exception propagates to the caller.
            Return DateTime.ParseExact(FormatDateTimeIXLARO(vDate, strDateFormat), strDateFormat, Nothing)
        End If
        Return vDate
    End Function
    ''' <summary>
    ''' Diese Funktion stellt die Möglichkeit zur Verfügung, aus den mitgegebenen Parameterwerten den ersten Tag eines
    ''' bestimmten Monats eines entweder durch mitgegebenes Jahr oder durch aktuelles Jahr Betreffenden.
    ''' </summary>
    ''' <param name="vMonth">Monatswert, für welchen der Monatserste angefordert wird</param>
    ''' <param name="vYear">Jahr, für welchen der Monatserste angefordert wird!; Default aktuelles Jahr</param>
    Public Shared Function GetFirstDayOfMonth(ByVal Optional vMonth As Integer = Nothing, _
                                               ByVal Optional vYear As Integer = Nothing) As DateTime?
        Try
            'DEFAULT VALUES:
            If vMonth = Nothing Then vMonth = Month(Today)
            If vYear = Nothing Then vYear = Year(Today)
            ' DateSerial yields midnight, so the default OnSecond normalization leaves the value
            ' as it is.
            Return NormalizeDateValue(DateSerial(vYear, vMonth, 1))
        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.None, "")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Diese Funktion stellt die Möglichkeit zur Verfügung, aus den mitgegebenen Parameterwerten den letzten Tag eines
    ''' bestimmten Monats eines entweder durch mitgegebenes Jahr oder durch aktuelles Jahr Betreffenden.
    ''' </summary>
    ''' <param name="vMonth">Monatswert, für welchen der Monatsletzte angefordert wird; Default aktueller Monat</param>
    ''' <param name="vYear">Jahr, für welches der Monatsletzte angefordert wird!; Default aktuelles Jahr</param>
    Public Shared Function GetLastDayOfMonth(ByVal Optional vMonth As Integer = Nothing, _
                                              ByVal Optional vYear As Integer = Nothing) As DateTime?
        Try
            'DEFAULT VALUES:
            If vMonth = Nothing Then vMonth = Month(Today)
            If vYear = Nothing Then vYear = Year(Today)
            Dim dtmRet As Date = DateSerial(vYear, vMonth, 1)
            ' The first of the next month minus one day gives the last day for any month length.
            ' For February 2024 this is 1 March, then 29 February.
            dtmRet = dtmRet.AddMonths(1)
            Return NormalizeDateValue(dtmRet.AddDays(-1))
        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMessage, clsEnums.OkProtectionLevelEnum.None, "")
            Return Nothing
        End Try
    End Function

End Class
