Namespace My.Resources

    ''' <summary>
    ''' The project's resources from My/Resources.resx, looked up by name.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("LTV_Start.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property LTV1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LTV1"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
