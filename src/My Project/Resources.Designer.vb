'------------------------------------------------------------------------------
' Strongly typed access to the images in Resources.resx.
'------------------------------------------------------------------------------

Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("CF_To_SCF.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = Value
            End Set
        End Property

        Friend ReadOnly Property plus() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("plus", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property subs() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("subs", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property prod() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("prod", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property div() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("div", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property plusRed() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("plusRed", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property subsRed() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("subsRed", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property prodRed() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("prodRed", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property divRed() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("divRed", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
