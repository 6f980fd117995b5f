Namespace My.Resources

    ''' <summary>
    ''' The project's pictures from My Project\Resources.resx (blank placeholders where the art is missing).
    ''' </summary>
    Friend Module Resources

        Private mobjResourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If mobjResourceManager Is Nothing Then
                    mobjResourceManager = New Global.System.Resources.ResourceManager("EvroTo.Resources", GetType(Resources).Assembly)
                End If
                Return mobjResourceManager
            End Get
        End Property

        Friend ReadOnly Property InstallHelp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InstallHelp"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Rad() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Rad"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Schranke() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Schranke"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Signal() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Signal"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Winter() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Winter"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
