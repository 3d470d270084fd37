' Exposes a device reply's settings and status values as properties grouped by Category for a
' property grid, converting between stored raw fields and the text a user sees. Getters turn
' bytes, IPAddress objects and numeric codes into formatted strings or localized resource strings.
' Setters parse user text back into those fields and reject bad input with
' ArgumentOutOfRangeException carrying a localized message. The DMX transmit break length is the
' one value whose unit depends on other state: OEM, Board_Revision and FWVersion together decide
' whether the stored number counts 1 µs or 10 µs steps, so its getter and setter must take
' matching branches. The getter also caches its text in strDmx_tx_Breaklen, which the setter reads
' back to roll a rejected value back.
Imports System.ComponentModel
Imports System.Net

Namespace Protocol

    Partial Public Class DALDARELReply
        Implements ICustomTypeDescriptor

#Region "1. Allgemeine Einstellungen"

        ''' <summary>
        ''' Formats each byte of valMAC as two uppercase hex digits followed by a colon, then drops
        ''' the trailing colon. The Remove(17, 1) call relies on valMAC holding exactly six bytes:
        ''' six bytes give 18 characters, and index 17 is the last colon. Fewer bytes make Remove
        ''' throw.
        ''' </summary>
        <Category("4. Allgemeine Anzeigen")>
        <Description("")>
        <Browsable(True)>
        Public ReadOnly Property MAC As String
            Get
                ' Starting at Nothing works because VB string concatenation treats Nothing as an
                ' empty string on the first +=.
                Dim Br As String = Nothing
                For Each a As Byte In valMAC
                    Br += a.ToString("X2") & ":"
                Next
                Dim Result As String
                Result = Br.Remove(17, 1)
                Return Result
            End Get
        End Property

        ''' <summary>
        ''' Reads the raw byte at offset 230 of data directly instead of a dedicated field, so data
        ''' must hold at least 231 bytes.
        ''' </summary>
        Public ReadOnly Property DMX_Config As Byte
            Get
                Return data(230)
            End Get
        End Property

        ''' <summary>
        ''' Passes valCMOS_RAM through unchanged; with no setter, the grid shows it read-only.
        ''' </summary>
        <Category("4. Allgemeine Anzeigen")>
        <Description("")>
        <Browsable(True)>
        Public ReadOnly Property CMOS_RAM As Integer
            Get
                Return valCMOS_RAM
            End Get
        End Property

        ''' <summary>
        ''' The getter strips NUL characters from both ends, so any zero padding in
        ''' valBoard_Revision reaches neither the display nor the Val calls in DMX_tx_Breaklen. The
        ''' setter stores text untrimmed. Val takes only the leading number, so a revision text of
        ''' "22" followed by NULs still counts as 22.
        ''' </summary>
        <Category("4. Allgemeine Anzeigen")>
        <Description("")>
        <Browsable(True)>
        Public Property Board_Revision As String
            Get
                Return valBoard_Revision.Trim(Chr(0))
            End Get
            Set(value As String)
                valBoard_Revision = value

            End Set
        End Property

        ''' <summary>
        ''' DMX_tx_Breaklen compares this value against the firmware thresholds 268, 277 and 283 to
        ''' choose the break-length unit.
        ''' </summary>
        <Category("4. Allgemeine Anzeigen")>
        <Description("")>
        <Browsable(True)>
        Public ReadOnly Property FWVersion As Integer
            Get
                Return valFWVersion
            End Get
        End Property

        ''' <summary>
        ''' Renders valDmx_tx_Breaklen in microseconds, multiplying by 10 on branches where the
        ''' stored value counts 10 µs steps. Each branch writes strDmx_tx_Breaklen before returning.
        ''' The setter uses that cached text as its rollback value, so a rejected set restores
        ''' whatever the most recent get produced.
        ''' </summary>
        <Category("1. Allgemeine Einstellungen")>
        <Description("")>
        <DisplayName("DMX Sende-Breaklaenge")>
        <Browsable(True)>
        Public Property DMX_tx_Breaklen As String
            Get
                ' The OEM selects which revision and firmware thresholds apply. Example: a
                ' PowerDim with Board_Revision "21" and FWVersion 280 takes the second branch, so
                ' a stored 18 shows as "180 µs". With FWVersion 270 on that board, no condition
                ' matches and it shows "18 µs".
                Select Case OEM
                    Case OEM.OemDaldarelMasterGate
                        ' Only revision exactly 4 uses 10 µs steps. Every other MasterGate
                        ' revision stores plain microseconds, whatever its firmware.
                        If (Val(Board_Revision) = 4) Then
                            strDmx_tx_Breaklen = (valDmx_tx_Breaklen * 10).ToString & " µs"
                        Else
                            strDmx_tx_Breaklen = valDmx_tx_Breaklen.ToString & " µs"
                        End If
                    Case OEM.OemDALDARELPowerDim
                        If (Val(Board_Revision) >= 22) Then
                            strDmx_tx_Breaklen = (valDmx_tx_Breaklen * 10).ToString & " µs"
                        ElseIf (Val(Board_Revision) = 21) And (FWVersion >= 277) Then
                            strDmx_tx_Breaklen = (valDmx_tx_Breaklen * 10).ToString & " µs"
                        ElseIf FWVersion >= 283 Then
                            strDmx_tx_Breaklen = (valDmx_tx_Breaklen * 10).ToString & " µs"
                        Else
                            strDmx_tx_Breaklen = valDmx_tx_Breaklen.ToString & " µs"
                        End If
                    Case OEM.OemMasterSwitch
                        If FWVersion >= 283 Then
                            strDmx_tx_Breaklen = (valDmx_tx_Breaklen * 10).ToString & " µs"
                        Else
                            strDmx_tx_Breaklen = valDmx_tx_Breaklen.ToString & " µs"
                        End If
                    Case OEM.OemMasterDmxV
                        If FWVersion >= 283 Then
                            strDmx_tx_Breaklen = (valDmx_tx_Breaklen * 10).ToString & " µs"
                        Else
                            strDmx_tx_Breaklen = valDmx_tx_Breaklen.ToString & " µs"
                        End If
                    ' For any OEM not listed, revision 14 and up uses 10 µs steps. Revisions 11 to
                    ' 13 need firmware 268 or later, and any revision switches once firmware
                    ' reaches 283.
                    Case Else
                        If (Val(Board_Revision) >= 14) Then
                            strDmx_tx_Breaklen = (valDmx_tx_Breaklen * 10).ToString & " µs"
                        ElseIf (Val(Board_Revision) >= 11) And (FWVersion >= 268) Then
                            strDmx_tx_Breaklen = (valDmx_tx_Breaklen * 10).ToString & " µs"
                        ElseIf FWVersion >= 283 Then
                            strDmx_tx_Breaklen = (valDmx_tx_Breaklen * 10).ToString & " µs"
                        Else
                            strDmx_tx_Breaklen = valDmx_tx_Breaklen.ToString & " µs"
                        End If
                End Select
                Return strDmx_tx_Breaklen
            End Get
            Set(value As String)
                ' lastValue is the text cached by the most recent get, not the text being set. It
                ' is the only source used to restore valDmx_tx_Breaklen when the new value is
                ' rejected.
                Dim lastValue = strDmx_tx_Breaklen
                Select Case OEM
                    Case OEM.OemDaldarelMasterGate
                        If (Val(Board_Revision) = 4) Then
                            ' Val reads the leading number and ignores trailing text, so "180 µs"
                            ' and "180" both give 180, which is divided by 10 and rounded by CInt
                            ' to store 18. CInt rounds halves to even: input 85 gives 8.5, which
                            ' becomes 8 and fails the lower bound of 9, while 95 gives 9.5, which
                            ' becomes 10 and passes.
                            valDmx_tx_Breaklen = CInt(Val(value) / 10)
                            ' Bounds are in stored 10 µs units, so 9..4228 matches the 90..42280
                            ' µs quoted in the message. The new value is written before the check.
                            ' On failure both fields are reset from lastValue before throwing; for
                            ' example "180 µs" restores 18.
                            If valDmx_tx_Breaklen < 9 Or valDmx_tx_Breaklen > 4228 Then
                                strDmx_tx_Breaklen = lastValue
                                valDmx_tx_Breaklen = CInt(Val(lastValue) / 10)
                                Throw New System.ArgumentOutOfRangeException("DMX_tx_Breaklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "90..42280µs")

                            End If
                        Else
                            ' In this plain-microsecond MasterGate branch, the rounded number is
                            ' stored as given. The accepted window is 132..992 µs, narrower than
                            ' the 90..999 µs of the other plain branches.
                            valDmx_tx_Breaklen = CInt(Val(value))
                            If valDmx_tx_Breaklen < 132 Or valDmx_tx_Breaklen > 992 Then
                                strDmx_tx_Breaklen = lastValue
                                valDmx_tx_Breaklen = CInt(Val(lastValue))
                                Throw New System.ArgumentOutOfRangeException("DMX_tx_Breaklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "132..992µs")

                            End If
                        End If
                    ' These conditions repeat the getter's PowerDim tests in the same order, so
                    ' the unit written matches the unit the getter will display. Revision 22 and
                    ' up is capped at 4228 steps. Revision 21 with firmware 277 or later, and any
                    ' revision with firmware 283 or later, allow up to 5242 steps (52420 µs).
                    Case OEM.OemDALDARELPowerDim
                        If (Val(Board_Revision) >= 22) Then
                            valDmx_tx_Breaklen = CInt(Val(value) / 10)
                            If valDmx_tx_Breaklen < 9 Or valDmx_tx_Breaklen > 4228 Then
                                strDmx_tx_Breaklen = lastValue
                                valDmx_tx_Breaklen = CInt(Val(lastValue) / 10)
                                Throw New System.ArgumentOutOfRangeException("DMX_tx_Breaklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "90..42280µs")

                            End If
                        ElseIf (Val(Board_Revision) = 21) And (FWVersion >= 277) Then
                            valDmx_tx_Breaklen = CInt(Val(value) / 10)
                            If valDmx_tx_Breaklen < 9 Or valDmx_tx_Breaklen > 5242 Then
                                strDmx_tx_Breaklen = lastValue
                                valDmx_tx_Breaklen = CInt(Val(lastValue) / 10)
                                Throw New System.ArgumentOutOfRangeException("DMX_tx_Breaklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "90..52420µs")

                            End If
                        ElseIf FWVersion >= 283 Then
                            valDmx_tx_Breaklen = CInt(Val(value) / 10)
                            If valDmx_tx_Breaklen < 9 Or valDmx_tx_Breaklen > 5242 Then
                                strDmx_tx_Breaklen = lastValue
                                valDmx_tx_Breaklen = CInt(Val(lastValue) / 10)
                                Throw New System.ArgumentOutOfRangeException("DMX_tx_Breaklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "90..52420µs")

                            End If
                        Else
                            ' In the plain-microsecond PowerDim branch, whole microseconds from 90
                            ' to 999 are accepted. An entry such as 1000 is rejected here although
                            ' a 10 µs branch would accept it.
                            valDmx_tx_Breaklen = CInt(Val(value))
                            If valDmx_tx_Breaklen < 90 Or valDmx_tx_Breaklen > 999 Then
                                strDmx_tx_Breaklen = lastValue
                                valDmx_tx_Breaklen = CInt(Val(lastValue))
                                Throw New System.ArgumentOutOfRangeException("DMX_tx_Breaklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "90..999µs")

                            End If
                        End If
                    ' MasterSwitch and MasterDmxV depend only on firmware. Version 283 or later
                    ' stores 10 µs steps up to 5242; older firmware stores microseconds in
                    ' 90..999.
                    Case OEM.OemMasterSwitch
                        If FWVersion >= 283 Then
                            valDmx_tx_Breaklen = CInt(Val(value) / 10)
                            If valDmx_tx_Breaklen < 9 Or valDmx_tx_Breaklen > 5242 Then
                                strDmx_tx_Breaklen = lastValue
                                valDmx_tx_Breaklen = CInt(Val(lastValue) / 10)
                                Throw New System.ArgumentOutOfRangeException("DMX_tx_Breaklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "90..52420µs")

                            End If
                        Else
                            valDmx_tx_Breaklen = CInt(Val(value))
                            If valDmx_tx_Breaklen < 90 Or valDmx_tx_Breaklen > 999 Then
                                strDmx_tx_Breaklen = lastValue
                                valDmx_tx_Breaklen = CInt(Val(lastValue))
                                Throw New System.ArgumentOutOfRangeException("DMX_tx_Breaklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "90..999µs")

                            End If
                        End If
                    Case OEM.OemMasterDmxV
                        If FWVersion >= 283 Then
                            valDmx_tx_Breaklen = CInt(Val(value) / 10)
                            If valDmx_tx_Breaklen < 9 Or valDmx_tx_Breaklen > 5242 Then
                                strDmx_tx_Breaklen = lastValue
                                valDmx_tx_Breaklen = CInt(Val(lastValue) / 10)
                                Throw New System.ArgumentOutOfRangeException("DMX_tx_Breaklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "90..52420µs")

                            End If
                        Else
                            valDmx_tx_Breaklen = CInt(Val(value))
                            If valDmx_tx_Breaklen < 90 Or valDmx_tx_Breaklen > 999 Then
                                strDmx_tx_Breaklen = lastValue
                                valDmx_tx_Breaklen = CInt(Val(lastValue))
                                Throw New System.ArgumentOutOfRangeException("DMX_tx_Breaklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "90..999µs")

                            End If
                        End If
                    ' These tests mirror the getter's fallback tests. Revision 14 and up has a
                    ' 4228-step ceiling, while the other 10 µs cases allow 5242. On success no
                    ' branch touches strDmx_tx_Breaklen; the next get rebuilds it from the new
                    ' stored value.
                    Case Else
                        If (Val(Board_Revision) >= 14) Then
                            valDmx_tx_Breaklen = CInt(Val(value) / 10)
                            If valDmx_tx_Breaklen < 9 Or valDmx_tx_Breaklen > 4228 Then
                                strDmx_tx_Breaklen = lastValue
                                valDmx_tx_Breaklen = CInt(Val(lastValue) / 10)
                                Throw New System.ArgumentOutOfRangeException("DMX_tx_Breaklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "90..42280µs")

                            End If
                        ElseIf (Val(Board_Revision) >= 11) And (FWVersion >= 268) Then
                            valDmx_tx_Breaklen = CInt(Val(value) / 10)
                            If valDmx_tx_Breaklen < 9 Or valDmx_tx_Breaklen > 5242 Then
                                strDmx_tx_Breaklen = lastValue
                                valDmx_tx_Breaklen = CInt(Val(lastValue) / 10)
                                Throw New System.ArgumentOutOfRangeException("DMX_tx_Breaklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "90..52420µs")

                            End If
                        ElseIf FWVersion >= 283 Then
                            valDmx_tx_Breaklen = CInt(Val(value) / 10)
                            If valDmx_tx_Breaklen < 9 Or valDmx_tx_Breaklen > 5242 Then
                                strDmx_tx_Breaklen = lastValue
                                valDmx_tx_Breaklen = CInt(Val(lastValue) / 10)
                                Throw New System.ArgumentOutOfRangeException("DMX_tx_Breaklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "90..52420µs")

                            End If
                        Else
                            valDmx_tx_Breaklen = CInt(Val(value))
                            If valDmx_tx_Breaklen < 90 Or valDmx_tx_Breaklen > 999 Then
                                strDmx_tx_Breaklen = lastValue
                                valDmx_tx_Breaklen = CInt(Val(lastValue))
                                Throw New System.ArgumentOutOfRangeException("DMX_tx_Breaklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "90..999µs")

                            End If
                        End If
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Combines a low byte and a high byte into one 16-bit code and casts it to the OEM enum.
        ''' For example, valoem 5 with valOemHi 1 gives 5 + 1 * 256 = 261. A code with no matching
        ''' enum member still casts, and DMX_tx_Breaklen then handles it in Case Else.
        ''' </summary>
        <Category("4. Allgemeine Anzeigen")>
        <Description("")>
        <Browsable(True)>
        Public ReadOnly Property OEM As OEM
            Get
                Return CType(valoem + valOemHi * 256, OEM)
            End Get
        End Property

        <Category("1. Allgemeine Einstellungen")>
        <Description("")>
        <Browsable(True)>
        Public Property Subnet As String
            Get

                Dim Br() As Byte = valSubn.GetAddressBytes
                Dim Result As String
                Result = ""
                Dim a As Int16

                For a = 0 To 3
                    ' Two separate checks build the padding: 5 gets "00", 42 gets "0", and 200
                    ' gets none.
                    If Br(a) < 10 Then Result += "0"
                    If Br(a) < 100 Then Result += "0"
                    Result += Br(a).ToString
                    If Not a = 3 Then Result += "."
                Next

                Return Result
            End Get
            Set(value As String)

                ' The user's text goes through prepare_to_parse before IPAddress.Parse. Any parse
                ' exception is rethrown as ArgumentOutOfRangeException with the localized property
                ' name. valSubn keeps its old value because the assignment happens only after a
                ' successful parse.
                Dim v1 As String = prepare_to_parse(value)
                Try
                    valSubn = IPAddress.Parse(v1)

                Catch ex As System.Exception
                    Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_Sub, value, My.Resources.Strings.Str_Keine_gueltige_Adresse)
                End Try

            End Set
        End Property

        ''' <summary>
        ''' Uses the same three-digit octet formatting and parse-or-throw handling as Subnet,
        ''' applied to valGW.
        ''' </summary>
        <Category("1. Allgemeine Einstellungen")>
        <Description("")>
        <Browsable(True)>
        Public Property Gateway As String
            Get

                Dim Br() As Byte = valGW.GetAddressBytes
                Dim Result As String
                Result = ""
                Dim a As Int16

                For a = 0 To 3
                    If Br(a) < 10 Then Result += "0"
                    If Br(a) < 100 Then Result += "0"
                    Result += Br(a).ToString
                    If Not a = 3 Then Result += "."
                Next

                Return Result
            End Get
            Set(value As String)
                Dim v1 As String = prepare_to_parse(value)
                Try
                    valGW = IPAddress.Parse(v1)

                Catch ex As System.Exception
                    Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_GW, value, My.Resources.Strings.Str_Keine_gueltige_Adresse)
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Uses the same formatting and parsing as Subnet, applied to valIP, with one extra step in
        ''' the setter.
        ''' </summary>
        <Category("1. Allgemeine Einstellungen")>
        <Description("")>
        <Browsable(True)>
        Public Property IP As String
            Get

                Dim Br() As Byte = valIP.GetAddressBytes
                Dim Result As String
                Result = ""
                Dim a As Int16

                For a = 0 To 3
                    If Br(a) < 10 Then Result += "0"
                    If Br(a) < 100 Then Result += "0"
                    Result += Br(a).ToString
                    If Not a = 3 Then Result += "."
                Next

                Return Result
            End Get
            Set(value As String)
                ' The current address text is saved into Mainform.changed_ip before parsing, so it
                ' is set even when the new text is then rejected.
                Mainform.changed_ip = valIP.ToString
                Dim v1 As String = prepare_to_parse(value)
                Try
                    valIP = IPAddress.Parse(v1)

                Catch ex As System.Exception
                    Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_IP, value, My.Resources.Strings.Str_Keine_gueltige_Adresse)
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Formats and parses valDNS the same way as Subnet, with the DNS resource name in the
        ''' exception.
        ''' </summary>
        <Category("1. Allgemeine Einstellungen")>
        <Description("")>
        <Browsable(True)>
        Public Property DNS As String
            Get
                Dim Br() As Byte = valDNS.GetAddressBytes
                Dim Result As String
                Result = ""
                Dim a As Int16

                For a = 0 To 3
                    If Br(a) < 10 Then Result += "0"
                    If Br(a) < 100 Then Result += "0"
                    Result += Br(a).ToString
                    If Not a = 3 Then Result += "."
                Next

                Return Result
            End Get

            Set(value As String)
                Dim v1 As String = prepare_to_parse(value)
                Try
                    valDNS = IPAddress.Parse(v1)

                Catch ex As System.Exception
                    Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_DNS, value, My.Resources.Strings.Str_Keine_gueltige_Adresse)
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Formats and parses valBroker_IP the same way as Subnet, with the broker resource name in
        ''' the exception.
        ''' </summary>
        <Category("1. Allgemeine Einstellungen")>
        <Description("")>
        <Browsable(True)>
        Public Property Broker_IP As String
            Get
                Dim Br() As Byte = valBroker_IP.GetAddressBytes
                Dim Result As String
                Result = ""
                Dim a As Int16

                For a = 0 To 3
                    If Br(a) < 10 Then Result += "0"
                    If Br(a) < 100 Then Result += "0"
                    Result += Br(a).ToString
                    If Not a = 3 Then Result += "."
                Next

                Return Result
            End Get

            Set(value As String)
                Dim v1 As String = prepare_to_parse(value)
                Try
                    valBroker_IP = IPAddress.Parse(v1)

                Catch ex As System.Exception
                    Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_Broker_IP, value, My.Resources.Strings.Str_Keine_gueltige_Adresse)
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Accepts 1..65535, the port number range without 0. The check runs before the assignment,
        ''' so a rejected value leaves valBroker_Port unchanged.
        ''' </summary>
        <Category("1. Allgemeine Einstellungen")>
        <Description("")>
        <Browsable(True)>
        Public Property Broker_Port As Integer
            Get
                Return valBroker_Port
            End Get

            Set(value As Integer)
                If value < 1 Or value > 65535 Then
                    Throw New System.ArgumentOutOfRangeException("Broker_Port", value, My.Resources.Strings.Str_Erlaubte_Werte & "1..65535")
                End If
                valBroker_Port = value
            End Set
        End Property

        ''' <summary>
        ''' Maps stored codes 0..10 to localized resource strings in an order the setter must share;
        ''' any other code displays as Value_OFF. Reordering one Select Case without the other would
        ''' store a different mode than the one shown.
        ''' </summary>
        <Category("1. Allgemeine Einstellungen")>
        <Description("")>
        <Browsable(True)>
        <TypeConverter(GetType(IPModeStringConverter))>
        Public Property Net_IPMode As String
            Get
                Select Case valNet_Ipmode
                    Case 0
                        Return My.Resources.Strings.Value_manual
                    Case 1
                        Return My.Resources.Strings.Value_Art_Net_2
                    Case 2
                        Return My.Resources.Strings.Value_Art_Net_10
                    Case 3
                        Return My.Resources.Strings.Value_10_0_0_0__8
                    Case 4
                        Return My.Resources.Strings.Value_172_16_0_0__16
                    Case 5
                        Return My.Resources.Strings.Value_192_168_0_0__16
                    Case 6
                        Return My.Resources.Strings.Value_192_0_2_0__24
                    Case 7
                        Return My.Resources.Strings.Value_198_51_100_0__24
                    Case 8
                        Return My.Resources.Strings.Value_203_0_113_0__24
                    Case 9
                        Return My.Resources.Strings.Value_DHCP
                    Case 10
                        Return My.Resources.Strings.Value_169_254_0_0__16
                    Case Else
                        Return My.Resources.Strings.Value_OFF
                End Select

            End Get

            Set(value As String)
                ' The setter matches text against the same resource strings. Value_OFF has no
                ' case, so choosing it, or entering any unmatched text, stores 0, the same code as
                ' manual. strNet_Ipmode keeps the text exactly as given.
                strNet_Ipmode = value
                Dim Lastvalue As String = strNet_Ipmode
                Select Case Lastvalue
                    Case My.Resources.Strings.Value_manual
                        valNet_Ipmode = 0
                    Case My.Resources.Strings.Value_Art_Net_2
                        valNet_Ipmode = 1
                    Case My.Resources.Strings.Value_Art_Net_10
                        valNet_Ipmode = 2
                    Case My.Resources.Strings.Value_10_0_0_0__8
                        valNet_Ipmode = 3
                    Case My.Resources.Strings.Value_172_16_0_0__16
                        valNet_Ipmode = 4
                    Case My.Resources.Strings.Value_192_168_0_0__16
                        valNet_Ipmode = 5
                    Case My.Resources.Strings.Value_192_0_2_0__24
                        valNet_Ipmode = 6
                    Case My.Resources.Strings.Value_198_51_100_0__24
                        valNet_Ipmode = 7
                    Case My.Resources.Strings.Value_203_0_113_0__24
                        valNet_Ipmode = 8
                    Case My.Resources.Strings.Value_DHCP
                        valNet_Ipmode = 9
                    Case My.Resources.Strings.Value_169_254_0_0__16
                        valNet_Ipmode = 10

                    Case Else
                        valNet_Ipmode = 0
                End Select
            End Set

        End Property

        ''' <summary>
        ''' Casts the stored number to the enum on read and stores the enum's value on write without
        ''' a range check. NWProtGMA, NWProt_Send and NWProtGMA_Send follow the same pattern, each
        ''' with its own field.
        ''' </summary>
        <Category("1. Allgemeine Einstellungen")>
        <Description("")>
        <Browsable(True)>
        Public Property NWProt As Nwprot
            Get
                Return CType(valNwprot, Nwprot)
            End Get
            Set(value As Nwprot)
                valNwprot = value
            End Set
        End Property

        <Category("1. Allgemeine Einstellungen")>
        <Description("")>
        <Browsable(True)>
        Public Property NWProtGMA As NwprotGMA
            Get
                Return CType(valNwprotGMA, NwprotGMA)
            End Get
            Set(value As NwprotGMA)
                valNwprotGMA = value
            End Set
        End Property

        <Category("1. Allgemeine Einstellungen")>
        <Description("")>
        <Browsable(True)>
        Public Property NWProt_Send As Nwprot_Send
            Get
                Return CType(valNwprot_Send, Nwprot_Send)
            End Get
            Set(value As Nwprot_Send)
                valNwprot_Send = value
            End Set
        End Property

        <Category("1. Allgemeine Einstellungen")>
        <Description("")>
        <Browsable(True)>
        Public Property NWProtGMA_Send As NwprotGMA_Send
            Get
                Return CType(valNwprotGMA_Send, NwprotGMA_Send)
            End Get
            Set(value As NwprotGMA_Send)
                valNwprotGMA_Send = value
            End Set
        End Property


        ''' <summary>
        ''' Codes 0..11 map to twelve rate strings from 20 ms up to 4 s. An out-of-range code also
        ''' shows as 20 ms, so the display cannot distinguish it from code 0.
        ''' </summary>
        <Category("1. Allgemeine Einstellungen")>
        <Description("")>
        <Browsable(True)>
        <TypeConverter(GetType(TXRateStringConverter))>
        Public Property Net_TXRate As String
            Get
                Select Case valNet_TXRate
                    Case 0
                        Return My.Resources.Strings.Value_20ms
                    Case 1
                        Return My.Resources.Strings.Value_25ms
                    Case 2
                        Return My.Resources.Strings.Value_30ms
                    Case 3
                        Return My.Resources.Strings.Value_40ms
                    Case 4
                        Return My.Resources.Strings.Value_50ms
                    Case 5
                        Return My.Resources.Strings.Value_0p1s
                    Case 6
                        Return My.Resources.Strings.Value_0p2s
                    Case 7
                        Return My.Resources.Strings.Value_0p5s
                    Case 8
                        Return My.Resources.Strings.Value_1s
                    Case 9
                        Return My.Resources.Strings.Value_2s
                    Case 10
                        Return My.Resources.Strings.Value_3s
                    Case 11
                        Return My.Resources.Strings.Value_4s
                    Case Else
                        Return My.Resources.Strings.Value_20ms
                End Select
            End Get
            Set(value As String)
                ' The order of cases must match the getter so a code round-trips to the same text.
                ' Text spelled differently from the current resource strings falls into Case Else
                ' and stores 0.
                strNet_TXRate = value
                Dim lastvalue As String = strNet_TXRate
                Select Case lastvalue
                    Case My.Resources.Strings.Value_20ms
                        valNet_TXRate = 0
                    Case My.Resources.Strings.Value_25ms
                        valNet_TXRate = 1
                    Case My.Resources.Strings.Value_30ms
                        valNet_TXRate = 2
                    Case My.Resources.Strings.Value_40ms
                        valNet_TXRate = 3
                    Case My.Resources.Strings.Value_50ms
                        valNet_TXRate = 4
                    Case My.Resources.Strings.Value_0p1s
                        valNet_TXRate = 5
                    Case My.Resources.Strings.Value_0p2s
                        valNet_TXRate = 6
                    Case My.Resources.Strings.Value_0p5s
                        valNet_TXRate = 7
                    Case My.Resources.Strings.Value_1s
                        valNet_TXRate = 8
                    Case My.Resources.Strings.Value_2s
                        valNet_TXRate = 9
                    Case My.Resources.Strings.Value_3s
                        valNet_TXRate = 10
                    Case My.Resources.Strings.Value_4s
                        valNet_TXRate = 11
                    Case Else
                        valNet_TXRate = 0
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Net_Timeout_MGRC and Net_Timeout_MP both read and write valNet_Timeout, so setting one
        ''' changes what the other shows. Both accept 1..999 seconds and name "Net_Timeout" in the
        ''' exception.
        ''' </summary>
        <Category("1. Allgemeine Einstellungen")>
        <Description("")>
        <Browsable(True)>
        Public Property Net_Timeout_MGRC As Integer
            Get
                Return valNet_Timeout
            End Get
            Set(value As Integer)
                If value < 1 Or value > 999 Then Throw New System.ArgumentOutOfRangeException("Net_Timeout", value, My.Resources.Strings.Str_Erlaubte_Werte & "1..999s")
                valNet_Timeout = value
            End Set
        End Property

        ''' <summary>
        ''' Gives a second view of valNet_Timeout. Keeping its bounds equal to Net_Timeout_MGRC
        ''' keeps the shared field's accepted range the same whichever property is edited.
        ''' </summary>
        <Category("1. Allgemeine Einstellungen")>
        <Description("")>
        <Browsable(True)>
        Public Property Net_Timeout_MP As Integer
            Get
                Return valNet_Timeout
            End Get
            Set(value As Integer)
                If value < 1 Or value > 999 Then Throw New System.ArgumentOutOfRangeException("Net_Timeout", value, My.Resources.Strings.Str_Erlaubte_Werte & "1..999s")
                valNet_Timeout = value
            End Set
        End Property


#End Region


    End Class


End Namespace
