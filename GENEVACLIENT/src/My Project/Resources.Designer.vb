' My.Resources: the images of My Project/Resources.resx (written by hand, the SDK build has no
' resource code generator for Visual Basic).

Namespace My.Resources

    Friend Module Resources

        Private _resourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager As Global.System.Resources.ResourceManager
            Get
                If _resourceManager Is Nothing Then
                    _resourceManager = New Global.System.Resources.ResourceManager("GENEVA_CLIENT.Resources", GetType(Resources).Assembly)
                End If
                Return _resourceManager
            End Get
        End Property

        Friend ReadOnly Property question As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("question"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property delete As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delete"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property valid As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("valid"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
