' Shows a device's status in six labels and handles clicks in the tree view's context menu.
' StatePanel receives up to three protocol replies and sorts them by type. It then writes the
' labels in fixed stages, so a later stage overwrites text from an earlier one. The
' device-specific layout for a DALDARELReply is chosen by its OEM number. Both StatePanel and the
' menu handler read the shared messagelock counter: the panel re-enables PropertyGrid1 only when
' it is zero, and the menu ignores clicks while it is above zero.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports System.Environment

Imports GaltaLio.Helper.CCoreHelper
Imports GaltaLio.Protocol


Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

#Region "subs"

    ''' <summary>
    ''' Fills the six status labels from up to three replies passed in any order. Each argument is
    ''' sorted by its runtime type, and a later argument replaces an earlier one of the same type.
    ''' The sections then run in a fixed order: DALDARELReply, ArtReply, LSSRCReply, dimmer reply. A
    ''' later section overwrites labels that an earlier one filled.
    ''' </summary>
    Sub StatePanel(ByVal prot, Optional ByVal prot2 = Nothing, Optional ByVal prot3 = Nothing)

        ' Only the first argument can set this message, so a second or third argument of an
        ' unknown type is ignored without a message. The message is shown only if no argument
        ' matched a known type.
        Dim errormessage As String = String.Empty

        ' t_arg, t_arg0, t_arg1 and t_DimmReply hold one reply each. Each stays Nothing unless an
        ' argument of its type arrives, and the later stages test them for Nothing.
        Dim t_arg As Protocol.ArtReply = Nothing, t_arg0 As Protocol.DALDARELReply = Nothing, t_arg1 As Protocol.LSSRCReply = Nothing, t_DimmReply As Protocol.DALDARELDimReply = Nothing


        ' wenn kein Typ passt z.b. feherlmessage
        If TypeOf prot Is Protocol.ArtReply Then t_arg = prot Else If TypeOf prot Is Protocol.DALDARELReply Then t_arg0 = prot Else If TypeOf prot Is Protocol.LSSRCReply Then t_arg1 = prot Else If TypeOf prot Is Protocol.DALDARELDimReply Then t_DimmReply = prot Else errormessage = My.Resources.Strings.Str_Kein_Geraet_ausgewaehlt
        ' prot2 and prot3 are checked the same way as prot, and they come after it. If two
        ' arguments have the same type, the later argument wins.
        If TypeOf prot2 Is Protocol.ArtReply Then t_arg = prot2 Else If TypeOf prot2 Is Protocol.DALDARELReply Then t_arg0 = prot2 Else If TypeOf prot2 Is Protocol.LSSRCReply Then t_arg1 = prot2 Else If TypeOf prot2 Is Protocol.DALDARELDimReply Then t_DimmReply = prot2 Else
        If TypeOf prot3 Is Protocol.ArtReply Then t_arg = prot3 Else If TypeOf prot3 Is Protocol.DALDARELReply Then t_arg0 = prot3 Else If TypeOf prot3 Is Protocol.LSSRCReply Then t_arg1 = prot3 Else If TypeOf prot3 Is Protocol.DALDARELDimReply Then t_DimmReply = prot3 Else

        ' These values are copied from the DALDARELReply before the OEM switch. Only the case 2130
        ' layout reads the four PSU states.
        Dim lssoem As String, state_1, state_2, state_3, state_4 As PSU_State

        If t_arg0 IsNot Nothing Then
            lssoem = t_arg0.OEM
            state_1 = t_arg0.PSU_Output_1.State_PSU
            state_2 = t_arg0.PSU_Output_2.State_PSU
            state_3 = t_arg0.PSU_Output_3.State_PSU
            state_4 = t_arg0.PSU_Output_4.State_PSU

            ' The OEM value picks the layout. An OEM value with no matching Case writes no labels,
            ' so the labels keep their earlier text unless a later stage replaces it.
            Select Case lssoem

                Case 1138 'MG 

                    ' The running time is shown in one of three forms by day count. With zero days
                    ' the whole text is used. With one or more days, the day count and a singular
                    ' or plural word come first, then the text after the first '.'. For example,
                    ' "2.05:10:00" becomes "2", the plural word, then "05:10:00". The same pattern
                    ' appears in the other OEM cases.
                    Select Case t_arg0.Counters.Running_Time.Days
                        Case 0
                            statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.ToString()
                        Case 1
                            statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.Days.ToString + My.Resources.Strings.Str_Tag + t_arg0.Counters.Running_Time.ToString().Split(".")(1)
                        Case Else
                            statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.Days.ToString + My.Resources.Strings.Str_Tage + t_arg0.Counters.Running_Time.ToString().Split(".")(1)
                    End Select
                    statelb2.Text = My.Resources.Strings.Str_Typ
                    ' The type suffix is built from prefix tests, and more than one test can
                    ' match. If Component_Info2 starts with "external" and Component_Info3 starts
                    ' with "not av", only "MasterGate" is added. If Component_Info3 starts with
                    ' anything else, " SL" text is added whatever Component_Info2 holds.
                    If (t_arg0.Hardware.Component_Info2.StartsWith("external") Or t_arg0.Hardware.Component_Info2.StartsWith("internal")) And t_arg0.Hardware.Component_Info3.StartsWith("not av") Then statelb2.Text += "MasterGate"
                    If t_arg0.Hardware.Component_Info2.StartsWith("DMX104") Then statelb2.Text += "MasterGate +4"
                    If Not t_arg0.Hardware.Component_Info3.StartsWith("not av") Then statelb2.Text += "MasterGate SL"
                    statelb3.Text = My.Resources.Strings.Str_empfange_Pakete + t_arg0.Network.RX_Packets.ToString()
                    ' Label 4 is cleared so that no text from an earlier layout stays there.
                    statelb4.Text = ""
                    statelb5.Text = "Prot.RX/TX: " + t_arg0.NWProt.ToString + " / " + t_arg0.NWProt_Send.ToString
                    statelb6.Text = "Temp: " + t_arg0.Hardware.Temp_Board

                Case 2128 'sigma +

                    Dim string1, string2 As String
                    string1 = "" : string2 = ""

                    ' The merge mode is compared by its text form. Only the exact text "0x10" maps
                    ' to Input1, and every other value, including an unknown one, shows Input2.
                    If t_arg0.DMX_Output_3.Mergemode.ToString = "0x10" Then string1 = "Input1" Else string1 = "Input2"
                    If t_arg0.DMX_Output_4.Mergemode.ToString = "0x10" Then string2 = "Input1" Else string2 = "Input2"

                    statelb1.Text = ""
                    statelb2.Text = My.Resources.Strings.Str_Schaltstatus
                    statelb3.Text = My.Resources.Strings.Str_Output1_geschalten_von + string1
                    statelb4.Text = My.Resources.Strings.Str_Output2_geschalten_von + string2
                    statelb5.Text = ""
                    statelb6.Text = ""
                    ' The labels hold their own copies of the text, so clearing these locals does
                    ' not change what is shown.
                    string2 = Nothing : string1 = Nothing

                Case 2129 ' GMA XP

                    Select Case t_arg0.Counters.Running_Time.Days
                        Case 0
                            statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.ToString
                        Case 1
                            statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.Days.ToString + My.Resources.Strings.Str_Tag + t_arg0.Counters.Running_Time.ToString.Split(".")(1)
                        Case Else
                            statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.Days.ToString + My.Resources.Strings.Str_Tage + t_arg0.Counters.Running_Time.ToString.Split(".")(1)
                    End Select
                    statelb2.Text = My.Resources.Strings.Str_Port_Konfiguration

                    ' Each port adds a marker when its Config is 1 or more. The order is input
                    ' then output for ports 1 to 4, and only the fourth pair adds no trailing
                    ' comma. For example, only input 1 and output 2 configured gives "In,Out,".
                    If Not t_arg0.DMX_Input_1.valDMXInProp.Config < 1 Then statelb2.Text += "In,"
                    If Not t_arg0.DMX_Output_1.valDMX_Outputs.Config < 1 Then statelb2.Text += "Out,"
                    If Not t_arg0.DMX_Input_2.valDMXInProp.Config < 1 Then statelb2.Text += "In,"
                    If Not t_arg0.DMX_Output_2.valDMX_Outputs.Config < 1 Then statelb2.Text += "Out,"
                    If Not t_arg0.DMX_Input_3.valDMXInProp.Config < 1 Then statelb2.Text += "In,"
                    If Not t_arg0.DMX_Output_3.valDMX_Outputs.Config < 1 Then statelb2.Text += "Out,"
                    If Not t_arg0.DMX_Input_4.valDMXInProp.Config < 1 Then statelb2.Text += "In"
                    If Not t_arg0.DMX_Output_4.valDMX_Outputs.Config < 1 Then statelb2.Text += "Out"
                    ' If no port added a marker, the label still equals the bare prefix, and the
                    ' "not reported" text is added instead.
                    If statelb2.Text = My.Resources.Strings.Str_Port_Konfiguration Then statelb2.Text = My.Resources.Strings.Str_Port_Konfiguration + My.Resources.Strings.Str_nicht_gemeldet

                    statelb3.Text = My.Resources.Strings.Str_empfange_Pakete + t_arg0.Network.RX_Packets.ToString()
                    statelb4.Text = My.Resources.Strings.Str_RX_Dropped_Pakete + t_arg0.Network.RX_Dropped.ToString()
                    statelb5.Text = "Prot.RX/TX: " + t_arg0.NWProt.ToString + " / " + t_arg0.NWProt_Send.ToString
                    ' The maximum temperature is left out when its text ends in "gbar" or starts
                    ' with "0". Otherwise it is shown in brackets after the board temperature.
                    If t_arg0.Hardware.Temp_max_MP.EndsWith("gbar") Or t_arg0.Hardware.Temp_max_MP.StartsWith("0") Then
                        statelb6.Text = "Temp: " + t_arg0.Hardware.Temp_Board.ToString()
                    Else
                        statelb6.Text = "Temp: " + t_arg0.Hardware.Temp_Board.ToString() + " (" + t_arg0.Hardware.Temp_max_MP.ToString() + " max.)"
                    End If

                Case 3904 'sigma + SL
                    Select Case t_arg0.Counters.Running_Time.Days
                        Case 0
                            statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.ToString
                        Case 1
                            statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.Days.ToString + My.Resources.Strings.Str_Tag + t_arg0.Counters.Running_Time.ToString.Split(".")(1)
                        Case Else
                            statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.Days.ToString + My.Resources.Strings.Str_Tage + t_arg0.Counters.Running_Time.ToString.Split(".")(1)
                    End Select
                    statelb2.Text = My.Resources.Strings.Str_Typ
                    ' Here the type text is Component_Info3 as it is, with no prefix matching as
                    ' in case 1138.
                    statelb2.Text += t_arg0.Hardware.Component_Info3.ToString
                    statelb3.Text = My.Resources.Strings.Str_empfange_Pakete + t_arg0.Network.RX_Packets.ToString()
                    ' Label 4 is not set in this case, so it keeps the text from before this call
                    ' unless a later stage writes it.
                    statelb5.Text = "Prot.RX/TX: " + t_arg0.NWProt.ToString + " / " + t_arg0.NWProt_Send.ToString
                    statelb6.Text = "Temp: " + t_arg0.Hardware.Temp_Board

                Case 1141 ' Flex

                    Select Case t_arg0.Counters.Running_Time.Days
                        Case 0
                            statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.ToString
                        Case 1
                            statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.Days.ToString + My.Resources.Strings.Str_Tag + t_arg0.Counters.Running_Time.ToString.Split(".")(1)
                        Case Else
                            statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.Days.ToString + My.Resources.Strings.Str_Tage + t_arg0.Counters.Running_Time.ToString.Split(".")(1)
                    End Select
                    ' In this layout, label 5 holds the temperature and label 6 holds the port
                    ' configuration.
                    If t_arg0.Hardware.Temp_max_MP.EndsWith("gbar") Or t_arg0.Hardware.Temp_max_MP.StartsWith("0") Then
                        statelb5.Text = "Temp:   " + t_arg0.Hardware.Temp_Board.ToString()
                    Else
                        statelb5.Text = "Temp:   " + t_arg0.Hardware.Temp_Board.ToString() + " (" + t_arg0.Hardware.Temp_max_MP.ToString() + " max.)"
                    End If
                    statelb6.Text = ""

                    If Not t_arg0.DMX_Input_1.valDMXInProp.Config < 1 Then statelb6.Text += "In,"
                    If Not t_arg0.DMX_Output_1.valDMX_Outputs.Config < 1 Then statelb6.Text += "Out,"
                    If Not t_arg0.DMX_Input_2.valDMXInProp.Config < 1 Then statelb6.Text += "In,"
                    If Not t_arg0.DMX_Output_2.valDMX_Outputs.Config < 1 Then statelb6.Text += "Out,"
                    If Not t_arg0.DMX_Input_3.valDMXInProp.Config < 1 Then statelb6.Text += "In,"
                    If Not t_arg0.DMX_Output_3.valDMX_Outputs.Config < 1 Then statelb6.Text += "Out,"
                    If Not t_arg0.DMX_Input_4.valDMXInProp.Config < 1 Then statelb6.Text += "In"
                    If Not t_arg0.DMX_Output_4.valDMX_Outputs.Config < 1 Then statelb6.Text += "Out"
                    If statelb6.Text = "" Then statelb6.Text = My.Resources.Strings.Str_Port_Konfiguration + My.Resources.Strings.Str_nicht_gemeldet

                Case 2130 'Power

                    Dim Revision As String = ""

                    ' The revision comes from the ArtReply, so this layout needs an ArtReply among
                    ' the arguments as well. Without one, Revision stays empty and this case
                    ' writes no labels.
                    If t_arg IsNot Nothing Then Revision = t_arg.Revision

                    If Revision.Length > 0 Then
                        ' Val reads the leading number of the revision text. For example, "12"
                        ' gives 12, which selects the four-output layout, while "10" selects the
                        ' single-output layout in the Else branch.
                        If Val(Revision) >= 11 Then
                            Select Case t_arg0.Counters.Running_Time.Days
                                Case 0
                                    statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.ToString
                                Case 1
                                    statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.Days.ToString + My.Resources.Strings.Str_Tag + t_arg0.Counters.Running_Time.ToString.Split(".")(1)
                                Case Else
                                    statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.Days.ToString + My.Resources.Strings.Str_Tage + t_arg0.Counters.Running_Time.ToString.Split(".")(1)
                            End Select

                            statelb2.Text = My.Resources.Strings.Str_Schaltstatus

                            ' PSU_EIN is tested with a bitwise And on the state flags. Any
                            ' non-zero result counts as ON. The fixed-width padding keeps the four
                            ' values lined up.
                            If state_1 And PSU_State.PSU_EIN Then statelb2.Text += "ON   " Else statelb2.Text += "OFF  "
                            If state_2 And PSU_State.PSU_EIN Then statelb2.Text += "ON   " Else statelb2.Text += "OFF  "
                            If state_3 And PSU_State.PSU_EIN Then statelb2.Text += "ON   " Else statelb2.Text += "OFF  "
                            If state_4 And PSU_State.PSU_EIN Then statelb2.Text += "ON" Else statelb2.Text += "OFF"

                            statelb3.Text = My.Resources.Strings.Str_Primaere_Spannung
                            ' Each voltage text loses its last two characters before it is shown.
                            ' For example, "24 V" becomes "24". Each voltage string must be at
                            ' least two characters long, or Remove throws.
                            statelb3.Text += t_arg0.PSU_Output_1.Output_Voltage_PSU.Remove(t_arg0.PSU_Output_1.Output_Voltage_PSU.Length - 2, 2) + ",  "
                            statelb3.Text += t_arg0.PSU_Output_2.Output_Voltage_PSU.Remove(t_arg0.PSU_Output_2.Output_Voltage_PSU.Length - 2, 2) + ",  "
                            statelb3.Text += t_arg0.PSU_Output_3.Output_Voltage_PSU.Remove(t_arg0.PSU_Output_3.Output_Voltage_PSU.Length - 2, 2) + ",  "
                            statelb3.Text += t_arg0.PSU_Output_4.Output_Voltage_PSU.Remove(t_arg0.PSU_Output_4.Output_Voltage_PSU.Length - 2, 2)

                            statelb4.Text = My.Resources.Strings.Str_Maximalstrom
                            ' The raw current is converted to Integer and divided by 10, and VB's
                            ' '/' gives a Double. For example, 25 becomes 2.5 before NormSingle
                            ' formats it.
                            statelb4.Text += NormSingle(CInt(t_arg0.PSU_Output_1.Maximal_Current_PSU) / 10) + "   "
                            statelb4.Text += NormSingle(CInt(t_arg0.PSU_Output_2.Maximal_Current_PSU) / 10) + "   "
                            statelb4.Text += NormSingle(CInt(t_arg0.PSU_Output_3.Maximal_Current_PSU) / 10) + "   "
                            statelb4.Text += NormSingle(CInt(t_arg0.PSU_Output_4.Maximal_Current_PSU) / 10)

                            statelb5.Text = My.Resources.Strings.Str_Modus
                            statelb5.Text += t_arg0.PSU_Output_1.Controlmode_PSU.ToString + ", "
                            statelb5.Text += t_arg0.PSU_Output_2.Controlmode_PSU.ToString + ", "
                            statelb5.Text += t_arg0.PSU_Output_3.Controlmode_PSU.ToString + ", "
                            statelb5.Text += t_arg0.PSU_Output_4.Controlmode_PSU.ToString

                            If t_arg0.Hardware.Temp_max_MP.EndsWith("gbar") Or t_arg0.Hardware.Temp_max_MP.StartsWith("0") Then
                                statelb6.Text = "Temp: " + t_arg0.Hardware.Temp_Board.ToString()
                            Else
                                statelb6.Text = "Temp: " + t_arg0.Hardware.Temp_Board.ToString() + " (" + t_arg0.Hardware.Temp_max_MP.ToString() + " max.)"
                            End If
                        Else
                            Select Case t_arg0.Counters.Running_Time.Days
                                Case 0
                                    statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.ToString()
                                Case 1
                                    statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.Days.ToString + My.Resources.Strings.Str_Tag + t_arg0.Counters.Running_Time.ToString().Split(".")(1)
                                Case Else
                                    statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.Days.ToString + My.Resources.Strings.Str_Tage + t_arg0.Counters.Running_Time.ToString().Split(".")(1)
                            End Select

                            ' The single-output layout shows only output 1 for switch state,
                            ' voltage, current and mode.
                            statelb2.Text = My.Resources.Strings.Str_Schaltstatus
                            If state_1 And PSU_State.PSU_EIN Then statelb2.Text += "ON   " Else statelb2.Text += "OFF  "

                            statelb3.Text = My.Resources.Strings.Str_Primaere_Spannung
                            statelb3.Text += t_arg0.PSU_Output_1.Output_Voltage_PSU.Remove(t_arg0.PSU_Output_1.Output_Voltage_PSU.Length - 2, 2)

                            statelb4.Text = My.Resources.Strings.Str_Maximalstrom
                            statelb4.Text += NormSingle(CInt(t_arg0.PSU_Output_1.Maximal_Current_PSU) / 10) + "   "

                            statelb5.Text = My.Resources.Strings.Str_Modus
                            statelb5.Text += t_arg0.PSU_Output_1.Controlmode_PSU.ToString

                            If t_arg0.Hardware.Temp_max_MP.EndsWith("gbar") Or t_arg0.Hardware.Temp_max_MP.StartsWith("0") Then
                                statelb6.Text = "Temp: " + t_arg0.Hardware.Temp_Board.ToString()
                            Else
                                statelb6.Text = "Temp: " + t_arg0.Hardware.Temp_Board.ToString() + " (" + t_arg0.Hardware.Temp_max_MP.ToString() + " max.)"
                            End If
                        End If

                    End If

                Case 1139

                    Select Case t_arg0.Counters.Running_Time.Days
                        Case 0
                            statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.ToString
                        Case 1
                            statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.Days.ToString + My.Resources.Strings.Str_Tag + t_arg0.Counters.Running_Time.ToString.Split(".")(1)
                        Case Else
                            statelb1.Text = My.Resources.Strings.Str_Running + t_arg0.Counters.Running_Time.Days.ToString + My.Resources.Strings.Str_Tage + t_arg0.Counters.Running_Time.ToString.Split(".")(1)
                    End Select
                    ' Label 2 shows Component_Info2 with no prefix. This case uses the NWProtGMA
                    ' counters rather than NWProt.
                    statelb2.Text = t_arg0.Hardware.Component_Info2.ToString
                    statelb3.Text = My.Resources.Strings.Str_empfange_Pakete + t_arg0.Network.RX_Packets.ToString()
                    statelb5.Text = "Prot.RX/TX: " + t_arg0.NWProtGMA.ToString + " / " + t_arg0.NWProtGMA_Send.ToString
                    statelb6.Text = "Temp: " + t_arg0.Hardware.Temp_Board

                Case 2131 ' GMA XP

                    Dim LED_Linear, LED_Sync, Demo As String

                    ' System Konfiguration
                    LED_Linear = t_arg0.LED_Linear.ToString
                    LED_Sync = t_arg0.LED_Sync.ToString
                    Demo = t_arg0.DEMO_Mode.ToString
                    ' The enum values are compared by name. Any LED_Linear other than
                    ' "logarithmic" is shown as linear, and any LED_Sync or DEMO_Mode other than
                    ' "_on" is shown as off.
                    If LED_Linear = "logarithmic" Then LED_Linear = My.Resources.Strings.Str_logarithmic Else LED_Linear = My.Resources.Strings.Str_linear
                    If LED_Sync = "_on" Then LED_Sync = My.Resources.Strings.Str_on Else LED_Sync = My.Resources.Strings.Str_off
                    If Demo = "_on" Then Demo = My.Resources.Strings.Str_on Else Demo = My.Resources.Strings.Str_off

                    ' This layout writes labels 1 to 4 only. Labels 5 and 6 keep their earlier
                    ' text.
                    statelb1.Text = My.Resources.Strings.Str_Spannung + "              " + t_arg0.Hardware.Batt
                    statelb2.Text = My.Resources.Strings.Name_LED_Kurve + " :            " + LED_Linear
                    statelb3.Text = My.Resources.Strings.Name_LED_Sync + " : " + LED_Sync
                    statelb4.Text = My.Resources.Strings.Name_DEMO + " :      " + Demo
                    Demo = Nothing : LED_Sync = Nothing : LED_Linear = Nothing


                Case 255 ' Bootloader

                    ' The bootloader layout is shown only with an ArtReply whose revision reads as
                    ' 90 or more. Otherwise case 255 changes no labels.
                    If t_arg IsNot Nothing AndAlso Val(t_arg.Revision) >= 90 Then
                        statelb1.Text = "Bootloader Firmware!"
                        statelb2.Text = "Can only be used for uploads!"
                        statelb3.Text = "Firmware " + t_arg0.Software.Software_Version
                        statelb4.Text = t_arg0.Software.SW_Date_Time
                        statelb5.Text = "RAM size " + t_arg0.Hardware.RAM_Size.ToString + " kbytes"
                        statelb6.Text = "Prog size " + t_arg0.Software.Prog_Size.ToString + " bytes"
                    End If

            End Select
            ' These locals are cleared after the OEM switch, and nothing later in the method reads
            ' them.
            state_4 = Nothing : state_3 = Nothing : state_2 = Nothing : state_1 = Nothing : lssoem = Nothing

        End If

        ' This block runs after the DALDAREL layouts, so a reply whose short name starts with "DALDAREL
        ' GaltaLio" replaces all six labels.
        If t_arg IsNot Nothing Then
            ' A reply whose short name does not start this way leaves the labels from the OEM
            ' layout as they are.
            If t_arg.Shortname.StartsWith("DALDAREL GaltaLio") = True Then
                statelb1.Text = "Host-IP : " + t_arg.IP
                ' The second comma-separated field of NodeReport is shown. The report must contain
                ' at least one comma, or the index throws.
                statelb2.Text = t_arg.NodeReport.Split(",")(1)
                statelb3.Text = ""
                statelb4.Text = t_arg.Longname
                statelb5.Text = ""
                statelb6.Text = ""

            End If

        End If


        If t_arg1 IsNot Nothing Then
            ' The device count from the LSSRCReply replaces label 4 only, so the other five labels
            ' keep the text from earlier stages.
            statelb4.Text = My.Resources.Strings.Str_Geraete_in_Datenaustausch + " : " + Devices_in_DataExchange(t_arg1).ToString
        End If

        ' The dimmer stage runs last, so it overwrites labels 2, 3, 4 and 6. It leaves label 5 and
        ' keeps the label 1 text from earlier stages.
        If t_DimmReply IsNot Nothing Then

            statelb1.Text = statelb1.Text
            ' Dimmer_Type_neu is converted to Integer and then to its decimal text before the
            ' lookup.
            statelb2.Text = "Typ : " + Get_Dimmertype_String(CInt(t_DimmReply.Dimmer_Type_neu).ToString)


            ' Remove(Length - 2) drops the last two characters of each phase current. The summed
            ' current in label 4 is shown unchanged.
            statelb3.Text = "Iakt (A): " + t_DimmReply.Input_Current1.Remove(t_DimmReply.Input_Current1.Length - 2) + "  " + t_DimmReply.Input_Current2.Remove(t_DimmReply.Input_Current2.Length - 2) + "  " + t_DimmReply.Input_Current3.Remove(t_DimmReply.Input_Current3.Length - 2)
            statelb4.Text = "Isum : " + t_DimmReply.Input_Current4

            ' The three line voltages are shortened the same way as the currents, and each must be
            ' at least two characters long.
            statelb6.Text = "Uakt (V): " + t_DimmReply.Line_Voltage1.Remove(t_DimmReply.Line_Voltage1.Length - 2) + "  " + t_DimmReply.Line_Voltage2.Remove(t_DimmReply.Line_Voltage2.Length - 2) + "  " + t_DimmReply.Line_Voltage3.Remove(t_DimmReply.Line_Voltage3.Length - 2)


        End If
        ' This branch runs only when no argument matched any type. Label 1 then shows the first
        ' argument's error text, or is cleared if there is none, and the other five labels are
        ' cleared.
        If t_arg0 Is Nothing And t_arg1 Is Nothing And t_arg Is Nothing And t_DimmReply Is Nothing Then


            If errormessage.Equals(String.Empty) = False Then
                statelb1.Text = errormessage
            Else
                statelb1.Text = ""
            End If
            statelb2.Text = ""
            statelb3.Text = ""
            statelb4.Text = ""
            statelb5.Text = ""
            statelb6.Text = ""
        End If
        ' The panel is sent to the back of its container's z-order after every update, whatever
        ' replies were passed in.
        statepn.SendToBack()
        ' The property grid is re-enabled only when no message lock is held. While messagelock is
        ' above zero, it keeps whatever Enabled state it had.
        If messagelock = 0 Then PropertyGrid1.Enabled = True
    End Sub
