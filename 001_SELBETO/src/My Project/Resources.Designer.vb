Namespace My.Resources

    'The project's own resources (Resources.resx beside this file).
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("SELBETO.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property europanim() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("europanim"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
