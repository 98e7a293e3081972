Namespace My.Resources

    ''' <summary>
    ''' The add-in's own resources (My Project\Resources.resx): the progress form's title and
    ''' background images, blank placeholders.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("VSNETcodePrint2008.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property FormTitle() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormTitle"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property formBackground() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("formBackground"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