#End Region
    ''' <summary>
    ''' A missing selection makes TreeView1.SelectedNode throw, and the empty Catch swallows that.
    ''' Every path leaves the method without further action.
    ''' </summary>
    Private Sub cms_Closed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs)

        Try
            If TreeView1.SelectedNode.Tag Is Nothing Then Exit Sub

        Catch : End Try

    End Sub

    Private Sub cms_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        ' Menu clicks are ignored entirely while a message lock is held, just as StatePanel holds
        ' back the property grid.
        If messagelock > 0 Then Exit Sub


        ' The stored password is cleared before any menu action runs, so each action starts
        ' without one.
        Passwort = String.Empty

        Dim state As Integer
        Try
            ' The action is chosen by the item's position in CMenu, not by its text. Inserting or
            ' reordering menu items changes which branch runs.
            state = CMenu.Items.IndexOf(e.ClickedItem)
        Catch ex As Exception : Exit Sub
        End Try

        ' Indexes 1, 2 and 8 have empty branches and leave the menu visible. Index 6 and any index
        ' outside the listed ones fall to Case Else, which only hides the menu.
        Select Case state

            Case 0 'Status
                Dim parent As TreeNode
                Dim nodetag As GaltaLio.Protocol.ArtReply
                Try
                    parent = TreeView1.SelectedNode.Parent
                    nodetag = TreeView1.SelectedNode.Tag
                Catch ex As Exception : Exit Sub
                End Try


                ' The status view is offered only for a root node that has child nodes. A selected
                ' child node, or a root with no children, does nothing.
                If parent Is Nothing Then
                    If TreeView1.SelectedNode.Nodes.Count = 0 Then Exit Sub
                    CMenu.Visible = False

                    Try
                        ' Statusview2 opens, owned by this form, only when the node's firmware
                        ' version does not start with "2".
                        If nodetag.FirmwareVersion.StartsWith("2") = False Then
                            Statusview2.Show(Me)
                        End If
                    Catch ex As Exception
                        ' If reading the node's own tag fails, the parent's tag is tried instead.
                        ' Any failure there ends the handler without a message.
                        Try
                            If DirectCast(parent.Tag, Protocol.ArtReply).FirmwareVersion.StartsWith("2") = False Then
                                Statusview2.Show(Me)
                            End If
                        Catch : Exit Sub
                        End Try
                    End Try
                End If


            Case 1 'Blinkenabstimmung       
            Case 2 'Temperatureinstellung

            Case 3 'Identify machs
                ' The menu is hidden before each delegated action, so it is closed while that
                ' action runs.
                CMenu.Visible = False
                IdentifizierenToolStripMenuItem_Click(sender, e)
            Case 4
                CMenu.Visible = False
                ResetToolStripMenuItem_Click(sender, e)
            Case 5 'Factorysettings
                CMenu.Visible = False
                WerkseinstellungenToolStripMenuItem_Click(sender, e)

            Case 7 'Firmware updating machs
                CMenu.Visible = False
                ' The firmware update is started directly through FirmwareUpdater rather than
                ' through a menu item's click handler.
                FirmwareUpdater()

            Case 8 'Graphtimer
            Case 9 ' timesync

                CMenu.Visible = False
                ' The time-sync action reuses the click handler of ToolStripMenuItemTimesync and
                ' passes on this event's sender and arguments.
                ToolStripMenuItemTimesync_Click(sender, e)

            Case 10 ' partition timesync
                CMenu.Visible = False
                'Zeitsyncronisation abgeschaltet
                Dim rangierview As New RangierungView(True)


            Case Else
                CMenu.Visible = False
        End Select


    End Sub

End Class
