Namespace My.Resources

    ''' <summary>
    ''' The program's images, read from Resources.resx.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("TelvoTix.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property green() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("green"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property red() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("red"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property XD_image2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("XD_image2"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
