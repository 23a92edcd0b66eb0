Namespace My.Resources

    '  The program's resources (Resources.resx), one property each.
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("prjFanhe2.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ico32() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("ico32"), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ico_96() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_96"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property lock() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("lock"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property anm_loading() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("anm_loading"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property fanfou_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fanfou_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pic_fail() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("pic_fail"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property no_avatar() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("no_avatar"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property fancybox_overlay() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fancybox_overlay"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property css_jquery_fancybox() As String
            Get
                Return ResourceManager.GetString("css_jquery_fancybox")
            End Get
        End Property

        Friend ReadOnly Property js_jquery_fancybox_pack() As String
            Get
                Return ResourceManager.GetString("js_jquery_fancybox_pack")
            End Get
        End Property

        Friend ReadOnly Property js_jquery_1_11_1_min() As String
            Get
                Return ResourceManager.GetString("js_jquery_1_11_1_min")
            End Get
        End Property

        Friend ReadOnly Property css_status_style() As String
            Get
                Return ResourceManager.GetString("css_status_style")
            End Get
        End Property

        Friend ReadOnly Property js_js() As String
            Get
                Return ResourceManager.GetString("js_js")
            End Get
        End Property

    End Module

End Namespace
