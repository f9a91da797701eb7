Namespace My.Resources

    'Stark typisierte Ressourcen aus My Project\Resources.resx.
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("fennerio.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property adobe_PDF_2018() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("adobe_PDF_2018"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property spinner_2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("spinner_2"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
