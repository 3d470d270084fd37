Namespace Protocol
''' <summary>
''' Implementing ICustomTypeDescriptor lets a property grid ask GetProperties which fields of one
''' DMX output port to list, instead of reflecting over every public property. The
''' TypeConverterAttribute names VTPropertyTypeConverter, and GetConverter below reaches that same
''' converter through TypeDescriptor. One constructor fills the object with model defaults. The
''' other decodes one port block of a device reply and keeps a reference to the reply buffer.
''' </summary>
<Serializable()> _
<System.ComponentModel.TypeConverterAttribute(GetType(VTPropertyTypeConverter))> _
Public Class DMXOutProperty
    Implements ComponentModel.ICustomTypeDescriptor

    ''' <summary>
    ''' Holds every decoded value. The merge setters keep all merge fields equal, so each
    ''' device-specific enum view reads the same raw mode.
    ''' </summary>
    Public valDMX_Outputs As S_DALDAREL_DMXout
    ''' <summary>
    ''' Network protocol code of the port. GetProperties uses it to choose which subnet, session and
    ''' universe fields to add, and ToString uses it to choose the text format. Codes 0 through 6
    ''' are handled. With any other code, GetProperties adds no universe field and ToString returns
    ''' an empty string for a numeric universe.
    ''' </summary>
    Private nwprot As Byte
    ''' <summary>
    ''' Offset of this port's block inside my_daten; all per-port reads and the Priority write are
    ''' relative to it.
    ''' </summary>
    Private my_pos As Integer
    ''' <summary>
    ''' The whole reply buffer passed to the decoding constructor. Arrays are reference types, so
    ''' this is the caller's own array, and the Priority setter writes into it. GetInPort and
    ''' GetPortMask read fixed offsets from it. The defaults constructor leaves it Nothing.
    ''' </summary>
    Private my_daten As Byte()
    ''' <summary>
    ''' Device model code. It selects the PowerDim defaults in the first constructor, the merge
    ''' field that GetProperties offers, and the OFF and DMXn labels in ToString.
    ''' </summary>
    Private my_oem As OEM
    Private my_reply As DALDARELReply
    ''' <summary>
    ''' Input index 0..3 from GetInPort. On PowerDim it decides which one of the four In1..In4 merge
    ''' fields GetProperties offers. InPort exposes it read-only.
    ''' </summary>
    Private in_port As Short
    ''' <summary>
    ''' Value type holding the decoded port settings. valDMX_Outputs is a field, not a property, so
    ''' assignments such as Me.valDMX_Outputs.Universe = 1 change the stored structure in place
    ''' rather than a temporary copy.
    ''' </summary>
    <System.Serializable()> Public Structure S_DALDAREL_DMXout
        ''' <summary>
        ''' Raw port kind. After decoding it is the low two bits of the flag byte, so 0..3. Config
        ''' and Config_en turn it into text. GetProperties uses it to show or hide the merge,
        ''' universe and RDM fields.
        ''' </summary>
        Public Config As Byte
        Public RDM_Enable As onoff
        Public RDM_Discovery_Enable As onoff
        ''' <summary>
        ''' For protocol codes 5 and 6 this field also holds the session number. ToString prints it
        ''' before the universe for codes 0, 1, 2, 5 and 6.
        ''' </summary>
        Public Subnet As Byte
        ''' <summary>
        ''' Stored universe number. A value of 0 marks a port whose merge setter parked the universe
        ''' because the mode has no network source. For protocol code 0 the field holds the entered
        ''' value plus one; see DALDAREL_DMX_Universe_Art.
        ''' </summary>
        Public Universe As Int32
        ''' <summary>
        ''' Last usable universe. It is parked here when a local-only merge mode sets Universe to 0,
        ''' and restored when a network mode is chosen again.
        ''' </summary>
        Public OldUniverse As Int32
        ''' <summary>
        ''' Mergemode and Merge are typed merge_Mode, and the seven fields after Mergemode hold the
        ''' same raw number typed as per-model enums. The decoding constructor and every merge
        ''' setter write all nine fields together.
        ''' </summary>
        Public Mergemode As merge_Mode
        Public Merge As merge_Mode
        Public Merge_MP As merge_Mode_MP
        Public Merge_MS As merge_Mode_MS
        Public Merge_DMXView As merge_Mode_DMXView
        Public Merge_PDim_In1 As merge_Mode_PDim_In1
        Public Merge_PDim_In2 As merge_Mode_PDim_In2
        Public Merge_PDim_In3 As merge_Mode_PDim_In3
        Public Merge_PDim_In4 As merge_Mode_PDim_In4
        ''' <summary>
        ''' Decoded from bytes pos+8..9, or 100 in the defaults constructor. The Priority getter
        ''' returns this field.
        ''' </summary>
        Public Priority As Integer
        Public strTimeout As String
        
    End Structure


    ''' <summary>
    ''' Defaults used when no device reply exists. my_daten stays Nothing, so GetInPort returns 0
    ''' and GetPortMask returns 15. Priority's setter needs the reply buffer and cannot be used on
    ''' such an object.
    ''' </summary>
    Public Sub New(ByVal port As Short, ByVal _oem As Integer)

        ' The Integer model code is converted to the OEM enum. The PowerDim branch below,
        ' GetProperties and ToString all compare against this stored value.
        Me.my_oem = _oem
        Select Case Me.my_oem
            Case GaltaLio.Protocol.OEM.OemDALDARELPowerDim
                ' PowerDim defaults per port. Ports 0 and 1 are physical (Config 1) on universes 2
                ' and 3. Port 2 is Config 2 on universe 1. Port 3 is not available and keeps
                ' universe 0. A port outside 0..3 keeps Config 0 and universe 0.
                Select Case port
                    Case 0
                        Me.valDMX_Outputs.Config = 1
                        Me.valDMX_Outputs.Universe = 2
                        Me.valDMX_Outputs.OldUniverse = 2
                    Case 1
                        Me.valDMX_Outputs.Config = 1
                        Me.valDMX_Outputs.Universe = 3
                        Me.valDMX_Outputs.OldUniverse = 3
                    Case 2
                        Me.valDMX_Outputs.Config = 2
                        Me.valDMX_Outputs.Universe = 1
                        Me.valDMX_Outputs.OldUniverse = 1
                    Case 3
                        Me.valDMX_Outputs.Config = 0

                End Select
            ' Other models start every port as not available, on universe port+1; for example,
            ' port 0 gets universe 1.
            Case Else
                Me.valDMX_Outputs.Config = 0
                ' port is a Short, and port + 1 is computed as Integer. Example: port 3 gets
                ' universe 4, and OldUniverse gets the same 4, so a later switch to a local-only
                ' mode and back returns 4.
                Me.valDMX_Outputs.Universe = port + 1
                Me.valDMX_Outputs.OldUniverse = port + 1

        End Select

       
        ' With RDM off, GetProperties shows the RDM enable switch on a physical port but not the
        ' discovery switch. Turning RDM on adds the discovery switch.
        Me.valDMX_Outputs.RDM_Enable = onoff.off
        Me.valDMX_Outputs.RDM_Discovery_Enable = onoff.off
        ' Subnet 0 is also session 0 for the protocol codes that show a session.
        Me.valDMX_Outputs.Subnet = 0
        ' Mergemode and Merge get the combined flags. The device-specific views below get
        ' Merge_1_4 alone.
        Me.valDMX_Outputs.Mergemode = merge_Mode.Merge_1_4b Or merge_Mode.DMX1 Or merge_Mode.DMX2
        Me.valDMX_Outputs.Merge_MP = merge_Mode_MP.Merge_1_4
        Me.valDMX_Outputs.Merge_MS = merge_Mode_MS.Merge_1_4
        Me.valDMX_Outputs.Merge_DMXView = merge_Mode_DMXView.Merge_1_4
        Me.valDMX_Outputs.Merge_PDim_In1 = merge_Mode_PDim_In1.Merge_1_4
        Me.valDMX_Outputs.Merge_PDim_In2 = merge_Mode_PDim_In2.Merge_1_4
        Me.valDMX_Outputs.Merge_PDim_In3 = merge_Mode_PDim_In3.Merge_1_4
        Me.valDMX_Outputs.Merge_PDim_In4 = merge_Mode_PDim_In4.Merge_1_4
        Me.valDMX_Outputs.Merge = merge_Mode.Merge_1_4b Or merge_Mode.DMX1 Or merge_Mode.DMX2
        ' Only the structure field is set here. The Priority setter writes into my_daten, which
        ' this constructor leaves Nothing.
        Me.valDMX_Outputs.Priority = 100
        ' Protocol code 4 makes GetProperties offer the 1..65279 universe field and ToString omit
        ' the subnet prefix.
        Me.nwprot = 4
    End Sub

    ''' <summary>
    ''' Builds the view from a device reply. pos is the start of this port's block in data. The
    ''' block holds flags at pos, subnet at pos+1, universe at pos+2..3, merge mode at pos+4..5 and
    ''' priority at pos+8..9. The OEM code is read from data offset 14.
    ''' </summary>
    Public Sub New(ByVal pos As Integer, ByVal data() As Byte, ByVal reply As DALDARELReply)
        ' If data is too short, the exception ends decoding at that point. Fields decoded so far
        ' keep their values and the rest stay at their zero defaults.
        Try
            ' Position, buffer and reply are stored before any read. If a later read throws, they
            ' stay set, so the Merge_MP getter and the Priority setter still work on the stored
            ' buffer.
            Me.my_pos = pos
            Me.my_daten = data
            Me.my_reply = reply
            ' GetInPort reads offsets 38 to 68 of the whole reply, not of this port's block, so
            ' every port decoded from the same reply gets the same in_port. A buffer shorter than
            ' 69 bytes throws here. The OEM code, Config and every later field then stay 0.
            Me.in_port = GetInPort(my_daten)
            ' Mainform.MakeInt16 combines the two bytes starting at offset 14. The result becomes
            ' the OEM enum value used by GetProperties and ToString.
            Me.my_oem = Mainform.MakeInt16(data, 14)

            ' Bits 0-1 of the flag byte give Config: 0 not available, 1 physical, other values
            ' virtual (see Config). Bit 7 gives RDM enable.
            Me.valDMX_Outputs.Config = data(pos) And &H3
            ' Example: a flag byte of &H81 gives Config 1 in the line above and RDM_Enable 1 here.
            ' &H81 And &H80 is &H80, and shifting right by 7 leaves 1.
            Me.valDMX_Outputs.RDM_Enable = ((data(pos)) And &H80) >> 7
            Me.valDMX_Outputs.RDM_Discovery_Enable = ((data(pos)) And &H70) >> 6
            ' The subnet byte is taken as it stands. Range checks happen only in the grid
            ' descriptors, so a device value above their limits is still shown.
            Me.valDMX_Outputs.Subnet = data(pos + 1)

            ' OldUniverse is seeded with the read value. Then the first switch to a local-only
            ' mode and back returns the device's own universe.
            Me.valDMX_Outputs.Universe = Mainform.MakeInt16(my_daten, my_pos + 2)
            Me.valDMX_Outputs.OldUniverse = valDMX_Outputs.Universe

            ' One 16-bit mode word is stored into every merge view; each enum type reads the same
            ' bits in its own terms.
            Me.valDMX_Outputs.Mergemode = Mainform.MakeInt16(my_daten, my_pos + 4)
            Me.valDMX_Outputs.Merge_MP = Mainform.MakeInt16(my_daten, my_pos + 4)
            Me.valDMX_Outputs.Merge_MS = Mainform.MakeInt16(my_daten, my_pos + 4)
            Me.valDMX_Outputs.Merge_DMXView = Mainform.MakeInt16(my_daten, my_pos + 4)
            Me.valDMX_Outputs.Merge_PDim_In1 = Mainform.MakeInt16(my_daten, my_pos + 4)
            Me.valDMX_Outputs.Merge_PDim_In2 = Mainform.MakeInt16(my_daten, my_pos + 4)
            Me.valDMX_Outputs.Merge_PDim_In3 = Mainform.MakeInt16(my_daten, my_pos + 4)
            Me.valDMX_Outputs.Merge_PDim_In4 = Mainform.MakeInt16(my_daten, my_pos + 4)
            Me.valDMX_Outputs.Merge = Mainform.MakeInt16(my_daten, my_pos + 4)


            ' This is the last read of the port block. If the buffer ends before pos+9, universe
            ' and merge mode are already decoded. nwprot then stays 0, which GetProperties and
            ' ToString treat as protocol code 0.
            Me.valDMX_Outputs.Priority = Mainform.MakeInt16(my_daten, my_pos + 8)


            ' The protocol code comes from byte 29 of the whole reply, not from this port's block.
            ' Every port built from the same reply therefore shares it.
            Me.nwprot = data(29)
        Catch ex As Exception
            Dim i = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Read-only view of the input index found by GetInPort. It is 0 on objects built with
    ''' defaults.
    ''' </summary>
    Public ReadOnly Property InPort() As Short
        Get

            Return Me.in_port
        End Get
    End Property

    ''' <summary>
    ''' All merge setters share one rule. Modes that take a network source restore Universe from
    ''' OldUniverse. Any other mode parks the current Universe in OldUniverse and sets Universe to
    ''' 0. The save or restore must run before the mode fields are written, and the final check runs
    ''' after. Example: Universe 5, pick a local-only mode, giving Old 5 and Universe 0; pick
    ''' Merge_1_4 again and Universe is 5 once more.
    ''' </summary>
    Public Property Mergemode() As GaltaLio.Protocol.merge_Mode
        Get
            Return Me.valDMX_Outputs.Mergemode
        End Get
        Set(ByVal value As GaltaLio.Protocol.merge_Mode)

            ' A value passes one of these tests when it holds every bit of that constant. So the
            ' default combined value, Merge_1_4b Or DMX1 Or DMX2, passes the Merge_1_4b test and
            ' counts as a network mode.
            If ((value And merge_Mode.First_only) = merge_Mode.First_only) Or _
               ((value And merge_Mode.Merge_1_4) = merge_Mode.Merge_1_4) Or _
               ((value And merge_Mode.Merge_1_4b) = merge_Mode.Merge_1_4b) Then
                Me.valDMX_Outputs.Universe = Me.valDMX_Outputs.OldUniverse
            Else
                ' Each local-only choice overwrites the parked value. Trace: Universe 5, then a
                ' local-only mode gives Old 5 and Universe 0. A second local-only mode gives Old
                ' 0. A network mode then restores 0, and the fallback below makes it 1.
                Me.valDMX_Outputs.OldUniverse = Me.valDMX_Outputs.Universe
                Me.valDMX_Outputs.Universe = 0
            End If

            ' Every merge view gets the same raw number, whichever enum type it is. Any view the
            ' grid shows, and any test in GetProperties or ToString, then sees one consistent
            ' mode.
            Me.valDMX_Outputs.Merge = value
            Me.valDMX_Outputs.Mergemode = value
            Me.valDMX_Outputs.Merge_MP = value
            Me.valDMX_Outputs.Merge_MS = value
            Me.valDMX_Outputs.Merge_DMXView = value
            Me.valDMX_Outputs.Merge_PDim_In1 = value
            Me.valDMX_Outputs.Merge_PDim_In2 = value
            Me.valDMX_Outputs.Merge_PDim_In3 = value
            Me.valDMX_Outputs.Merge_PDim_In4 = value

            ' A network mode must never be left on universe 0. If nothing usable was parked
            ' (OldUniverse 0), the universe falls back to 1.
            If ((value And merge_Mode.First_only) = merge_Mode.First_only) Or _
               ((value And merge_Mode.Merge_1_4) = merge_Mode.Merge_1_4) Or _
               ((value And merge_Mode.Merge_1_4b) = merge_Mode.Merge_1_4b) Then
                If Me.valDMX_Outputs.Universe = 0 Then
                    Me.valDMX_Outputs.Universe = 1
                End If
            End If

        End Set
    End Property


    ''' <summary>
    ''' DALDAREL_DMX_MergeMode_MS reads and writes this property, and GetProperties adds that
    ''' descriptor only for the MasterSwitch model. ToString compares this view against
    ''' merge_Mode_MS.off for the same model.
    ''' </summary>
    <System.ComponentModel.DescriptionAttribute("DMX_Out_1_merg"), _
    System.ComponentModel.CategoryAttribute("DMX Out1"), _
    System.ComponentModel.BrowsableAttribute(True)> _
    Public Property Merge_MS() As GaltaLio.Protocol.merge_Mode_MS
        Get
            ' Returns the shared raw mode typed as merge_Mode_MS. The MasterSwitch descriptor
            ' reads it, and so does the universe-visibility test in GetProperties on every model.
            Return Me.valDMX_Outputs.Merge_MS
        End Get
        Set(ByVal value As GaltaLio.Protocol.merge_Mode_MS)
            ' Here DMX1, DMX2, DMX12 and all also restore the parked universe. Only First_only and
            ' Merge_1_4 get the fallback to 1 below, so after a restore these four may still leave
            ' Universe at 0.
            If ((value And merge_Mode_MS.First_only) = merge_Mode_MS.First_only) Or _
              ((value And merge_Mode_MS.Merge_1_4) = merge_Mode_MS.Merge_1_4) Or _
              ((value And merge_Mode_MS.all) = merge_Mode_MS.all) Or _
              ((value And merge_Mode_MS.DMX1) = merge_Mode_MS.DMX1) Or _
              ((value And merge_Mode_MS.DMX2) = merge_Mode_MS.DMX2) Or _
              ((value And merge_Mode_MS.DMX12) = merge_Mode_MS.DMX12) Then
                ' Example: OldUniverse 9 and Universe 0 after a local-only mode. Choosing DMX12
                ' restores Universe 9.
                Me.valDMX_Outputs.Universe = Me.valDMX_Outputs.OldUniverse
            Else
                Me.valDMX_Outputs.OldUniverse = Me.valDMX_Outputs.Universe
                Me.valDMX_Outputs.Universe = 0
            End If

            Me.valDMX_Outputs.Merge = value
            Me.valDMX_Outputs.Mergemode = value
            Me.valDMX_Outputs.Merge_MP = value
            Me.valDMX_Outputs.Merge_MS = value
            Me.valDMX_Outputs.Merge_DMXView = value

            Me.valDMX_Outputs.Merge_PDim_In1 = value
            Me.valDMX_Outputs.Merge_PDim_In2 = value
            Me.valDMX_Outputs.Merge_PDim_In3 = value
            Me.valDMX_Outputs.Merge_PDim_In4 = value

            If ((value And merge_Mode_MS.First_only) = merge_Mode_MS.First_only) Or _
               ((value And merge_Mode_MS.Merge_1_4) = merge_Mode_MS.Merge_1_4) Then
                If Me.valDMX_Outputs.Universe = 0 Then
                    Me.valDMX_Outputs.Universe = 1
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' Of the merge properties, only this one names an editor: MergeEnumTypeEditor, declared as a
    ''' UITypeEditor. The MP descriptor used for MasterPort and MasterPortPs reads and writes
    ''' through this property.
    ''' </summary>
    <System.ComponentModel.DescriptionAttribute("DMX_Out_1_merg"), _
    System.ComponentModel.CategoryAttribute("DMX Out1"), _
    System.ComponentModel.EditorAttribute(GetType(MergeEnumTypeEditor), _
    GetType(Drawing.Design.UITypeEditor)), _
    System.ComponentModel.BrowsableAttribute(True)> _
    Property Merge_MP() As GaltaLio.Protocol.merge_Mode_MP
        Get
            ' Every read overwrites the shared Mainform.mask with this reply's port mask; with no
            ' reply data the mask is 15.
            Mainform.mask = GetPortMask(my_daten)
            Return Me.valDMX_Outputs.Merge_MP
        End Get

        Set(ByVal value As GaltaLio.Protocol.merge_Mode_MP)

            ' Besides First_only and Merge_1_4, DMX1 to DMX4 also restore the parked universe
            ' here. Example: Universe 7, then a value that passes none of the six tests gives Old
            ' 7 and Universe 0. Choosing DMX3 then makes Universe 7 again.
            If ((value And merge_Mode_MP.First_only) = merge_Mode_MP.First_only) Or _
               ((value And merge_Mode_MP.Merge_1_4) = merge_Mode_MP.Merge_1_4) Or _
               ((value And merge_Mode_MP.DMX1) = merge_Mode_MP.DMX1) Or _
               ((value And merge_Mode_MP.DMX2) = merge_Mode_MP.DMX2) Or _
             ((value And merge_Mode_MP.DMX3) = merge_Mode_MP.DMX3) Or _
             ((value And merge_Mode_MP.DMX4) = merge_Mode_MP.DMX4) Then
                Me.valDMX_Outputs.Universe = Me.valDMX_Outputs.OldUniverse
            Else
                Me.valDMX_Outputs.OldUniverse = Me.valDMX_Outputs.Universe
                Me.valDMX_Outputs.Universe = 0
            End If
            Me.valDMX_Outputs.Merge = value
            Me.valDMX_Outputs.Mergemode = value
            Me.valDMX_Outputs.Merge_MP = value
            Me.valDMX_Outputs.Merge_MS = value
            Me.valDMX_Outputs.Merge_DMXView = value
            Me.valDMX_Outputs.Merge_PDim_In1 = value
            Me.valDMX_Outputs.Merge_PDim_In2 = value
            Me.valDMX_Outputs.Merge_PDim_In3 = value
            Me.valDMX_Outputs.Merge_PDim_In4 = value

            ' Only First_only and Merge_1_4 are moved off universe 0. After DMX1 to DMX4, the
            ' restored value may still be 0 if nothing usable was parked.
            If ((value And merge_Mode_MP.First_only) = merge_Mode_MP.First_only) Or _
              ((value And merge_Mode_MP.Merge_1_4) = merge_Mode_MP.Merge_1_4) Then
                If Me.valDMX_Outputs.Universe = 0 Then
                    Me.valDMX_Outputs.Universe = 1
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' View for the MasterDmxV model. GetProperties offers it through
    ''' DALDAREL_DMX_MergeMode_DMXView, and ToString tests it for off and DMX1.
    ''' </summary>
    <System.ComponentModel.DescriptionAttribute("DMX_Out_1_merg"), _
       System.ComponentModel.CategoryAttribute("DMX Out1"), _
       System.ComponentModel.BrowsableAttribute(True)> _
    Property Merge_DMXView() As GaltaLio.Protocol.merge_Mode_DMXView
        Get
            Return Me.valDMX_Outputs.Merge_DMXView
        End Get
        Set(ByVal value As GaltaLio.Protocol.merge_Mode_DMXView)

            ' DMX1 is not in this list, so choosing it parks the universe. Trace: Universe 5, set
            ' DMX1, which gives Old 5 and Universe 0. In ToString, 0 - 1 is -1, so a MasterDmxV
            ' port shows the label DMX1.
            If ((value And merge_Mode_DMXView.First_only) = merge_Mode_DMXView.First_only) Or _
                ((value And merge_Mode_DMXView.Merge_1_4) = merge_Mode_DMXView.Merge_1_4) Or _
                  ((value And merge_Mode_DMXView.all) = merge_Mode_DMXView.all) Then
                Me.valDMX_Outputs.Universe = Me.valDMX_Outputs.OldUniverse
            Else
                Me.valDMX_Outputs.OldUniverse = Me.valDMX_Outputs.Universe
                Me.valDMX_Outputs.Universe = 0
            End If

            Me.valDMX_Outputs.Merge = value
            Me.valDMX_Outputs.Mergemode = value
            Me.valDMX_Outputs.Merge_MP = value
            Me.valDMX_Outputs.Merge_MS = value
            Me.valDMX_Outputs.Merge_DMXView = value
            Me.valDMX_Outputs.Merge_PDim_In1 = value
            Me.valDMX_Outputs.Merge_PDim_In2 = value
            Me.valDMX_Outputs.Merge_PDim_In3 = value
            Me.valDMX_Outputs.Merge_PDim_In4 = value

            If ((value And merge_Mode_DMXView.First_only) = merge_Mode_DMXView.First_only) Or _
              ((value And merge_Mode_DMXView.Merge_1_4) = merge_Mode_DMXView.Merge_1_4) Then
                If Me.valDMX_Outputs.Universe = 0 Then
                    Me.valDMX_Outputs.Universe = 1
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' View for PowerDim input 1. GetProperties offers it when in_port is 0, which includes every
    ''' object built with defaults.
    ''' </summary>
    <System.ComponentModel.DescriptionAttribute("DMX_Out_1_merg"), _
      System.ComponentModel.CategoryAttribute("DMX Out1"), _
      System.ComponentModel.BrowsableAttribute(True)> _
    Property Merge_PDim_In1() As GaltaLio.Protocol.merge_Mode_PDim_In1
        Get
            Return Me.valDMX_Outputs.Merge_PDim_In1
        End Get
        Set(ByVal value As GaltaLio.Protocol.merge_Mode_PDim_In1)
            ' For this input, DMX1 and all count as network modes besides First_only and
            ' Merge_1_4. A value that passes none of these tests parks the universe.
            If ((value And merge_Mode_PDim_In1.First_only) = merge_Mode_PDim_In1.First_only) Or _
               ((value And merge_Mode_PDim_In1.Merge_1_4) = merge_Mode_PDim_In1.Merge_1_4) Or _
              ((value And merge_Mode_PDim_In1.DMX1) = merge_Mode_PDim_In1.DMX1) Or _
                  ((value And merge_Mode_PDim_In1.all) = merge_Mode_PDim_In1.all) Then
                Me.valDMX_Outputs.Universe = Me.valDMX_Outputs.OldUniverse
            Else
                Me.valDMX_Outputs.OldUniverse = Me.valDMX_Outputs.Universe
                Me.valDMX_Outputs.Universe = 0
            End If

            Me.valDMX_Outputs.Merge = value
            Me.valDMX_Outputs.Mergemode = value
            Me.valDMX_Outputs.Merge_MP = value
            Me.valDMX_Outputs.Merge_MS = value
            Me.valDMX_Outputs.Merge_DMXView = value
            Me.valDMX_Outputs.Merge_PDim_In1 = value
            Me.valDMX_Outputs.Merge_PDim_In2 = value
            Me.valDMX_Outputs.Merge_PDim_In3 = value
            Me.valDMX_Outputs.Merge_PDim_In4 = value

            If ((value And merge_Mode_PDim_In1.First_only) = merge_Mode_PDim_In1.First_only) Or _
            ((value And merge_Mode_PDim_In1.Merge_1_4) = merge_Mode_PDim_In1.Merge_1_4) Then
                If Me.valDMX_Outputs.Universe = 0 Then
                    Me.valDMX_Outputs.Universe = 1
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' View for PowerDim input 2, offered when in_port is 1. Its category is DMX Out2.
    ''' </summary>
    <System.ComponentModel.DescriptionAttribute("DMX_Out_2_merg"), _
     System.ComponentModel.CategoryAttribute("DMX Out2"), _
     System.ComponentModel.BrowsableAttribute(True)> _
    Property Merge_PDim_In2() As GaltaLio.Protocol.merge_Mode_PDim_In2
        Get
            Return Me.valDMX_Outputs.Merge_PDim_In2
        End Get
        Set(ByVal value As GaltaLio.Protocol.merge_Mode_PDim_In2)

            ' For this input, DMX2 takes the place that DMX1 has for input 1 in the restore list.
            If ((value And merge_Mode_PDim_In2.First_only) = merge_Mode_PDim_In2.First_only) Or _
             ((value And merge_Mode_PDim_In2.Merge_1_4) = merge_Mode_PDim_In2.Merge_1_4) Or _
                ((value And merge_Mode_PDim_In2.DMX2) = merge_Mode_PDim_In2.DMX2) Or _
                ((value And merge_Mode_PDim_In2.all) = merge_Mode_PDim_In2.all) Then
                Me.valDMX_Outputs.Universe = Me.valDMX_Outputs.OldUniverse
            Else
                Me.valDMX_Outputs.OldUniverse = Me.valDMX_Outputs.Universe
                Me.valDMX_Outputs.Universe = 0
            End If

            Me.valDMX_Outputs.Merge = value
            Me.valDMX_Outputs.Mergemode = value
            Me.valDMX_Outputs.Merge_MP = value
            Me.valDMX_Outputs.Merge_MS = value
            Me.valDMX_Outputs.Merge_DMXView = value
            Me.valDMX_Outputs.Merge_PDim_In1 = value
            Me.valDMX_Outputs.Merge_PDim_In2 = value
            Me.valDMX_Outputs.Merge_PDim_In3 = value
            Me.valDMX_Outputs.Merge_PDim_In4 = value

            If ((value And merge_Mode_PDim_In2.First_only) = merge_Mode_PDim_In2.First_only) Or _
            ((value And merge_Mode_PDim_In2.Merge_1_4) = merge_Mode_PDim_In2.Merge_1_4) Then
                If Me.valDMX_Outputs.Universe = 0 Then
                    Me.valDMX_Outputs.Universe = 1
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' View for PowerDim input 3, offered when in_port is 2. It uses DMX3 in its restore list.
    ''' </summary>
    <System.ComponentModel.DescriptionAttribute("DMX_Out_3_merg"), _
        System.ComponentModel.CategoryAttribute("DMX Out3"), _
        System.ComponentModel.BrowsableAttribute(True)> _
    Property Merge_PDim_In3() As GaltaLio.Protocol.merge_Mode_PDim_In3
        Get
            Return Me.valDMX_Outputs.Merge_PDim_In3
        End Get
        Set(ByVal value As GaltaLio.Protocol.merge_Mode_PDim_In3)

            ' For this input, DMX3 restores the parked universe. ToString labels this view DMX3
            ' only when the universe is 0 or less.
            If ((value And merge_Mode_PDim_In3.First_only) = merge_Mode_PDim_In3.First_only) Or _
                 ((value And merge_Mode_PDim_In3.Merge_1_4) = merge_Mode_PDim_In3.Merge_1_4) Or _
                ((value And merge_Mode_PDim_In3.DMX3) = merge_Mode_PDim_In3.DMX3) Or _
                ((value And merge_Mode_PDim_In3.all) = merge_Mode_PDim_In3.all) Then
                Me.valDMX_Outputs.Universe = Me.valDMX_Outputs.OldUniverse
            Else
                Me.valDMX_Outputs.OldUniverse = Me.valDMX_Outputs.Universe
                Me.valDMX_Outputs.Universe = 0
            End If

            Me.valDMX_Outputs.Merge = value
            Me.valDMX_Outputs.Mergemode = value
            Me.valDMX_Outputs.Merge_MP = value
            Me.valDMX_Outputs.Merge_MS = value
            Me.valDMX_Outputs.Merge_DMXView = value
            Me.valDMX_Outputs.Merge_PDim_In1 = value
            Me.valDMX_Outputs.Merge_PDim_In2 = value
            Me.valDMX_Outputs.Merge_PDim_In3 = value
            Me.valDMX_Outputs.Merge_PDim_In4 = value

            If ((value And merge_Mode_PDim_In3.First_only) = merge_Mode_PDim_In3.First_only) Or _
           ((value And merge_Mode_PDim_In3.Merge_1_4) = merge_Mode_PDim_In3.Merge_1_4) Then
                If Me.valDMX_Outputs.Universe = 0 Then
                    Me.valDMX_Outputs.Universe = 1
                End If
            End If


        End Set
    End Property

    ''' <summary>
    ''' View for PowerDim input 4, offered when in_port is 3. It uses DMX4 in its restore list.
    ''' </summary>
    <System.ComponentModel.DescriptionAttribute("DMX_Out_4_merg"), _
