Imports System.Xml
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Windows.Forms
Imports GaltaLio.Helper.StringLaenge
Imports GaltaLio.Helper
Imports GaltaLio.Transfer
Imports System.Xml.Serialization
Imports System.Net

Namespace Protocol
Partial Public Class DALDARELReply
    Implements ICustomTypeDescriptor


#Region "XML Export"
    ''' <summary>
    ''' Handles one element per call. The reader must already sit on that element, and only its
    ''' attributes are read; the reader is never moved. Attributes are taken by position, not by
    ''' name, so their order in the file decides which field receives which value. Every call starts
    ''' from a fresh return value, so oem is filled only on the call that handles "OEM", and type
    ''' only on the call that handles "Shortname". The caller has to keep those two from the
    ''' matching calls. An element name not listed below falls through with no effect and no
    ''' message.
    ''' </summary>
    Public Function GetParameters( _
                                    ByVal _xr As XmlTextReader _
                                    ) As Returnstructure
        ' Get_to_Return is the only result this method builds. Every other effect goes to the
        ' members named in the cases, such as the DMX_Input, DMX_Output and Buffer sets, or to
        ' Mainform.errStr.
        Dim Get_to_Return As Returnstructure
        ' Inside the With block, each leading-dot member (.Name, .GetAttribute and
        ' .AttributeCount) refers to _xr. Passing Nothing makes the first .Name access throw
        ' NullReferenceException before any field changes.
        With _xr
            ' oem and type are reset first, so only the OEM and Shortname cases can move them from
            ' these start values. The OEM case passes Get_to_Return.oem itself to paramAssign as
            ' the field to fill.
            Get_to_Return.oem = 0
            Get_to_Return.type = ""
            Get_to_Return.xml_ok = False
            Get_to_Return.datei = ""
            ' The Case labels are the element names as they appear in the file, and they are
            ' matched against the qualified Name, so a prefixed name such as x:FTP matches none of
            ' them. Renaming a field does not require changing its label, but changing a label
            ' stops existing files from reaching that field. Name is also set on closing tags, so
            ' a reader positioned on </FTP> reaches the FTP case, where GetAttribute(0) throws.
            Select Case .Name
                ' Each case built on paramAssign passes the running error text, a label made of
                ' this method's path and the element name, the target field, and the attribute
                ' text. The label and the target do not always agree, as Debug_Mode, Discovery_IP
                ' and RDMNet_Scope show, so search for the element name when tracing a message.
                Case "ArtNet_as_BC"
                    ' paramAssign gets the running error text and returns it, and that result
                    ' replaces Mainform.errStr. GetAttribute(0) is evaluated before paramAssign
                    ' runs. On an element without attributes it throws ArgumentOutOfRangeException
                    ' out of this method, so nothing is added to errStr.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, ArtNet_as_BC", ArtNet_as_BC, .GetAttribute(0).ToString)
                ' If the element has no attributes, the first GetAttribute(0) throws before either
                ' call runs, so neither remote-control field changes.
                Case "ArtnetRemote_Control"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, ArtnetRemote_Control", ArtnetRemote_Control, .GetAttribute(0).ToString)
                    ' Both remote-control fields are given the same attribute text.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, ArtnetRemote_Control", ArtnetRemote_Control_en, .GetAttribute(0).ToString)
                ' The second address is handed to paramAssign as plain text. Unlike Syslog_IP,
                ' nothing here parses it as an IPAddress, so any check of its form is left to
                ' paramAssign.
                Case "Artnet_2nd_IP"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Artnet_2nd_IP", Artnet_2nd_IP, .GetAttribute(0).ToString)
                ' Artnet4 and ArtNetwork each take attribute 0 only, and any further attributes on
                ' these elements are ignored.
                Case "Artnet4"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Artnet4", Artnet4, .GetAttribute(0).ToString)
                Case "ArtNetwork"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, ArtNetwork", ArtNetwork, .GetAttribute(0).ToString)
                ' Broker_IP, Broker_Port and Broker_Domain are three separate elements with
                ' separate target fields, so their order relative to one another in the file does
                ' not matter.
                Case "Broker_IP"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Broker_IP", Broker_IP, .GetAttribute(0).ToString)
                Case "Broker_Port"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Broker_Port", Broker_Port, .GetAttribute(0).ToString)
                ' Contrast, like most single-value settings, goes through paramAssign. errStr
                ' therefore takes whatever paramAssign returns, instead of the value being stored
                ' silently as the direct Val assignments further down do.
                Case "Contrast"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Contrast", Contrast, .GetAttribute(0).ToString)
                ' The element is Debug_Mode with an underscore and the field is DebugMode without
                ' one. The label keeps the element spelling.
                Case "Debug_Mode"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Debug_Mode", DebugMode, .GetAttribute(0).ToString)
                ' Default_Screen and DefaultScreenNumber are distinct elements that feed distinct
                ' fields. Only the underscore tells the two Case labels apart.
                Case "Default_Screen"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Default_Screen", Default_Screen, .GetAttribute(0).ToString)
                Case "DefaultScreenNumber"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, DefaultScreenNumber", DefaultScreenNumber, .GetAttribute(0).ToString)
                ' Demo_Mode fills the field DEMO_Mode. VB names ignore case, so this is the same
                ' member whichever spelling is used in code.
                Case "Demo_Mode"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Demo_Mode", DEMO_Mode, .GetAttribute(0).ToString)
                Case "Discovery_IP"
                    ' Discovery_IP is stored in Remote_IP, which the "Remote_IP" element also
                    ' sets. Whichever element comes later in the file wins.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Discovery_IP", Remote_IP, .GetAttribute(0).ToString)
                ' DiscoveryAutoSwitch is a separate element from Discovery_IP, and the two cases
                ' share no field.
                Case "DiscoveryAutoSwitch"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, DiscoveryAutoSwitch", DiscoveryAutoSwitch, .GetAttribute(0).ToString)
                ' The same four attributes go both to DMX_Input_1 and to the TX side of Buffer_1,
                ' in the order Priority, Subnet, Universe, RDM_enable. Buffer_1.RDM_enable is also
                ' written by DMX_Output_1, so whichever of the two elements comes later in the
                ' file decides it.
                Case "DMX_Input_1"
                    ' Each field has its own Try, so a missing attribute or a failed conversion
                    ' skips only that field. The field keeps its old value and no message is
                    ' recorded. Val reads only the leading number, with a period as decimal point
                    ' in every culture: "12abc" gives 12 and "abc" gives 0, and both are stored
                    ' without complaint.
                    Try : DMX_Input_1.Priority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    ' Subnet is attribute 1. Example: an element whose attributes read 100, 0, 3,
                    ' 1 sets Priority 100, Subnet 0, Universe 3 and RDM_enable 1 on both
                    ' DMX_Input_1 and the TX side of Buffer_1.
                    Try : DMX_Input_1.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Input_1.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    ' With only three attributes, GetAttribute(3) throws, so RDM_enable keeps its
                    ' old value here and in Buffer_1 while the first three fields still update.
                    Try : DMX_Input_1.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    ' The Buffer writes read each attribute again rather than copying the
                    ' DMX_Input value. Both sides get the same Val result, but a failure on one
                    ' side does not undo the write on the other.
                    Try : Buffer_1.TXPriority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : Buffer_1.TXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_1.TXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_1.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                ' Same attribute layout and Buffer pairing as DMX_Input_1, here for input 2.
                ' Inputs 3 to 8 follow the same pattern with their own numbers.
                Case "DMX_Input_2"
                    Try : DMX_Input_2.Priority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : DMX_Input_2.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Input_2.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : DMX_Input_2.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    ' Buffer_N always pairs with DMX_Input_N of the same number. Input 2 never
                    ' writes any other buffer.
                    Try : Buffer_2.TXPriority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : Buffer_2.TXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_2.TXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_2.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                ' Input 3 writes the TX side of Buffer_3. The RX side of the same buffer is
                ' written by DMX_Output_3 and, depending on Board_Revision, by PDim_DMX_Dimmer or
                ' PDim_DMX_Output_1. Apart from RDM_enable, the two sides do not overwrite each
                ' other.
                Case "DMX_Input_3"
                    Try : DMX_Input_3.Priority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : DMX_Input_3.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Input_3.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : DMX_Input_3.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : Buffer_3.TXPriority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : Buffer_3.TXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_3.TXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_3.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                Case "DMX_Input_4"
                    Try : DMX_Input_4.Priority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : DMX_Input_4.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Input_4.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : DMX_Input_4.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : Buffer_4.TXPriority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : Buffer_4.TXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_4.TXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_4.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                ' Inputs 5 to 8 follow the same layout. No PDim element writes Buffer_5 to
                ' Buffer_8, so only DMX_Input_N and DMX_Output_N reach these buffers.
                Case "DMX_Input_5"
                    Try : DMX_Input_5.Priority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : DMX_Input_5.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Input_5.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : DMX_Input_5.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : Buffer_5.TXPriority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : Buffer_5.TXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_5.TXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_5.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                Case "DMX_Input_6"
                    Try : DMX_Input_6.Priority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : DMX_Input_6.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Input_6.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : DMX_Input_6.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : Buffer_6.TXPriority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : Buffer_6.TXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_6.TXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_6.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                Case "DMX_Input_7"
                    Try : DMX_Input_7.Priority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : DMX_Input_7.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Input_7.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : DMX_Input_7.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : Buffer_7.TXPriority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : Buffer_7.TXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_7.TXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_7.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                ' DMX_Input_8 is the highest input handled. An element such as DMX_Input_9 matches
                ' no case and is skipped without a message.
                Case "DMX_Input_8"
                    Try : DMX_Input_8.Priority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : DMX_Input_8.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Input_8.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : DMX_Input_8.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : Buffer_8.TXPriority = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : Buffer_8.TXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_8.TXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_8.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                ' DMX_OutBehaviour1 to 4 reach DMX_OutputBehaviour through paramAssign, so a
                ' message can land in errStr. Timeout_Out1 to 4 write the same fields through Val
                ' inside Try, and their failures are swallowed. Only outputs 1 to 4 have a
                ' behaviour element.
                Case "DMX_OutBehaviour1"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, DMX_OutBehaviour1", Me.DMX_OutputBehaviour.DMXOut1_Behaviour, .GetAttribute(0).ToString)
                Case "DMX_OutBehaviour2"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, DMX_OutBehaviour2", Me.DMX_OutputBehaviour.DMXOut2_Behaviour, .GetAttribute(0).ToString)
                Case "DMX_OutBehaviour3"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, DMX_OutBehaviour3", Me.DMX_OutputBehaviour.DMXOut3_Behaviour, .GetAttribute(0).ToString)
                Case "DMX_OutBehaviour4"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, DMX_OutBehaviour4", Me.DMX_OutputBehaviour.DMXOut4_Behaviour, .GetAttribute(0).ToString)
                ' Five attributes, in the order Mergemode, Subnet, Universe, RDM_enable,
                ' RDM_Discovery. They go to DMX_Output_1 and to the RX side of Buffer_1, each in
                ' its own Try as with the inputs. Outputs 2 to 8 repeat this layout.
                Case "DMX_Output_1"
                    ' Mergemode is attribute 0 and is written both here and to Buffer_1.Mergemode.
                    ' On boards of revision 22 or later, PDim_DMX_Output_1 writes Mergemode,
                    ' Subnet and Universe of these same two targets, so the later element in the
                    ' file decides them.
                    Try : DMX_Output_1.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : DMX_Output_1.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Output_1.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : DMX_Output_1.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    ' RDM_Discovery is attribute 4 and exists only on output elements. With just
                    ' four attributes, GetAttribute(4) throws, and both DMX_Output_1.RDM_Discovery
                    ' and Buffer_1.RDM_Discovery keep their old values.
                    Try : DMX_Output_1.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                    Try : Buffer_1.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    ' Outputs fill RXSubnet and RXUniverse, while inputs fill TXSubnet and
                    ' TXUniverse. DMX_Input_1 and DMX_Output_1 therefore never overwrite each
                    ' other's subnet or universe in Buffer_1.
                    Try : Buffer_1.RXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_1.RXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_1.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : Buffer_1.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                ' DMX_Output_2 and Buffer_2 are also targets of PDim_DMX_Dimmer on boards below
                ' revision 22 and of PDim_DMX_Output_2 on revision 22 or later. Those elements
                ' write only Mergemode, Subnet and Universe.
                Case "DMX_Output_2"
                    Try : DMX_Output_2.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : DMX_Output_2.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Output_2.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : DMX_Output_2.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : DMX_Output_2.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                    Try : Buffer_2.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : Buffer_2.RXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_2.RXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_2.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : Buffer_2.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                ' Output 3 is also written by PDim_DMX_Dimmer on revision 22 or later and by
                ' PDim_DMX_Output_1 below revision 22. Which element sets its Mergemode, Subnet
                ' and Universe last depends on both file order and Board_Revision.
                Case "DMX_Output_3"
                    Try : DMX_Output_3.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : DMX_Output_3.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Output_3.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : DMX_Output_3.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : DMX_Output_3.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                    Try : Buffer_3.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : Buffer_3.RXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_3.RXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_3.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : Buffer_3.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                ' Output 4 is also written by PDim_DMX_Output_2 on boards below revision 22, so
                ' that element and this one compete for Mergemode, Subnet and Universe.
                Case "DMX_Output_4"
                    Try : DMX_Output_4.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : DMX_Output_4.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Output_4.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : DMX_Output_4.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : DMX_Output_4.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                    Try : Buffer_4.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : Buffer_4.RXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_4.RXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_4.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : Buffer_4.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                ' Outputs 5 to 8 have no PDim counterpart, so only this element and the matching
                ' DMX_Input element set their buffers.
                Case "DMX_Output_5"
                    Try : DMX_Output_5.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : DMX_Output_5.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Output_5.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : DMX_Output_5.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : DMX_Output_5.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                    Try : Buffer_5.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : Buffer_5.RXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_5.RXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_5.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : Buffer_5.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                Case "DMX_Output_6"
                    Try : DMX_Output_6.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : DMX_Output_6.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Output_6.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : DMX_Output_6.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : DMX_Output_6.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                    Try : Buffer_6.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : Buffer_6.RXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_6.RXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_6.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : Buffer_6.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                Case "DMX_Output_7"
                    Try : DMX_Output_7.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : DMX_Output_7.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Output_7.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : DMX_Output_7.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : DMX_Output_7.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                    Try : Buffer_7.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : Buffer_7.RXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_7.RXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_7.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : Buffer_7.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                ' DMX_Output_8 is the highest output handled. Timeout_Out8 is the only other
                ' element that refers to output 8, and it writes only the timeout sets.
                Case "DMX_Output_8"
                    Try : DMX_Output_8.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : DMX_Output_8.Subnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : DMX_Output_8.Universe = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : DMX_Output_8.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : DMX_Output_8.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                    Try : Buffer_8.Mergemode = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : Buffer_8.RXSubnet = Val(.GetAttribute(1).ToString) : Catch : End Try
                    Try : Buffer_8.RXUniverse = Val(.GetAttribute(2).ToString) : Catch : End Try
                    Try : Buffer_8.RDM_enable = Val(.GetAttribute(3).ToString) : Catch : End Try
                    Try : Buffer_8.RDM_Discovery = Val(.GetAttribute(4).ToString) : Catch : End Try
                Case "DMX_tx_Breaklen"
                    ' The value is passed with " µs" appended, so "176" arrives as "176 µs". The
                    ' target has to accept text with that suffix. DMX_tx_Protlen below gets the
                    ' bare value.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, DMX_tx_Breaklen", DMX_tx_Breaklen, .GetAttribute(0).ToString & " µs")
                ' Marklen follows Breaklen, so "12" is passed as "12 µs". An attribute that
                ' already carries a unit would arrive with it twice, as in "12 µs µs".
                Case "DMX_tx_Marklen"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, DMX_tx_Marklen", DMX_tx_Marklen, .GetAttribute(0).ToString & " µs")
                ' DMX_tx_Protlen is separate from Net_txProtlen further down, and each element has
                ' its own field.
                Case "DMX_tx_Protlen"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, DMX_tx_Protlen", DMX_tx_Protlen, .GetAttribute(0).ToString)
                ' DNS and Domain are passed as text. Any check of address or name form is left to
                ' paramAssign.
                Case "DNS"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, DNS", DNS, .GetAttribute(0).ToString)
                Case "Domain"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Domain", Domain, .GetAttribute(0).ToString)
                ' Broker_Domain sits apart from the other Broker_ cases in the list. The position
                ' of a Case has no effect here, because every label is distinct and only one can
                ' match.
                Case "Broker_Domain"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Broker_Domain", Broker_Domain, .GetAttribute(0).ToString)
                ' DP_Buffer_Mode and the other val-prefixed targets, such as valMenutmo_Time,
                ' valNet_Ipmode and valNet_TXRate, are filled the same way as the unprefixed ones.
                ' The prefix does not change how the case works.
                Case "DP_Buffer_Mode"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, DP_Buffer_Mode", valDP_Buffer_Mode, .GetAttribute(0).ToString)
                Case "EtherMedia"
                    ' The "SetEtherMedia" element also writes SetEtherMedia, directly through Val.
                    ' The later element in the file decides the value.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, EtherMedia", SetEtherMedia, .GetAttribute(0).ToString)
                ' Me. marks FanControl, Filter_config and FilterEna_MG2 as members of this object.
                ' For these three, the element name and the member name coincide.
                Case "FanControl"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, FanControl", Me.FanControl, .GetAttribute(0).ToString)
                Case "Filter_config"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Filter_config", Me.Filter_config, .GetAttribute(0).ToString)
                ' FilterEna_MG2 is distinct from Filter_config. Both are single-attribute
                ' elements, and each writes only its own field.
                Case "FilterEna_MG2"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, FilterEna_MG2", Me.FilterEna_MG2, .GetAttribute(0).ToString)
                ' FrequenceControl_60Hz is stored in FreqControl. The label keeps the element
                ' spelling.
                Case "FrequenceControl_60Hz"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, FrequenceControl_60Hz", FreqControl, .GetAttribute(0).ToString)
                Case "FrontLED"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, FrontLED", FrontLED, .GetAttribute(0).ToString)
                Case "FTP"
                    ' This is a direct assignment without paramAssign or Try. Unreadable text
                    ' becomes 0 silently, and a missing attribute throws out of this method. The
                    ' direct Val assignments further down behave the same way.
                    FTP = Val(.GetAttribute(0).ToString)
                ' FullDuplex and Net_Speed are separate elements, and neither case reads or
                ' adjusts the other's field.
                Case "FullDuplex"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, FullDuplex", FullDuplex, .GetAttribute(0).ToString)
                ' JoinDMX_Adr fills JoinDMX. JoinSettings below has its own field.
                Case "JoinDMX_Adr"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, JoinDMX_Adr", JoinDMX, .GetAttribute(0).ToString)
                Case "JoinSettings"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, JoinSettings", JoinSettings, .GetAttribute(0).ToString)
                ' LED_Linear, LED_Sync_Mode (stored in LED_Sync) and LightAutoSwitch each take
                ' attribute 0 only.
                Case "LED_Linear"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, LED_Linear", LED_Linear, .GetAttribute(0).ToString)
                Case "LED_Sync_Mode"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, LED_Sync_Mode", LED_Sync, .GetAttribute(0).ToString)
                Case "LightAutoSwitch"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, LightAutoSwitch", LightAutoSwitch, .GetAttribute(0).ToString)
                ' MA_RemoteCtl and ArtnetRemote_Control are unrelated in this code, and each sets
                ' only its own fields.
                Case "MA_RemoteCtl"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, MA_RemoteCtl", MA_RemoteCtl, .GetAttribute(0).ToString)
                Case "MAC"
                    ' The MAC is taken only when the element has exactly seven attributes.
                    ' Attribute 0 is skipped, and attributes 1 to 6 become bytes 0 to 5. Any other
                    ' count leaves the stored MAC unchanged and adds no message.
                    If .AttributeCount = 7 Then
                        ' The brackets around Hardware make it an escaped identifier and do not
                        ' change which member is meant. Each byte passes through its own
                        ' paramAssign call, and the label names the byte position, so a message
                        ' points at the one attribute concerned.
                        Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, MAC Byte 0", [Hardware].valHardwareInfo.valMAC(0), .GetAttribute(1).ToString)
                        Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, MAC Byte 1", [Hardware].valHardwareInfo.valMAC(1), .GetAttribute(2).ToString)
                        Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, MAC Byte 2", [Hardware].valHardwareInfo.valMAC(2), .GetAttribute(3).ToString)
                        Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, MAC Byte 3", [Hardware].valHardwareInfo.valMAC(3), .GetAttribute(4).ToString)
                        Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, MAC Byte 4", [Hardware].valHardwareInfo.valMAC(4), .GetAttribute(5).ToString)
                        ' Byte 5 comes from attribute 6, the last one. The count check before
                        ' these calls guarantees that GetAttribute(6) exists.
                        Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, MAC Byte 5", [Hardware].valHardwareInfo.valMAC(5), .GetAttribute(6).ToString)
                    End If
                Case "mDNS_on"
                    ' Val runs before paramAssign here, so a number rather than text is passed.
                    ' Non-numeric input arrives as 0 and is assigned instead of being reported.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, mDNS_on", mDNS_on, Val(.GetAttribute(0).ToString))
                ' Menutmo_Time fills valMenutmo_Time through paramAssign, while Scrsave_Time fills
                ' valScrsave_Time directly with Val.
                Case "Menutmo_Time"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Menutmo_Time", valMenutmo_Time, .GetAttribute(0).ToString)
                Case "MultiUniverseRouting"
                    ' As with mDNS_on, unreadable text reaches paramAssign as 0.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, MultiUniverseRouting", valMultiUniv, Val(.GetAttribute(0).ToString))
                ' Net_IPMode is stored in valNet_Ipmode. The label keeps the element spelling.
                Case "Net_IPMode"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Net_IPMode", valNet_Ipmode, .GetAttribute(0).ToString)
                Case "Net_Timeout"
                    ' One attribute feeds both timeout fields.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Net_Timeout", Net_Timeout_MGRC, .GetAttribute(0).ToString)
                    ' This second call starts from the errStr returned by the first, so any text
                    ' from both targets is carried forward in order.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Net_Timeout", Net_Timeout_MP, .GetAttribute(0).ToString)
                Case "Net_txProtlen"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Net_txProtlen", Net_txProtlen, .GetAttribute(0).ToString)
                ' Net_TXRate fills valNet_TXRate and Net_Speed fills Net_Speed. Both pass
                ' attribute 0 as text.
                Case "Net_TXRate"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Net_TXRate", valNet_TXRate, .GetAttribute(0).ToString)
                Case "Net_Speed"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Net_Speed", Net_Speed, .GetAttribute(0).ToString)
                Case "NWProt_Send"
                    ' The value goes to NWProtGMA_Send first. NWProt_Send receives the same text
                    ' only when NWProtGMA_Send then holds neither GMA1 nor GMA2, so for those two
                    ' values NWProt_Send keeps what it held before. The check must stay after the
                    ' assignment, because it tests the value just assigned.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, NWProtGMA_Send", NWProtGMA_Send, .GetAttribute(0).ToString)
                    ' And evaluates both comparisons. Example: when NWProtGMA_Send ends as GMA2,
                    ' the first test is True and the second False, so the condition is False and
                    ' NWProt_Send is not written. For any value other than GMA1 or GMA2, both
                    ' tests are True.
                    If NWProtGMA_Send <> NwprotGMA_Send.GMA1 And NWProtGMA_Send <> NwprotGMA_Send.GMA2 Then
                        ' NWProt_Send gets the attribute text itself, not the value just stored in
                        ' NWProtGMA_Send, so paramAssign converts the same text a second time for
                        ' a different target.
                        Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, NWProt_Send", NWProt_Send, .GetAttribute(0).ToString)
                    End If
                Case "NWProt"
                    ' Same order rule as NWProt_Send. NWProt changes only when NWProtGMA ends up
                    ' as neither GMA1 nor GMA2.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, NWProtGMA", NWProtGMA, .GetAttribute(0).ToString)
                    ' The GMA1 and GMA2 compared here come from the NwprotGMA type, not from
                    ' NwprotGMA_Send. The two cases use separate types even though their logic
                    ' matches.
                    If NWProtGMA <> NwprotGMA.GMA1 And NWProtGMA <> NwprotGMA.GMA2 Then
                        ' Like NWProt_Send, NWProt is filled from the raw attribute text.
                        Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, NWProt", NWProt, .GetAttribute(0).ToString)
                    End If
                Case "OEM"
                    ' One OEM attribute fills three fields: the full value goes to oem, the low
                    ' byte to valoem and the high byte to valOemHi. Example: 4660 gives 4660 And
                    ' 255 = 52 for the low byte, and (4660 And 65280) / 256 = 4608 / 256 = 18 for
                    ' the high byte. The division is exact because the masked value is a multiple
                    ' of 256. Bits above the sixteenth stay in oem but appear in neither byte.
                    ' Text that Val cannot read gives 0 for both bytes.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, OEM", Get_to_Return.oem, .GetAttribute(0).ToString)
                    ' The low byte is computed from Val, while oem above receives the raw text
                    ' through paramAssign. And turns Val's Double into a Long first, so a negative
                    ' value is masked in two's complement: "-1" gives 255 here and 65280 / 256 =
                    ' 255 for the high byte.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, OEMLo", valoem, Val(.GetAttribute(0).ToString) And 255)
                    ' The quotient of / is a Double, so paramAssign receives a number rather than
                    ' text for both byte fields.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, OEMHi", valOemHi, ((Val(.GetAttribute(0).ToString) And 65280) / 256))
                ' OverCurrent_OffTime_PSU is a PSU setting handled through paramAssign, unlike
                ' PSU_Warntemp and PSU_Offtemp, which are assigned directly.
                Case "OverCurrent_OffTime_PSU"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, OverCurrent_OffTime_PSU", OverCurrent_OffTime_PSU, .GetAttribute(0).ToString)
                Case "Patching"
                    ' Val runs first, as with mDNS_on, so a non-numeric Patching value is assigned
                    ' as 0.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Patching", valPatching, Val(.GetAttribute(0).ToString))
                ' Pin is stored in valPinMG. The label keeps the element spelling.
                Case "Pin"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Pin", valPinMG, .GetAttribute(0).ToString)

                ' Board revision 22 or later maps this element to DMX output 3; older boards map
                ' it to output 2. Board_Revision is not set in this method, so it must already be
                ' known when this element is read. Any value that Val reads as below 22 selects
                ' the older mapping. Only Mergemode, Subnet and Universe are taken here; the RDM
                ' fields keep their values.
                Case "PDim_DMX_Dimmer"
                    '               Board Revision
                    If Val(Board_Revision) >= 22 Then
                        ' Or does not short-circuit, so both paramAssign calls always run and both
                        ' DMX_Output and Buffer receive the value. OrElse would skip the Buffer
                        ' assignment whenever the first call succeeds. Each call gets an empty
                        ' error text and the label "xx", and a call that hands back empty text
                        ' counts as success. A message is added only when both calls return text.
                        ' It names the element and field but gives "unknown" as the reason,
                        ' because the texts the calls returned are thrown away.
                        If paramAssign(String.Empty, "xx", DMX_Output_3.Mergemode, .GetAttribute(0).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_3.Mergemode, .GetAttribute(0).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Dimmer.Mergemode not assigned. Reason: " + "unknown" & vbNewLine
                        End If

                        ' Subnet is attribute 1 and goes to DMX_Output_3.Subnet and
                        ' Buffer_3.RXSubnet, the same positions the DMX_Output_3 element uses for
                        ' that attribute.
                        If paramAssign(String.Empty, "xx", DMX_Output_3.Subnet, .GetAttribute(1).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_3.RXSubnet, .GetAttribute(1).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Dimmer.Subnet not assigned. Reason: " + "unknown" & vbNewLine
                        End If

                        ' Universe is attribute 2. No Try surrounds these calls, so a missing
                        ' attribute throws out of the method after Mergemode and Subnet have
                        ' already been written.
                        If paramAssign(String.Empty, "xx", DMX_Output_3.Universe, .GetAttribute(2).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_3.RXUniverse, .GetAttribute(2).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Dimmer.Universe not assigned. Reason: " + "unknown" & vbNewLine
                        End If
                    Else
                        ' Boards below revision 22 send the same three attributes to output 2.
                        ' Example: Board_Revision "21" gives Val 21, so this branch runs, while
                        ' "22" or "23" selects output 3 above.
                        If paramAssign(String.Empty, "xx", DMX_Output_2.Mergemode, .GetAttribute(0).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_2.Mergemode, .GetAttribute(0).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Dimmer.Mergemode not assigned. Reason: " + "unknown" & vbNewLine
                        End If

                        If paramAssign(String.Empty, "xx", DMX_Output_2.Subnet, .GetAttribute(1).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_2.RXSubnet, .GetAttribute(1).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Dimmer.Subnet not assigned. Reason: " + "unknown" & vbNewLine
                        End If

                        If paramAssign(String.Empty, "xx", DMX_Output_2.Universe, .GetAttribute(2).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_2.RXUniverse, .GetAttribute(2).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Dimmer.Universe not assigned. Reason: " + "unknown" & vbNewLine
                        End If
                    End If
                ' Revision 22 or later maps this element to output 1, older boards to output 3.
                ' The rules of PDim_DMX_Dimmer apply, including the non-short-circuit Or.
                Case "PDim_DMX_Output_1"
                    '               Board Revision
                    If Val(Board_Revision) >= 22 Then
                        ' For PDim_DMX_Output_1 on revision 22 or later, the values go to output
                        ' 1, the same fields the DMX_Output_1 element writes. The later of the two
                        ' elements in the file wins.
                        If paramAssign(String.Empty, "xx", DMX_Output_1.Mergemode, .GetAttribute(0).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_1.Mergemode, .GetAttribute(0).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Output_1.Mergemode not assigned. Reason: " + "unknown" & vbNewLine
                        End If

                        If paramAssign(String.Empty, "xx", DMX_Output_1.Subnet, .GetAttribute(1).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_1.RXSubnet, .GetAttribute(1).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Output_1.Subnet not assigned. Reason: " + "unknown" & vbNewLine
                        End If

                        If paramAssign(String.Empty, "xx", DMX_Output_1.Universe, .GetAttribute(2).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_1.RXUniverse, .GetAttribute(2).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Output_1.Universe not assigned. Reason: " + "unknown" & vbNewLine
                        End If
                    Else
                        ' On older boards PDim_DMX_Output_1 targets output 3, which on revision 22
                        ' or later is the target of PDim_DMX_Dimmer. For each revision, output 3
                        ' is therefore reached by exactly one PDim element.
                        If paramAssign(String.Empty, "xx", DMX_Output_3.Mergemode, .GetAttribute(0).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_3.Mergemode, .GetAttribute(0).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Output_1.Mergemode not assigned. Reason: " + "unknown" & vbNewLine
                        End If

                        ' On older boards, Subnet goes to Buffer_3.RXSubnet, matching attribute 1
                        ' of the DMX_Output_3 element.
                        If paramAssign(String.Empty, "xx", DMX_Output_3.Subnet, .GetAttribute(1).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_3.RXSubnet, .GetAttribute(1).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Output_1.Subnet not assigned. Reason: " + "unknown" & vbNewLine
                        End If

                        If paramAssign(String.Empty, "xx", DMX_Output_3.Universe, .GetAttribute(2).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_3.RXUniverse, .GetAttribute(2).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Output_1.Universe not assigned. Reason: " + "unknown" & vbNewLine
                        End If
                    End If
                ' Revision 22 or later maps this element to output 2, older boards to output 4.
                ' Same rules as above.
                Case "PDim_DMX_Output_2"
                    '               Board Revision
                    If Val(Board_Revision) >= 22 Then
                        ' On revision 22 or later, PDim_DMX_Output_2 fills output 2 and Buffer_2.
                        ' Messages carry this element's name, not the number of the output
                        ' written.
                        If paramAssign(String.Empty, "xx", DMX_Output_2.Mergemode, .GetAttribute(0).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_2.Mergemode, .GetAttribute(0).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Output_2.Mergemode not assigned. Reason: " + "unknown" & vbNewLine
                        End If

                        If paramAssign(String.Empty, "xx", DMX_Output_2.Subnet, .GetAttribute(1).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_2.RXSubnet, .GetAttribute(1).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Output_2.Subnet not assigned. Reason: " + "unknown" & vbNewLine
                        End If

                        If paramAssign(String.Empty, "xx", DMX_Output_2.Universe, .GetAttribute(2).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_2.RXUniverse, .GetAttribute(2).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Output_2.Universe not assigned. Reason: " + "unknown" & vbNewLine
                        End If
                    Else
                        ' Older boards shift this element to output 4, the only PDim mapping that
                        ' reaches DMX_Output_4 and Buffer_4.
                        If paramAssign(String.Empty, "xx", DMX_Output_4.Mergemode, .GetAttribute(0).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_4.Mergemode, .GetAttribute(0).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Output_2.Mergemode not assigned. Reason: " + "unknown" & vbNewLine
                        End If

                        If paramAssign(String.Empty, "xx", DMX_Output_4.Subnet, .GetAttribute(1).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_4.RXSubnet, .GetAttribute(1).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Output_2.Subnet not assigned. Reason: " + "unknown" & vbNewLine
                        End If

                        If paramAssign(String.Empty, "xx", DMX_Output_4.Universe, .GetAttribute(2).ToString).Equals(String.Empty) _
                        Or paramAssign(String.Empty, "xx", Buffer_4.RXUniverse, .GetAttribute(2).ToString).Equals(String.Empty) Then
                        Else : Mainform.errStr = Mainform.errStr & "DALDARELReply/GetXML/GetParameters, PDim_DMX_Output_2.Universe not assigned. Reason: " + "unknown" & vbNewLine
                        End If
                    End If

                    'PSU No specific board revision
                Case "PSU_Out1"
                    ' PSU_Out1 to PSU_Out4 map to indices 0 to 3 of valPSU_Output. Their
                    ' attributes are, in order, maximal current, control mode and channel.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, PSU_Out1.Maximal_Current_PSU", valPSU_Output(0).Maximal_Current_PSU, .GetAttribute(0).ToString)
                    ' Controlmode_PSU is attribute 1 of the same element. Each PSU field goes
                    ' through its own paramAssign call, with a label naming both the output and
                    ' the field.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, PSU_Out1.Controlmode_PSU", valPSU_Output(0).Controlmode_PSU, .GetAttribute(1).ToString)
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, PSU_Out1.Channel_PSU", valPSU_Output(0).Channel_PSU, .GetAttribute(2).ToString)
                Case "PSU_Out2"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, PSU_Out2.Maximal_Current_PSU", valPSU_Output(1).Maximal_Current_PSU, .GetAttribute(0).ToString)
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, PSU_Out2.Controlmode_PSU", valPSU_Output(1).Controlmode_PSU, .GetAttribute(1).ToString)
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, PSU_Out2.Channel_PSU", valPSU_Output(1).Channel_PSU, .GetAttribute(2).ToString)
                Case "PSU_Out3"
                    ' PSU_Out3 uses index 2 of valPSU_Output, following the same attribute order
                    ' as PSU_Out1.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, PSU_Out3.Maximal_Current_PSU", valPSU_Output(2).Maximal_Current_PSU, .GetAttribute(0).ToString)
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, PSU_Out3.Controlmode_PSU", valPSU_Output(2).Controlmode_PSU, .GetAttribute(1).ToString)
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, PSU_Out3.Channel_PSU", valPSU_Output(2).Channel_PSU, .GetAttribute(2).ToString)
                ' PSU_Out4 is the highest PSU output handled. An element such as PSU_Out5 has no
                ' case and is ignored.
                Case "PSU_Out4"
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, PSU_Out4.Maximal_Current_PSU", valPSU_Output(3).Maximal_Current_PSU, .GetAttribute(0).ToString)
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, PSU_Out4.Controlmode_PSU", valPSU_Output(3).Controlmode_PSU, .GetAttribute(1).ToString)
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, PSU_Out4.Channel_PSU", valPSU_Output(3).Channel_PSU, .GetAttribute(2).ToString)
                ' Warntemp and Offtemp drop the PSU_ prefix of their element names. Like FTP, they
                ' are assigned straight from Val with no Try.
                Case "PSU_Warntemp"
                    Warntemp = Val(.GetAttribute(0).ToString)
                Case "PSU_Offtemp"
                    ' If the value does not fit Offtemp's type, the implicit conversion throws and
                    ' the exception leaves this method.
                    Offtemp = Val(.GetAttribute(0).ToString)

                ' The three RDM settings are direct Val assignments. Val also reads &H and &O
                ' prefixes, so "&H10" stores 16.
                Case "RDM_Discovery_Time"
                    RDM_Discovery_Time = Val(.GetAttribute(0).ToString)
                Case "RDM_Options"
                    RDM_Options = Val(.GetAttribute(0).ToString)
                Case "RDM_over_Eth"
                    RDM_over_Eth = Val(.GetAttribute(0).ToString)
                Case "RDMNet_Scope"
                    ' The element is named RDMNet_Scope but is stored in Scope.
                    Mainform.errStr = paramAssign(Mainform.errStr, "DALDARELReply/GetXML/GetParameters, Scope", Scope, .GetAttribute(0).ToString)

                ' Remote_IP keeps the attribute text exactly as read, with no Val and no parsing,
                ' unlike Syslog_IP further down.
                Case "Remote_IP"
                    Remote_IP = .GetAttribute(0).ToString
                Case "Remote_Protocol"
                    ' Both remote-protocol fields are given the same value.
                    MGRemoteProt = Val(.GetAttribute(0).ToString)
                    RCRemoteProt = Val(.GetAttribute(0).ToString)
                ' Remote_Timeout, Scr_Events and Scrsave_Time store Val of attribute 0. "30s"
                ' stores 30, because Val stops at the first character that is not part of a
                ' number.
                Case "Remote_Timeout"
                    Remote_Timeout = Val(.GetAttribute(0).ToString)
                Case "Scr_Events"
                    Scr_Events = Val(.GetAttribute(0).ToString)

                Case "Scrsave_Time"
                    valScrsave_Time = Val(.GetAttribute(0).ToString)
                ' SendACNDraft is a direct Val write, so text Val cannot read stores 0 and adds no
                ' message.
                Case "SendACNDraft"
                    SendACNDraft = Val(.GetAttribute(0).ToString)
                ' Unlike EtherMedia, a value here that Val cannot read is stored as 0 without any
                ' message in errStr.
                Case "SetEtherMedia"
                    SetEtherMedia = Val(.GetAttribute(0).ToString)
                ' The Shortname text is returned exactly as read, without Val, so any leading
                ' spaces or letters stay in type.
                Case "Shortname"
                    ' This is the only place the returned type is set.
                    Get_to_Return.type = .GetAttribute(0).ToString
                Case "SL_Mode"
                    ' Both SL mode fields are given the same value.
                    SL_Mode_MG = Val(.GetAttribute(0).ToString)
                    SL_Mode_MGSL = Val(.GetAttribute(0).ToString)
                Case "Slow_DMX"
                    ' Unlike its direct-assignment neighbours, an exception here is swallowed and
                    ' Slow_DMX keeps its previous value.
                    Try : Slow_DMX = Val(.GetAttribute(0).ToString) : Catch CrException As Exception : End Try
                ' DNS_SD_on is assigned directly from Val, whereas mDNS_on goes through
                ' paramAssign after Val.
                Case "DNS_SD_on"
                    DNS_SD_on = Val(.GetAttribute(0).ToString)
                ' The Slx_Menucfg_ elements fill Slx_Menuconfig_ fields, except Dimmtmo, which
                ' fills valSlx_Menucfg_Dimmtmo. Each is a direct Val write with no Try.
                Case "Slx_Menucfg_Dimmode"
                    Slx_Menuconfig_Dimmode = Val(.GetAttribute(0).ToString)
                Case "Slx_Menucfg_Dimmtmo"
                    valSlx_Menucfg_Dimmtmo = Val(.GetAttribute(0).ToString)
                ' Dimtime_in and Dimtime_out map to DimTime_in and DimTime_out. VB names ignore
                ' case, so the capital T changes nothing.
                Case "Slx_Menucfg_Dimtime_in"
                    Slx_Menuconfig_DimTime_in = Val(.GetAttribute(0).ToString)
                Case "Slx_Menucfg_Dimtime_out"
                    Slx_Menuconfig_DimTime_out = Val(.GetAttribute(0).ToString)
                Case "Slx_Menucfg_Outbuf"
                    Slx_Menuconfig_Outbuf = Val(.GetAttribute(0).ToString)
                Case "Slx_Menucfg_Savebuf"
                    Slx_Menuconfig_Savebuf = Val(.GetAttribute(0).ToString)
                Case "Slx_Menucfg_Savemode"
                    Slx_Menuconfig_Savemode = Val(.GetAttribute(0).ToString)
                Case "Slx_Menucfg_SLPagetmo"
                    Slx_Menuconfig_SLPagetmo = Val(.GetAttribute(0).ToString)
                ' Time_in and Time_out are separate from the Dimtime pair above and fill their own
                ' fields.
                Case "Slx_Menucfg_Time_in"
                    Slx_Menuconfig_Time_in = Val(.GetAttribute(0).ToString)
                Case "Slx_Menucfg_Time_out"
                    Slx_Menuconfig_Time_out = Val(.GetAttribute(0).ToString)
                Case "Slx_Menucfg_Trigger"
                    Slx_Menuconfig_Trigger = Val(.GetAttribute(0).ToString)
                ' StaticFilter and Telnet_on are direct Val writes, so an element without
                ' attributes throws from GetAttribute(0) out of this method.
                Case "StaticFilter"
                    StaticFilter = Val(.GetAttribute(0).ToString)
                Case "Telnet_on"
                    Telnet_on = Val(.GetAttribute(0).ToString)
                ' TermPort6 and TermPort7 are the only TermPort elements with a case. Any other
                ' TermPort number falls through.
                Case "TermPort6"
                    TermPort6 = Val(.GetAttribute(0).ToString)
                Case "TermPort7"
                    TermPort7 = Val(.GetAttribute(0).ToString)
                ' This_Station is stored from Val, so a value such as "3.0" stores 3 and "x"
                ' stores 0.
                Case "This_Station"
                    This_Station = Val(.GetAttribute(0).ToString)
                Case "Timeout_In1"
                    ' Only inputs 1 and 2 have a timeout element here.
                    MG_Timeouts.valMG_Timeout.valDMXIn1_Tmo = Val(.GetAttribute(0).ToString)
                ' Timeout_In2 writes only the MG timeout set. Unlike the outputs, the inputs have
                ' no RC counterpart here.
                Case "Timeout_In2"
                    MG_Timeouts.valMG_Timeout.valDMXIn2_Tmo = Val(.GetAttribute(0).ToString)
                Case "Timeout_Out1"
                    ' Timeout_Out1 to Timeout_Out4 also write the output behaviour, which
                    ' DMX_OutBehaviour1 to DMX_OutBehaviour4 set too, so the later element in the
                    ' file wins. Timeout_Out5 to Timeout_Out8 do not touch the behaviour.
                    Try : DMX_OutputBehaviour.DMXOut1_Behaviour = Val(.GetAttribute(0).ToString) : Catch : End Try
                    ' Each Try stands alone, so a behaviour value that fails conversion does not
                    ' stop the timeout fields from being written from the same text.
                    Try : MG_Timeouts.valMG_Timeout.valDMXOut1_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                    ' The MG and RC timeout sets receive the same value, each in its own Try.
                    Try : RC_Timeouts.valRC_Timeout.DMXOut1_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                ' Timeout_Out2 to Timeout_Out4 repeat the three-way write of Timeout_Out1, each
                ' for its own output number.
                Case "Timeout_Out2"
                    Try : DMX_OutputBehaviour.DMXOut2_Behaviour = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : MG_Timeouts.valMG_Timeout.valDMXOut2_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : RC_Timeouts.valRC_Timeout.DMXOut2_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                Case "Timeout_Out3"
                    Try : DMX_OutputBehaviour.DMXOut3_Behaviour = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : MG_Timeouts.valMG_Timeout.valDMXOut3_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : RC_Timeouts.valRC_Timeout.DMXOut3_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                Case "Timeout_Out4"
                    Try : DMX_OutputBehaviour.DMXOut4_Behaviour = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : MG_Timeouts.valMG_Timeout.valDMXOut4_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : RC_Timeouts.valRC_Timeout.DMXOut4_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                ' Timeout_Out5 writes two fields instead of three. The MG field name keeps its val
                ' prefix, while the RC one does not.
                Case "Timeout_Out5"
                    Try : MG_Timeouts.valMG_Timeout.valDMXOut5_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : RC_Timeouts.valRC_Timeout.DMXOut5_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                Case "Timeout_Out6"
                    Try : MG_Timeouts.valMG_Timeout.valDMXOut6_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : RC_Timeouts.valRC_Timeout.DMXOut6_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                Case "Timeout_Out7"
                    Try : MG_Timeouts.valMG_Timeout.valDMXOut7_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : RC_Timeouts.valRC_Timeout.DMXOut7_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                Case "Timeout_Out8"
                    Try : MG_Timeouts.valMG_Timeout.valDMXOut8_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                    Try : RC_Timeouts.valRC_Timeout.DMXOut8_Tmo = Val(.GetAttribute(0).ToString) : Catch : End Try
                ' UDP_Checksum_Off and UDP_Send_Checksum_Off both store into UDP_ChkSOff, so when
                ' a file holds both elements, the later one decides the value.
                Case "UDP_Checksum_Off"
                    UDP_ChkSOff = Val(.GetAttribute(0).ToString)
                Case "UDP_Send_Checksum_Off"
                    UDP_ChkSOff = Val(.GetAttribute(0).ToString)
                Case "Syslog_IP"
                    ' IPAddress.Parse throws FormatException on text it cannot parse. Nothing
                    ' catches it here, so it reaches the caller and the syslog address stays
                    ' unchanged.
                    valSyslog_IP = IPAddress.Parse(prepare_to_parse(.GetAttribute(0).ToString))
                ' Syslog_Port, Log_Priority, LogTargets and LogSources are direct Val writes. A
                ' port such as "514" stores 514, and text Val cannot read stores 0.
                Case "Syslog_Port"
                    valSyslog_Port = Val(.GetAttribute(0).ToString)
                Case "Log_Priority"
                    valLog_Priority = Val(.GetAttribute(0).ToString)
                Case "LogTargets"
                    valLogTargets = Val(.GetAttribute(0).ToString)
                Case "LogSources"
                    valLogSources = Val(.GetAttribute(0).ToString)
            End Select
            ' xml_ok and datei are never changed from the values set at the start of this method.
            Return Get_to_Return
        End With    'ENDE PARAMS
    End Function

#End Region


End Class
End Namespace
