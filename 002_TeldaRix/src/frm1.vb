''' <summary>
''' Empty class that declares no members, fields or behaviour.
''' </summary>
Public Class frm1

End Class