System.ComponentModel.CategoryAttribute("DMX Out4"), _
System.ComponentModel.BrowsableAttribute(True)> _
    Property Merge_PDim_In4() As GaltaLio.Protocol.merge_Mode_PDim_In4
        Get
            Return Me.valDMX_Outputs.Merge_PDim_In4
        End Get
        Set(ByVal value As GaltaLio.Protocol.merge_Mode_PDim_In4)

            ' For this input, DMX4 and all restore the parked universe. Other values that pass
            ' none of the tests park it.
            If ((value And merge_Mode_PDim_In4.First_only) = merge_Mode_PDim_In4.First_only) Or _
              ((value And merge_Mode_PDim_In4.Merge_1_4) = merge_Mode_PDim_In4.Merge_1_4) Or _
             ((value And merge_Mode_PDim_In4.DMX4) = merge_Mode_PDim_In4.DMX4) Or _
                 ((value And merge_Mode_PDim_In4.all) = merge_Mode_PDim_In4.all) Then
                Me.valDMX_Outputs.Universe = Me.valDMX_Outputs.OldUniverse
            Else
                Me.valDMX_Outputs.OldUniverse = Me.valDMX_Outputs.Universe
                Me.valDMX_Outputs.Universe = 0
            End If

            Me.valDMX_Outputs.Merge = value
            Me.valDMX_Outputs.Mergemode = value
            Me.valDMX_Outputs.Merge_MP = value
            Me.valDMX_Outputs.Merge_MS = value
            Me.valDMX_Outputs.Merge_DMXView = value
            Me.valDMX_Outputs.Merge_PDim_In1 = value
            Me.valDMX_Outputs.Merge_PDim_In2 = value
            Me.valDMX_Outputs.Merge_PDim_In3 = value
            Me.valDMX_Outputs.Merge_PDim_In4 = value

            If ((value And merge_Mode_PDim_In4.First_only) = merge_Mode_PDim_In4.First_only) Or _
                ((value And merge_Mode_PDim_In4.Merge_1_4) = merge_Mode_PDim_In4.Merge_1_4) Then
                If Me.valDMX_Outputs.Universe = 0 Then
                    Me.valDMX_Outputs.Universe = 1
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' German text for the Config code. Any value other than 0 and 1 counts as virtual.
    ''' </summary>
    <System.ComponentModel.DefaultValueAttribute(0)> _
    Public ReadOnly Property Config() As String
        Get
            Select Case valDMX_Outputs.Config
                Case 0 : Return "Nicht verfuegbar"
                Case 1 : Return "Physikalischer Out-Port"
                Case Else : Return "Virtueller Port"
            End Select
        End Get
    End Property
    ''' <summary>
    ''' English text for the same Config codes. Descriptor_DMX_Config_en reads it. Codes 2 and 3
    ''' both give "Virtual port".
    ''' </summary>
    <System.ComponentModel.DefaultValueAttribute(0)> _
    Public ReadOnly Property Config_en() As String
        Get
            Select Case valDMX_Outputs.Config
                Case 0 : Return "Not available"
                Case 1 : Return "Physical Out-Port"
                Case Else : Return "Virtual port"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The setter checks no range. The grid descriptors refuse entries before calling it, with
    ''' limits 0..15, 0..9 or 0..31 depending on the protocol code.
    ''' </summary>
    <System.ComponentModel.DefaultValueAttribute(0)> _
    Public Property Subnet() As Byte
        Get
            Return Me.valDMX_Outputs.Subnet
        End Get
        Set(ByVal value As Byte)
            Me.valDMX_Outputs.Subnet = value
        End Set
    End Property

    ''' <summary>
    ''' A non-negative value becomes both Universe and OldUniverse, so a later merge change restores
    ''' this value. A negative value leaves Universe at 0.
    ''' </summary>
    <System.ComponentModel.DefaultValueAttribute(0)> _
    Public Property Universe() As Integer
        Get
            Return Me.valDMX_Outputs.Universe
        End Get
        Set(ByVal value As Integer)
            If value >= 0 Then
                Me.valDMX_Outputs.Universe = value
                Me.valDMX_Outputs.OldUniverse = Me.valDMX_Outputs.Universe
            Else
                Me.valDMX_Outputs.Universe = Me.valDMX_Outputs.OldUniverse
                Me.valDMX_Outputs.Universe = 0

            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValueAttribute(0)> _
    Public Property Priority() As Integer
        Get
            Return Me.valDMX_Outputs.Priority
        End Get
        Set(ByVal value As Integer)
            ' Writes only the low 16 bits into the reply buffer at pos+8, high byte first.
            ' Converting UTF-16 little-endian to big-endian swaps the two bytes. Example: 100
            ' gives GetBytes 64 00, which is stored as 00 64. valDMX_Outputs.Priority is not
            ' changed here.
            Array.Copy(Text.Encoding.Convert(Text.Encoding.Unicode, Text.Encoding.BigEndianUnicode, BitConverter.GetBytes(value), 0, 2), 0, Me.my_daten, Me.my_pos + 8, 2)
        End Set
    End Property

    ''' <summary>
    ''' Changes only the decoded structure; no byte of the reply buffer is written. GetProperties
    ''' reads the new value on its next call and adds or drops the discovery switch.
    ''' </summary>
    Public Property RDM_enable() As onoff
        Get
            Return Me.valDMX_Outputs.RDM_Enable
        End Get
        Set(ByVal value As onoff)
            Me.valDMX_Outputs.RDM_Enable = value
        End Set
    End Property
    ''' <summary>
    ''' Value of the discovery switch. GetProperties offers it only while RDM_enable is _on on a
    ''' physical port.
    ''' </summary>
    Public Property RDM_Discovery() As onoff
        Get
            Return Me.valDMX_Outputs.RDM_Discovery_Enable
        End Get
        Set(ByVal value As onoff)
            Me.valDMX_Outputs.RDM_Discovery_Enable = value
        End Set
    End Property

    ''' <summary>
    ''' Input blocks are 10 bytes apart. The first of bytes 38, 48, 58, 68 that is nonzero gives
    ''' input 0..3. If none is set, or there is no data, the result is 0.
    ''' </summary>
    Private Function GetInPort(ByVal daten As Byte()) As Short
        ' Nothing, as on a defaults object, gives input 0. Otherwise the array must reach offset
        ' 68, or the indexing below throws IndexOutOfRangeException.
        If Not daten Is Nothing Then
            If daten(38) > 0 Then
                Return 0
            ElseIf daten(48) > 0 Then
                Return 1
            ElseIf daten(58) > 0 Then
                Return 2
            ElseIf daten(68) > 0 Then
                Return 3
            Else
                Return 0
            End If
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' The low nibble is always set. Bits 4..7 are added for each nonzero byte at 38, 48, 58, 68.
    ''' Example: bytes 38 and 58 set give 15 Or &amp;H10 Or &amp;H40 = &amp;H5F = 95.
    ''' </summary>
    Private Function GetPortMask(ByVal daten As Byte()) As Byte
        Dim mask As Byte = 15
        If Not daten Is Nothing Then

            ' A nonzero byte converts to True; masking with &HFF leaves the byte unchanged.
            If (daten(38) And &HFF) Then
                ' Each input byte sets its own bit: 38 sets bit 4, 48 bit 5, 58 bit 6 and 68 bit
                ' 7. Unlike GetInPort, which stops at the first set input, every set input counts
                ' here.
                mask = mask Or &H10
            End If
            If (daten(48) And &HFF) Then
                mask = mask Or &H20
            End If
            If (daten(58) And &HFF) Then
                mask = mask Or &H40
            End If
            If (daten(68) And &HFF) Then
                mask = mask Or &H80
            End If
        Else

        End If

        Return mask
    End Function

    ''' <summary>
    ''' Collapsed text for the port in the grid. Protocol 0 shows the stored universe minus one,
    ''' matching DALDAREL_DMX_Universe_Art, which stores the entered value plus one. Example: stored
    ''' 1 shows "0".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim str As String
        If Me.nwprot = 0 Then
            str = (valDMX_Outputs.Universe - 1).ToString
        Else
            str = valDMX_Outputs.Universe.ToString
        End If

        ' A model-specific off mode wins over any universe number. Each test applies only to the
        ' matching model. A PowerDim port shows OFF if any of its four input views is off.
        If my_oem = OEM.OemMasterPort And valDMX_Outputs.Merge_MP = merge_Mode_MP.off Then
            str = "OFF"
        ElseIf my_oem = OEM.OemMasterPortPs And valDMX_Outputs.Merge_MP = merge_Mode_MP.off Then
            str = "OFF"
        ElseIf my_oem = OEM.OemMasterSwitch And valDMX_Outputs.Merge_MS = merge_Mode_MS.off Then
            str = "OFF"
        ElseIf my_oem = OEM.OemMasterDmxV And valDMX_Outputs.Merge_DMXView = merge_Mode_DMXView.off Then
            str = "OFF"
        ElseIf my_oem = OEM.OemDALDARELPowerDim And valDMX_Outputs.Merge_PDim_In1 = merge_Mode_PDim_In1.off Then
            str = "OFF"
        ElseIf my_oem = OEM.OemDALDARELPowerDim And valDMX_Outputs.Merge_PDim_In2 = merge_Mode_PDim_In2.off Then
            str = "OFF"
        ElseIf my_oem = OEM.OemDALDARELPowerDim And valDMX_Outputs.Merge_PDim_In3 = merge_Mode_PDim_In3.off Then
            str = "OFF"
        ElseIf my_oem = OEM.OemDALDARELPowerDim And valDMX_Outputs.Merge_PDim_In4 = merge_Mode_PDim_In4.off Then
            str = "OFF"

        ElseIf (valDMX_Outputs.Universe - 1) < 0 Then

            ' Reached when Universe is 0 or less and no off mode matched, as after a merge setter
            ' parks the universe. A model and mode pair not listed below falls through to OFF.
            If my_oem = OEM.OemMasterDmxV And valDMX_Outputs.Merge_DMXView = merge_Mode_DMXView.DMX1 Then
                str = "DMX1"
            ElseIf my_oem = OEM.OemDALDARELPowerDim And valDMX_Outputs.Merge_PDim_In1 = merge_Mode_PDim_In1.DMX1 Then
                str = "DMX1"

            ElseIf my_oem = OEM.OemDALDARELPowerDim And valDMX_Outputs.Merge_PDim_In2 = merge_Mode_PDim_In2.DMX2 Then
                str = "DMX2"
            ElseIf my_oem = OEM.OemDALDARELPowerDim And valDMX_Outputs.Merge_PDim_In3 = merge_Mode_PDim_In3.DMX3 Then
                str = "DMX3"
            ElseIf my_oem = OEM.OemDALDARELPowerDim And valDMX_Outputs.Merge_PDim_In4 = merge_Mode_PDim_In4.DMX4 Then
                str = "DMX4"
            Else
                str = "OFF"
            End If

        End If

        ' Bare labels are returned as they stand. Only a numeric universe gets the "Universe: "
        ' prefix.
        If str = "OFF" Or _
          str = "DMX1" Or _
          str = "DMX2" Or _
          str = "DMX3" Or _
          str = "DMX4" Or _
          str = "DMX1+2" Or _
          str = "DMX1+Profibus" Or _
          str = "DMX2+Profibus " Or _
          str = "Profibus" Or _
          str = "DMX1+DMX2+Profibus" Then
            Return str
        Else

            ' Protocols 0, 1, 2, 5 and 6 put the subnet or session in front, for example
            ' "Universe: 3 - 7". Protocols 3 and 4 show the universe alone. Any other code gives
            ' an empty string.
            If nwprot = 0 Or _
               nwprot = 1 Or _
               nwprot = 2 Or _
               nwprot = 5 Or _
               nwprot = 6 Then
                Return "Universe: " & Me.valDMX_Outputs.Subnet.ToString & " - " & str

            ElseIf nwprot = 3 Or nwprot = 4 Then
                Return "Universe: " & str
            Else
                Return ""
            End If
        End If
    End Function


    ''' <summary>
    ''' Passing True as noCustomTypeDesc makes TypeDescriptor read the type's own metadata instead
    ''' of calling back into this ICustomTypeDescriptor. Calling back would recurse endlessly. The
    ''' other lookups below pass True for the same reason.
    ''' </summary>
    Public Function GetAttributes() As ComponentModel.AttributeCollection Implements ComponentModel.ICustomTypeDescriptor.GetAttributes
        Return System.ComponentModel.TypeDescriptor.GetAttributes(Me, True)
    End Function

    ''' <summary>
    ''' Gives the type's full name through the standard lookup.
    ''' </summary>
    Public Function GetClassName() As String Implements ComponentModel.ICustomTypeDescriptor.GetClassName
        Return System.ComponentModel.TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetComponentName() As String Implements ComponentModel.ICustomTypeDescriptor.GetComponentName
        Return System.ComponentModel.TypeDescriptor.GetComponentName(Me, True)
    End Function

    ''' <summary>
    ''' With noCustomTypeDesc True, TypeDescriptor reads the class's TypeConverterAttribute, so this
    ''' returns a VTPropertyTypeConverter.
    ''' </summary>
    Public Function GetConverter() As ComponentModel.TypeConverter Implements ComponentModel.ICustomTypeDescriptor.GetConverter
        Return System.ComponentModel.TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As ComponentModel.EventDescriptor Implements ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
        Return System.ComponentModel.TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    ''' <summary>
    ''' The class carries no DefaultPropertyAttribute, so the standard lookup finds no default
    ''' property.
    ''' </summary>
    Public Function GetDefaultProperty() As ComponentModel.PropertyDescriptor Implements ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
        Return System.ComponentModel.TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    ''' <summary>
    ''' Looks for an editor attribute on the class itself. The MergeEnumTypeEditor attribute sits on
    ''' the Merge_MP property, not on the class.
    ''' </summary>
    Public Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements ComponentModel.ICustomTypeDescriptor.GetEditor
        Return System.ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents() As ComponentModel.EventDescriptorCollection Implements ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Function GetEvents(ByVal attributes() As System.Attribute) As ComponentModel.EventDescriptorCollection Implements ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    ''' <summary>
    ''' The overload below never reads its attribute filter, so both overloads return the same set
    ''' of descriptors.
    ''' </summary>
    Public Function GetProperties() As ComponentModel.PropertyDescriptorCollection Implements ComponentModel.ICustomTypeDescriptor.GetProperties
        Return GetProperties(Nothing)

    End Function

    ''' <summary>
    ''' Rebuilt each time the grid asks. Every descriptor carries RefreshProperties.All, so after
    ''' any edit the grid queries again. Changing merge mode, RDM enable or Config then shows or
    ''' hides fields at once.
    ''' </summary>
    Public Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        ' A new collection is built on each call, so the result matches the current Config, merge
        ' mode, RDM switch, protocol code and program language.
        Dim pds As New System.ComponentModel.PropertyDescriptorCollection(Nothing)

        ' Both config descriptors use the same resource name and description; only the value text
        ' differs by language.
        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
            pds.Add(New Descriptor_DMX_Config())
        Else
            pds.Add(New Descriptor_DMX_Config_en())
        End If
        ' Merge and universe fields appear only for an available port (Config not 0). The
        ' MasterGate model is the exception and shows them regardless of Config.
        If Me.valDMX_Outputs.Config <> 0 Or _
           my_oem = OEM.OemDaldarelMasterGate Then
            ' my_oem holds one model code, so at most one merge field is added. A model named in
            ' none of these tests, such as MasterGate, gets no merge field and only the universe
            ' fields below.
            If my_oem = OEM.OemMasterSwitch Then
                pds.Add(New DALDAREL_DMX_MergeMode_MS())
            End If
            ' MasterPort and MasterPortPs share the MP view, which matches their two OFF tests in
            ' ToString.
            If my_oem = OEM.OemMasterPort Or my_oem = OEM.OemMasterPortPs Then
                pds.Add(New DALDAREL_DMX_MergeMode_MP())
            End If
            If my_oem = OEM.OemMasterDmxV Then
                pds.Add(New DALDAREL_DMX_MergeMode_DMXView())
            End If
            If my_oem = OEM.OemDALDARELPowerDim Then
                ' A PowerDim port offers just one merge view, picked by the input found in the
                ' reply. The defaults constructor never sets in_port, so there it is 0 and the In1
                ' view is used.
                Select Case in_port
                    Case 0
                        pds.Add(New DALDAREL_DMX_MergeMode_PDim_In1())
                    Case 1

                        pds.Add(New DALDAREL_DMX_MergeMode_PDim_In2())
                    Case 2
                        pds.Add(New DALDAREL_DMX_MergeMode_PDim_In3())
                    Case 3
                        pds.Add(New DALDAREL_DMX_MergeMode_PDim_In4())
                End Select
            End If
            ' Universe fields are hidden when the raw mode is 0, or when the MS view equals DMX1,
            ' DMX2 or DMX12. The test uses Merge_MS on every model, because all views hold the
            ' same raw value. So a raw value equal to one of those MS constants hides the universe
            ' on any device.
            If &H0 <> CType(Me.valDMX_Outputs.Mergemode, UInteger) And _
               CType(Me.valDMX_Outputs.Merge_MS, merge_Mode_MS) <> merge_Mode_MS.DMX1 And _
                CType(Me.valDMX_Outputs.Merge_MS, merge_Mode_MS) <> merge_Mode_MS.DMX2 And _
               CType(Me.valDMX_Outputs.Merge_MS, merge_Mode_MS) <> merge_Mode_MS.DMX12 Then
                ' The protocol code picks the field pair and its range. 0 gets subnet 0..15 and
                ' universe shown 0..15. 1 and 2 get subnet 0..9, with universe 0..12 or 0..32. 3
                ' gets XDMX 1..36 and 4 gets universe 1..65279. 5 and 6 both get session 0..31 and
                ' universe 1..256. Any other code adds no field.
                Select Case nwprot
                    Case 0
                        pds.Add(New DALDAREL_DMX_Subnet())
                        pds.Add(New DALDAREL_DMX_Universe_Art())
                    Case 1
                        pds.Add(New DALDAREL_DMX_Subnet_AVAB())
                        pds.Add(New DALDAREL_DMX_Universe_AVABIPX())
                    Case 2
                        pds.Add(New DALDAREL_DMX_Subnet_AVAB())
                        pds.Add(New DALDAREL_DMX_Universe_AVABUDP())
                    ' Codes 4 and 3 add a universe field without a subnet field. This matches
                    ' ToString, which gives these two codes no subnet prefix.
                    Case 4
                        pds.Add(New DALDAREL_DMX_Universe_sACN())
                    Case 3
                        pds.Add(New DALDAREL_DMX_Universe_Shownet())

                    Case 5
                        pds.Add(New DALDAREL_DMX_Session_GMA())
                        pds.Add(New DALDAREL_DMX_Universe_GMA())
                    Case 6
                        pds.Add(New DALDAREL_DMX_Session_GMA())
                        pds.Add(New DALDAREL_DMX_Universe_GMA())

                End Select


            End If

        End If
        ' RDM switches are offered only on a physical port (Config 1). Discovery appears only
        ' while RDM is on; the refresh after toggling RDM brings it in.
        If valDMX_Outputs.Config = 1 Then
            pds.Add(New Descriptor_RDM_Enable())

            If Me.valDMX_Outputs.RDM_Enable = onoff._on Then
                pds.Add(New Descriptor_RDM_Discovery_Enable())

            End If

        End If

        ' When the port is not available, not a MasterGate and not physical, the collection holds
        ' only the Config text.
        Return pds
    End Function

    ''' <summary>
    ''' Every descriptor casts its component to DMXOutProperty, so the owner must be this object.
    ''' </summary>
    Public Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

    ''' <summary>
    ''' Read-only German Config text, offered when the program language is German.
    ''' </summary>
    Public Class Descriptor_DMX_Config
        Inherits System.ComponentModel.PropertyDescriptor

        ''' <summary>
        ''' The name and description come from string resources, so the label follows the program
        ''' language. CategoryAttribute.Data places the field in the standard Data category.
        ''' </summary>
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Config, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Config)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            ' No reset is offered, which matches the empty ResetValue below.
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' The component must be a DMXOutProperty. GetPropertyOwner returns this object, and
            ' any other type would throw InvalidCastException here.
            Return CType(component, DMXOutProperty).Config


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' Read-only, so the grid shows the text without letting the user change it and
                ' never calls SetValue.
                Return True

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)


        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            ' Returning False means the grid shows the value in regular type rather than bold.
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Read-only English Config text, offered for every language other than German.
    ''' </summary>
    Public Class Descriptor_DMX_Config_en
        Inherits System.ComponentModel.PropertyDescriptor

        ''' <summary>
        ''' Uses the same name and description resources as Descriptor_DMX_Config. Only the value
        ''' text differs.
        ''' </summary>
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Config, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Config)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads Config_en, the English text for the same Config code.
            Return CType(component, DMXOutProperty).Config_en


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)


        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' RDM enable switch. Toggling it refreshes the grid, which adds or removes the discovery
    ''' switch.
    ''' </summary>
    Public Class Descriptor_RDM_Enable
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Name_RDM_Enable and Description_RDM_Enable give the label and help text shown in the
            ' grid.
            MyBase.New(My.Resources.Strings.Name_RDM_Enable, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_RDM_Enable)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Returns the onoff value. Because PropertyType is an enum, the grid offers the enum's
            ' names as a drop-down.
            Return CType(component, DMXOutProperty).RDM_enable


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' An enum property type lets the grid convert between the onoff names and values
                ' when the user picks an entry.
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            ' The grid value is converted to Integer and then implicitly to onoff.
            CType(component, DMXOutProperty).RDM_enable = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    Public Class Descriptor_RDM_Discovery_Enable
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RDM_Discovery_Enable, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_RDM_Discovery_Enable)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads the discovery flag from the decoded structure, not from the reply buffer.
            Return CType(component, DMXOutProperty).RDM_Discovery


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            ' Follows the same Integer to onoff path as the RDM enable descriptor. The new value
            ' is stored in the structure only.
            CType(component, DMXOutProperty).RDM_Discovery = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Subnet field for protocol code 0, 0..15.
    ''' </summary>
    Public Class DALDAREL_DMX_Subnet
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Subnet field for protocol code 0. The resource name is shared with the AVAB subnet
            ' field; only the accepted range differs.
            MyBase.New(My.Resources.Strings.Name_RXSubnet, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Subnet)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DMXOutProperty).Subnet


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' With a Byte property type, the grid converts typed text as a Byte, so text
                ' outside 0..255 fails before SetValue is reached.
                Return GetType(System.Byte)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' value arrives as Object, so the range test is late-bound. The exception message
            ' names the allowed range, and the grid shows it when an entry is refused.
            If value < 0 Or value > 15 Then
                ' ArgumentOutOfRangeException takes the parameter name, the refused value, and a
                ' message built from Str_Erlaubte_Werte followed by the range text.
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..15")
            End If

            ' After the 0..15 check the value fits a Byte, so CByte stores it unchanged.
            CType(component, DMXOutProperty).Subnet = CByte(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Subnet field for protocol codes 1 and 2, narrower at 0..9.
    ''' </summary>
    Public Class DALDAREL_DMX_Subnet_AVAB
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Used for protocol codes 1 and 2. It has the same label as the protocol 0 subnet
            ' field but a narrower range.
            MyBase.New(My.Resources.Strings.Name_RXSubnet, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Subnet)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DMXOutProperty).Subnet


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Byte)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Example: entering 10 throws with the range text 0..9, while 9 is stored as it
            ' stands.
            If value < 0 Or value > 9 Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..9")
            End If

            CType(component, DMXOutProperty).Subnet = CByte(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Session for protocol codes 5 and 6. It is kept in the Subnet field, which is why ToString
    ''' prints it as the prefix. Range 0..31.
    ''' </summary>
    Public Class DALDAREL_DMX_Session_GMA
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Uses the session resource strings, but the value lives in the Subnet field.
            MyBase.New(My.Resources.Strings.Name_RXSession, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Session)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DMXOutProperty).Subnet


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Byte)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 0 Or value > 31 Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXSession, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..31")
            End If

            ' Stored through the Subnet property, so ToString prints it as the first number.
            ' Example: session 12 with universe 200 shows "Universe: 12 - 200".
            CType(component, DMXOutProperty).Subnet = CByte(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Universe for protocol code 1, 0..12. It goes through the Universe setter, so OldUniverse
    ''' follows the new value.
    ''' </summary>
    Public Class DALDAREL_DMX_Universe_AVABIPX
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Protocol code 1 pairs this field with the AVAB subnet field.
            MyBase.New(My.Resources.Strings.Name_RXUniverse, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Universe)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DMXOutProperty).Universe


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Int32)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 0 Or value > 12 Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..12")
            End If

            ' Trace: entering 0 stores Universe 0 and OldUniverse 0. A later Mergemode change to a
            ' network mode restores 0, and its fallback then sets Universe to 1.
            CType(component, DMXOutProperty).Universe = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Universe for protocol code 2, 0..32.
    ''' </summary>
    Public Class DALDAREL_DMX_Universe_AVABUDP
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Protocol code 2 pairs this field with the AVAB subnet field; only the upper limit
            ' differs from code 1.
            MyBase.New(My.Resources.Strings.Name_RXUniverse, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Universe)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DMXOutProperty).Universe


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Int32)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Example: 33 is refused. 32 is stored, and the Universe setter also copies it into
            ' OldUniverse.
            If value < 0 Or value > 32 Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..32")
            End If

            CType(component, DMXOutProperty).Universe = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Universe for protocol code 4, 1..65279; 0 is refused here.
    ''' </summary>
    Public Class DALDAREL_DMX_Universe_sACN
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Field for protocol code 4, the code the defaults constructor sets, so objects built
            ' without a reply show this field.
            MyBase.New(My.Resources.Strings.Name_RXUniverse, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Universe)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DMXOutProperty).Universe


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Int32)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' 0 is refused here. A universe of 0 on such a port comes from a merge setter parking
            ' the value.
            If value < 1 Or value > 65279 Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..65279")
            End If

            CType(component, DMXOutProperty).Universe = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Universe for protocol code 3, 1..36. The label "XDMX" is fixed text, not a resource, so it
    ''' is the same in every language.
    ''' </summary>
    Public Class DALDAREL_DMX_Universe_Shownet
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New("XDMX", New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute("XDMX")})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DMXOutProperty).Universe


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Int32)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Example: 36 is stored as 36, while 37 or 0 is refused with the range text 1..36.
            If value < 1 Or value > 36 Then
                Throw New ArgumentOutOfRangeException("XDMX", value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..36")
            End If

            CType(component, DMXOutProperty).Universe = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Universe for protocol code 0. The grid shows the stored value minus one and stores the entry
    ''' plus one. Example: entering 0 stores 1, and entering 15 stores 16. A stored 0 is shown as 0,
    ''' so stored 0 and 1 both display 0.
    ''' </summary>
    Public Class DALDAREL_DMX_Universe_Art
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RXUniverse, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Universe)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object
            If CType(component, DMXOutProperty).Universe > 0 Then
                Return CType(component, DMXOutProperty).Universe - 1
            Else
                Return CType(component, DMXOutProperty).Universe
            End If

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Int32)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The range applies to the shown value. Because SetValue adds one, the stored universe
            ' is 1..16.
            If value < 0 Or value > 15 Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 0..15")
            End If

            ' The addition is late-bound on the Object value before conversion to Integer.
            CType(component, DMXOutProperty).Universe = CInt(value + 1)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Universe for protocol codes 5 and 6, 1..256.
    ''' </summary>
    Public Class DALDAREL_DMX_Universe_GMA
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Used for protocol codes 5 and 6 together with the session field.
            MyBase.New(My.Resources.Strings.Name_RXUniverse, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Universe)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DMXOutProperty).Universe


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Int32)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Example: 256 is stored as 256. Unlike protocol code 0, no offset is added.
            If value < 1 Or value > 256 Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..256")
            End If

            CType(component, DMXOutProperty).Universe = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Read-only, so the grid never calls SetValue. GetProperties does not add this descriptor.
    ''' </summary>
    Public Class DALDAREL_DMX_Priority
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Built like the other descriptors, with the priority label and help text from
            ' resources.
            MyBase.New(My.Resources.Strings.Name_RXPriority, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Priority)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DMXOutProperty).Priority


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.Int32)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 0 Or value > 200 Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXPriority, value, My.Resources.Strings.Str_Erlaubte_Werte & " 0..200")
            End If
            ' The Priority setter writes only into the reply buffer at pos+8. It therefore needs
            ' an object built from a reply, after the 0..200 check above.
            CType(component, DMXOutProperty).Priority = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Merge descriptors pass the value through CInt into the matching merge setter. The universe
    ''' park and restore rule therefore applies to grid edits.
    ''' </summary>
    Public Class DALDAREL_DMX_MergeMode_MS
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' All merge descriptors share Name_Eth_Merge and Description_Eth_Merge, so the grid
            ' label is the same whichever model view is active.
            MyBase.New(My.Resources.Strings.Name_Eth_Merge, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Eth_Merge)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Returned as merge_Mode_MS, so the grid lists that enum's names for the MasterSwitch
            ' model.
            Return CType(component, DMXOutProperty).Merge_MS


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(merge_Mode_MS)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            ' CInt turns the enum value from the grid into its number, which then converts
            ' implicitly to merge_Mode_MS for the setter. The raw bits are kept, and the setter
            ' applies the park and restore rule.
            CType(component, DMXOutProperty).Merge_MS = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Merge descriptor for the MasterPort and MasterPortPs models.
    ''' </summary>
    Public Class DALDAREL_DMX_MergeMode_MP
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Eth_Merge, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Eth_Merge)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reading through Merge_MP also updates Mainform.mask each time the grid fetches this
            ' value.
            Return CType(component, DMXOutProperty).Merge_MP


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(merge_Mode_MP)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            ' Used for the MasterPort and MasterPortPs models. Converting to Integer and back to
            ' the enum keeps the raw number.
            CType(component, DMXOutProperty).Merge_MP = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Merge descriptor for the MasterDmxV model.
    ''' </summary>
    Public Class DALDAREL_DMX_MergeMode_DMXView
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Eth_Merge, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Eth_Merge)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DMXOutProperty).Merge_DMXView


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(merge_Mode_DMXView)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            ' Goes through Merge_DMXView, where choosing DMX1 parks the universe, so ToString then
            ' shows DMX1.
            CType(component, DMXOutProperty).Merge_DMXView = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Merge descriptor for PowerDim input 1, added when in_port is 0.
    ''' </summary>
    Public Class DALDAREL_DMX_MergeMode_PDim_In1
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Eth_Merge, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Eth_Merge)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DMXOutProperty).Merge_PDim_In1


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(merge_Mode_PDim_In1)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            ' The setter writes the same number into all nine merge fields, so the universe test
            ' in GetProperties sees the new mode on the next refresh.
            CType(component, DMXOutProperty).Merge_PDim_In1 = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Merge descriptor for PowerDim input 2, added when in_port is 1.
    ''' </summary>
    Public Class DALDAREL_DMX_MergeMode_PDim_In2
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Eth_Merge, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Eth_Merge)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DMXOutProperty).Merge_PDim_In2


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(merge_Mode_PDim_In2)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            CType(component, DMXOutProperty).Merge_PDim_In2 = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Merge descriptor for PowerDim input 3, added when in_port is 2.
    ''' </summary>
    Public Class DALDAREL_DMX_MergeMode_PDim_In3
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Eth_Merge, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Eth_Merge)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DMXOutProperty).Merge_PDim_In3


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(merge_Mode_PDim_In3)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            CType(component, DMXOutProperty).Merge_PDim_In3 = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Merge descriptor for PowerDim input 4, added when in_port is 3.
    ''' </summary>
    Public Class DALDAREL_DMX_MergeMode_PDim_In4
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Eth_Merge, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Eth_Merge)})

        End Sub

        'Property Methods	 
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False


        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DMXOutProperty).Merge_PDim_In4


        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False

            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(merge_Mode_PDim_In4)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            ' Writes the shared raw mode. ToString's four PowerDim OFF tests then each compare
            ' this same number against their own off constant.
            CType(component, DMXOutProperty).Merge_PDim_In4 = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
End Class
End Namespace
