' The part's resources (My.Resources): the ColorBar image behind ctlColorBar.
Namespace My.Resources

    Friend Module Resources

        Private moResourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If moResourceManager Is Nothing Then moResourceManager = New Global.System.Resources.ResourceManager("OTPatternEngine2016.Resources", GetType(Resources).Assembly)
                Return moResourceManager
            End Get
        End Property

        Friend ReadOnly Property ColorBar() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ColorBar"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
