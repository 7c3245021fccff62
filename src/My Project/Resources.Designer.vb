Namespace My.Resources

    ''' <summary>
    ''' 厳密に型指定されたリソース クラス (My Project/Resources.resx)
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("PRO4View.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property GpsRecv() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GpsRecv"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GpsNone() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GpsNone"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Brk_On() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Brk_On"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Brk_Off() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Brk_Off"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property wink_l_on() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("wink_l_on"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property wink_l_off() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("wink_l_off"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property wink_r_on() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("wink_r_on"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property wink_r_off() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("wink_r_off"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property reves_On() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("reves_On"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property reves_Off() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("reves_Off"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property dsm_On() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("dsm_On"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property dsm_Off() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("dsm_Off"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property caution() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("caution"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property M0044_12() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("M0044_12"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Speaker() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Speaker"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ext_Off() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ext_Off"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AviHeader_m() As Byte()
            Get
                Return CType(ResourceManager.GetObject("AviHeader_m"), Byte())
            End Get
        End Property

        Friend ReadOnly Property isafe_lg() As Byte()
            Get
                Return CType(ResourceManager.GetObject("isafe_lg"), Byte())
            End Get
        End Property

        Friend ReadOnly Property NowLoading() As Byte()
            Get
                Return CType(ResourceManager.GetObject("NowLoading"), Byte())
            End Get
        End Property

        Friend ReadOnly Property GoogleMap() As String
            Get
                Return ResourceManager.GetString("GoogleMap")
            End Get
        End Property

        Friend ReadOnly Property GoogleMapEdge() As String
            Get
                Return ResourceManager.GetString("GoogleMapEdge")
            End Get
        End Property

        Friend ReadOnly Property gmap_kml() As String
            Get
                Return ResourceManager.GetString("gmap_kml")
            End Get
        End Property

        Friend ReadOnly Property isfvlogo() As String
            Get
                Return ResourceManager.GetString("isfvlogo")
            End Get
        End Property
    End Module
End Namespace
