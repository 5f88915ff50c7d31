Namespace My.Resources

    ''' <summary>
    ''' Acceso a los recursos de la aplicacion (My Project/Resources.resx).
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ComedorVirtual.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property comedor4() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("comedor4"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module

End Namespace
