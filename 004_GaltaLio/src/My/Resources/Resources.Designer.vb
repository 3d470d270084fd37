Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The program's default resources: texts from Resources.resx and the NETHOOD icon, which
    '''  is embedded as the file NETHOOD.ico.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("GaltaLio.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property NETHOOD() As Global.System.Drawing.Icon
            Get
                Using s As Global.System.IO.Stream = GetType(Resources).Assembly.GetManifestResourceStream("GaltaLio.NETHOOD.ico")
                    Return New Global.System.Drawing.Icon(s)
                End Using
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Backlvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Backlvl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Bits() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Bits", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Bits16bit() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Bits16bit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_BitsBaseload() As String
            Get
                Return ResourceManager.GetString("Description_Dim_BitsBaseload", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_BitsBypass() As String
            Get
                Return ResourceManager.GetString("Description_Dim_BitsBypass", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_BitsPriority() As String
            Get
                Return ResourceManager.GetString("Description_Dim_BitsPriority", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Cube_Temp() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Cube_Temp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Curve() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Curve", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Dimmer_Output_Current() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Dimmer_Output_Current", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Dimmer_errs() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Dimmer_errs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Ioffset() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Ioffset", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Lvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Lvl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Manlvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Manlvl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Maxlvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Maxlvl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Mbits() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Mbits", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Minlvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Minlvl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Mode() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Mode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Out1() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Out1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Relaybits() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Relaybits", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Swlvl1() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Swlvl1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Ti() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Ti", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Tin() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Tin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_To() As String
            Get
                Return ResourceManager.GetString("Description_Dim_To", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description_Dim_Tout() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Tout", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Backlvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Backlvl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Bits() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Bits", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Bits16bit() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Bits16bit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_BitsBaseload() As String
            Get
                Return ResourceManager.GetString("Name_Dim_BitsBaseload", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_BitsBypass() As String
            Get
                Return ResourceManager.GetString("Name_Dim_BitsBypass", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_BitsPriority() As String
            Get
                Return ResourceManager.GetString("Name_Dim_BitsPriority", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Cube_Temp() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Cube_Temp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Curve() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Curve", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Dimmer_Output_Current() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Dimmer_Output_Current", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Dimmer_errs() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Dimmer_errs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Ioffset() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Ioffset", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Lvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Lvl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Manlvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Manlvl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Maxlvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Maxlvl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Mbits() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Mbits", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Minlvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Minlvl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Mode() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Mode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Out1() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Out1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Relaybits() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Relaybits", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Swlvl1() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Swlvl1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Ti() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Ti", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Tin() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Tin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_To() As String
            Get
                Return ResourceManager.GetString("Name_Dim_To", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Name_Dim_Tout() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Tout", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Str_Erlaubte_Werte() As String
            Get
                Return ResourceManager.GetString("Str_Erlaubte_Werte", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_0() As String
            Get
                Return ResourceManager.GetString("Value_0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_0p1s() As String
            Get
                Return ResourceManager.GetString("Value_0p1s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_0p2s() As String
            Get
                Return ResourceManager.GetString("Value_0p2s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_0p3s() As String
            Get
                Return ResourceManager.GetString("Value_0p3s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_0p4s() As String
            Get
                Return ResourceManager.GetString("Value_0p4s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_0p5s() As String
            Get
                Return ResourceManager.GetString("Value_0p5s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_0p6s() As String
            Get
                Return ResourceManager.GetString("Value_0p6s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_0p7s() As String
            Get
                Return ResourceManager.GetString("Value_0p7s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_0p8s() As String
            Get
                Return ResourceManager.GetString("Value_0p8s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_0p9s() As String
            Get
                Return ResourceManager.GetString("Value_0p9s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_100s() As String
            Get
                Return ResourceManager.GetString("Value_100s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_10ms() As String
            Get
                Return ResourceManager.GetString("Value_10ms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_10s() As String
            Get
                Return ResourceManager.GetString("Value_10s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_1s() As String
            Get
                Return ResourceManager.GetString("Value_1s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_20ms() As String
            Get
                Return ResourceManager.GetString("Value_20ms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_20s() As String
            Get
                Return ResourceManager.GetString("Value_20s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_2s() As String
            Get
                Return ResourceManager.GetString("Value_2s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_30ms() As String
            Get
                Return ResourceManager.GetString("Value_30ms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_30s() As String
            Get
                Return ResourceManager.GetString("Value_30s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_3s() As String
            Get
                Return ResourceManager.GetString("Value_3s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_40ms() As String
            Get
                Return ResourceManager.GetString("Value_40ms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_40s() As String
            Get
                Return ResourceManager.GetString("Value_40s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_4s() As String
            Get
                Return ResourceManager.GetString("Value_4s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_50ms() As String
            Get
                Return ResourceManager.GetString("Value_50ms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_50s() As String
            Get
                Return ResourceManager.GetString("Value_50s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_5s() As String
            Get
                Return ResourceManager.GetString("Value_5s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_60ms() As String
            Get
                Return ResourceManager.GetString("Value_60ms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_60s() As String
            Get
                Return ResourceManager.GetString("Value_60s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_6s() As String
            Get
                Return ResourceManager.GetString("Value_6s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_70ms() As String
            Get
                Return ResourceManager.GetString("Value_70ms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_70s() As String
            Get
                Return ResourceManager.GetString("Value_70s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_7s() As String
            Get
                Return ResourceManager.GetString("Value_7s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_80ms() As String
            Get
                Return ResourceManager.GetString("Value_80ms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_80s() As String
            Get
                Return ResourceManager.GetString("Value_80s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_8s() As String
            Get
                Return ResourceManager.GetString("Value_8s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_90ms() As String
            Get
                Return ResourceManager.GetString("Value_90ms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_90s() As String
            Get
                Return ResourceManager.GetString("Value_90s", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Value_9s() As String
            Get
                Return ResourceManager.GetString("Value_9s", resourceCulture)
            End Get
        End Property

    End Module
End Namespace
