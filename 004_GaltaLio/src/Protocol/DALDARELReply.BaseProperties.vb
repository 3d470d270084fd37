Imports System.ComponentModel

Namespace Protocol
Partial Public Class DALDARELReply
    Implements ICustomTypeDescriptor



#Region "Base"
    ''' <summary>
    ''' The "1." and "2." prefixes make the property grid, which sorts categories alphabetically,
    ''' show general settings before DMX settings.
    ''' </summary>
    <CategoryAttribute("1. Allgemeine Einstellungen"), _
         BrowsableAttribute(True), _
         DescriptionAttribute("")> _
    Public Property DMX_tx_Marklen() As String
        Get
            ' The branch conditions here must match the setter's exactly, or a value read in one
            ' unit gets written back in the other. For example, a stored 25 shows as "250 µs" in a
            ' 10-µs branch and "25 µs" in a 1-µs branch.
            Select Case Me.OEM
                ' Only board revision 4 of this model counts in 10-µs steps. The firmware version
                ' is never read in this case, so every other revision shows plain 1-µs steps
                ' whatever its firmware.
                Case OEM.OemDaldarelMasterGate
                    ' Val reads only the leading number of the revision text, so a non-numeric
                    ' revision counts as 0 and falls into the lower branches.
                    If Val(Me.Board_Revision) = 4 Then
                        ' The stored step count is multiplied by ten for display. For example,
                        ' 4228 steps shows as "42280 µs", the top of the setter's range for this
                        ' branch.
                        strDmx_tx_Marklen = (valDmx_tx_Marklen * 10).ToString & " µs"
                    Else
                        ' No scaling here, so a stored 773 shows as "773 µs", the top of the
                        ' setter's 1-µs range for this model.
                        strDmx_tx_Marklen = valDmx_tx_Marklen.ToString & " µs"
                    End If
                Case OEM.OemDALDARELPowerDim
                    ' Order matters here. Revision 22 and up always uses 10-µs steps, revision 21
                    ' needs firmware 277 or later, and any other revision needs firmware 283 or
                    ' later.
                    If Val(Me.Board_Revision) >= 22 Then
                        ' From revision 22 the firmware version is not consulted, so revision 22
                        ' on an old firmware still shows 10-µs steps.
                        strDmx_tx_Marklen = (valDmx_tx_Marklen * 10).ToString & " µs"
                    ElseIf Val(Me.Board_Revision) = 21 And Me.FWVersion >= 277 Then
                        ' Matches revision 21 only. Text such as "21a" still reads as 21, because
                        ' Val stops at the first character that is not part of a number.
                        strDmx_tx_Marklen = (valDmx_tx_Marklen * 10).ToString & " µs"
                    ElseIf Me.FWVersion >= 283 Then
                        ' Revision 21 with firmware below 277 can never pass this test, so in
                        ' practice this branch only lifts revisions below 21, including
                        ' non-numeric revisions that read as 0.
                        strDmx_tx_Marklen = (valDmx_tx_Marklen * 10).ToString & " µs"
                    Else
                        ' For example, revision 21 on firmware 276 or revision 20 on firmware 282
                        ' lands here and shows the stored steps as plain microseconds.
                        strDmx_tx_Marklen = valDmx_tx_Marklen.ToString & " µs"
                    End If
                ' This model and the next ignore the board revision. Only firmware 283 or later
                ' switches them to the 10-µs display.
                Case OEM.OemMasterSwitch
                    If Me.FWVersion >= 283 Then
                        strDmx_tx_Marklen = (valDmx_tx_Marklen * 10).ToString & " µs"
                    Else
                        strDmx_tx_Marklen = valDmx_tx_Marklen.ToString & " µs"
                    End If
                Case OEM.OemMasterDmxV
                    If Me.FWVersion >= 283 Then
                        strDmx_tx_Marklen = (valDmx_tx_Marklen * 10).ToString & " µs"
                    Else
                        strDmx_tx_Marklen = valDmx_tx_Marklen.ToString & " µs"
                    End If
                ' Any OEM not listed above lands here, not only the default one.
                Case Else 'OemDefault
                    ' Revision 14 and up always uses 10-µs steps, revision 11 to 13 needs firmware
                    ' 268 or later, and older boards need firmware 283 or later.
                    If Val(Me.Board_Revision) >= 14 Then
                        strDmx_tx_Marklen = (valDmx_tx_Marklen * 10).ToString & " µs"
                    ElseIf Val(Me.Board_Revision) >= 11 And Me.FWVersion >= 268 Then
                        ' Revisions 14 and up were taken by the test above, so this covers
                        ' revisions 11 to 13 only. Revision 12 on firmware 268 shows 10-µs steps,
                        ' but on firmware 267 it fails the next test as well and stays at 1 µs.
                        strDmx_tx_Marklen = (valDmx_tx_Marklen * 10).ToString & " µs"
                    ElseIf Me.FWVersion >= 283 Then
                        ' Boards below revision 11 reach the 10-µs display only through this
                        ' firmware test.
                        strDmx_tx_Marklen = (valDmx_tx_Marklen * 10).ToString & " µs"
                    Else
                        strDmx_tx_Marklen = valDmx_tx_Marklen.ToString & " µs"
                    End If
            End Select
            ' This string is refreshed only when the getter runs. The setter takes it as the
            ' previous value for its rollback.
            Return strDmx_tx_Marklen
        End Get
        Set(value As String)
            ' The rollback re-parses the last displayed text with the current branch's unit. For
            ' example, "250 µs" gives Val 250 and then 25 steps. This holds only if OEM, revision
            ' and firmware have not changed since the last read.
            Dim oldvalue As String = strDmx_tx_Marklen
            ' Each branch below mirrors one branch of the getter. It turns the typed microseconds
            ' into steps with that branch's unit and checks that branch's step range. A new model
            ' or revision rule has to be added to both Select blocks together.
            Select Case Me.OEM
                Case OEM.OemDaldarelMasterGate
                    If Val(Me.Board_Revision) = 4 Then
                        ' Val ignores the " µs" suffix, so text typed with or without it both
                        ' parse. CInt rounds halves to even: 255 µs becomes 25.5 and then 26
                        ' steps, while 245 µs becomes 24.5 and then 24. A value beyond Integer
                        ' range makes CInt throw OverflowException before this assignment, which
                        ' leaves the field unchanged.
                        valDmx_tx_Marklen = CInt(Val(value) / 10)
                        ' The field briefly holds the rejected value. It is restored before the
                        ' throw, so a failed edit leaves both fields as they were, and the grid
                        ' shows the exception message.
                        If valDmx_tx_Marklen < 1 Or valDmx_tx_Marklen > 4228 Then
                            ' Restores the display text saved at entry. A successful edit never
                            ' writes this field, so the shown text changes only on the next get.
                            Me.strDmx_tx_Marklen = oldvalue
                            ' Re-derives the step count from the saved text with this branch's
                            ' divisor. For example, "42280 µs" gives 4228 steps.
                            Me.valDmx_tx_Marklen = CInt(Val(oldvalue) / 10)
                            ' The exception carries the parameter name and the rejected input. Its
                            ' message is the localized allowed-values prefix plus this branch's
                            ' range in microseconds, which is the step range 1..4228 multiplied by
                            ' ten.
                            Throw New ArgumentOutOfRangeException("Dmx_tx_Marklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "10..42280µs")
                        End If
                    Else
                        ' One step here is 1 µs, so no scaling is applied. Empty or non-numeric
                        ' text parses as 0 and is rejected by the lower bound.
                        valDmx_tx_Marklen = CInt(Val(value))
                        ' The bounds are in steps, which equal microseconds in this branch, so 7
                        ' or 774 is rejected.
                        If valDmx_tx_Marklen < 8 Or valDmx_tx_Marklen > 773 Then
                            Me.strDmx_tx_Marklen = oldvalue
                            ' No divisor on rollback, which matches the 1-µs unit of this branch.
                            Me.valDmx_tx_Marklen = CInt(Val(oldvalue))
                            Throw New ArgumentOutOfRangeException("DMX_tx_Marklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "8..773µs")
                        End If
                    End If
                Case OEM.OemDALDARELPowerDim
                    ' The tests run in the same order as in the getter's case for this model, so
                    ' revision 22 takes this branch with any firmware.
                    If Val(Me.Board_Revision) >= 22 Then
                        ' Divides by ten because one step is 10 µs here. For example, "1000 µs"
                        ' stores 100.
                        valDmx_tx_Marklen = CInt(Val(value) / 10)
                        ' Boards that count in 10-µs steps from revision alone stop at 4228 steps
                        ' (42280 µs). The firmware-dependent 10-µs branches allow up to 5242
                        ' steps.
                        If valDmx_tx_Marklen < 1 Or valDmx_tx_Marklen > 4228 Then
                            Me.strDmx_tx_Marklen = oldvalue
                            Me.valDmx_tx_Marklen = CInt(Val(oldvalue) / 10)
                            Throw New ArgumentOutOfRangeException("Dmx_tx_Marklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "10..42280µs")
                        End If
                    ElseIf Val(Me.Board_Revision) = 21 And Me.FWVersion >= 277 Then
                        ' Revision 21 with firmware 276 or older skips this branch. It cannot pass
                        ' the 283 test either, so it ends in the 1-µs branch.
                        valDmx_tx_Marklen = CInt(Val(value) / 10)
                        ' Same 10-µs unit as the branch above, but with the wider 1..5242 step
                        ' limit.
                        If valDmx_tx_Marklen < 1 Or valDmx_tx_Marklen > 5242 Then
                            ' The rollback uses the same divisor as the accepted path, so a saved
                            ' "52420 µs" restores 5242 steps.
                            Me.strDmx_tx_Marklen = oldvalue
                            Me.valDmx_tx_Marklen = CInt(Val(oldvalue) / 10)
                            Throw New ArgumentOutOfRangeException("Dmx_tx_Marklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "10..52420µs")
                        End If
                    ElseIf Me.FWVersion >= 283 Then
                        ' In practice this branch serves only revisions below 21 that run firmware
                        ' 283 or later.
                        valDmx_tx_Marklen = CInt(Val(value) / 10)
                        ' The division by ten and CInt's half-to-even rounding set the exact
                        ' edges. "52425" gives 5242.5 and then 5242, which is accepted. "52435"
                        ' gives 5243.5 and then 5244, which is rejected. At the low end, "14"
                        ' gives 1 step and "5" gives 0, which is rejected.
                        If valDmx_tx_Marklen < 1 Or valDmx_tx_Marklen > 5242 Then
                            Me.strDmx_tx_Marklen = oldvalue
                            Me.valDmx_tx_Marklen = CInt(Val(oldvalue) / 10)
                            Throw New ArgumentOutOfRangeException("Dmx_tx_Marklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "10..52420µs")
                        End If
                    Else
                        valDmx_tx_Marklen = CInt(Val(value))
                        ' Older firmware on these models counts in 1-µs steps and accepts 20..999.
                        If valDmx_tx_Marklen < 20 Or valDmx_tx_Marklen > 999 Then
                            Me.strDmx_tx_Marklen = oldvalue
                            Me.valDmx_tx_Marklen = CInt(Val(oldvalue))
                            Throw New ArgumentOutOfRangeException("Dmx_tx_Marklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "20..999µs")
                        End If
                    End If
                ' Only the firmware version picks the unit for this model, as in the getter. The
                ' board revision is not read.
                Case OEM.OemMasterSwitch
                    If Me.FWVersion >= 283 Then
                        valDmx_tx_Marklen = CInt(Val(value) / 10)
                        ' The allowed range of 1..5242 steps is the 10..52420 µs that the message
                        ' states.
                        If valDmx_tx_Marklen < 1 Or valDmx_tx_Marklen > 5242 Then
                            Me.strDmx_tx_Marklen = oldvalue
                            Me.valDmx_tx_Marklen = CInt(Val(oldvalue) / 10)
                            Throw New ArgumentOutOfRangeException("Dmx_tx_Marklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "10..52420µs")
                        End If
                    Else
                        ' With older firmware one step is 1 µs, so "500 µs" stores 500.
                        valDmx_tx_Marklen = CInt(Val(value))
                        If valDmx_tx_Marklen < 20 Or valDmx_tx_Marklen > 999 Then
                            Me.strDmx_tx_Marklen = oldvalue
                            Me.valDmx_tx_Marklen = CInt(Val(oldvalue))
                            Throw New ArgumentOutOfRangeException("Dmx_tx_Marklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "20..999µs")
                        End If
                    End If
                ' The same two branches and limits as the model above, chosen by firmware alone.
                Case OEM.OemMasterDmxV
                    If Me.FWVersion >= 283 Then
                        valDmx_tx_Marklen = CInt(Val(value) / 10)
                        If valDmx_tx_Marklen < 1 Or valDmx_tx_Marklen > 5242 Then
                            Me.strDmx_tx_Marklen = oldvalue
                            Me.valDmx_tx_Marklen = CInt(Val(oldvalue) / 10)
                            Throw New ArgumentOutOfRangeException("Dmx_tx_Marklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "10..52420µs")
                        End If
                    Else
                        valDmx_tx_Marklen = CInt(Val(value))
                        If valDmx_tx_Marklen < 20 Or valDmx_tx_Marklen > 999 Then
                            Me.strDmx_tx_Marklen = oldvalue
                            Me.valDmx_tx_Marklen = CInt(Val(oldvalue))
                            Throw New ArgumentOutOfRangeException("Dmx_tx_Marklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "20..999µs")
                        End If
                    End If
                ' Covers every model not named above, in the same way as the getter's Case Else.
                Case Else
                    If Val(Me.Board_Revision) >= 14 Then
                        valDmx_tx_Marklen = CInt(Val(value) / 10)
                        ' The 10-µs branch chosen by revision alone keeps the tighter limit of
                        ' 4228 steps. For example, "42290" gives 4229 steps and is rejected.
                        If valDmx_tx_Marklen < 1 Or valDmx_tx_Marklen > 4228 Then
                            Me.strDmx_tx_Marklen = oldvalue
                            Me.valDmx_tx_Marklen = CInt(Val(oldvalue) / 10)
                            Throw New ArgumentOutOfRangeException("Dmx_tx_Marklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "10..42280µs")
                        End If
                    ElseIf Val(Me.Board_Revision) >= 11 And Me.FWVersion >= 268 Then
                        ' Revisions 11 to 13 only, since 14 and up were caught above. Firmware 268
                        ' or later is also required.
                        valDmx_tx_Marklen = CInt(Val(value) / 10)
                        If valDmx_tx_Marklen < 1 Or valDmx_tx_Marklen > 5242 Then
                            Me.strDmx_tx_Marklen = oldvalue
                            Me.valDmx_tx_Marklen = CInt(Val(oldvalue) / 10)
                            Throw New ArgumentOutOfRangeException("Dmx_tx_Marklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "10..52420µs")
                        End If
                    ElseIf Me.FWVersion >= 283 Then
                        ' Only revisions below 11 can reach this branch with firmware 283 or
                        ' later, because revisions 11 to 13 on firmware older than 268 cannot pass
                        ' this test.
                        valDmx_tx_Marklen = CInt(Val(value) / 10)
                        If valDmx_tx_Marklen < 1 Or valDmx_tx_Marklen > 5242 Then
                            Me.strDmx_tx_Marklen = oldvalue
                            Me.valDmx_tx_Marklen = CInt(Val(oldvalue) / 10)
                            Throw New ArgumentOutOfRangeException("Dmx_tx_Marklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "10..52420µs")
                        End If
                    Else
                        ' The remaining boards keep 1-µs steps and the 20..999 range. Empty text
                        ' gives 0 and is rejected.
                        valDmx_tx_Marklen = CInt(Val(value))
                        If valDmx_tx_Marklen < 20 Or valDmx_tx_Marklen > 999 Then
                            Me.strDmx_tx_Marklen = oldvalue
                            Me.valDmx_tx_Marklen = CInt(Val(oldvalue))
                            Throw New ArgumentOutOfRangeException("Dmx_tx_Marklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "20..999µs")
                        End If
                    End If
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Inputs 1 to 8 read and write elements 0 to 7 of valDMX_in. That array needs at least eight
    ''' elements, or these accessors throw IndexOutOfRangeException. The setters store whatever they
    ''' receive without any check.
    ''' </summary>
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Input_1() As DMXInProperty
        Get
            Return valDMX_in(0)
        End Get
        Set(v As DMXInProperty)
            ' Replaces the array element itself, so the grid's new object becomes the one stored
            ' for this input.
            valDMX_in(0) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Input_2() As DMXInProperty
        Get
            Return valDMX_in(1)
        End Get
        Set(v As DMXInProperty)
            valDMX_in(1) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Input_3() As DMXInProperty
        Get
            Return valDMX_in(2)
        End Get
        Set(v As DMXInProperty)
            valDMX_in(2) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Input_4() As DMXInProperty
        Get
            Return valDMX_in(3)
        End Get
        Set(v As DMXInProperty)
            valDMX_in(3) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Input_5() As DMXInProperty
        Get
            Return valDMX_in(4)
        End Get
        Set(v As DMXInProperty)
            valDMX_in(4) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Input_6() As DMXInProperty
        Get
            Return valDMX_in(5)
        End Get
        Set(v As DMXInProperty)
            valDMX_in(5) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Input_7() As DMXInProperty
        Get
            Return valDMX_in(6)
        End Get
        Set(v As DMXInProperty)
            valDMX_in(6) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Input_8() As DMXInProperty
        Get
            Return valDMX_in(7)
        End Get
        Set(v As DMXInProperty)
            valDMX_in(7) = v
        End Set
    End Property
    ''' <summary>
    ''' Outputs 1 to 8 map to valDMX_out elements 0 to 7 in the same way as the inputs, also without
    ''' validation on set.
    ''' </summary>
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Output_1() As DMXOutProperty
        Get
            Return valDMX_out(0)
        End Get
        Set(v As DMXOutProperty)
            valDMX_out(0) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Output_2() As DMXOutProperty
        Get
            Return valDMX_out(1)
        End Get
        Set(v As DMXOutProperty)
            valDMX_out(1) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Output_3() As DMXOutProperty
        Get
            Return valDMX_out(2)
        End Get
        Set(v As DMXOutProperty)
            valDMX_out(2) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Output_4() As DMXOutProperty
        Get
            Return valDMX_out(3)
        End Get
        Set(v As DMXOutProperty)
            valDMX_out(3) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Output_5() As DMXOutProperty
        Get
            Return valDMX_out(4)
        End Get
        Set(v As DMXOutProperty)
            valDMX_out(4) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Output_6() As DMXOutProperty
        Get
            Return valDMX_out(5)
        End Get
        Set(v As DMXOutProperty)
            valDMX_out(5) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Output_7() As DMXOutProperty
        Get
            Return valDMX_out(6)
        End Get
        Set(v As DMXOutProperty)
            valDMX_out(6) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_Output_8() As DMXOutProperty
        Get
            Return valDMX_out(7)
        End Get
        Set(v As DMXOutProperty)
            valDMX_out(7) = v
        End Set
    End Property

    ''' <summary>
    ''' Buffers 1 to 8 map to valBuffers elements 0 to 7, so that array also needs at least eight
    ''' elements.
    ''' </summary>
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property Buffer_1() As BufferProperty
        Get
            Return valBuffers(0)
        End Get
        Set(v As BufferProperty)
            valBuffers(0) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property Buffer_2() As BufferProperty
        Get
            Return valBuffers(1)
        End Get
        Set(v As BufferProperty)
            valBuffers(1) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property Buffer_3() As BufferProperty
        Get
            Return valBuffers(2)
        End Get
        Set(v As BufferProperty)
            valBuffers(2) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property Buffer_4() As BufferProperty
        Get
            Return valBuffers(3)
        End Get
        Set(v As BufferProperty)
            valBuffers(3) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property Buffer_5() As BufferProperty
        Get
            Return valBuffers(4)
        End Get
        Set(v As BufferProperty)
            valBuffers(4) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property Buffer_6() As BufferProperty
        Get
            Return valBuffers(5)
        End Get
        Set(v As BufferProperty)
            valBuffers(5) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property Buffer_7() As BufferProperty
        Get
            Return valBuffers(6)
        End Get
        Set(v As BufferProperty)
            valBuffers(6) = v
        End Set
    End Property
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property Buffer_8() As BufferProperty
        Get
            Return valBuffers(7)
        End Get
        Set(v As BufferProperty)
            valBuffers(7) = v
        End Set
    End Property

    ''' <summary>
    ''' This property has the same name as its type. Its setter replaces the stored value without
    ''' any check, as do the setters of the next three properties.
    ''' </summary>
    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property MG_Timeouts() As MG_Timeouts
        Get
            Return valMG_Timeouts
        End Get
        Set(v As MG_Timeouts)
            valMG_Timeouts = v
        End Set
    End Property

    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property RC_Timeouts() As RC_Timeouts
        Get
            Return valRC_Timeouts
        End Get
        Set(v As RC_Timeouts)
            valRC_Timeouts = v
        End Set
    End Property

    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DMX_OutputBehaviour() As DMX_OutputBehaviour
        Get
            Return valDMX_OutputBehaviour
        End Get
        Set(v As DMX_OutputBehaviour)
            valDMX_OutputBehaviour = v
        End Set
    End Property

    <CategoryAttribute("2. DMX Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property PDim_OutputBehaviour() As PDim_OutputBehaviour
        Get
            Return valPDim_OutputBehaviour
        End Get
        Set(v As PDim_OutputBehaviour)
            valPDim_OutputBehaviour = v
        End Set
    End Property

    ''' <summary>
    ''' The category text puts this setting in the general group of the grid, unlike the DMX items
    ''' above.
    ''' </summary>
    <CategoryAttribute("1. Allgemeine Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property Default_Screen() As DefScreen
        Get
            Return valDefault_Screen
        End Get
        Set(v As DefScreen)
            valDefault_Screen = v
        End Set
    End Property
    ''' <summary>
    ''' As a Byte, this number can only hold 0 to 255. The setter adds no further range check.
    ''' </summary>
    <CategoryAttribute("1. Allgemeine Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute("")> _
    Public Property DefaultScreenNumber() As Byte
        Get
            Return valdefaultScreenNumber
        End Get
        Set(v As Byte)
            valdefaultScreenNumber = v
        End Set
    End Property

    ''' <summary>
    ''' The grid passes this text through TimeStringConverter. The getter and setter exchange the
    ''' localized resource texts, not the stored index.
    ''' </summary>
    <CategoryAttribute("1. Allgemeine Einstellungen"), _
    BrowsableAttribute(True), _
    DescriptionAttribute(""), _
    TypeConverterAttribute(GetType(TimeStringConverter))> _
    Public Property Scrsave_Time() As String
        Get
            ' For example, index 1 shows the 15 s text and index 11 the 1 h text. The text comes
            ' from the resources, so it follows the UI language.
            Select Case valScrsave_Time
                Case 0
                    Return My.Resources.Strings.Value_OFF
                Case 1
                    Return My.Resources.Strings.Value_15s
                Case 2
                    Return My.Resources.Strings.Value_30s
                Case 3
                    Return My.Resources.Strings.Value_1min
                Case 4
                    Return My.Resources.Strings.Value_3min
                Case 5
                    Return My.Resources.Strings.Value_5min
                Case 6
                    Return My.Resources.Strings.Value_10min
                Case 7
                    Return My.Resources.Strings.Value_15min
                Case 8
                    Return My.Resources.Strings.Value_20min
                Case 9
                    Return My.Resources.Strings.Value_30min
                Case 10
                    Return My.Resources.Strings.Value_45min
                Case 11
                    Return My.Resources.Strings.Value_1h
                Case 12
                    Return My.Resources.Strings.Value_2h
                Case 13
                    Return My.Resources.Strings.Value_3h
                Case 14
                    Return My.Resources.Strings.Value_4h
                Case 15
                    Return My.Resources.Strings.Value_6h
                Case 16
                    Return My.Resources.Strings.Value_8h
                Case 17
                    Return My.Resources.Strings.Value_12h
                Case 18
                    Return My.Resources.Strings.Value_24h
                ' An index above 18 reads as off, but the stored byte keeps its value until the
                ' property is set.
                Case Else
                    ' Gives the same text as index 0, so reading an out-of-range index and writing
                    ' that text back stores 0. For example, a stored 25 shows as off and becomes 0
                    ' after such a round trip.
                    Return My.Resources.Strings.Value_OFF
            End Select
        End Get
        Set(value As String)
            ' Only kept for reference. The getter always rebuilds the text from valScrsave_Time.
            strScrsave_Time = value
            ' Matches the exact resource text, so a value entered in another language or spelling
            ' does not match. If two resource texts were identical, the first case would win.
            Select Case strScrsave_Time
                ' Each text the getter returns maps back to its own index. A read followed by a
                ' write therefore keeps indices 0 to 18 unchanged, as long as all the resource
                ' texts differ.
                Case My.Resources.Strings.Value_OFF
                    valScrsave_Time = 0
                Case My.Resources.Strings.Value_15s
                    valScrsave_Time = 1
                Case My.Resources.Strings.Value_30s
                    valScrsave_Time = 2
                Case My.Resources.Strings.Value_1min
                    valScrsave_Time = 3
                Case My.Resources.Strings.Value_3min
                    valScrsave_Time = 4
                Case My.Resources.Strings.Value_5min
                    valScrsave_Time = 5
                Case My.Resources.Strings.Value_10min
                    valScrsave_Time = 6
                Case My.Resources.Strings.Value_15min
                    valScrsave_Time = 7
                Case My.Resources.Strings.Value_20min
                    valScrsave_Time = 8
                Case My.Resources.Strings.Value_30min
                    valScrsave_Time = 9
                Case My.Resources.Strings.Value_45min
                    valScrsave_Time = 10
                Case My.Resources.Strings.Value_1h
                    valScrsave_Time = 11
                Case My.Resources.Strings.Value_2h
                    valScrsave_Time = 12
                Case My.Resources.Strings.Value_3h
                    valScrsave_Time = 13
                Case My.Resources.Strings.Value_4h
                    valScrsave_Time = 14
                Case My.Resources.Strings.Value_6h
                    valScrsave_Time = 15
                Case My.Resources.Strings.Value_8h
                    valScrsave_Time = 16
                Case My.Resources.Strings.Value_12h
                    valScrsave_Time = 17
                Case My.Resources.Strings.Value_24h
                    valScrsave_Time = 18
                ' Unrecognised text turns the screensaver off rather than raising an error.
                Case Else
                    valScrsave_Time = 0
            End Select
        End Set
    End Property

#End Region


End Class
End Namespace
