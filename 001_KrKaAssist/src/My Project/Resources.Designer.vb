Namespace My.Resources

    ''' <summary>
    ''' The program's embedded resources (My Project/Resources.resx).
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("KrKaAssist.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>The tenders (DataTable "Aus" as XML with its schema).</summary>
        Friend ReadOnly Property Aus() As String
            Get
                Return ResourceManager.GetString("Aus")
            End Get
        End Property

        ''' <summary>The insurers of each tender (DataTable "IK_Aus" as XML with its schema).</summary>
        Friend ReadOnly Property IK_Aus() As String
            Get
                Return ResourceManager.GetString("IK_Aus")
            End Get
        End Property
    End Module
End Namespace
