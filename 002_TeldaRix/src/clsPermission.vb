Public Class clsPermission

    ''' <summary>
    ''' True when the permission value holds the bit of the level, e.g. permVal_EditAdd (7) holds
    ''' permLvl_Add (4) but not permLvl_Delete (8).
    ''' </summary>
    Public Shared Function CheckPerm(ByVal intPermVal As clsEnums.PermValEnum,
                                     ByVal intPermLvl As clsEnums.permLvlEnum) As Boolean
        Return (CInt(intPermVal) And CInt(intPermLvl)) = CInt(intPermLvl)
    End Function

End Class
