Imports System.ComponentModel

Namespace Protocol
Partial Public Class DALDARELDimReply
    Implements ICustomTypeDescriptor

#Region "Refresh of ProberyGrid"
    ''' <summary>
    ''' Implementing ICustomTypeDescriptor means a PropertyGrid, or any TypeDescriptor lookup on an
    ''' instance, gets this hand-built list instead of the class's reflected properties. The list is
    ''' built again on every call from Revision, Pin, the dimmer type fields, the language setting
    ''' and the NonDim flags. Nothing is cached between calls.
    ''' </summary>
    Public Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties 'Liefert alle Eigenschaften die momentan angezeigt werden sollen
        ' Passing Nothing gives an empty, writable collection. Each pds.Add appends, so the order
        ' of the Add calls below is the order of the descriptors in the returned collection.
        Dim pds As New PropertyDescriptorCollection(Nothing)
        Dim ReadOnly_Onlinearbeit As Boolean = True

        ' Val reads only the leading digits of Revision, so "21b" counts as 21, and text with no
        ' leading number gives 0 and falls to Case Else. Each arm builds a fresh list, so a
        ' changed revision, Pin, dimmer type or language shows on the next grid refresh.
        Select Case Val(Revision)
            ' Val returns a Double and Case compares it numerically, so "22" and "22.0" both match
            ' here. "21.5" matches no listed value and falls to Case Else. Before the channel
            ' rows, this arm always adds 27 fixed rows: 1 dimmer type, 3 phase, 3 calibration, 5
            ' current limit, 2 error, 4 channel or bypass, 2 timing and 7 measurement.
            Case 21, 22, 24
                ' Pin is compared as an exact string. "1109" and "11097" each match only their own
                ' checks, so with "11097" the Line_Volt_Cal rows get True and every "1109" row
                ' gets False. The True/False argument is the only difference between the two
                ' branches.
                If Pin.ToString = "1109" Then
                    ' The dimmer type row comes first in every arm. In this arm it is the
                    ' Dimmer_Type_neu descriptor, and only the old-type arm uses Dimmer_Type_alt.
                    pds.Add(New Descriptor_Dimmer_Type_neu("3. Parameter", True))
                Else
                    pds.Add(New Descriptor_Dimmer_Type_neu("3. Parameter", False))
                End If

                If Pin.ToString = "1109" Then
                    ' The three phase connection rows are always added as a group of three, with
                    ' one shared flag from the "1109" check. Revisions 23 and 25 skip this group
                    ' entirely.
                    pds.Add(New Descriptor_Phase_Conn1("3. Parameter", True))
                    pds.Add(New Descriptor_Phase_Conn2("3. Parameter", True))
                    pds.Add(New Descriptor_Phase_Conn3("3. Parameter", True))
                Else
                    pds.Add(New Descriptor_Phase_Conn1("3. Parameter", False))
                    pds.Add(New Descriptor_Phase_Conn2("3. Parameter", False))
                    pds.Add(New Descriptor_Phase_Conn3("3. Parameter", False))
                End If
                ' This check uses the other service code, "11097", not "1109".
                If Pin.ToString = "11097" Then
                    ' The three line voltage calibration rows share one flag, set only by the
                    ' exact Pin "11097". The same pattern repeats in all three arms.
                    pds.Add(New Descriptor_Line_Volt_Cal1("3. Parameter", True))
                    pds.Add(New Descriptor_Line_Volt_Cal2("3. Parameter", True))
                    pds.Add(New Descriptor_Line_Volt_Cal3("3. Parameter", True))
                Else
                    pds.Add(New Descriptor_Line_Volt_Cal1("3. Parameter", False))
                    pds.Add(New Descriptor_Line_Volt_Cal2("3. Parameter", False))
                    pds.Add(New Descriptor_Line_Volt_Cal3("3. Parameter", False))
                End If
                ' These rows carry no Pin flag, so they are added unchanged for every service
                ' code.
                pds.Add(New Descriptor_Nom_Line_Voltage1("3. Parameter"))
                ' These three per-line limits and the sum limit below are the non-WM descriptors.
                ' They are shared with the old-type arm, while revisions 23 and 25 swap in the WM
                ' variants.
                pds.Add(New Descriptor_Line_Max_Current1("3. Parameter"))
                pds.Add(New Descriptor_Line_Max_Current2("3. Parameter"))
                pds.Add(New Descriptor_Line_Max_Current3("3. Parameter"))
                ' The sum limit closes the five unflagged limit rows that follow the nominal
                ' voltage row.
                pds.Add(New Descriptor_Sum_Max_Current("3. Parameter"))

                If Pin.ToString = "1109" Then
                    ' Error mask and error inversion are added as a pair with the same "1109"
                    ' flag, so they always appear together.
                    pds.Add(New Descriptor_Err_Mask("3. Parameter", True))
                    pds.Add(New Descriptor_Err_Inv("3. Parameter", True))
                Else
                    pds.Add(New Descriptor_Err_Mask("3. Parameter", False))
                    pds.Add(New Descriptor_Err_Inv("3. Parameter", False))
                End If

                If Pin.ToString = "1109" Then
                    ' Channel maximum current, the offset calibration row and the two bypass rows
                    ' form one block of four. The whole block follows a single "1109" test, so all
                    ' four carry the same flag.
                    pds.Add(New Descriptor_Channel_Max_Current("3. Parameter", True))
                    ' Only Lang_enum.deutsch picks the German descriptor. Every other language
                    ' value gets the _en variant. The same rule repeats in every revision and Pin
                    ' branch.
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        pds.Add(New Descriptor_Current_Offset_Calibration("3. Parameter", True))
                    Else
                        pds.Add(New Descriptor_Current_Offset_Calibration_en("3. Parameter", True))
                    End If
                    ' BypassTime and BypassLevel always follow the calibration row, whichever
                    ' language variant was picked.
                    pds.Add(New Descriptor_BypassTime("3. Parameter", True))
                    pds.Add(New Descriptor_BypassLevel("3. Parameter", True))
                Else
                    pds.Add(New Descriptor_Channel_Max_Current("3. Parameter", False))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        pds.Add(New Descriptor_Current_Offset_Calibration("3. Parameter", False))
                    Else
                        pds.Add(New Descriptor_Current_Offset_Calibration_en("3. Parameter", False))
                    End If
                    pds.Add(New Descriptor_BypassTime("3. Parameter", False))
                    pds.Add(New Descriptor_BypassLevel("3. Parameter", False))
                End If
                ' SyncTime and JitterTime always get True, whatever the Pin.
                pds.Add(New Descriptor_SyncTime("3. Parameter", True))
                ' JitterTime follows SyncTime in every arm, so the timing pair always sits between
                ' the flagged block and the measurement rows.
                pds.Add(New Descriptor_JitterTime("3. Parameter", True))

                ' Measurement rows: only Input_Current4 is shown for revisions 21 to 25, while the
                ' old-type branch adds all four input currents.
                pds.Add(New Descriptor_Line_Voltage1("3. Parameter"))
                pds.Add(New Descriptor_Line_Voltage2("3. Parameter"))
                pds.Add(New Descriptor_Line_Voltage3("3. Parameter"))
                pds.Add(New Descriptor_Line_Freq1("3. Parameter"))
                pds.Add(New Descriptor_Line_Freq2("3. Parameter"))
                pds.Add(New Descriptor_Line_Freq3("3. Parameter"))
                ' Input_Current4 is the last fixed row. Every row added after this point in this
                ' arm depends on Dimmer_Type_neu or the NonDim flags.
                pds.Add(New Descriptor_Input_Current4("3. Parameter"))

                ' Each channel bit adds a dimmer row here and, below, a relay row with the same
                ' index. For example, with bits 2 and 4 set, Dimmer 2, Dimmer 3, Relay 2 and Relay
                ' 3 are added, with indices 1 and 2. The first channel is tested through
                ' DimmerType_neu._a1 and the rest through literal masks.
                If Dimmer_Type_neu And DimmerType_neu._a1 Then
                    ' The And gives a nonzero number when the bit is set, and a nonzero result
                    ' counts as True in the If. So each test adds its row independently of the
                    ' others. When none of the bits are set, this arm adds no dimmer or relay rows
                    ' from these tests.
                    pds.Add(New Descriptor_DimmerReply("Dimmer 1", 0))
                End If
                If Dimmer_Type_neu And 2 Then
                    pds.Add(New Descriptor_DimmerReply("Dimmer 2", 1))
                End If
                If Dimmer_Type_neu And 4 Then
                    pds.Add(New Descriptor_DimmerReply("Dimmer 3", 2))
                End If
                If Dimmer_Type_neu And 8 Then
                    pds.Add(New Descriptor_DimmerReply("Dimmer 4", 3))
                End If
                If Dimmer_Type_neu And 16 Then
                    pds.Add(New Descriptor_DimmerReply("Dimmer 5", 4))
                End If
                If Dimmer_Type_neu And 32 Then
                    pds.Add(New Descriptor_DimmerReply("Dimmer 6", 5))
                End If

                If Dimmer_Type_neu And DimmerType_neu._a1 Then
                    ' The relay tests repeat the dimmer tests with the same masks. So the rows run
                    ' in this order: standard dimmers, then standard relays, then 5kW dimmers,
                    ' then 5kW relays. They are not interleaved channel by channel.
                    pds.Add(New Descriptor_RelayReply("Relay 1", 0))
                End If
                If Dimmer_Type_neu And 2 Then
                    pds.Add(New Descriptor_RelayReply("Relay 2", 1))
                End If
                If Dimmer_Type_neu And 4 Then
                    pds.Add(New Descriptor_RelayReply("Relay 3", 2))
                End If
                If Dimmer_Type_neu And 8 Then
                    pds.Add(New Descriptor_RelayReply("Relay 4", 3))
                End If
                If Dimmer_Type_neu And 16 Then
                    pds.Add(New Descriptor_RelayReply("Relay 5", 4))
                End If
                If Dimmer_Type_neu And 32 Then
                    pds.Add(New Descriptor_RelayReply("Relay 6", 5))
                End If
                ' Bits 64 to 2048 are the 5kW channels, indices 6 to 11, following the six
                ' standard channels. Changing a mask here without changing the matching relay test
                ' below leaves a dimmer row with no relay row, or the other way round.
                If Dimmer_Type_neu And 64 Then
                    ' The second argument is the channel index, not a position in the list. With
                    ' only bit 64 set, the single "5kW 1" row still gets index 6.
                    pds.Add(New Descriptor_DimmerReply("5kW 1", 6))
                End If
                If Dimmer_Type_neu And 128 Then
                    pds.Add(New Descriptor_DimmerReply("5kW 2", 7))
                End If
                If Dimmer_Type_neu And 256 Then
                    pds.Add(New Descriptor_DimmerReply("5kW 3", 8))
                End If
                If Dimmer_Type_neu And 512 Then
                    pds.Add(New Descriptor_DimmerReply("5kW 4", 9))
                End If
                If Dimmer_Type_neu And 1024 Then
                    pds.Add(New Descriptor_DimmerReply("5kW 5", 10))
                End If
                If Dimmer_Type_neu And 2048 Then
                    pds.Add(New Descriptor_DimmerReply("5kW 6", 11))
                End If

                If Dimmer_Type_neu And 64 Then
                    ' 5kW relay rows reuse the 5kW dimmer indices, 6 to 11, so "5kW Relay 1" and
                    ' "5kW 1" both carry index 6.
                    pds.Add(New Descriptor_RelayReply("5kW Relay 1", 6))
                End If
                If Dimmer_Type_neu And 128 Then
                    pds.Add(New Descriptor_RelayReply("5kW Relay 2", 7))
                End If
                If Dimmer_Type_neu And 256 Then
                    pds.Add(New Descriptor_RelayReply("5kW Relay 3", 8))
                End If
                If Dimmer_Type_neu And 512 Then
                    pds.Add(New Descriptor_RelayReply("5kW Relay 4", 9))
                End If
                If Dimmer_Type_neu And 1024 Then
                    pds.Add(New Descriptor_RelayReply("5kW Relay 5", 10))
                End If
                If Dimmer_Type_neu And 2048 Then
                    pds.Add(New Descriptor_RelayReply("5kW Relay 6", 11))
                End If
                ' This is an equality test, not a bit test, so only the exact value _a0 adds this
                ' Dimmer 1 row.
                If Dimmer_Type_neu = DimmerType_neu._a0 Then
                    ' This row is added after all relay rows and has no matching relay row. It is
                    ' the only channel row in this arm chosen by equality rather than by a bit
                    ' mask.
                    pds.Add(New Descriptor_DimmerReply("Dimmer 1", 0))
                End If
                ' The option relays depend only on their NonDim flags and not on the dimmer type,
                ' so they can appear with no dimmer rows.
                If NonDim1_exist Then pds.Add(New Descriptor_OptionRelay("01"))
                ' The labels are fixed text, and each flag is checked on its own. With only
                ' NonDim2_exist set, a single "02" row is added and there is no "01".
                If NonDim2_exist Then pds.Add(New Descriptor_OptionRelay("02"))
                If NonDim3_exist Then pds.Add(New Descriptor_OptionRelay("03"))

            ' Revisions 23 and 25 add no Phase_Conn rows. They use the WM variants of the current
            ' limits and channel replies, and they size the channel list by value instead of by
            ' bits.
            Case 23, 25
                ' Revisions 23 and 25 add 24 fixed rows before the channel rows: 1 dimmer type, 3
                ' calibration, 5 current limit, 2 error, 4 channel or bypass, 2 timing and 7
                ' measurement. That is three fewer than revisions 21, 22 and 24 because the phase
                ' group is missing.
                If Pin.ToString = "1109" Then
                    pds.Add(New Descriptor_Dimmer_Type_neu("3. Parameter", True))
                Else
                    pds.Add(New Descriptor_Dimmer_Type_neu("3. Parameter", False))
                End If
                If Pin.ToString = "11097" Then
                    pds.Add(New Descriptor_Line_Volt_Cal1("3. Parameter", True))
                    pds.Add(New Descriptor_Line_Volt_Cal2("3. Parameter", True))
                    pds.Add(New Descriptor_Line_Volt_Cal3("3. Parameter", True))
                Else
                    pds.Add(New Descriptor_Line_Volt_Cal1("3. Parameter", False))
                    pds.Add(New Descriptor_Line_Volt_Cal2("3. Parameter", False))
                    pds.Add(New Descriptor_Line_Volt_Cal3("3. Parameter", False))
                End If
                pds.Add(New Descriptor_Nom_Line_Voltage1("3. Parameter"))
                ' The WM limit descriptors replace the plain ones only in this arm. Their position
                ' in the list matches the plain limits in the other arms.
                pds.Add(New Descriptor_Line_Max_Current1WM("3. Parameter"))
                pds.Add(New Descriptor_Line_Max_Current2WM("3. Parameter"))
                pds.Add(New Descriptor_Line_Max_Current3WM("3. Parameter"))
                pds.Add(New Descriptor_Sum_Max_CurrentWM("3. Parameter"))

                If Pin.ToString = "1109" Then
                    pds.Add(New Descriptor_Err_Mask("3. Parameter", True))
                    pds.Add(New Descriptor_Err_Inv("3. Parameter", True))
                Else
                    pds.Add(New Descriptor_Err_Mask("3. Parameter", False))
                    pds.Add(New Descriptor_Err_Inv("3. Parameter", False))
                End If

                If Pin.ToString = "1109" Then
                    pds.Add(New Descriptor_Channel_Max_Current("3. Parameter", True))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        pds.Add(New Descriptor_Current_Offset_Calibration("3. Parameter", True))
                    Else
                        pds.Add(New Descriptor_Current_Offset_Calibration_en("3. Parameter", True))
                    End If
                    pds.Add(New Descriptor_BypassTime("3. Parameter", True))
                    pds.Add(New Descriptor_BypassLevel("3. Parameter", True))
                Else
                    pds.Add(New Descriptor_Channel_Max_Current("3. Parameter", False))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        pds.Add(New Descriptor_Current_Offset_Calibration("3. Parameter", False))
                    Else
                        pds.Add(New Descriptor_Current_Offset_Calibration_en("3. Parameter", False))
                    End If
                    pds.Add(New Descriptor_BypassTime("3. Parameter", False))
                    pds.Add(New Descriptor_BypassLevel("3. Parameter", False))
                End If
                ' The timing rows are added with True whatever the Pin, as in the other arms.
                pds.Add(New Descriptor_SyncTime("3. Parameter", True))
                pds.Add(New Descriptor_JitterTime("3. Parameter", True))

                pds.Add(New Descriptor_Line_Voltage1("3. Parameter"))
                pds.Add(New Descriptor_Line_Voltage2("3. Parameter"))
                pds.Add(New Descriptor_Line_Voltage3("3. Parameter"))
                pds.Add(New Descriptor_Line_Freq1("3. Parameter"))
                pds.Add(New Descriptor_Line_Freq2("3. Parameter"))
                pds.Add(New Descriptor_Line_Freq3("3. Parameter"))
                ' This arm has no separate relay rows, no 5kW rows and no option relay rows.
                ' Everything after this line is DimmerReplyWM rows.
                pds.Add(New Descriptor_Input_Current4("3. Parameter"))

                ' These are size thresholds, not bit tests, and they add up. For example, 8200
                ' passes 4159 and 8191 but not 8255, giving Dimmer 1 to 12. Any value below 4159
                ' adds no channel rows at all. Each threshold adds six more rows, with indices
                ' following on from the last.
                If Dimmer_Type_neu >= 4159 Then
                    ' Indices run 0 to 5 for the first block. Each later block continues the
                    ' count, so a row's index is always its label number minus one.
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 1", 0))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 2", 1))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 3", 2))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 4", 3))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 5", 4))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 6", 5))
                End If
                ' Each threshold is its own If, not an ElseIf, and the thresholds rise in order,
                ' so a value passing a higher one also passes every lower one. For example, 8191
                ' passes the first two thresholds and gives 12 rows. The total here is 24 plus 12,
                ' which is 36 rows.
                If Dimmer_Type_neu >= 8191 Then
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 7", 6))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 8", 7))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 9", 8))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 10", 9))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 11", 10))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 12", 11))
                End If
                ' A value from 8255 to 12286 passes three thresholds and gives Dimmer 1 to 18,
                ' with indices 0 to 17.
                If Dimmer_Type_neu >= 8255 Then
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 13", 12))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 14", 13))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 15", 14))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 16", 15))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 17", 16))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 18", 17))
                End If
                ' Anything at or above 12287 passes all four tests and gives the full 24 WM dimmer
                ' rows. Together with the fixed rows that makes 48 descriptors, the most this arm
                ' can return.
                If Dimmer_Type_neu >= 12287 Then
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 19", 18))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 20", 19))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 21", 20))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 22", 21))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 23", 22))
                    pds.Add(New Descriptor_DimmerReplyWM("Dimmer 24", 23))
                End If
            ' Every revision other than 21 to 25 lands here, including 0 from a non-numeric
            ' Revision. This branch reads Dimmer_Type_alt instead of Dimmer_Type_neu and adds
            ' Input_Current1 to 3 besides Input_Current4.
            Case Else
                If Pin.ToString = "1109" Then
                    ' The old-type arm shows the Dimmer_Type_alt descriptor. It reads
                    ' Dimmer_Type_alt for every channel test below, and Dimmer_Type_neu is not
                    ' consulted anywhere in this arm.
                    pds.Add(New Descriptor_Dimmer_Type_alt("3. Parameter", True))
                Else
                    pds.Add(New Descriptor_Dimmer_Type_alt("3. Parameter", False))
                End If

                If Pin.ToString = "1109" Then
                    ' Phase connection rows come back in this arm with the same "1109" flag. Only
                    ' revisions 23 and 25 leave them out.
                    pds.Add(New Descriptor_Phase_Conn1("3. Parameter", True))
                    pds.Add(New Descriptor_Phase_Conn2("3. Parameter", True))
                    pds.Add(New Descriptor_Phase_Conn3("3. Parameter", True))
                Else
                    pds.Add(New Descriptor_Phase_Conn1("3. Parameter", False))
                    pds.Add(New Descriptor_Phase_Conn2("3. Parameter", False))
                    pds.Add(New Descriptor_Phase_Conn3("3. Parameter", False))
                End If
                If Pin.ToString = "11097" Then
                    pds.Add(New Descriptor_Line_Volt_Cal1("3. Parameter", True))
                    pds.Add(New Descriptor_Line_Volt_Cal2("3. Parameter", True))
                    pds.Add(New Descriptor_Line_Volt_Cal3("3. Parameter", True))
                Else
                    pds.Add(New Descriptor_Line_Volt_Cal1("3. Parameter", False))
                    pds.Add(New Descriptor_Line_Volt_Cal2("3. Parameter", False))
                    pds.Add(New Descriptor_Line_Volt_Cal3("3. Parameter", False))
                End If
                pds.Add(New Descriptor_Nom_Line_Voltage1("3. Parameter"))
                ' The plain current limit descriptors are used here, matching revisions 21, 22 and
                ' 24.
                pds.Add(New Descriptor_Line_Max_Current1("3. Parameter"))
                pds.Add(New Descriptor_Line_Max_Current2("3. Parameter"))
                pds.Add(New Descriptor_Line_Max_Current3("3. Parameter"))
                pds.Add(New Descriptor_Sum_Max_Current("3. Parameter"))

                If Pin.ToString = "1109" Then
                    pds.Add(New Descriptor_Err_Mask("3. Parameter", True))
                    pds.Add(New Descriptor_Err_Inv("3. Parameter", True))
                Else
                    pds.Add(New Descriptor_Err_Mask("3. Parameter", False))
                    pds.Add(New Descriptor_Err_Inv("3. Parameter", False))
                End If

                If Pin.ToString = "1109" Then
                    pds.Add(New Descriptor_Channel_Max_Current("3. Parameter", True))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        pds.Add(New Descriptor_Current_Offset_Calibration("3. Parameter", True))
                    Else
                        pds.Add(New Descriptor_Current_Offset_Calibration_en("3. Parameter", True))
                    End If
                    pds.Add(New Descriptor_BypassTime("3. Parameter", True))
                    pds.Add(New Descriptor_BypassLevel("3. Parameter", True))
                Else
                    pds.Add(New Descriptor_Channel_Max_Current("3. Parameter", False))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        pds.Add(New Descriptor_Current_Offset_Calibration("3. Parameter", False))
                    Else
                        pds.Add(New Descriptor_Current_Offset_Calibration_en("3. Parameter", False))
                    End If
                    pds.Add(New Descriptor_BypassTime("3. Parameter", False))
                    pds.Add(New Descriptor_BypassLevel("3. Parameter", False))
                End If
                pds.Add(New Descriptor_SyncTime("3. Parameter", True))
                pds.Add(New Descriptor_JitterTime("3. Parameter", True))

                pds.Add(New Descriptor_Line_Voltage1("3. Parameter"))
                pds.Add(New Descriptor_Line_Voltage2("3. Parameter"))
                pds.Add(New Descriptor_Line_Voltage3("3. Parameter"))
                pds.Add(New Descriptor_Line_Freq1("3. Parameter"))
                pds.Add(New Descriptor_Line_Freq2("3. Parameter"))
                pds.Add(New Descriptor_Line_Freq3("3. Parameter"))
                ' Input_Current1 to 3 appear only in this arm. That brings its fixed row count to
                ' 30, against 27 and 24 in the other two arms.
                pds.Add(New Descriptor_Input_Current1("3. Parameter"))
                pds.Add(New Descriptor_Input_Current2("3. Parameter"))
                pds.Add(New Descriptor_Input_Current3("3. Parameter"))
                pds.Add(New Descriptor_Input_Current4("3. Parameter"))

                ' The old type uses the same layout as revisions 21, 22 and 24. Bit _a1 and masks
                ' 2 to 32 each add a dimmer row and a relay row that share an index.
                If Dimmer_Type_alt And DimmerType_alt._a1 Then
                    ' The old type uses DimmerType_alt._a1 for its first channel test and literal
                    ' masks for the rest, in the same way as the new-type bit layout.
                    pds.Add(New Descriptor_DimmerReply("Dimmer 1", 0))
                End If
                If Dimmer_Type_alt And 2 Then
                    pds.Add(New Descriptor_DimmerReply("Dimmer 2", 1))
                End If
                If Dimmer_Type_alt And 4 Then
                    pds.Add(New Descriptor_DimmerReply("Dimmer 3", 2))
                End If
                If Dimmer_Type_alt And 8 Then
                    pds.Add(New Descriptor_DimmerReply("Dimmer 4", 3))
                End If
                If Dimmer_Type_alt And 16 Then
                    pds.Add(New Descriptor_DimmerReply("Dimmer 5", 4))
                End If
                If Dimmer_Type_alt And 32 Then
                    pds.Add(New Descriptor_DimmerReply("Dimmer 6", 5))
                End If

                ' As in the new-type arm, all six standard relay tests run after the six dimmer
                ' tests. A dimmer row and its relay row share an index but are not adjacent in the
                ' list.
                If Dimmer_Type_alt And DimmerType_alt._a1 Then
                    pds.Add(New Descriptor_RelayReply("Relay 1", 0))
                End If
                If Dimmer_Type_alt And 2 Then
                    pds.Add(New Descriptor_RelayReply("Relay 2", 1))
                End If
                If Dimmer_Type_alt And 4 Then
                    pds.Add(New Descriptor_RelayReply("Relay 3", 2))
                End If
                If Dimmer_Type_alt And 8 Then
                    pds.Add(New Descriptor_RelayReply("Relay 4", 3))
                End If
                If Dimmer_Type_alt And 16 Then
                    pds.Add(New Descriptor_RelayReply("Relay 5", 4))
                End If
                If Dimmer_Type_alt And 32 Then
                    pds.Add(New Descriptor_RelayReply("Relay 6", 5))
                End If
                ' The old type tests only bits 64, 128 and 256, so at most three 5kW dimmer rows
                ' and three 5kW relay rows appear, indices 6 to 8.
                If Dimmer_Type_alt And 64 Then
                    ' With bit 512 or higher set in Dimmer_Type_alt, no extra row is added,
                    ' because only the three masks 64, 128 and 256 are tested here.
                    pds.Add(New Descriptor_DimmerReply("5kW 1", 6))
                End If
                If Dimmer_Type_alt And 128 Then
                    pds.Add(New Descriptor_DimmerReply("5kW 2", 7))
                End If
                If Dimmer_Type_alt And 256 Then
                    pds.Add(New Descriptor_DimmerReply("5kW 3", 8))
                End If
                ' The relay tests reuse the same three masks, so each 5kW dimmer row gets a 5kW
                ' relay row with the same index, 6 to 8.
                If Dimmer_Type_alt And 64 Then
                    pds.Add(New Descriptor_RelayReply("5kW Relay 1", 6))
                End If
                If Dimmer_Type_alt And 128 Then
                    pds.Add(New Descriptor_RelayReply("5kW Relay 2", 7))
                End If
                If Dimmer_Type_alt And 256 Then
                    pds.Add(New Descriptor_RelayReply("5kW Relay 3", 8))
                End If
                ' These are the same three option relay rows with the same labels as in the 21, 22
                ' and 24 arm. Revisions 23 and 25 never add them, whatever the NonDim flags are.
                If NonDim1_exist Then pds.Add(New Descriptor_OptionRelay("01"))
                If NonDim2_exist Then pds.Add(New Descriptor_OptionRelay("02"))
                If NonDim3_exist Then pds.Add(New Descriptor_OptionRelay("03"))


        End Select

        ' Every arm adds fixed rows without any condition, so the returned collection is never
        ' empty. Its size depends only on which arm ran and on the dimmer type and NonDim values
        ' at the time of the call.
        Return pds
    End Function

#End Region

End Class
End Namespace
