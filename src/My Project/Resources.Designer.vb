Namespace My.Resources

    ''' <summary>
    ''' The project's resources: RP2040_GB is the base firmware image in UF2 form.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("EvreDor.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property RP2040_GB() As Byte()
            Get
                Return CType(ResourceManager.GetObject("RP2040_GB"), Byte())
            End Get
        End Property
    End Module
End Namespace
