Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up the images in Resources.resx.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("RENROZA.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property abort_146072_960_720() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("abort_146072_960_720", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property hand_with_house_key_icon_27() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("hand_with_house_key_icon_27", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Key_icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Key_icon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property logo_login() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("logo_login", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
