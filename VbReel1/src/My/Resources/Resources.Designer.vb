Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("VbReel1.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property check_ridimensionato_no_sfondo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("check_ridimensionato_no_sfondo", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ErrorIcon() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ErrorIcon", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("icon", resourceCulture), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property icon_WELBEVIO() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("icon_WELBEVIO", resourceCulture), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property icon_REEL() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("icon_REEL", resourceCulture), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property led_drk_80() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led_drk_80", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property led_grn_80() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led_grn_80", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property led_red_80() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led_red_80", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property logo_WELBEVIO_originale() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("logo_WELBEVIO_originale", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property logo_REEL_originale() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("logo_REEL_originale", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pause() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("pause", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property play() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("play", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property splash_screen_WELBEVIO() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("splash_screen_WELBEVIO", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property splash_screen_REEL() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("splash_screen_REEL", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property vuoto() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("vuoto", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property x_ridimensionato_no_sfondo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("x_ridimensionato_no_sfondo", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
