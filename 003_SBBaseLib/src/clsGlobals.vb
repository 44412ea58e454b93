''' <summary>
''' Fixed IDs and type codes of the main database that KrKaAssist uses.
''' </summary>
Public Class clsGlobals

    ''' <summary>
    ''' System groups (GPGr.SysDS) with fixed IDs; they lie below 1001, where KrKaAssist starts the
    ''' IDs of the groups it creates.
    ''' </summary>
    Public Enum GPGrEnum
        KrankenkasseMitSonderAbrechnung = 10
    End Enum

    ''' <summary>Kind of health insurer, stored in GPKrKa.KrKaTyp.</summary>
    Public Enum KrKaTypEnum
        GKV = 1
    End Enum

    ''' <summary>Sub-kind of health insurer, stored in GPKrKa.KrKaSubTyp.</summary>
    Public Enum KrKaSubTypEnum
        None = 0
    End Enum

End Class
