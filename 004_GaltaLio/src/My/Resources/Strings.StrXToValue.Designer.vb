Namespace My.Resources

    Partial Friend Class Strings

        Friend Shared ReadOnly Property Str_XML_Dateien_loeschen() As String
            Get
                Return ResourceManager.GetString("Str_XML_Dateien_loeschen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Zeitsynchronisation() As String
            Get
                Return ResourceManager.GetString("Str_Zeitsynchronisation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Zugriff_auf_Dateisystem_nicht_moeglich_Administrator_Account_verwendet() As String
            Get
                Return ResourceManager.GetString("Str_Zugriff_auf_Dateisystem_nicht_moeglich_Administrator_Account_verwendet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Zusatz() As String
            Get
                Return ResourceManager.GetString("Str_Zusatz", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Zusatz2() As String
            Get
                Return ResourceManager.GetString("Str_Zusatz2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Zusatzkreise() As String
            Get
                Return ResourceManager.GetString("Str_Zusatzkreise", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Zusatzkreise_reduziert() As String
            Get
                Return ResourceManager.GetString("Str_Zusatzkreise_reduziert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_0() As String
            Get
                Return ResourceManager.GetString("Value_0", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_0p1s() As String
            Get
                Return ResourceManager.GetString("Value_0p1s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_0p2s() As String
            Get
                Return ResourceManager.GetString("Value_0p2s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_0p3s() As String
            Get
                Return ResourceManager.GetString("Value_0p3s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_0p4s() As String
            Get
                Return ResourceManager.GetString("Value_0p4s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_0p5s() As String
            Get
                Return ResourceManager.GetString("Value_0p5s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_0p6s() As String
            Get
                Return ResourceManager.GetString("Value_0p6s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_0p7s() As String
            Get
                Return ResourceManager.GetString("Value_0p7s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_0p8s() As String
            Get
                Return ResourceManager.GetString("Value_0p8s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_0p9s() As String
            Get
                Return ResourceManager.GetString("Value_0p9s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_100s() As String
            Get
                Return ResourceManager.GetString("Value_100s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_10_0_0_0__8() As String
            Get
                Return ResourceManager.GetString("Value_10_0_0_0__8", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_10min() As String
            Get
                Return ResourceManager.GetString("Value_10min", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_10ms() As String
            Get
                Return ResourceManager.GetString("Value_10ms", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_10s() As String
            Get
                Return ResourceManager.GetString("Value_10s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_12h() As String
            Get
                Return ResourceManager.GetString("Value_12h", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_15min() As String
            Get
                Return ResourceManager.GetString("Value_15min", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_15s() As String
            Get
                Return ResourceManager.GetString("Value_15s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_169_254_0_0__16() As String
            Get
                Return ResourceManager.GetString("Value_169_254_0_0__16", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_172_16_0_0__16() As String
            Get
                Return ResourceManager.GetString("Value_172_16_0_0__16", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_192_0_2_0__24() As String
            Get
                Return ResourceManager.GetString("Value_192_0_2_0__24", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_192_168_0_0__16() As String
            Get
                Return ResourceManager.GetString("Value_192_168_0_0__16", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_198_51_100_0__24() As String
            Get
                Return ResourceManager.GetString("Value_198_51_100_0__24", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_1Universe() As String
            Get
                Return ResourceManager.GetString("Value_1Universe", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_1h() As String
            Get
                Return ResourceManager.GetString("Value_1h", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_1min() As String
            Get
                Return ResourceManager.GetString("Value_1min", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_1s() As String
            Get
                Return ResourceManager.GetString("Value_1s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_203_0_113_0__24() As String
            Get
                Return ResourceManager.GetString("Value_203_0_113_0__24", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_20min() As String
            Get
                Return ResourceManager.GetString("Value_20min", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_20ms() As String
            Get
                Return ResourceManager.GetString("Value_20ms", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_20s() As String
            Get
                Return ResourceManager.GetString("Value_20s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_24h() As String
            Get
                Return ResourceManager.GetString("Value_24h", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_25ms() As String
            Get
                Return ResourceManager.GetString("Value_25ms", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_2h() As String
            Get
                Return ResourceManager.GetString("Value_2h", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_2s() As String
            Get
                Return ResourceManager.GetString("Value_2s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_30min() As String
            Get
                Return ResourceManager.GetString("Value_30min", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_30ms() As String
            Get
                Return ResourceManager.GetString("Value_30ms", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_30s() As String
            Get
                Return ResourceManager.GetString("Value_30s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_3h() As String
            Get
                Return ResourceManager.GetString("Value_3h", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_3min() As String
            Get
                Return ResourceManager.GetString("Value_3min", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_3s() As String
            Get
                Return ResourceManager.GetString("Value_3s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_40ms() As String
            Get
                Return ResourceManager.GetString("Value_40ms", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_40s() As String
            Get
                Return ResourceManager.GetString("Value_40s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_45min() As String
            Get
                Return ResourceManager.GetString("Value_45min", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_4h() As String
            Get
                Return ResourceManager.GetString("Value_4h", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_4s() As String
            Get
                Return ResourceManager.GetString("Value_4s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_50ms() As String
            Get
                Return ResourceManager.GetString("Value_50ms", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_50s() As String
            Get
                Return ResourceManager.GetString("Value_50s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_5min() As String
            Get
                Return ResourceManager.GetString("Value_5min", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_5s() As String
            Get
                Return ResourceManager.GetString("Value_5s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_60ms() As String
            Get
                Return ResourceManager.GetString("Value_60ms", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_60s() As String
            Get
                Return ResourceManager.GetString("Value_60s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_6_In() As String
            Get
                Return ResourceManager.GetString("Value_6_In", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_6_plus_8_In() As String
            Get
                Return ResourceManager.GetString("Value_6_plus_8_In", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_6h() As String
            Get
                Return ResourceManager.GetString("Value_6h", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_6s() As String
            Get
                Return ResourceManager.GetString("Value_6s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_70ms() As String
            Get
                Return ResourceManager.GetString("Value_70ms", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_70s() As String
            Get
                Return ResourceManager.GetString("Value_70s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_7s() As String
            Get
                Return ResourceManager.GetString("Value_7s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_80ms() As String
            Get
                Return ResourceManager.GetString("Value_80ms", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_80s() As String
            Get
                Return ResourceManager.GetString("Value_80s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_8Universes() As String
            Get
                Return ResourceManager.GetString("Value_8Universes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_8h() As String
            Get
                Return ResourceManager.GetString("Value_8h", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_8s() As String
            Get
                Return ResourceManager.GetString("Value_8s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_90ms() As String
            Get
                Return ResourceManager.GetString("Value_90ms", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_90s() As String
            Get
                Return ResourceManager.GetString("Value_90s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_9s() As String
            Get
                Return ResourceManager.GetString("Value_9s", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_Art_Net() As String
            Get
                Return ResourceManager.GetString("Value_Art_Net", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_Art_Net_10() As String
            Get
                Return ResourceManager.GetString("Value_Art_Net_10", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_Art_Net_2() As String
            Get
                Return ResourceManager.GetString("Value_Art_Net_2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_DHCP() As String
            Get
                Return ResourceManager.GetString("Value_DHCP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_DMXIn2() As String
            Get
                Return ResourceManager.GetString("Value_DMXIn2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_Error() As String
            Get
                Return ResourceManager.GetString("Value_Error", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_Keyboard() As String
            Get
                Return ResourceManager.GetString("Value_Keyboard", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_Keyboard_plus_14_In() As String
            Get
                Return ResourceManager.GetString("Value_Keyboard_plus_14_In", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_Keyboard_plus_6_In() As String
            Get
                Return ResourceManager.GetString("Value_Keyboard_plus_6_In", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_OFF() As String
            Get
                Return ResourceManager.GetString("Value_OFF", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_ON() As String
            Get
                Return ResourceManager.GetString("Value_ON", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_Profibus() As String
            Get
                Return ResourceManager.GetString("Value_Profibus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value_manual() As String
            Get
                Return ResourceManager.GetString("Value_manual", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
