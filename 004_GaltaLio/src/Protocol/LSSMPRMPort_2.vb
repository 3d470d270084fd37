Imports System.ComponentModel

Namespace Protocol

   ''' <summary>
   ''' Settings of one gateway port, in three forms: defaults for a board, the device byte stream,
   ''' or an entry of the older port array. The grid sees only the fields GetProperties returns,
   ''' which depend on config, revision, network protocol and merge mode.
   ''' </summary>
   <Serializable(), TypeConverter(GetType(VTPropertyTypeConverter))> _
Public Class LSSMPRMPort_2
      Implements System.ComponentModel.ICustomTypeDescriptor

#Region "Variablen"

      ''' <summary>
      ''' Board revision as text. Only Val(Revision) = 4 is treated differently.
      ''' </summary>
      Private valRevision As String
      ''' <summary>
      ''' Starts equal to mypos in all three constructors. The Number setter changes only this
      ''' field, while mypos, which chose the stream block and the old-array entry, keeps the
      ''' position the constructor was given.
      ''' </summary>
      Private valnumber As Int16  'Anzahl im Stream            
      ''' <summary>
      ''' Only the stream constructor replaces this array, and it uses the caller's stream.
      ''' Constructors 1 and 3 leave the zero-filled array declared here, with indices 0 to 1500.
      ''' After construction, no member of this class reads it again.
      ''' </summary>
      Dim data(1500) As Byte      'für Stream  
      ''' <summary>
      ''' Selects this port's 40-byte block in the stream and its entry in the old-format array.
      ''' </summary>
      Private mypos As Int16
      ''' <summary>
      ''' Set from the constructor argument in constructors 1 and 3, and from the two bytes at
      ''' stream offset 14 in the stream constructor. Within this class only constructor 1 reads it,
      ''' to choose the revision 4 timing defaults.
      ''' </summary>
      Private valOem As OEM
      ''' <summary>
      ''' Network protocol code, 0..6, chosen by the caller. It decides which universe and transmit
      ''' descriptors are listed.
      ''' </summary>
      Private valNWprot As Byte
      ''' <summary>
      ''' Stored apart from valNWprot and reachable only through NWProt_Send. Every protocol switch
      ''' in GetProperties, for the receive rows and the transmit rows alike, reads valNWprot
      ''' instead.
      ''' </summary>
      Private valNWprot_send As Byte

      'neue Parameter
      Public valDMXOutConfig As Byte
      ''' <summary>
      ''' The grid shows this byte as an RM_Timeouts_Out member, and Descriptor_DMXOut_Timeout
      ''' accepts only 0..10. Constructor 1 starts it at 1, and constructor 3 copies the old
      ''' DMXTimeout.
      ''' </summary>
      Private valDMXOutTimeout As Byte
      ''' <summary>
      ''' Receive subnet, which also serves as the session number. Descriptor_DMXOutSubnet limits it
      ''' to 0..15, Descriptor_DMXOutSubnet_AVAB to 0..9 and Descriptor_DMXOutSession_GMA to 0..31,
      ''' all on this one field. Constructor 3 fills it from the old RX_Subnet.
      ''' </summary>
      Private valDMXOutSubnet As Integer
      ''' <summary>
      ''' Receive universe. The merge mode setters clear it to 0 when no Ethernet input is selected
      ''' and raise 0 to 1 otherwise. Each grid descriptor applies its own protocol's upper limit
      ''' when a value is entered.
      ''' </summary>
      Private valDMXOutUniverse As Integer
      ''' <summary>
      ''' Both merge fields are always loaded together; the revision decides which one is edited.
      ''' </summary>
      Private valDMXOutMergemodeRM As merge_Mode_RM
      ''' <summary>
      ''' MG view of the same two stream bytes as the RM field. On revision 4, its Eth0, Eth1 and
      ''' Eth2 bits decide whether receive rows are shown, and any nonzero value brings up the
      ''' transmit rows.
      ''' </summary>
      Private valDMXOutMergemodeMG As merge_Mode_MG2
      ''' <summary>
      ''' Constructors 1 and 3 always start this as off. Only the stream constructor carries a
      ''' stored mode over, and it assigns the raw byte to the enum as it is.
      ''' </summary>
      Private valDMXOutMode As off_hold_backup
      ''' <summary>
      ''' Start code, 0 by default, copied from the old entry's Startcode, or read from the stream.
      ''' </summary>
      Private valDMXOutStartcode As Byte
      ''' <summary>
      ''' Constructor 1 uses 512, the upper end of the 2..512 range that the DMXOutProt_len setter
      ''' accepts.
      ''' </summary>
      Private valDMXOutProt_len As Integer
      ''' <summary>
      ''' RM timings, each an object whose Value the property setters keep within 0..999.
      ''' </summary>
      Private valDMXOutBreak_lengthRM As TimeUnitConfig2
      ''' <summary>
      ''' The MAB, MBB and MBSL objects follow the same pattern as the break object. The stream
      ''' constructor builds each one from the stream and a ParameterTypus, and constructor 3 builds
      ''' each from the old length and multiplier. Constructor 1 builds none of the four, so on a
      ''' default port they stay Nothing until assigned.
      ''' </summary>
      Private valDMXOutMAB_lengthRM As TimeUnitConfig2
      Private valDMXOutMBB_lengthRM As TimeUnitConfig2
      Private valDMXOutMBSL_lengthRM As TimeUnitConfig2
      Private strDMXOutBreak_lengthRM As String
      Private strDMXOutMAB_lengthRM As String
      Private strDMXOutMBB_lengthRM As String
      Private strDMXOutMBSL_lengthRM As String
      ''' <summary>
      ''' Byte fields behind the Integer *_mult properties. Constructor 3 copies the old multipliers
      ''' here and also passes them to the TimeUnitConfig2 objects. Constructor 1 assigns them only
      ''' when the revision is 4.
      ''' </summary>
      Private valBreak_mult As Byte
      Private valMAB_mult As Byte
      Private valMBB_mult As Byte
      Private valMBSL_mult As Byte
      ''' <summary>
      ''' MG Break, MAB and MBB lengths in 10 µs steps. MBSL is kept unscaled.
      ''' </summary>
      Public valDMXOutBreak_lengthMG As Integer
      ''' <summary>
      ''' Whole steps as read from the stream or from the old entry. The matching string properties
      ''' turn these into display text and parse grid edits back into them.
      ''' </summary>
      Public valDMXOutMAB_lengthMG As Integer
      Public valDMXOutMBB_lengthMG As Integer
      Public valDMXOutMBSL_lengthMG As Integer
      ''' <summary>
      ''' Text last shown for each MG length. The setters roll back from it when a value is
      ''' rejected.
      ''' </summary>
      Private strDMXOutBreak_lengthMG As String
      ''' <summary>
      ''' Each of these is written only by the matching Get and by the rollback in the matching Set.
      ''' A rejected edit therefore restores the value that was last displayed.
      ''' </summary>
      Private strDMXOutMAB_lengthMG As String
      Private strDMXOutMBB_lengthMG As String
      Private strDMXOutMBSL_lengthMG As String
      ''' <summary>
      ''' Only codes 0 and 1 can yield physOUT, virtOUT or physIN in any of the config tables. Code
      ''' 2 and every higher code always read as not_available.
      ''' </summary>
      Public valDMXInConfig As Byte
      ''' <summary>
      ''' Descriptor_DMXInTimeout accepts 1..10 and is the only range check. Constructor 1 starts
      ''' this at 2, and constructor 3 at 1.
      ''' </summary>
      Private valDMXInTimeout As Byte
      ''' <summary>
      ''' Transmit subnet, which also serves as the session number. Descriptor_DMXInTX_Subnet_Art,
      ''' Descriptor_DMXInTX_Subnet_AVAB and Descriptor_DMXInTX_Session_GMA limit it to 0..15, 0..9
      ''' and 0..31 respectively.
      ''' </summary>
      Private valDMXInTX_Subnet As Integer
      Private valDMXInTX_Ethline As Integer          'Universe für DMX Art, 0= ArtNet off
      ''' <summary>
      ''' Copied from TX_Priority in constructor 3. Only Descriptor_DMXInTX_Priority limits it, to
      ''' 0..200.
      ''' </summary>
      Private valDMXInTX_Priority As Integer
      ''' <summary>
      ''' The stream constructor and the old-format constructor both derive this from the transmit
      ''' line. A line of 0 always leaves it off, whatever the stored or old value was.
      ''' </summary>
      Private valDMXInMode As off_buffer_direct

      ''' <summary>
      ''' Cached config in the German and English enum. The DMXConfig getters recompute it, and
      ''' ToString reads it.
      ''' </summary>
      Private valDmxConfig As DMX_Config
      ''' <summary>
      ''' English twin of valDmxConfig. Constructors 1 and 2 fill both fields from their tables,
      ''' each config getter refreshes both, and the setters change only valDmxConfig. Constructor 3
      ''' fills neither, so both hold the enums' zero value until a config getter runs, which
      ''' GetProperties does on every call.
      ''' </summary>
      Private valDmxConfig_en As DMX_Config_en

      ''' <summary>
      ''' Copied from RDM_Enable of the old entry, and off by default. While it is _on,
      ''' GetProperties adds the discovery row for physOUT ports.
      ''' </summary>
      Private valRDMOut_Enable As onoff
      ''' <summary>
      ''' Starts off in constructors 1 and 3, so only the stream constructor carries a stored RDM IN
      ''' flag over. The grid shows it only for physIN ports.
      ''' </summary>
      Private valRDMIn_Enable As onoff
      ''' <summary>
      ''' GetProperties offers this row only while valRDMOut_Enable is _on. Nothing clears the field
      ''' when RDM OUT is switched off, so a stored _on survives while the row is hidden.
      ''' </summary>
      Private valRDM_Discovery_Enable As onoff

#End Region

      'Konstruktor 1
      Public Sub New(ByVal _oem As Int32, ByVal pos As Int16, ByVal boardrev As Byte)
         ' Builds default settings for port pos when no device stream is available. boardrev
         ' becomes the Revision text, e.g. 4 becomes "4", which GetProperties later reads back
         ' with Val.
         Me.mypos = pos
         Me.valnumber = pos            'Zuweisung der Nummer
         ' _oem is an Int32 assigned to an OEM field, so the number is taken as an enum value
         ' without any check.
         Me.valOem = _oem
         Me.valRevision = boardrev

         ' RDM OUT and discovery both start off, so a new physOUT port shows the RDM enable row
         ' but no discovery row.
         Me.valRDMOut_Enable = onoff.off
         Me.valRDM_Discovery_Enable = onoff.off
         ' An OUT timeout of 1 and a subnet of 0 both lie inside the 0..10 and 0..15 ranges that
         ' the grid descriptors enforce.
         Me.valDMXOutTimeout = 1
         Me.valDMXOutSubnet = 0
         ' Default universes count from 1: port 0 gets 1, port 7 gets 8.
         Me.valDMXOutUniverse = pos + 1
         ' On revision 4 boards, GetProperties reads the MG field set below; on other revisions it
         ' reads this RM value. Whether a default port on those boards shows receive rows then
         ' depends on whether P13 contains Eth0, Eth1 or Eth2.
         Me.valDMXOutMergemodeRM = merge_Mode_RM.P13
         ' All four Ethernet bits are set, so on revision 4 GetProperties shows both the universe
         ' and the transmit fields for this default.
         Me.valDMXOutMergemodeMG = merge_Mode_MG2.Eth0 Or merge_Mode_MG2.Eth1 Or merge_Mode_MG2.Eth2 Or merge_Mode_MG2.Eth3
         ' OUT mode off, start code 0 and packet length 512 are the same for every position.
         Me.valDMXOutMode = off_hold_backup.off
         Me.valDMXOutStartcode = 0
         Me.valDMXOutProt_len = 512

         ' valRevision is a String compared with 4 through implicit conversion. Only revision 4
         ' gets MG timing defaults; other revisions keep 0 in every MG length and multiplier
         ' field.
         Select Case Me.valRevision
            Case 4
               ' MG lengths count 10 µs steps. This OEM gets 200 µs break and 20 µs MAB with
               ' multipliers of 3, and other boards get ten times those counts with multipliers of
               ' 0. MBB and MBSL lengths stay 0 in both branches.
               If valOem = OEM.OemDaldarelMasterGate Then
                  Me.valDMXOutBreak_lengthMG = 20      '20*10µs=200µs
                  Me.valDMXOutMAB_lengthMG = 2         '2*10µs=20µs
                  Me.valBreak_mult = 3
                  Me.valMAB_mult = 3
                  Me.valMBB_mult = 3
                  Me.valMBSL_mult = 0
               Else
                  Me.valDMXOutBreak_lengthMG = 200      '200*10µs=2000µs
                  Me.valDMXOutMAB_lengthMG = 20         '20*10µs=200µs
                  Me.valBreak_mult = 0
                  Me.valMAB_mult = 0
                  Me.valMBB_mult = 0
                  Me.valMBSL_mult = 0
               End If
            Case Else
         End Select


         ' Positions 0 to 5 default to physical outputs, and 6 and 7 to physical inputs (IN 1, OUT
         ' 2, which every table here reads as physIN). Any other position leaves both codes at 0,
         ' so the port comes up as not_available.
         Select Case pos
            Case 0, 1, 2, 3, 4, 5
               ' Example: pos 3 ends up with OUT code 1, IN code 0, universe 4 and physOUT in both
               ' cached fields, with every RDM flag off.
               Me.valDMXInConfig = 0
               Me.valDMXOutConfig = 1
            Case 6, 7
               ' Example: pos 7 ends up with IN code 1, OUT code 2, universe 8 and physIN in both
               ' cached fields.
               Me.valDMXInConfig = 1
               Me.valDMXOutConfig = 2
            Case Else
         End Select

         ' Same (IN, OUT) mapping as the stream constructor. With the defaults above, only
         ' physOUT, physIN or not_available can result.
         If (Me.valDMXInConfig = 0) And (Me.valDMXOutConfig = 0) Then
            Me.valDmxConfig = DMX_Config.not_available
            Me.valDmxConfig_en = DMX_Config_en.not_available
         ElseIf (Me.valDMXInConfig = 0) And (Me.valDMXOutConfig = 1) Then
            Me.valDmxConfig = DMX_Config.physOUT
            Me.valDmxConfig_en = DMX_Config_en.physOUT
         ElseIf (Me.valDMXInConfig = 0) And (Me.valDMXOutConfig = 2) Then
            Me.valDmxConfig = DMX_Config.virtOUT
            Me.valDmxConfig_en = DMX_Config_en.virtOUT
         ElseIf (Me.valDMXInConfig = 1) And (Me.valDMXOutConfig = 0) Then
            Me.valDmxConfig = DMX_Config.physIN
            Me.valDmxConfig_en = DMX_Config_en.physIN
         ElseIf (Me.valDMXInConfig = 1) And (Me.valDMXOutConfig = 1) Then
            Me.valDmxConfig = DMX_Config.physIN
            Me.valDmxConfig_en = DMX_Config_en.physIN
         ElseIf (Me.valDMXInConfig = 1) And (Me.valDMXOutConfig = 2) Then
            Me.valDmxConfig = DMX_Config.physIN
            Me.valDmxConfig_en = DMX_Config_en.physIN
         Else
            Me.valDmxConfig = DMX_Config.not_available
            Me.valDmxConfig_en = DMX_Config_en.not_available
         End If

         Me.valRDMIn_Enable = onoff.off
         ' An IN timeout of 2 lies inside the 1..10 range that Descriptor_DMXInTimeout allows.
         Me.valDMXInTimeout = 2
         Me.valDMXInTX_Subnet = 0
         ' A transmit line of 0 with IN mode off matches the rule the other two constructors
         ' apply, where a zero line always means IN mode off.
         Me.valDMXInTX_Ethline = 0
         ' Priority defaults to 100, inside the 0..200 range the priority descriptor accepts.
         Me.valDMXInTX_Priority = 100
         Me.valDMXInMode = off_buffer_direct.off
      End Sub

#Region "Konstruktor"
      'Konstruktor 2
      Public Sub New(ByVal daten() As Byte, ByVal pos As Int16)
         ' Arrays are reference types, so this keeps the caller's stream rather than a copy, and
         ' the 1501-byte array from the field declaration is dropped. Later changes the caller
         ' makes to the stream are visible through data.
         Me.data = daten     'übergeben des Daten Arrays
         Me.mypos = pos      'übergeben der Position
         Me.valnumber = pos  'Zuweisung der Nummer
         ' The OEM code is at byte 14, before the per-port blocks, and is read the same way
         ' whatever pos is.
         Me.valOem = Mainform.MakeInt16(data, 14)

         'DMX Out                                                          
         Me.valDMXOutConfig = data((18 + Me.mypos * 40)) And 7
         ' Bit 7 of the OUT config byte, shifted down to 0 or 1.
         Me.valRDMOut_Enable = (data((18 + Me.mypos * 40)) And 128) >> 7
         ' Bit 6 of the same byte, also 0 or 1.
         Me.valRDM_Discovery_Enable = (data((18 + Me.mypos * 40)) And 64) >> 6
         ' The timeout byte sits at block offset 19. Subnet and universe follow as two-byte values
         ' at offsets 20 and 22.
         Me.valDMXOutTimeout = data((19 + Me.mypos * 40))
         Me.valDMXOutSubnet = Mainform.MakeInt16(data, (20 + Me.mypos * 40))
         Me.valDMXOutUniverse = Mainform.MakeInt16(data, (22 + Me.mypos * 40))                                                'DMX-Out Unversum                        
         ' Both merge fields are filled from the same two bytes. GetProperties picks which one is
         ' shown by revision.
         Me.valDMXOutMergemodeRM = Mainform.MakeInt16(data, (24 + Me.mypos * 40))
         Me.valDMXOutMergemodeMG = Mainform.MakeInt16(data, (24 + Me.mypos * 40))
         ' The mode byte at offset 26 and the start code at offset 27 are both taken as stored.
         Me.valDMXOutMode = data((26 + Me.mypos * 40))                                                                        'Betriebsmodus          
         Me.valDMXOutStartcode = data((27 + Me.mypos * 40))
         ' Two-byte packet length at block offset 28. Offsets 24 to 29 thus hold merge mode, mode,
         ' start code and length, in that order.
         Me.valDMXOutProt_len = Mainform.MakeInt16(data, (28 + Me.mypos * 40))
         ' The RM timing objects read the stream themselves from pos and the parameter kind, so
         ' their offsets are not spelled out here.
         Me.valDMXOutBreak_lengthRM = New TimeUnitConfig2(data, Me.mypos, ParameterTypus.Break)     '0...999µs
         Me.valDMXOutMAB_lengthRM = New TimeUnitConfig2(data, Me.mypos, ParameterTypus.MAB)         '0...999µs
         Me.valDMXOutMBB_lengthRM = New TimeUnitConfig2(data, Me.mypos, ParameterTypus.MBB)         '0...999µs
         Me.valDMXOutMBSL_lengthRM = New TimeUnitConfig2(data, Me.mypos, ParameterTypus.MBSL)       '0...999µs
         ' One byte each at block offsets 38 to 41, right after the four two-byte MG lengths at
         ' 30, 32, 34 and 36.
         Me.valBreak_mult = data(38 + Me.mypos * 40)
         Me.valMAB_mult = data(39 + Me.mypos * 40)
         Me.valMBB_mult = data(40 + Me.mypos * 40)
         Me.valMBSL_mult = data(41 + Me.mypos * 40)

         ' Each MG length is kept in the stream's unit. The MG string properties multiply Break,
         ' MAB and MBB by 10 for display, but show MBSL unscaled.
         Me.valDMXOutBreak_lengthMG = Mainform.MakeInt16(data, (30 + Me.mypos * 40))
         Me.valDMXOutMAB_lengthMG = Mainform.MakeInt16(data, (32 + Me.mypos * 40))
         Me.valDMXOutMBB_lengthMG = Mainform.MakeInt16(data, (34 + Me.mypos * 40))
         Me.valDMXOutMBSL_lengthMG = Mainform.MakeInt16(data, (36 + Me.mypos * 40))

         'DMX In 
         Me.valDMXInConfig = data((46 + Me.mypos * 40)) And 7
         Me.valRDMIn_Enable = (data((46 + Me.mypos * 40)) And 128) >> 7
         ' Offsets 47 to 54 follow: the timeout byte, then the two-byte subnet at 48, line at 50
         ' and priority at 52, then the mode byte at 54, which is the highest index read for this
         ' port.
         Me.valDMXInTimeout = data((47 + Me.mypos * 40))
         Me.valDMXInTX_Subnet = Mainform.MakeInt16(data, (48 + Me.mypos * 40))
         Me.valDMXInTX_Ethline = Mainform.MakeInt16(data, (50 + Me.mypos * 40))                                               'Ethernet Linie
         Me.valDMXInTX_Priority = Mainform.MakeInt16(data, (52 + Me.mypos * 40))
         Me.valDMXInMode = data((54 + Me.mypos * 40))                                                                         'Betriebsmodus
         ' A transmit line of 0 forces IN mode off whatever byte 54 held, so a stored mode never
         ' outlives a disabled transmit line.
         If Me.valDMXInTX_Ethline = 0 Then
            Me.valDMXInMode = off_buffer_direct.off
         Else
         End If

         ' Mapping from the (IN, OUT) codes: IN 1 is physIN whatever OUT is, (0,1) is physOUT,
         ' (0,2) is virtOUT, and every other pair, including codes above 2, is not_available. The
         ' DMXConfig getter uses its own table and overwrites these cached values on its next
         ' read.
         If (Me.valDMXInConfig = 0) And (Me.valDMXOutConfig = 0) Then
            Me.valDmxConfig = DMX_Config.not_available
            Me.valDmxConfig_en = DMX_Config_en.not_available
         ElseIf (Me.valDMXInConfig = 0) And (Me.valDMXOutConfig = 1) Then
            Me.valDmxConfig = DMX_Config.physOUT
            Me.valDmxConfig_en = DMX_Config_en.physOUT

         ElseIf (Me.valDMXInConfig = 0) And (Me.valDMXOutConfig = 2) Then
            Me.valDmxConfig = DMX_Config.virtOUT
            Me.valDmxConfig_en = DMX_Config_en.virtOUT

         ElseIf (Me.valDMXInConfig = 1) And (Me.valDMXOutConfig = 0) Then
            Me.valDmxConfig = DMX_Config.physIN
            Me.valDmxConfig_en = DMX_Config_en.physIN
         ElseIf (Me.valDMXInConfig = 1) And (Me.valDMXOutConfig = 1) Then
            Me.valDmxConfig = DMX_Config.physIN
            Me.valDmxConfig_en = DMX_Config_en.physIN
         ElseIf (Me.valDMXInConfig = 1) And (Me.valDMXOutConfig = 2) Then
            Me.valDmxConfig = DMX_Config.physIN
            Me.valDmxConfig_en = DMX_Config_en.physIN
         Else
            Me.valDmxConfig = DMX_Config.not_available
            Me.valDmxConfig_en = DMX_Config_en.not_available
         End If
      End Sub

      Public strNoMergemode As String = "Kein MergeMode verfuegbar"
      Public strNoMergemode_en As String = "no MergeMode available"
      Public strNoParameter As String = "Parameter nicht verfuegbar"
      Public strNoParameter_en As String = "Parameter not available"

      'Konstruktor 3                                                     '
      Public Sub New(ByVal prot1() As LSSMPRMPort, ByVal pos As Int16, ByVal _oem As OEM)
         ' Converts one entry of the older port array. prot1 must have an element at pos, or the
         ' first read throws IndexOutOfRangeException. The old RX settings become the OUT subnet
         ' and universe, and the old TX settings become the IN transmit fields.
         Me.mypos = pos           'übergeben der Position
         Me.valnumber = pos       'Zuweisung der Nummer
         ' _oem arrives already typed as OEM here, unlike the Int32 taken by constructor 1.
         Me.valOem = _oem

         ' The old single Config is split into OUT and IN codes. The literal case 2 gives IN code
         ' 2, which the DMXConfig getter reports as not_available. Unknown old values give 0 and
         ' 0.
         Select Case prot1(Me.mypos).Config
            Case DMX_Config.physIN
               Me.valDMXOutConfig = 0
               Me.valDMXInConfig = 1
            Case 2
               Me.valDMXOutConfig = 0
               Me.valDMXInConfig = 2
            Case DMX_Config.physOUT : Me.valDMXOutConfig = 1 : Me.valDMXInConfig = 0
            Case DMX_Config.virtOUT : Me.valDMXOutConfig = 2 : Me.valDMXInConfig = 0
            Case Else : Me.valDMXInConfig = 0 : Me.valDMXOutConfig = 0
         End Select
         ' The RDM OUT and discovery flags carry over from the old entry. RDM IN has no old
         ' counterpart and starts off further down.
         Me.valRDMOut_Enable = prot1(Me.mypos).RDM_Enable
         Me.valRDM_Discovery_Enable = prot1(Me.mypos).RDM_Discovery_Enable                                    'RDM discovery enable
         ' The old entry has one DMXTimeout, and it becomes the OUT timeout.
         Me.valDMXOutTimeout = prot1(Me.mypos).DMXTimeout
         Me.valDMXOutSubnet = prot1(Me.mypos).RX_Subnet
         Me.valDMXOutUniverse = prot1(Me.mypos).RX_Ethline                  'DMX-Out Unversum                        
         ' The old merge mode is copied into both the RM and the MG field, as the stream
         ' constructor also does.
         Me.valDMXOutMergemodeRM = prot1(Me.mypos).Mergemode
         Me.valDMXOutMergemodeMG = prot1(Me.mypos).Mergemode
         ' OUT mode is not carried over and always starts off.
         Me.valDMXOutMode = off_hold_backup.off                                                               'Betriebsmodus          
         ' The start code and packet length are copied as they are.
         Me.valDMXOutStartcode = prot1(Me.mypos).Startcode
         Me.valDMXOutProt_len = prot1(Me.mypos).Prot_len
         ' Each RM timing is rebuilt from the old length and its multiplier. The same old length
         ' is also copied unscaled into the matching MG field.
         Me.valDMXOutBreak_lengthRM = New TimeUnitConfig2(prot1(Me.mypos).Break_length.Value, prot1(Me.mypos).Break_mult)
         Me.valDMXOutMAB_lengthRM = New TimeUnitConfig2(prot1(Me.mypos).MAB_length.Value, prot1(Me.mypos).MAB_mult)
         Me.valDMXOutMBB_lengthRM = New TimeUnitConfig2(prot1(Me.mypos).MBB_length.Value, prot1(Me.mypos).MBB_mult)
         Me.valDMXOutMBSL_lengthRM = New TimeUnitConfig2(prot1(Me.mypos).MBSL_length.Value, prot1(Me.mypos).MBSL_mult)
         ' The multipliers are also kept in their own fields, so Break_mult and the others start
         ' equal to the values given to the TimeUnitConfig2 objects above.
         Me.valBreak_mult = prot1(Me.mypos).Break_mult
         Me.valMAB_mult = prot1(Me.mypos).MAB_mult
         Me.valMBB_mult = prot1(Me.mypos).MBB_mult
         Me.valMBSL_mult = prot1(Me.mypos).MBSL_mult
         Me.valDMXOutBreak_lengthMG = prot1(Me.mypos).Break_length.Value
         Me.valDMXOutMAB_lengthMG = prot1(Me.mypos).MAB_length.Value
         Me.valDMXOutMBB_lengthMG = prot1(Me.mypos).MBB_length.Value
         Me.valDMXOutMBSL_lengthMG = prot1(Me.mypos).MBSL_length.Value

         'DMX In 
         Me.valRDMIn_Enable = onoff.off                   'immer aus
         ' IN timeout is not carried over. 1 is the lowest value the IN timeout descriptor
         ' accepts.
         Me.valDMXInTimeout = 1
         Me.valDMXInTX_Subnet = prot1(Me.mypos).TX_Subnet
         Me.valDMXInTX_Ethline = prot1(Me.mypos).TX_Ethline          'Ethernet Linie
         Me.valDMXInTX_Priority = prot1(Me.mypos).TX_Priority
         Me.valDMXInMode = off_buffer_direct.off

         ' IN mode follows the transmit line: 0 means off, any other value means direct. This
         ' overrides the off set just above.
         If Me.valDMXInTX_Ethline = 0 Then
            Me.valDMXInMode = off_buffer_direct.off
         Else : Me.valDMXInMode = off_buffer_direct.direct
         End If
      End Sub


#End Region


#Region "Properties"

      ''' <summary>
      ''' Kept as text. GetProperties compares Val(Revision) with 4, so "4" and " 4" match, while
      ''' empty or non-numeric text reads as 0 and gets the RM fields.
      ''' </summary>
      Public Property Revision() As String
         Get
            Return Me.valRevision
         End Get
         Set(ByVal value As String)
            Me.valRevision = value
         End Set
      End Property

      ''' <summary>
      ''' No constructor sets this, so it stays 0 until assigned, and GetProperties shows the
      ''' protocol 0 descriptors.
      ''' </summary>
      Public Property NWProt() As Byte
         Get
            Return Me.valNWprot
         End Get
         Set(ByVal value As Byte)
            Me.valNWprot = value
         End Set
      End Property

      Public Property NWProt_Send() As Byte
         Get
            Return Me.valNWprot_send
         End Get
         Set(ByVal value As Byte)
            Me.valNWprot_send = value
         End Set
      End Property

      ''' <summary>
      ''' Int32 property over an Int16 field, so only values in the Int16 range can be stored.
      ''' </summary>
      Public Property Number() As Int32
         Get
            Return Me.valnumber
         End Get
         Set(ByVal value As Int32)
            Me.valnumber = value
         End Set
      End Property

      ''' <summary>
      ''' The grid lists this only for physIN ports, as the last row.
      ''' </summary>
      Public Property RDMIn_Enable() As onoff        'Parameter27
         Get
            Return Me.valRDMIn_Enable
         End Get
         Set(ByVal value As onoff)
            Me.valRDMIn_Enable = value
         End Set
      End Property

      ''' <summary>
      ''' The grid lists this for physOUT ports. Its descriptor carries RefreshProperties.All, so
      ''' switching it to _on makes the discovery row appear on the next refresh.
      ''' </summary>
      Public Property RDMOut_Enable() As onoff        'Parameter27
         Get
            Return Me.valRDMOut_Enable
         End Get
         Set(ByVal value As onoff)
            Me.valRDMOut_Enable = value
         End Set
      End Property

      ''' <summary>
      ''' Kept when RDM OUT is switched off. The row only disappears, and the stored value shows
      ''' again once RDM OUT returns to _on.
      ''' </summary>
      Public Property RDM_Discovery_Enable() As onoff
         Get
            Return Me.valRDM_Discovery_Enable
         End Get
         Set(ByVal value As onoff)
            Me.valRDM_Discovery_Enable = value
         End Set
      End Property


#Region "DMX Config"
      ''' <summary>
      ''' The getter recomputes the config from the (OUT, IN) codes on every read and overwrites
      ''' both cached fields, so ToString shows whatever the last read or write left. Only (1,0)
      ''' gives physOUT, and only (0,1) and (2,1) give physIN. Every other pair reads as
      ''' not_available, including (2,0) and any IN code of 2.
      ''' </summary>
      <DefaultValue(0)> _
    Public Property DMXConfig() As DMX_Config                                             'Config
         Get
            If (Me.valDMXOutConfig = 0) And (Me.valDMXInConfig = 0) Then
               Me.valDmxConfig = DMX_Config.not_available
               Me.valDmxConfig_en = DMX_Config_en.not_available

            ElseIf (Me.valDMXOutConfig = 1) And (Me.valDMXInConfig = 0) Then
               Me.valDmxConfig = DMX_Config.physOUT
               Me.valDmxConfig_en = DMX_Config_en.physOUT

            ElseIf (Me.valDMXOutConfig = 2) And (Me.valDMXInConfig = 0) Then
               Me.valDmxConfig = DMX_Config.not_available
               Me.valDmxConfig_en = DMX_Config_en.not_available

            ElseIf (Me.valDMXOutConfig = 0) And (Me.valDMXInConfig = 1) Then
               Me.valDmxConfig = DMX_Config.physIN
               Me.valDmxConfig_en = DMX_Config_en.physIN

            ElseIf (Me.valDMXOutConfig = 1) And (Me.valDMXInConfig = 1) Then
               Me.valDmxConfig = DMX_Config.not_available
               Me.valDmxConfig_en = DMX_Config_en.not_available

            ElseIf (Me.valDMXOutConfig = 2) And (Me.valDMXInConfig = 1) Then
               Me.valDmxConfig = DMX_Config.physIN
               Me.valDmxConfig_en = DMX_Config_en.physIN

            ElseIf (Me.valDMXOutConfig = 0) And (Me.valDMXInConfig = 2) Then
               Me.valDmxConfig = DMX_Config.not_available
               Me.valDmxConfig_en = DMX_Config_en.not_available

            ElseIf (Me.valDMXOutConfig = 1) And (Me.valDMXInConfig = 2) Then
               Me.valDmxConfig = DMX_Config.not_available
               Me.valDmxConfig_en = DMX_Config_en.not_available

            ElseIf (Me.valDMXOutConfig = 2) And (Me.valDMXInConfig = 2) Then
               Me.valDmxConfig = DMX_Config.not_available
               Me.valDmxConfig_en = DMX_Config_en.not_available

            Else
               Me.valDmxConfig = DMX_Config.not_available
               Me.valDmxConfig_en = DMX_Config_en.not_available
            End If

            ' Returns the field that the table has just written, so the result always follows the
            ' current codes and never an older cached value.
            Return Me.valDmxConfig
         End Get
         Set(ByVal value As DMX_Config)
            ' The setter writes codes that the getter reads back as the same value: physOUT
            ' becomes OUT 1, IN 0, and physIN becomes OUT 2, IN 1. Any other value, virtOUT
            ' included, clears both codes, so it reads back as not_available. valDmxConfig_en is
            ' left as it was until the next Get of either config property.
            Me.valDmxConfig = value

            If Me.valDmxConfig = DMX_Config.not_available Then
               Me.valDMXInConfig = 0
               Me.valDMXOutConfig = 0
            ElseIf Me.valDmxConfig = DMX_Config.physOUT Then
               Me.valDMXInConfig = 0
               Me.valDMXOutConfig = 1
            ElseIf Me.valDmxConfig = DMX_Config.physIN Then
               Me.valDMXInConfig = 1
               ' The pair written here is (OUT 2, IN 1), the same pair constructor 1 writes for
               ' positions 6 and 7. Constructor 3 writes (OUT 0, IN 1) for an old physIN entry,
               ' and both pairs read back as physIN.
               Me.valDMXOutConfig = 2
            Else
               Me.valDMXInConfig = 0
               Me.valDMXOutConfig = 0
            End If
         End Set
      End Property

      ''' <summary>
      ''' Same recomputation as DMXConfig, but it returns the English enum. The two tables must stay
      ''' identical, or the German and English grids would show different configs for the same port.
      ''' </summary>
      <DefaultValue(0)> _
      Public Property DMXConfig_en() As DMX_Config_en                                             'Config
         Get
            If (Me.valDMXOutConfig = 0) And (Me.valDMXInConfig = 0) Then
               Me.valDmxConfig = DMX_Config.not_available
               Me.valDmxConfig_en = DMX_Config_en.not_available

            ElseIf (Me.valDMXOutConfig = 1) And (Me.valDMXInConfig = 0) Then
               Me.valDmxConfig = DMX_Config.physOUT
               Me.valDmxConfig_en = DMX_Config_en.physOUT


            ElseIf (Me.valDMXOutConfig = 2) And (Me.valDMXInConfig = 0) Then
               Me.valDmxConfig = DMX_Config.not_available
               Me.valDmxConfig_en = DMX_Config_en.not_available

            ElseIf (Me.valDMXOutConfig = 0) And (Me.valDMXInConfig = 1) Then
               Me.valDmxConfig = DMX_Config.physIN
               Me.valDmxConfig_en = DMX_Config_en.physIN

            ElseIf (Me.valDMXOutConfig = 1) And (Me.valDMXInConfig = 1) Then
               Me.valDmxConfig = DMX_Config.not_available
               Me.valDmxConfig_en = DMX_Config_en.not_available

            ElseIf (Me.valDMXOutConfig = 2) And (Me.valDMXInConfig = 1) Then
               Me.valDmxConfig = DMX_Config.physIN
               Me.valDmxConfig_en = DMX_Config_en.physIN


            ElseIf (Me.valDMXOutConfig = 0) And (Me.valDMXInConfig = 2) Then
               Me.valDmxConfig = DMX_Config.not_available
               Me.valDmxConfig_en = DMX_Config_en.not_available

            ElseIf (Me.valDMXOutConfig = 1) And (Me.valDMXInConfig = 2) Then
               Me.valDmxConfig = DMX_Config.not_available
               Me.valDmxConfig_en = DMX_Config_en.not_available

            ElseIf (Me.valDMXOutConfig = 2) And (Me.valDMXInConfig = 2) Then
               Me.valDmxConfig = DMX_Config.not_available
               Me.valDmxConfig_en = DMX_Config_en.not_available

            Else
               Me.valDmxConfig = DMX_Config.not_available
               Me.valDmxConfig_en = DMX_Config_en.not_available


            End If
            ' Both cached fields were just rewritten from the same table branch, so this English
            ' result and DMXConfig always agree for the same codes.
            Return Me.valDmxConfig_en
         End Get
         Set(ByVal value As DMX_Config_en)
            ' The English enum value is stored into the DMX_Config field by its number. Both enums
            ' must keep the same numbers for not_available, physOUT and physIN for this mapping to
            ' hold.
            Me.valDmxConfig = value

            If Me.valDmxConfig = DMX_Config.not_available Then
               Me.valDMXInConfig = 0
               Me.valDMXOutConfig = 0
            ElseIf Me.valDmxConfig = DMX_Config.physOUT Then
               Me.valDMXInConfig = 0
               Me.valDMXOutConfig = 1
            ElseIf Me.valDmxConfig = DMX_Config.physIN Then
               Me.valDMXInConfig = 1
               Me.valDMXOutConfig = 2
            Else
               Me.valDMXInConfig = 0
               Me.valDMXOutConfig = 0
            End If
         End Set
      End Property
#End Region

#Region "DMX Out"

      ''' <summary>
      ''' No range check here. Descriptor_DMXOut_Timeout rejects anything outside 0..10 before it
      ''' calls this setter.
      ''' </summary>
      Public Property DMXOutTimeout() As Byte        'Parameter27
         Get
            Return Me.valDMXOutTimeout
         End Get
         Set(ByVal value As Byte)
            Me.valDMXOutTimeout = value
         End Set
      End Property

      ''' <summary>
      ''' This one field sits behind three grid rows with different limits. A protocol change does
      ''' not clamp a value stored under a wider range: for example, a session of 20 stays 20 when
      ''' protocol 1 shows the 0..9 subnet row.
      ''' </summary>
      <DefaultValue(0)> _
      Public Property DMXOutSubnet() As Integer        'Parameter27
         Get
            Return Me.valDMXOutSubnet
         End Get
         Set(ByVal value As Integer)
            Me.valDMXOutSubnet = value
         End Set
      End Property

      ''' <summary>
      ''' Negative values are clamped to 0 instead of rejected. 0 is what the merge mode setters
      ''' store when no Ethernet input is selected. Protocol-specific upper limits are enforced only
      ''' by the grid descriptors, not here.
      ''' </summary>
      <DefaultValue(0)> _
      Public Property DMXOutUniverse() As Integer        'Parameter27
         Get
            ' Returns the stored number even when it exceeds the current protocol's limit. For
            ' example, 200 entered under protocol 0 is still 200 after NWProt becomes 1, whose
            ' universe descriptor accepts only 1..12 for new input.
            Return Me.valDMXOutUniverse
         End Get
         Set(ByVal value As Integer)
            If value < 0 Then
               Me.valDMXOutUniverse = 0
            Else
               Me.valDMXOutUniverse = value
            End If
         End Set
      End Property

      ''' <summary>
      ''' Changing the merge mode also changes the universe, so editing this property can clear a
      ''' universe the user entered.
      ''' </summary>
      Public Property DMXOutMergemodeRM() As merge_Mode_RM                                           'Merge mode            
         Get
            Return Me.valDMXOutMergemodeRM
         End Get
         Set(ByVal value As merge_Mode_RM)
            ' If none of Eth0, Eth1 or Eth2 is selected, the universe is forced to 0; otherwise a
            ' universe of 0 is raised to 1. The universe is adjusted before the mode is stored. A
            ' cleared universe is not remembered, so switching the Ethernet inputs off and on
            ' again leaves universe 1, not the earlier number.
            If (value And (merge_Mode_RM.Eth0 Or merge_Mode_RM.Eth1 Or merge_Mode_RM.Eth2)) = 0 Then
               Me.DMXOutUniverse = 0
            Else
               ' Example: with universe 5 and a new mode that includes Eth1, the universe stays 5.
               ' With universe 0, the DMXOutUniverse setter raises it to 1.
               If Me.DMXOutUniverse = 0 Then Me.DMXOutUniverse = 1
            End If
            Me.valDMXOutMergemodeRM = value
         End Set
      End Property

      ''' <summary>
      ''' Shown instead of DMXOutMergemodeRM when Val(Revision) is 4. GetProperties shows transmit
      ''' rows for any nonzero mode, so a mode with only Eth3 clears the universe here but still
      ''' gets transmit rows.
      ''' </summary>
      Public Property DMXOutMergemodeMG() As merge_Mode_MG2
         Get
            Return Me.valDMXOutMergemodeMG
         End Get
         Set(ByVal value As merge_Mode_MG2)
            ' Same rule for the MG mode: Eth0, Eth1 and Eth2 count here. A mode with only
            ' Eth3 set sets the universe to 0.
            If (value And (merge_Mode_MG2.Eth0 Or merge_Mode_MG2.Eth1 Or merge_Mode_MG2.Eth2)) = 0 Then
               Me.DMXOutUniverse = 0
            Else
               If Me.DMXOutUniverse = 0 Then Me.DMXOutUniverse = 1
            End If
            Me.valDMXOutMergemodeMG = value
         End Set
      End Property

      ''' <summary>
      ''' No check. Both OUT mode descriptors pass the grid value straight through to this setter.
      ''' </summary>
      Public Property DMXOutMode() As off_hold_backup                                               'Betriebsmodus
         Get
            Return Me.valDMXOutMode
         End Get
         Set(ByVal value As off_hold_backup)
            Me.valDMXOutMode = value
         End Set
      End Property

      Public Property DMXOutStartcode() As Byte        'Parameter27
         Get
            Return Me.valDMXOutStartcode
         End Get
         Set(ByVal value As Byte)
            If value < 0 OrElse value > 255 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Startcode, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..255")
            Me.valDMXOutStartcode = value
         End Set
      End Property

      ''' <summary>
      ''' Grid edits arrive through Descriptor_DMXOutProt_len. For example, 513 or 1 throws and the
      ''' previous length stays in place.
      ''' </summary>
      Public Property DMXOutProt_len() As Integer        'Parameter27
         Get
            Return Me.valDMXOutProt_len
         End Get
         Set(ByVal value As Integer)
            ' The range is checked before storing, so a rejected length leaves the previous one in
            ' place.
            If value < 2 OrElse value > 512 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Prot_len, value, My.Resources.Strings.Str_Erlaubte_Werte & "2..512")
            Me.valDMXOutProt_len = value
         End Set
      End Property

      ''' <summary>
      ''' value.Value is read before anything is stored, so value must not be Nothing. A Value
      ''' outside 0..999 throws and keeps the previous object. The other three RM timings follow the
      ''' same rule.
      ''' </summary>
      Public Property DMXOutBreak_lengthRM() As TimeUnitConfig2                       '0...999 [µs]
         Get
            Return Me.valDMXOutBreak_lengthRM
         End Get
         Set(ByVal value As TimeUnitConfig2)
            If value.Value < 0 OrElse value.Value > 999 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Break_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..999")
            Me.valDMXOutBreak_lengthRM = value
         End Set
      End Property

      Public Property DMXOutMAB_lengthRM() As TimeUnitConfig2                            '0...999 [µs]
         Get
            Return Me.valDMXOutMAB_lengthRM
         End Get
         Set(ByVal value As TimeUnitConfig2)
            If value.Value < 0 OrElse value.Value > 999 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_MAB_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..999")
            Me.valDMXOutMAB_lengthRM = value
         End Set
      End Property

      Public Property DMXOutMBB_lengthRM() As TimeUnitConfig2                            '0...999 [µs]
         Get
            Return Me.valDMXOutMBB_lengthRM
         End Get
         Set(ByVal value As TimeUnitConfig2)
            If value.Value < 0 OrElse value.Value > 999 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_MBB_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..999")
            Me.valDMXOutMBB_lengthRM = value
         End Set
      End Property

      Public Property DMXOutMBSL_lengthRM() As TimeUnitConfig2                          '0...999 [µs]
         Get
            Return Me.valDMXOutMBSL_lengthRM
         End Get
         Set(ByVal value As TimeUnitConfig2)
            If value.Value < 0 OrElse value.Value > 999 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_MBSL_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..999")
            Me.valDMXOutMBSL_lengthRM = value
         End Set
      End Property

      ''' <summary>
      ''' Stored in 10 µs steps and shown in µs with a unit suffix; for example 20 is shown as "200
      ''' µs". The Get also caches that text, and the Set rolls back from it.
      ''' </summary>
      Public Property DMXOutBreak_lengthMG() As String                                 '90..42000[µs]
         Get
            Me.strDMXOutBreak_lengthMG = (Me.valDMXOutBreak_lengthMG * 10).ToString & " " & "µs"
            Return Me.strDMXOutBreak_lengthMG
         End Get
         Set(ByVal value As String)
            ' Captured before the field is overwritten, so the rollback below still has the text
            ' of the last displayed length.
            Dim OldValue As String = Me.strDMXOutBreak_lengthMG
            ' Val reads the leading number and ignores the rest, so "200 µs" and "200" both give
            ' 200, stored as 20. The division gives a Double that is rounded into the Integer
            ' field, so "95" becomes 9.5 and rounds to 10, while "85" rounds to 8. Text without
            ' leading digits gives 0.
            Me.valDMXOutBreak_lengthMG = Val(value) / 10
            ' Allowed are 9..4200 steps, i.e. 90..42000 µs. On failure the field is restored from
            ' the text the last Get cached, so "200 µs" gives back 20. The exception is thrown
            ' only after that, so the grid reports an error while the port keeps its old length.
            If Me.valDMXOutBreak_lengthMG < 9 OrElse Me.valDMXOutBreak_lengthMG > 4200 Then
               Me.strDMXOutBreak_lengthMG = OldValue
               Me.valDMXOutBreak_lengthMG = Val(OldValue) / 10
               Throw New ArgumentOutOfRangeException("DMXOut_Breaklen", value, My.Resources.Strings.Str_Erlaubte_Werte & "90..42000" & "µs")
            End If
         End Set
      End Property


      ''' <summary>
      ''' Same scheme as the break length, with a range of 1..4200 steps, which is 10..42000 µs. For
      ''' example, a stored 2 is shown as "20 µs".
      ''' </summary>
      Public Property DMXOutMAB_lengthMG() As String                                  '10..42000[µs]
         Get
            Me.strDMXOutMAB_lengthMG = (Me.valDMXOutMAB_lengthMG * 10).ToString & " " & "µs"
            Return Me.strDMXOutMAB_lengthMG
         End Get
         Set(ByVal value As String)
            Dim OldValue As String = Me.strDMXOutMAB_lengthMG
            ' Same parsing and rollback as the break length. The minimum here is 1 step (10 µs),
            ' so text without a leading number is rejected.
            Me.valDMXOutMAB_lengthMG = Val(value) / 10
            ' Example: "5" gives 0.5 steps, which VB rounds half to even to 0, so it is rejected.
            ' "15" gives 1.5, rounded to 2 and shown as "20 µs". "42005" gives 4200.5, rounded to
            ' 4200 and accepted.
            If Me.valDMXOutMAB_lengthMG < 1 OrElse Me.valDMXOutMAB_lengthMG > 4200 Then
               Me.strDMXOutMAB_lengthMG = OldValue
               Me.valDMXOutMAB_lengthMG = Val(OldValue) / 10
               Throw New ArgumentOutOfRangeException("DMXOut_MAB", value, My.Resources.Strings.Str_Erlaubte_Werte & "10..42000" & "µs")
            End If
         End Set
      End Property

      ''' <summary>
      ''' Same Val, rounding and rollback scheme with 0..4200 steps. For example, a stored 15 is
      ''' shown as "150 µs".
      ''' </summary>
      Public Property DMXOutMBB_lengthMG() As String                                  '0..42000[µs]
         Get
            Me.strDMXOutMBB_lengthMG = (Me.valDMXOutMBB_lengthMG * 10).ToString & " " & "µs"
            Return Me.strDMXOutMBB_lengthMG
         End Get
         Set(ByVal value As String)
            Dim OldValue As String = Me.strDMXOutMBB_lengthMG
            Me.valDMXOutMBB_lengthMG = Val(value) / 10
            ' MBB accepts 0 steps, so text without a leading number is stored as 0 µs instead of
            ' being rejected.
            If Me.valDMXOutMBB_lengthMG < 0 OrElse Me.valDMXOutMBB_lengthMG > 4200 Then
               Me.strDMXOutMBB_lengthMG = OldValue
               Me.valDMXOutMBB_lengthMG = Val(OldValue) / 10
               Throw New ArgumentOutOfRangeException("DMXOut_MBB", value, My.Resources.Strings.Str_Erlaubte_Werte & "0..42000" & "µs")
            End If
         End Set
      End Property

      ''' <summary>
      ''' Unlike the other MG lengths, this one is neither scaled nor given a unit. The field holds
      ''' the shown number directly, within 0..999.
      ''' </summary>
      Public Property DMXOutMBSL_lengthMG() As String                                           '0..999[µs]
         Get
            ' Plain number with no scaling and no unit, so a stored 250 is shown as "250".
            Me.strDMXOutMBSL_lengthMG = Me.valDMXOutMBSL_lengthMG.ToString
            Return Me.strDMXOutMBSL_lengthMG
         End Get
         Set(value As String)
            Dim OldValue As String = Me.strDMXOutMBSL_lengthMG
            ' No division here, so "250 µs" gives 250. A fraction is rounded half to even: "12.5"
            ' is stored as 12 and "13.5" as 14.
            Me.valDMXOutMBSL_lengthMG = Val(value)
            ' Allowed range is 0..999. For example, "1000" is rejected and the field goes back to
            ' Val of the last displayed text.
            If Me.valDMXOutMBSL_lengthMG < 0 OrElse Me.valDMXOutMBSL_lengthMG > 999 Then
               Me.strDMXOutMBSL_lengthMG = OldValue
               Me.valDMXOutMBSL_lengthMG = Val(OldValue)
               Throw New ArgumentOutOfRangeException("DMXOut_MBSL", value, My.Resources.Strings.Str_Erlaubte_Werte & "0..999")
            End If
         End Set
      End Property

      ''' <summary>
      ''' Integer property over a Byte field, so only 0..255 fit. Constructor 1 sets 3 on the
      ''' revision 4 board of that OEM and 0 elsewhere.
      ''' </summary>
      Public Property Break_mult() As Integer
         Get
            Return Me.valBreak_mult
         End Get
         Set(value As Integer)
            Me.valBreak_mult = value
         End Set
      End Property

      ''' <summary>
      ''' Backed by a Byte like Break_mult. Constructor 3 copies the old MAB_mult both here and into
      ''' the MAB timing object, so the two start equal.
      ''' </summary>
      Public Property MAB_mult() As Integer
         Get
            Return Me.valMAB_mult
         End Get
         Set(value As Integer)
            Me.valMAB_mult = value
         End Set
      End Property

      ''' <summary>
      ''' Constructor 1 sets this to 3 only on the revision 4 OEM branch, the same as Break_mult and
      ''' MAB_mult.
      ''' </summary>
      Public Property MBB_mult() As Integer
         Get
            Return Me.valMBB_mult
         End Get
         Set(value As Integer)
            Me.valMBB_mult = value
         End Set
      End Property

      ''' <summary>
      ''' The one multiplier that constructor 1 sets to 0 in both revision 4 branches.
      ''' </summary>
      Public Property MBSL_mult() As Integer
         Get
            Return Me.valMBSL_mult
         End Get
         Set(value As Integer)
            Me.valMBSL_mult = value
         End Set
      End Property

#End Region

#Region "DMX In"

      ''' <summary>
      ''' No range check here. Descriptor_DMXInTimeout accepts 1..10 and is listed only for physIN
      ''' ports.
      ''' </summary>
      Public Property DMXInTimeout() As Byte        'Parameter27
         Get
            Return Me.valDMXInTimeout
         End Get
         Set(ByVal value As Byte)
            Me.valDMXInTimeout = value
         End Set
      End Property

      ''' <summary>
      ''' Shared by Descriptor_DMXInTX_Subnet_Art (0..15), Descriptor_DMXInTX_Subnet_AVAB (0..9) and
      ''' Descriptor_DMXInTX_Session_GMA (0..31). A value stored under one limit is kept when the
      ''' protocol code changes.
      ''' </summary>
      <DefaultValue(0)> _
      Public Property DMXInTX_Subnet() As Integer        'Parameter27
         Get
            Return Me.valDMXInTX_Subnet
         End Get
         Set(ByVal value As Integer)
            Me.valDMXInTX_Subnet = value
         End Set
      End Property

      ''' <summary>
      ''' Negative values are clamped to 0. 0 means no transmit line: both stream and old-format
      ''' constructors then set IN mode off, but this setter leaves the mode as it is.
      ''' </summary>
      <DefaultValue(0)> _
      Public Property DMXInTX_Ethline() As Integer        'Parameter27
         Get
            Return Me.valDMXInTX_Ethline
         End Get
         Set(ByVal value As Integer)
            If value < 0 Then
               Me.valDMXInTX_Ethline = 0
            Else
               Me.valDMXInTX_Ethline = value
            End If
         End Set
      End Property

      ''' <summary>
      ''' No range check here. The priority descriptor limits grid input to 0..200.
      ''' </summary>
      <DefaultValue(0)> _
      Public Property DMXInTX_Priority() As Integer        'Parameter27
         Get
            Return Me.valDMXInTX_Priority
         End Get
         Set(ByVal value As Integer)
            Me.valDMXInTX_Priority = value
         End Set
      End Property

      ''' <summary>
      ''' Plain store. Changing the mode does not touch DMXInTX_Ethline, and changing the line does
      ''' not touch the mode. Only the stream and old-format constructors tie the two together.
      ''' </summary>
      Public Property DMXInMode() As off_buffer_direct
         Get
            Return Me.valDMXInMode
         End Get
         Set(ByVal value As off_buffer_direct)
            Me.valDMXInMode = value
         End Set
      End Property

#End Region

#End Region

#Region "ToString überschrieben"
      ''' <summary>
      ''' The text depends on the language setting at call time and on the cached config fields, not
      ''' directly on the OUT and IN codes. physIN is described as physical IN with virtual OUT.
      ''' Anything else but physOUT, including virtOUT, is shown as not available.
      ''' </summary>
      Public Overrides Function ToString() As String
         ' Every branch below overwrites this, so the empty start value is never returned.
         Dim st As String = String.Empty

         ' The language setting is read on every call, so the same port switches its text after
         ' the setting changes, without being rebuilt.
         If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
            ' The German branch reads valDmxConfig, and the English branch reads valDmxConfig_en,
            ' which neither config setter updates. Until a config getter runs, the English text
            ' can still describe the previous config.
            If Me.valDmxConfig = Protocol.DMX_Config.physIN Then
               st = "Physikalischer IN, virtueller OUT"
            ElseIf Me.valDmxConfig = Protocol.DMX_Config.physOUT Then
               st = "Physikalischer OUT"
            Else
               st = "nicht verfuegbar"
            End If
         Else
            If Me.valDmxConfig_en = Protocol.DMX_Config_en.physIN Then
               st = "physical IN, virtual OUT"
            ElseIf Me.valDmxConfig_en = Protocol.DMX_Config_en.physOUT Then
               st = "physical OUT"
            Else
               st = "not available"
            End If
         End If
         Return st

      End Function

#End Region

#Region "ICustomTypeDescriptor"

      ''' <summary>
      ''' These members delegate to TypeDescriptor with noCustomTypeDesc set to True, so the class
      ''' metadata is used instead of calling back into this descriptor and recursing.
      ''' </summary>
      Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
         Return TypeDescriptor.GetAttributes(Me, True)
      End Function

      Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
         Return TypeDescriptor.GetClassName(Me, True)
      End Function

      Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
         Return TypeDescriptor.GetComponentName(Me, True)
      End Function

      ''' <summary>
      ''' Resolves to the converter named in the class's TypeConverter attribute,
      ''' VTPropertyTypeConverter.
      ''' </summary>
      Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
         Return TypeDescriptor.GetConverter(Me, True)
      End Function

      Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
         Return TypeDescriptor.GetDefaultEvent(Me, True)
      End Function

      Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
         Return TypeDescriptor.GetDefaultProperty(Me, True)
      End Function

      Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
         Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
      End Function

      Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
         Return TypeDescriptor.GetEvents(Me, True)
      End Function

      Public Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
         Return TypeDescriptor.GetEvents(Me, attributes, True)
      End Function

      ''' <summary>
      ''' The attribute filter is ignored. The overload below always returns the full set for the
      ''' current state.
      ''' </summary>
      Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
         Return GetProperties(Nothing)
      End Function

      ''' <summary>
      ''' Rebuilds the grid's field list from the current state on every call. The config selector
      ''' always comes first, in the enum for the current language. Only physOUT and physIN ports
      ''' get more fields; a not_available port shows the selector alone. The descriptors carry
      ''' RefreshProperties.All, so changing config, merge mode or RDM enable makes the grid ask
      ''' again and the list follows.
      ''' </summary>
      Public Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
         ' Example: Revision "4", physOUT, MG mode with only Eth0, NWProt 4 and RDM OUT off give
         ' twelve rows: selector, OUT timeout, IN mode, MG merge mode, the _sACN receive universe,
         ' the _sACN transmit line, priority, packet length, break, MAB, MBSL and RDM enable.
         Dim props As New PropertyDescriptorCollection(Nothing)

         ' Both selector descriptors use the same resource name and description. They differ only
         ' in the enum they expose and the config property they use.
         If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
            props.Add(New Descriptor_DMX_Config())
         Else
            props.Add(New Descriptor_DMX_Config_en())
         End If

         ' Select Case True takes the first branch whose condition is True. Reading DMXConfig here
         ' also refreshes the cached config fields.
         Select Case True
            ' Each Case test calls the DMXConfig getter, so a port that is not physOUT is
            ' evaluated twice. Both reads rebuild the cached fields from the same codes and agree.
            Case Me.DMXConfig = DMX_Config.physOUT
               ' physOUT shows the OUT timeout and the IN mode, but not the IN timeout, which only
               ' physIN lists.
               props.Add(New Descriptor_DMXOut_Timeout())
               props.Add(New Descriptor_DMXIn_Mode())
               ' Revision 4 boards use the MG merge mode and MG timing fields. Every other
               ' revision uses the RM fields, including text that Val reads as 0.
               If Val(Me.Revision) = 4 Then
                  ' The MG and RM merge rows share one resource name, so the grid label is the
                  ' same on both board kinds. Only the enum type behind the row differs.
                  props.Add(New Descriptor_DMXOutMergemodeMG())
               Else
                  props.Add(New Descriptor_DMXOutMergemodeRM())
               End If

               If Val(Me.Revision) = 4 Then
                  ' Receive universe fields appear only if the merge mode selects Eth0, Eth1 or
                  ' Eth2. The network protocol code then picks the universe descriptor and its
                  ' limits. Codes 5 and 6 add the same session and universe pair, and any code
                  ' outside 0..6 adds nothing.
                  If (Me.DMXOutMergemodeMG And merge_Mode_MG2.Eth0) = merge_Mode_MG2.Eth0 Or (Me.DMXOutMergemodeMG And merge_Mode_MG2.Eth1) = merge_Mode_MG2.Eth1 Or (Me.DMXOutMergemodeMG And merge_Mode_MG2.Eth2) = merge_Mode_MG2.Eth2 Then
                     ' Reads the field directly, so a protocol code set through NWProt takes
                     ' effect on the next refresh of the grid.
                     Select Case Me.valNWprot
                        Case 0
                           ' Because this list has no subnet row, a physOUT port on protocol 0
                           ' keeps whatever subnet is stored, and the grid offers no row to edit
                           ' it.
                           props.Add(New Descriptor_DMXOutUniverse())
                        Case 1
                           ' Codes 1 and 2 share the 0..9 subnet row. They differ only in the
                           ' universe limit: 1..12 for code 1 and 1..32 for code 2.
                           props.Add(New Descriptor_DMXOutSubnet_AVAB())
                           props.Add(New Descriptor_DMXOutUniverse_AVABIPX())
                        Case 2
                           props.Add(New Descriptor_DMXOutSubnet_AVAB())
                           props.Add(New Descriptor_DMXOutUniverse_AVABUDP())
                        Case 3
                           props.Add(New Descriptor_DMXOutUniverse_Shownet())
                        Case 4
                           props.Add(New Descriptor_DMXOutUniverse_sACN())
                        Case 5
                           props.Add(New Descriptor_DMXOutSession_GMA())
                           props.Add(New Descriptor_DMXOutUniverse_GMA())
                        Case 6
                           props.Add(New Descriptor_DMXOutSession_GMA())
                           props.Add(New Descriptor_DMXOutUniverse_GMA())
                     End Select
                  End If
               Else
                  ' RM twin of the test above. It applies to DMXOutMergemodeRM whenever
                  ' Val(Revision) is not 4.
                  If (Me.DMXOutMergemodeRM And merge_Mode_RM.Eth0) = merge_Mode_RM.Eth0 Or (Me.DMXOutMergemodeRM And merge_Mode_RM.Eth1) = merge_Mode_RM.Eth1 Or (Me.DMXOutMergemodeRM And merge_Mode_RM.Eth2) = merge_Mode_RM.Eth2 Then
                     Select Case Me.valNWprot
                        Case 0
                           props.Add(New Descriptor_DMXOutUniverse())
                        Case 1
                           props.Add(New Descriptor_DMXOutSubnet_AVAB())
                           props.Add(New Descriptor_DMXOutUniverse_AVABIPX())
                        Case 2
                           props.Add(New Descriptor_DMXOutSubnet_AVAB())
                           props.Add(New Descriptor_DMXOutUniverse_AVABUDP())
                        Case 3
                           props.Add(New Descriptor_DMXOutUniverse_Shownet())
                        Case 4
                           props.Add(New Descriptor_DMXOutUniverse_sACN())
                        Case 5
                           props.Add(New Descriptor_DMXOutSession_GMA())
                           props.Add(New Descriptor_DMXOutUniverse_GMA())
                        Case 6
                           props.Add(New Descriptor_DMXOutSession_GMA())
                           props.Add(New Descriptor_DMXOutUniverse_GMA())
                     End Select
                  End If
               End If

               If Val(Me.Revision) = 4 Then
                  ' Transmit fields appear whenever any merge mode bit is set. For a physOUT port,
                  ' protocol 0 shows only the transmit universe, without the subnet that a physIN
                  ' port also gets.
                  If Me.DMXOutMergemodeMG <> 0 Then
                     ' Example: protocol 1 adds three rows here, namely the 0..9 subnet, the 0..12
                     ' transmit line and priority. Codes 5 and 6 add two rows, session and line.
                     Select Case Me.valNWprot
                        Case 0
                           props.Add(New Descriptor_DMXInTX_Ethline_Art())
                        Case 1
                           props.Add(New Descriptor_DMXInTX_Subnet_AVAB())
                           props.Add(New Descriptor_DMXInTX_Ethline_AVABIPX())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        Case 2
                           props.Add(New Descriptor_DMXInTX_Subnet_AVAB())
                           props.Add(New Descriptor_DMXInTX_Ethline_AVABUDP())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        ' Case order does not matter here. Each Case compares valNWprot by value,
                        ' so 4 and 3 match whichever is listed first.
                        Case 4
                           props.Add(New Descriptor_DMXInTX_Ethline_sACN())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        Case 3
                           props.Add(New Descriptor_DMXInTX_Ethline_Shownet())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        Case 5
                           props.Add(New Descriptor_DMXInTX_Session_GMA())
                           props.Add(New Descriptor_DMXInTX_Ethline_GMA())
                        Case 6
                           props.Add(New Descriptor_DMXInTX_Session_GMA())
                           props.Add(New Descriptor_DMXInTX_Ethline_GMA())
                     End Select
                  End If
               Else
                  ' Any nonzero RM mode qualifies, including one without Eth0, Eth1 or Eth2. Such
                  ' a mode shows transmit rows but no receive universe.
                  If Me.DMXOutMergemodeRM <> 0 Then
                     Select Case Me.valNWprot
                        Case 0
                           props.Add(New Descriptor_DMXInTX_Ethline_Art())
                        Case 1
                           props.Add(New Descriptor_DMXInTX_Subnet_AVAB())
                           props.Add(New Descriptor_DMXInTX_Ethline_AVABIPX())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        Case 2
                           props.Add(New Descriptor_DMXInTX_Subnet_AVAB())
                           props.Add(New Descriptor_DMXInTX_Ethline_AVABUDP())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        Case 4
                           props.Add(New Descriptor_DMXInTX_Ethline_sACN())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        Case 3
                           props.Add(New Descriptor_DMXInTX_Ethline_Shownet())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        Case 5
                           props.Add(New Descriptor_DMXInTX_Session_GMA())
                           props.Add(New Descriptor_DMXInTX_Ethline_GMA())
                        Case 6
                           props.Add(New Descriptor_DMXInTX_Session_GMA())
                           props.Add(New Descriptor_DMXInTX_Ethline_GMA())
                     End Select
                  End If
               End If

               ' Timing and packet length fields are shown only for physOUT. The MG list has no
               ' MBB field, while the RM list has all four.
               props.Add(New Descriptor_DMXOutProt_len("1. DMX Port"))
               ' The MG and RM timing rows use the same resource names, so their labels look alike
               ' on both board kinds. Only the value type behind them differs: String for MG and
               ' TimeUnitConfig2 for RM.
               If Val(Me.Revision) = 4 Then
                  props.Add(New Descriptor_DMXOutBreak_lengthMG("1. DMX Port"))
                  props.Add(New Descriptor_DMXOutMAB_lengthMG("1. DMX Port"))
                  props.Add(New Descriptor_DMXOutMBSL_lengthMG("1. DMX Port"))
               Else
                  props.Add(New Descriptor_DMXOutBreak_lengthRM("1. DMX Port"))
                  props.Add(New Descriptor_DMXOutMAB_lengthRM("1. DMX Port"))
                  props.Add(New Descriptor_DMXOutMBB_lengthRM("1. DMX Port"))
                  props.Add(New Descriptor_DMXOutMBSL_lengthRM("1. DMX Port"))
               End If
               ' The RDM OUT row appears for every physOUT port, whatever the revision or
               ' protocol.
               props.Add(New Descriptor_RDMOut_Enable())
               ' RDM discovery is offered only while RDM OUT is on. The RDM descriptors refresh
               ' the grid, so it appears as soon as RDM is switched on.
               If Me.valRDMOut_Enable = onoff._on Then props.Add(New Descriptor_RDM_Discovery_Enable())

            ' physIN shows both timeouts and RDM IN, but no packet length, timing or RDM OUT
            ' fields. Protocol 0 adds the Art subnet descriptors on both the receive and transmit
            ' side, which physOUT leaves out.
            Case Me.DMXConfig = DMX_Config.physIN
               ' physIN lists both timeouts: first OUT with 0..10, then IN with 1..10.
               props.Add(New Descriptor_DMXOut_Timeout())
               props.Add(New Descriptor_DMXInTimeout())
               props.Add(New Descriptor_DMXIn_Mode())
               If Val(Me.Revision) = 4 Then
                  props.Add(New Descriptor_DMXOutMergemodeMG())
               Else
                  props.Add(New Descriptor_DMXOutMergemodeRM())
               End If

               If Val(Me.Revision) = 4 Then
                  If (Me.DMXOutMergemodeMG And merge_Mode_MG2.Eth0) = merge_Mode_MG2.Eth0 Or (Me.DMXOutMergemodeMG And merge_Mode_MG2.Eth1) = merge_Mode_MG2.Eth1 Or (Me.DMXOutMergemodeMG And merge_Mode_MG2.Eth2) = merge_Mode_MG2.Eth2 Then
                     Select Case Me.valNWprot
                        Case 0
                           ' Descriptor_DMXOutSubnet goes blank while the universe is 0. After a
                           ' merge mode change clears the universe, this row shows empty until a
                           ' universe is entered again.
                           props.Add(New Descriptor_DMXOutSubnet())
                           props.Add(New Descriptor_DMXOutUniverse())
                        Case 1
                           props.Add(New Descriptor_DMXOutSubnet_AVAB())
                           props.Add(New Descriptor_DMXOutUniverse_AVABIPX())
                        Case 2
                           props.Add(New Descriptor_DMXOutSubnet_AVAB())
                           props.Add(New Descriptor_DMXOutUniverse_AVABUDP())
                        Case 3
                           props.Add(New Descriptor_DMXOutUniverse_Shownet())
                        Case 4
                           props.Add(New Descriptor_DMXOutUniverse_sACN())
                        Case 5
                           props.Add(New Descriptor_DMXOutSession_GMA())
                           props.Add(New Descriptor_DMXOutUniverse_GMA())
                        Case 6
                           props.Add(New Descriptor_DMXOutSession_GMA())
                           props.Add(New Descriptor_DMXOutUniverse_GMA())
                     End Select
                  End If
               Else
                  If (Me.DMXOutMergemodeRM And merge_Mode_RM.Eth0) = merge_Mode_RM.Eth0 Or (Me.DMXOutMergemodeRM And merge_Mode_RM.Eth1) = merge_Mode_RM.Eth1 Or (Me.DMXOutMergemodeRM And merge_Mode_RM.Eth2) = merge_Mode_RM.Eth2 Then
                     Select Case Me.valNWprot
                        Case 0
                           props.Add(New Descriptor_DMXOutSubnet())
                           props.Add(New Descriptor_DMXOutUniverse())
                        Case 1
                           props.Add(New Descriptor_DMXOutSubnet_AVAB())
                           props.Add(New Descriptor_DMXOutUniverse_AVABIPX())
                        Case 2
                           props.Add(New Descriptor_DMXOutSubnet_AVAB())
                           props.Add(New Descriptor_DMXOutUniverse_AVABUDP())
                        Case 3
                           props.Add(New Descriptor_DMXOutUniverse_Shownet())
                        Case 4
                           props.Add(New Descriptor_DMXOutUniverse_sACN())
                        Case 5
                           props.Add(New Descriptor_DMXOutSession_GMA())
                           props.Add(New Descriptor_DMXOutUniverse_GMA())
                        Case 6
                           props.Add(New Descriptor_DMXOutSession_GMA())
                           props.Add(New Descriptor_DMXOutUniverse_GMA())
                     End Select
                  End If
               End If

               If Val(Me.Revision) = 4 Then
                  If Me.DMXOutMergemodeMG <> 0 Then
                     Select Case Me.valNWprot
                        Case 0
                           props.Add(New Descriptor_DMXInTX_Subnet_Art())
                           props.Add(New Descriptor_DMXInTX_Ethline_Art())
                        Case 1
                           props.Add(New Descriptor_DMXInTX_Subnet_AVAB())
                           props.Add(New Descriptor_DMXInTX_Ethline_AVABIPX())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        Case 2
                           props.Add(New Descriptor_DMXInTX_Subnet_AVAB())
                           props.Add(New Descriptor_DMXInTX_Ethline_AVABUDP())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        Case 4
                           props.Add(New Descriptor_DMXInTX_Ethline_sACN())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        Case 3
                           props.Add(New Descriptor_DMXInTX_Ethline_Shownet())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        Case 5
                           props.Add(New Descriptor_DMXInTX_Session_GMA())
                           props.Add(New Descriptor_DMXInTX_Ethline_GMA())
                        Case 6
                           props.Add(New Descriptor_DMXInTX_Session_GMA())
                           props.Add(New Descriptor_DMXInTX_Ethline_GMA())
                     End Select
                  End If
               Else
                  If Me.DMXOutMergemodeRM <> 0 Then
                     Select Case Me.valNWprot
                        Case 0
                           props.Add(New Descriptor_DMXInTX_Subnet_Art())
                           props.Add(New Descriptor_DMXInTX_Ethline_Art())
                        Case 1
                           props.Add(New Descriptor_DMXInTX_Subnet_AVAB())
                           props.Add(New Descriptor_DMXInTX_Ethline_AVABIPX())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        Case 2
                           props.Add(New Descriptor_DMXInTX_Subnet_AVAB())
                           props.Add(New Descriptor_DMXInTX_Ethline_AVABUDP())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        Case 4
                           props.Add(New Descriptor_DMXInTX_Ethline_sACN())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        Case 3
                           props.Add(New Descriptor_DMXInTX_Ethline_Shownet())
                           props.Add(New Descriptor_DMXInTX_Priority())
                        Case 5
                           props.Add(New Descriptor_DMXInTX_Session_GMA())
                           props.Add(New Descriptor_DMXInTX_Ethline_GMA())
                        Case 6
                           props.Add(New Descriptor_DMXInTX_Session_GMA())
                           props.Add(New Descriptor_DMXInTX_Ethline_GMA())
                     End Select
                  End If
               End If
               ' RDM IN closes the physIN list. physIN gets no RDM OUT row and no discovery row.
               props.Add(New Descriptor_RDMIn_Enable())
         End Select

         ' For not_available, the collection holds only the language selector added at the top.
         Return props
      End Function

      ''' <summary>
      ''' Every descriptor reads and writes this instance, so this object itself is the owner of
      ''' each property.
      ''' </summary>
      Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
         Return Me
      End Function

#End Region

#Region "Attribute Definition"

      ''' <summary>
      ''' Each descriptor maps one grid row to a property of LSSMPRMPort_2. Reset is not offered,
      ''' and ShouldSerializeValue is False, so the grid never marks a value as changed from a
      ''' default. Range checks in SetValue throw ArgumentOutOfRangeException before the property is
      ''' written, so a rejected entry leaves the port unchanged.
      ''' </summary>
      Public Class Descriptor_RDMIn_Enable
         Inherits PropertyDescriptor
         Public Sub New()
            ' RDM IN and RDM OUT share the same display name and description. GetProperties lists
            ' only one of them for a given config.
            MyBase.New(My.Resources.Strings.Name_RDM_Enable, New Attribute() {CategoryAttribute.Data, _
                                                              New RefreshPropertiesAttribute(RefreshProperties.All), _
                                                              New DescriptionAttribute(My.Resources.Strings.Description_RDM_Enable)})
         End Sub
         ''' <summary>
         ''' Returning False keeps the grid's reset command disabled for this row, which fits the
         ''' empty ResetValue below. Every descriptor in this class does the same.
         ''' </summary>
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         ''' <summary>
         ''' Tells the grid which component type this row belongs to. GetValue and SetValue still
         ''' cast the component themselves.
         ''' </summary>
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            ' DirectCast accepts only an LSSMPRMPort_2. A component of any other type throws
            ' InvalidCastException here.
            Return DirectCast(component, LSSMPRMPort_2).RDMIn_Enable
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property

         ''' <summary>
         ''' Typing the row as onoff lets the grid offer the enum's members as a drop-down list.
         ''' </summary>
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Protocol.onoff)
            End Get
         End Property
         ''' <summary>
         ''' Empty. With CanResetValue returning False, the grid offers no reset for this row.
         ''' </summary>
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The enum arrives boxed. CInt turns it into its number before it is assigned to the
            ' onoff property.
            DirectCast(component, LSSMPRMPort_2).RDMIn_Enable = CInt(value)
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' RDM OUT row for physOUT ports. It shares its name and description with the RDM IN row, and
      ''' its refresh attribute makes the discovery row appear and disappear.
      ''' </summary>
      Public Class Descriptor_RDMOut_Enable
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RDM_Enable, New Attribute() {CategoryAttribute.Data, _
                                                              New RefreshPropertiesAttribute(RefreshProperties.All), _
                                                              New DescriptionAttribute(My.Resources.Strings.Description_RDM_Enable)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).RDMOut_Enable
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property

         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Protocol.onoff)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            DirectCast(component, LSSMPRMPort_2).RDMOut_Enable = CInt(value)
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class


      ''' <summary>
      ''' Discovery row. GetProperties adds it only when valRDMOut_Enable is _on on a physOUT port.
      ''' </summary>
      Public Class Descriptor_RDM_Discovery_Enable
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RDM_Discovery_Enable, New Attribute() {CategoryAttribute.Data, _
                                                              New RefreshPropertiesAttribute(RefreshProperties.All), _
                                                              New DescriptionAttribute(My.Resources.Strings.Description_RDM_Discovery_Enable)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).RDM_Discovery_Enable
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property

         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Protocol.onoff)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            DirectCast(component, LSSMPRMPort_2).RDM_Discovery_Enable = CInt(value)
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' German-language selector. GetProperties adds it when the language setting is deutsch, and
      ''' Descriptor_DMX_Config_en otherwise.
      ''' </summary>
      Public Class Descriptor_DMX_Config
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Config, New Attribute() {CategoryAttribute.Data, _
                                                  New RefreshPropertiesAttribute(RefreshProperties.All), _
                                                  New DescriptionAttribute(My.Resources.Strings.Description_Config)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reading through DMXConfig also refreshes both cached config fields, so the grid
            ' value and ToString stay in step.
            Return DirectCast(component, LSSMPRMPort_2).DMXConfig
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Protocol.DMX_Config)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' CByte converts the boxed enum to its number. The DMXConfig setter then maps it to
            ' OUT and IN codes.
            DirectCast(component, LSSMPRMPort_2).DMXConfig = CByte(value)
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' English selector. Its SetValue goes through DMXConfig_en, whose mapping depends on the two
      ''' enums sharing their numbers.
      ''' </summary>
      Public Class Descriptor_DMX_Config_en
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Config, New Attribute() {CategoryAttribute.Data, _
                                                  New RefreshPropertiesAttribute(RefreshProperties.All), _
                                                  New DescriptionAttribute(My.Resources.Strings.Description_Config)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXConfig_en
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Protocol.DMX_Config_en)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' CByte of the boxed English enum. The DMXConfig_en setter then maps that number to
            ' OUT and IN codes.
            DirectCast(component, LSSMPRMPort_2).DMXConfig_en = CByte(value)
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' OUT timeout row, listed for both physOUT and physIN ports.
      ''' </summary>
      Public Class Descriptor_DMXOut_Timeout
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_DMXTimeout & " " & "OUT", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_DMXTimeout)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            ' The byte is shown as an RM_Timeouts_Out member, so the grid offers that enum's
            ' names. SetValue checks the incoming value numerically against 0..10.
            Return CType(DirectCast(component, LSSMPRMPort_2).DMXOutTimeout, RM_Timeouts_Out)
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               ' Typing the row as RM_Timeouts_Out is what lets the cast in GetValue display the
               ' timeout byte by the enum's member names.
               Return GetType(Protocol.RM_Timeouts_Out)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 0 OrElse value > 10 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..10")
            DirectCast(component, LSSMPRMPort_2).DMXOutTimeout = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Receive subnet row with the 0..15 limit. GetProperties lists it only for physIN ports with
      ''' protocol code 0.
      ''' </summary>
      Public Class Descriptor_DMXOutSubnet
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Subnet, New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute(My.Resources.Strings.Description_RX_Subnet)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            ' While the universe is 0 the subnet shows empty, because Nothing is returned. The
            ' stored subnet itself is kept.
            If CType(component, LSSMPRMPort_2).DMXOutUniverse > 0 Then
               Return DirectCast(component, LSSMPRMPort_2).DMXOutSubnet
            Else
               Return Nothing
            End If
         End Function

         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Art subnet limit is 0..15. The AVAB variant allows 0..9 and the GMA session 0..31
            ' for the same field.
            If value < 0 OrElse value > 15 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..15")
            DirectCast(component, LSSMPRMPort_2).DMXOutSubnet = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Subnet row for protocol codes 1 and 2, on both physOUT and physIN ports, limited to 0..9.
      ''' Like the 0..15 row, it goes blank while the universe is 0.
      ''' </summary>
      Public Class Descriptor_DMXOutSubnet_AVAB
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Subnet, New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute(My.Resources.Strings.Description_RX_Subnet)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            If CType(component, LSSMPRMPort_2).DMXOutUniverse > 0 Then
               Return DirectCast(component, LSSMPRMPort_2).DMXOutSubnet
            Else
               Return Nothing
            End If
         End Function

         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 0 OrElse value > 9 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..9")
            DirectCast(component, LSSMPRMPort_2).DMXOutSubnet = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Session row for codes 5 and 6. Unlike the subnet rows, it always shows the stored number,
      ''' even while the universe is 0.
      ''' </summary>
      Public Class Descriptor_DMXOutSession_GMA
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Session, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RX_Session)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            ' For GMA the OUT subnet field holds the session number.
            Return DirectCast(component, LSSMPRMPort_2).DMXOutSubnet
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Example: 32 throws, while 31 is stored into DMXOutSubnet through the property.
            If value < 0 OrElse value > 31 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..31")
            DirectCast(component, LSSMPRMPort_2).DMXOutSubnet = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Receive universe row for protocol code 0, on both physOUT and physIN ports, with limit
      ''' 1..255.
      ''' </summary>
      Public Class Descriptor_DMXOutUniverse
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Universe, New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute(My.Resources.Strings.Description_RX_Universe)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            If CType(component, LSSMPRMPort_2).DMXOutUniverse > 0 Then
               Return DirectCast(component, LSSMPRMPort_2).DMXOutUniverse
            Else
               Return DirectCast(component, LSSMPRMPort_2).DMXOutUniverse
            End If

         End Function

         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The protocol limit exists only here, since DMXOutUniverse itself accepts any
            ' non-negative value. 0 cannot be entered, though it can be shown after a merge mode
            ' change cleared the universe.
            If value < 1 OrElse value > 255 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..255")
            DirectCast(component, LSSMPRMPort_2).DMXOutUniverse = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Receive universe for protocol code 2, limited to 1..32 and paired with the 0..9 subnet
      ''' row.
      ''' </summary>
      Public Class Descriptor_DMXOutUniverse_AVABUDP
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Universe, New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute(My.Resources.Strings.Description_RX_Universe)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            If CType(component, LSSMPRMPort_2).DMXOutUniverse > 0 Then
               Return DirectCast(component, LSSMPRMPort_2).DMXOutUniverse
            Else
               Return DirectCast(component, LSSMPRMPort_2).DMXOutUniverse
            End If

         End Function

         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 1 OrElse value > 32 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..32")
            DirectCast(component, LSSMPRMPort_2).DMXOutUniverse = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Receive universe for protocol code 1, limited to 1..12 and paired with the same 0..9
      ''' subnet row.
      ''' </summary>
      Public Class Descriptor_DMXOutUniverse_AVABIPX
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Universe, New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute(My.Resources.Strings.Description_RX_Universe)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            If CType(component, LSSMPRMPort_2).DMXOutUniverse > 0 Then
               Return DirectCast(component, LSSMPRMPort_2).DMXOutUniverse
            Else
               Return DirectCast(component, LSSMPRMPort_2).DMXOutUniverse
            End If

         End Function

         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 1 OrElse value > 12 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..12")
            DirectCast(component, LSSMPRMPort_2).DMXOutUniverse = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Receive universe for protocol code 3, limited to 1..36. No subnet or session row is listed
      ''' beside it.
      ''' </summary>
      Public Class Descriptor_DMXOutUniverse_Shownet
         Inherits PropertyDescriptor
         Public Sub New()
            ' Shownet uses a fixed label and description instead of resource strings, so this row
            ' is not translated.
            MyBase.New("RX XDMX", New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute("RX XDMX")})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            If CType(component, LSSMPRMPort_2).DMXOutUniverse > 0 Then
               Return DirectCast(component, LSSMPRMPort_2).DMXOutUniverse
            Else
               Return DirectCast(component, LSSMPRMPort_2).DMXOutUniverse
            End If

         End Function

         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 1 OrElse value > 36 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..36")
            DirectCast(component, LSSMPRMPort_2).DMXOutUniverse = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Receive universe for protocol code 4, with the widest range of the receive rows. No subnet
      ''' row is listed beside it either.
      ''' </summary>
      Public Class Descriptor_DMXOutUniverse_sACN
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Universe, New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute(My.Resources.Strings.Description_RX_Universe)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            If CType(component, LSSMPRMPort_2).DMXOutUniverse > 0 Then
               Return DirectCast(component, LSSMPRMPort_2).DMXOutUniverse
            Else
               Return DirectCast(component, LSSMPRMPort_2).DMXOutUniverse
            End If

         End Function

         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 0 OrElse value > 65279 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " " & "1..65279")
            DirectCast(component, LSSMPRMPort_2).DMXOutUniverse = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Receive universe for codes 5 and 6, limited to 1..256 and paired with
      ''' Descriptor_DMXOutSession_GMA.
      ''' </summary>
      Public Class Descriptor_DMXOutUniverse_GMA
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Universe, New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute(My.Resources.Strings.Description_RX_Universe)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXOutUniverse
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 1 OrElse value > 256 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " " & "1..256")
            DirectCast(component, LSSMPRMPort_2).DMXOutUniverse = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Merge mode row for boards whose Val(Revision) is not 4.
      ''' </summary>
      Public Class Descriptor_DMXOutMergemodeRM
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Mergemode, New Attribute() {CategoryAttribute.Data, _
                                                              New RefreshPropertiesAttribute(RefreshProperties.All), _
                                                              New DescriptionAttribute(My.Resources.Strings.Description_Mergemode)})
         End Sub

         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXOutMergemodeRM
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(merge_Mode_RM)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Goes through the property setter, so the universe is adjusted to the new Ethernet
            ' selection before the grid refreshes.
            DirectCast(component, LSSMPRMPort_2).DMXOutMergemodeRM = CType(value, merge_Mode_RM)
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Merge mode row for revision 4 boards. Its SetValue goes through the MG setter, which
      ''' clears or raises the universe according to the Eth0 to Eth2 bits.
      ''' </summary>
      Public Class Descriptor_DMXOutMergemodeMG
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Mergemode, New Attribute() {CategoryAttribute.Data, _
                                                              New RefreshPropertiesAttribute(RefreshProperties.All), _
                                                              New DescriptionAttribute(My.Resources.Strings.Description_Mergemode)})
         End Sub

         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXOutMergemodeMG
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(merge_Mode_MG2)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            DirectCast(component, LSSMPRMPort_2).DMXOutMergemodeMG = CType(value, merge_Mode_MG2)
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class


      ''' <summary>
      ''' Maps DMXOutMode and carries RefreshProperties.All. Descriptor_DMXOut_Mode further down
      ''' maps the same property without that attribute.
      ''' </summary>
      Public Class Descriptor_DMXOutMode
         Inherits PropertyDescriptor

         Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_Mode, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_RM_Mode), _
                                        New CategoryAttribute("")})
         End Sub

         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function

         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property

         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXOutMode
         End Function

         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property

         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(off_hold_backup)
            End Get
         End Property

         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub

         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The boxed grid value reaches the off_hold_backup property through implicit
            ' conversion, and the property stores it without a check.
            DirectCast(component, LSSMPRMPort_2).DMXOutMode = value
         End Sub

         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function

      End Class

      ''' <summary>
      ''' Start code row over DMXOutStartcode. The boxed grid value is converted to Byte when it is
      ''' assigned.
      ''' </summary>
      Public Class Descriptor_DMXOutStartcode
         Inherits PropertyDescriptor
         Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_Startcode, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_RM_Startcode), _
                                        New CategoryAttribute("")})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXOutStartcode
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Byte)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            DirectCast(component, LSSMPRMPort_2).DMXOutStartcode = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Packet length row, added before the timing rows. The property setter enforces 2..512.
      ''' </summary>
      Public Class Descriptor_DMXOutProt_len
         Inherits PropertyDescriptor
         Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_Prot_len, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_RM_Prot_len), _
                                        New CategoryAttribute("")})
         End Sub

         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXOutProt_len
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Example: 600 throws ArgumentOutOfRangeException from DMXOutProt_len, and the old
            ' length stays.
            DirectCast(component, LSSMPRMPort_2).DMXOutProt_len = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Break timing row for physOUT ports whose Val(Revision) is not 4. On a port built by
      ''' constructor 1, GetValue returns Nothing, because that constructor creates no timing
      ''' objects.
      ''' </summary>
      Public Class Descriptor_DMXOutBreak_lengthRM
         Inherits PropertyDescriptor
         Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_Break_length, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_RM_Break_length), _
                                        New CategoryAttribute("")})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXOutBreak_lengthRM
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(TimeUnitConfig2)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            ' The grid hands over a TimeUnitConfig2 object. The property setter checks its Value
            ' against 0..999.
            DirectCast(component, LSSMPRMPort_2).DMXOutBreak_lengthRM = CType(value, TimeUnitConfig2)
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' MAB timing row, listed beside the break row for the same ports.
      ''' </summary>
      Public Class Descriptor_DMXOutMAB_lengthRM
         Inherits PropertyDescriptor
         Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_MAB_length, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_RM_MAB_length), _
                                        New CategoryAttribute("")})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXOutMAB_lengthRM
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(TimeUnitConfig2)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            DirectCast(component, LSSMPRMPort_2).DMXOutMAB_lengthRM = CType(value, TimeUnitConfig2)
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' MBB timing row, the third of the four RM timing rows.
      ''' </summary>
      Public Class Descriptor_DMXOutMBB_lengthRM
         Inherits PropertyDescriptor
         Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_MBB_length, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_RM_MBB_length), _
                                        New CategoryAttribute("")})
         End Sub

         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXOutMBB_lengthRM
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(TimeUnitConfig2)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            DirectCast(component, LSSMPRMPort_2).DMXOutMBB_lengthRM = CType(value, TimeUnitConfig2)
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' MBSL timing row, the last of the four RM timing rows.
      ''' </summary>
      Public Class Descriptor_DMXOutMBSL_lengthRM
         Inherits PropertyDescriptor
         Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_MBSL_length, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_RM_MBSL_length), _
                                        New CategoryAttribute("")})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXOutMBSL_lengthRM
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(TimeUnitConfig2)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            DirectCast(component, LSSMPRMPort_2).DMXOutMBSL_lengthRM = CType(value, TimeUnitConfig2)
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Break row for revision 4, typed String, so the grid shows the text with its µs suffix and
      ''' hands edits back as text.
      ''' </summary>
      Public Class Descriptor_DMXOutBreak_lengthMG
         Inherits PropertyDescriptor
         Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_Break_length, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_RM_Break_length), _
                                        New CategoryAttribute("")})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Calling the property getter also refreshes the cached text that a later rejected
            ' edit rolls back to.
            Return DirectCast(component, LSSMPRMPort_2).DMXOutBreak_lengthMG
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(String)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The edited text is passed on as is. The property parses it with Val and does the
            ' range check and rollback.
            DirectCast(component, LSSMPRMPort_2).DMXOutBreak_lengthMG = CStr(value)
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' MAB row for revision 4. The property rejects any entry that rounds to fewer than 10 µs.
      ''' </summary>
      Public Class Descriptor_DMXOutMAB_lengthMG
         Inherits PropertyDescriptor
         Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_MAB_length, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_RM_MAB_length), _
                                        New CategoryAttribute("")})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXOutMAB_lengthMG
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(String)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            DirectCast(component, LSSMPRMPort_2).DMXOutMAB_lengthMG = CStr(value)
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' MBB text row, using the 0..42000 µs range of its property.
      ''' </summary>
      Public Class Descriptor_DMXOutMBB_lengthMG
         Inherits PropertyDescriptor
         Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_MBB_length, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_RM_MBB_length), _
                                        New CategoryAttribute("")})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXOutMBB_lengthMG
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(String)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            DirectCast(component, LSSMPRMPort_2).DMXOutMBB_lengthMG = CStr(value)
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' MBSL row for revision 4. Its text is a bare number, because the property applies no
      ''' scaling and no unit.
      ''' </summary>
      Public Class Descriptor_DMXOutMBSL_lengthMG
         Inherits PropertyDescriptor
         Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_MBSL_length, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_RM_MBSL_length), _
                                        New CategoryAttribute("")})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXOutMBSL_lengthMG
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(String)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            DirectCast(component, LSSMPRMPort_2).DMXOutMBSL_lengthMG = CStr(value)
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' IN timeout row, listed only for physIN ports.
      ''' </summary>
      Public Class Descriptor_DMXInTimeout
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_DMXTimeout & " " & "IN", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_DMXTimeout)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Only this descriptor checks the component type. Any other component gives an empty
            ' value.
            If TypeOf component Is LSSMPRMPort_2 Then
               ' Shows the byte as an RM_Timeouts_In member, just as the OUT row uses
               ' RM_Timeouts_Out.
               Return CType(DirectCast(component, LSSMPRMPort_2).DMXInTimeout, RM_Timeouts_In)
            Else : Return Nothing
            End If
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Protocol.RM_Timeouts_In)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' IN timeout must be 1..10, while the OUT timeout also allows 0.
            If value < 1 OrElse value > 10 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..10")
            DirectCast(component, LSSMPRMPort_2).DMXInTimeout = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Transmit subnet row with the 0..15 limit, listed only for physIN ports with protocol code
      ''' 0.
      ''' </summary>
      Public Class Descriptor_DMXInTX_Subnet_Art
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Subnet, New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute(My.Resources.Strings.Description_TX_Subnet)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Unlike the receive subnet rows, this row shows the value even while the transmit
            ' line is 0.
            Return DirectCast(component, LSSMPRMPort_2).DMXInTX_Subnet
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 0 OrElse value > 15 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..15")
            DirectCast(component, LSSMPRMPort_2).DMXInTX_Subnet = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Transmit subnet row for codes 1 and 2 on both configs, limited to 0..9.
      ''' </summary>
      Public Class Descriptor_DMXInTX_Subnet_AVAB
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Subnet, New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute(My.Resources.Strings.Description_TX_Subnet)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXInTX_Subnet
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 0 OrElse value > 9 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..9")
            DirectCast(component, LSSMPRMPort_2).DMXInTX_Subnet = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Transmit session row for codes 5 and 6. It writes the same DMXInTX_Subnet field as the
      ''' transmit subnet rows.
      ''' </summary>
      Public Class Descriptor_DMXInTX_Session_GMA
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Session, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_TX_Session)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            ' The GMA transmit session shares the IN subnet field, as on the OUT side.
            Return DirectCast(component, LSSMPRMPort_2).DMXInTX_Subnet
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Example: 31 is stored, while 32 throws and the old session remains.
            If value < 0 OrElse value > 31 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSession, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..31")
            DirectCast(component, LSSMPRMPort_2).DMXInTX_Subnet = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Transmit line row for protocol code 1, listed together with Descriptor_DMXInTX_Subnet_AVAB
      ''' and the priority row.
      ''' </summary>
      Public Class Descriptor_DMXInTX_Ethline_AVABIPX
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Universe, New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute(My.Resources.Strings.Description_TX_Universe)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object

            Return DirectCast(component, LSSMPRMPort_2).DMXInTX_Ethline

         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Transmit limits allow 0 for AVAB (0..12 for IPX, 0..32 for UDP), while Art, Shownet
            ' and GMA start at 1.
            If value < 0 OrElse value > 12 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..12")
            DirectCast(component, LSSMPRMPort_2).DMXInTX_Ethline = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Transmit line row for protocol code 2, listed with the same subnet and priority rows as
      ''' code 1.
      ''' </summary>
      Public Class Descriptor_DMXInTX_Ethline_AVABUDP
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Universe, New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute(My.Resources.Strings.Description_TX_Universe)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object

            Return DirectCast(component, LSSMPRMPort_2).DMXInTX_Ethline

         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 0 OrElse value > 32 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..32")
            DirectCast(component, LSSMPRMPort_2).DMXInTX_Ethline = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Transmit line row for protocol code 4, listed with the priority row but without any subnet
      ''' row.
      ''' </summary>
      Public Class Descriptor_DMXInTX_Ethline_sACN
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Universe, New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute(My.Resources.Strings.Description_TX_Universe)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object

            Return DirectCast(component, LSSMPRMPort_2).DMXInTX_Ethline

         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 0 OrElse value > 65279 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " " & "1..65279")
            DirectCast(component, LSSMPRMPort_2).DMXInTX_Ethline = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Transmit line row for protocol code 3, with a fixed label and description like the receive
      ''' row, plus the priority row.
      ''' </summary>
      Public Class Descriptor_DMXInTX_Ethline_Shownet
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New("TX XDMX", New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute("TX XDMX")})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object

            Return DirectCast(component, LSSMPRMPort_2).DMXInTX_Ethline

         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 1 OrElse value > 36 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " " & "1..36")
            DirectCast(component, LSSMPRMPort_2).DMXInTX_Ethline = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class
      ''' <summary>
      ''' Transmit line row for protocol code 0, on both physOUT and physIN ports.
      ''' </summary>
      Public Class Descriptor_DMXInTX_Ethline_Art
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Universe, New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute(My.Resources.Strings.Description_TX_Universe)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            If DirectCast(component, LSSMPRMPort_2).DMXInTX_Ethline > 0 Then
               Return DirectCast(component, LSSMPRMPort_2).DMXInTX_Ethline
            Else : Return DirectCast(component, LSSMPRMPort_2).DMXInTX_Ethline
            End If
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' A transmit universe of 0 cannot be entered here, although both stream and old-format
            ' constructors treat 0 as transmit off.
            If value < 1 OrElse value > 255 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " " & "1..255")
            DirectCast(component, LSSMPRMPort_2).DMXInTX_Ethline = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Transmit line row for codes 5 and 6, limited to 1..256 and paired with the session row.
      ''' </summary>
      Public Class Descriptor_DMXInTX_Ethline_GMA
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Universe, New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute(My.Resources.Strings.Description_TX_Universe)})
         End Sub

         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXInTX_Ethline
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If value < 1 OrElse value > 256 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " " & "1..256")
            DirectCast(component, LSSMPRMPort_2).DMXInTX_Ethline = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Priority row for protocol codes 1 to 4 on both configs. Codes 0, 5 and 6 show no priority
      ''' row.
      ''' </summary>
      Public Class Descriptor_DMXInTX_Priority
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Priority, New Attribute() {CategoryAttribute.Data, _
                                             New RefreshPropertiesAttribute(RefreshProperties.All), _
                                             New DescriptionAttribute(My.Resources.Strings.Description_TX_Priority)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXInTX_Priority
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Integer)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Priority is limited to 0..200. Constructor 1 defaults it to 100.
            If value < 0 OrElse value > 200 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXPriority, value, My.Resources.Strings.Str_Erlaubte_Werte & " " & "0..200")
            DirectCast(component, LSSMPRMPort_2).DMXInTX_Priority = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' IN mode row, listed for both physOUT and physIN ports. Its label carries a TX prefix.
      ''' </summary>
      Public Class Descriptor_DMXIn_Mode
         Inherits PropertyDescriptor
         Public Sub New()
            ' This descriptor has no RefreshProperties attribute. IN mode does not change which
            ' fields GetProperties returns, so the list does not need to be rebuilt.
            MyBase.New(("TX") & " " & My.Resources.Strings.Name_Modus, New Attribute() {CategoryAttribute.Data, New DescriptionAttribute(("TX") & " " & My.Resources.Strings.Description_Modus)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXInMode
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Protocol.off_buffer_direct)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The boxed grid value reaches the property through implicit conversion, without a
            ' check.
            DirectCast(component, LSSMPRMPort_2).DMXInMode = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

      ''' <summary>
      ''' Second row type for the OUT mode. It is labelled with an OUT prefix, takes no category
      ''' argument and carries no refresh attribute.
      ''' </summary>
      Public Class Descriptor_DMXOut_Mode
         Inherits PropertyDescriptor
         Public Sub New()
            MyBase.New(("OUT") & " " & My.Resources.Strings.Name_Modus, New Attribute() {CategoryAttribute.Data, New DescriptionAttribute(("OUT") & " " & My.Resources.Strings.Description_Modus)})
         End Sub
         Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
         End Function
         Public Overrides ReadOnly Property ComponentType() As Type
            Get
               Return GetType(LSSMPRMPort_2)
            End Get
         End Property
         Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, LSSMPRMPort_2).DMXOutMode
         End Function
         Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
               Return False
            End Get
         End Property
         Public Overrides ReadOnly Property PropertyType() As Type
            Get
               Return GetType(Protocol.off_hold_backup)
            End Get
         End Property
         Public Overrides Sub ResetValue(ByVal component As Object) : End Sub
         Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            DirectCast(component, LSSMPRMPort_2).DMXOutMode = value
         End Sub
         Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
         End Function
      End Class

#End Region

   End Class

End Namespace
