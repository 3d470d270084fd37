' Turns reply data into XML elements or into lines appended to a CSV file, and normalizes dotted
' IP strings before they are parsed. The two writers choose a layout by the prefix of the entry
' name: DMX_Input, DMX_Output, PDim_DMX_, MAC (XML only), PSU_Out, or a generic fallback. They
' read the value's properties by late binding on Object. A BufferProperty value supplies
' TX-prefixed fields for inputs and RX-prefixed fields for outputs, while other objects supply
' plain Subnet and Universe.
Namespace Protocol
Partial Public Class DALDARELReply
    Implements System.ComponentModel.ICustomTypeDescriptor


    Shared Function prepare_to_parse(ByVal ip As String) As String

        If ip Is Nothing Then Return "0.0.0.0"
        If ip.StartsWith("XML") Then Return "0.0.0.0"

        Dim ipar() As String = ip.Split(".")
        For i As Int16 = 0 To ipar.Length - 1
            ' Two strips remove at most two leading zeros, which covers a three-digit part such as
            ' "001" becoming "1". "000" ends as "0".
            If ipar(i).StartsWith("0") Then ipar(i) = ipar(i).Substring(1)
            If ipar(i).StartsWith("0") Then ipar(i) = ipar(i).Substring(1)
            ' A part such as "00" is empty after both strips and is restored to "0".
            If ipar(i) = "" Then ipar(i) = "0"
        Next
        Return ipar(0) & "." & ipar(1) & "." & ipar(2) & "." & ipar(3)
    End Function
    ''' <summary>
    ''' Writes one element named ElementString. Because of Select Case True, the first prefix that
    ''' matches wins. attribtype is only used by the fallback case, where wert becomes a single
    ''' attribute with that name.
    ''' </summary>
    Private Sub Write_XML_Entry(ByVal TW As System.Xml.XmlTextWriter, ByVal ElementString As String, ByVal attribtype As String, ByVal wert As Object)

        Select Case True
            Case ElementString.StartsWith("DMX_Input")
                TW.WriteStartElement(ElementString)
                ' For an input, a BufferProperty reports its transmit-side TXPriority, TXSubnet
                ' and TXUniverse. Any other object must expose Priority, Subnet and Universe, or
                ' the late-bound call fails at run time.
                If TypeOf (wert) Is BufferProperty Then
                    TW.WriteAttributeString("Priority", wert.TXPriority)
                    TW.WriteAttributeString("Subnet", wert.TXSubnet)
                    TW.WriteAttributeString("Universe", wert.TXUniverse)
                    TW.WriteAttributeString("RDM_Enable", CType(wert, BufferProperty).RDM_enable)
                Else
                    TW.WriteAttributeString("Priority", wert.Priority)
                    TW.WriteAttributeString("Subnet", wert.Subnet)
                    TW.WriteAttributeString("Universe", wert.Universe)
                    TW.WriteAttributeString("RDM_Enable", wert.RDM_enable)
                End If
                TW.WriteEndElement()
            Case ElementString.StartsWith("DMX_Output")
                TW.WriteStartElement(ElementString)
                ' For an output, a BufferProperty reports the receive-side RXSubnet and RXUniverse
                ' instead of the TX fields.
                If TypeOf (wert) Is BufferProperty Then
                    TW.WriteAttributeString("Mergemode", wert.Mergemode)
                    TW.WriteAttributeString("Subnet", wert.RXSubnet)
                    TW.WriteAttributeString("Universe", wert.RXUniverse)
                    TW.WriteAttributeString("RDM_Enable", CType(wert, BufferProperty).RDM_enable)
                    TW.WriteAttributeString("RDM_Discovery", CType(wert, BufferProperty).RDM_Discovery)
                Else
                    TW.WriteAttributeString("Mergemode", wert.Mergemode)
                    TW.WriteAttributeString("Subnet", wert.Subnet)
                    TW.WriteAttributeString("Universe", wert.Universe)
                    TW.WriteAttributeString("RDM_Enable", wert.RDM_enable)
                    TW.WriteAttributeString("RDM_Discovery", wert.RDM_Discovery)
                End If
                TW.WriteEndElement()
            ' PDim_DMX_ entries get exactly the same attributes as DMX_Output entries.
            Case ElementString.StartsWith("PDim_DMX_")
                TW.WriteStartElement(ElementString)
                If TypeOf (wert) Is BufferProperty Then
                    TW.WriteAttributeString("Mergemode", wert.Mergemode)
                    TW.WriteAttributeString("Subnet", wert.RXSubnet)
                    TW.WriteAttributeString("Universe", wert.RXUniverse)
                    TW.WriteAttributeString("RDM_Enable", CType(wert, BufferProperty).RDM_enable)
                    TW.WriteAttributeString("RDM_Discovery", CType(wert, BufferProperty).RDM_Discovery)
                Else
                    TW.WriteAttributeString("Mergemode", wert.Mergemode)
                    TW.WriteAttributeString("Subnet", wert.Subnet)
                    TW.WriteAttributeString("Universe", wert.Universe)
                    TW.WriteAttributeString("RDM_Enable", wert.RDM_enable)
                    TW.WriteAttributeString("RDM_Discovery", wert.RDM_Discovery)
                End If
                TW.WriteEndElement()

            Case ElementString.StartsWith("MAC")
                TW.WriteStartElement(ElementString)
                ' The MAC element holds the MAC text and then six separate attributes read from
                ' valMAC indices 0 to 5, so that array needs at least six entries.
                TW.WriteAttributeString("String", wert.MAC)
                TW.WriteAttributeString("MAC0", wert.valhardwareinfo.valMAC(0))
                TW.WriteAttributeString("MAC1", wert.valhardwareinfo.valMAC(1))
                TW.WriteAttributeString("MAC2", wert.valhardwareinfo.valMAC(2))
                TW.WriteAttributeString("MAC3", wert.valhardwareinfo.valMAC(3))
                TW.WriteAttributeString("MAC4", wert.valhardwareinfo.valMAC(4))
                TW.WriteAttributeString("MAC5", wert.valhardwareinfo.valMAC(5))
                TW.WriteEndElement()

            Case ElementString.StartsWith("PSU_Out")
                TW.WriteStartElement(ElementString)
                ' PSU_Out entries must be PSU_Output objects; CType throws InvalidCastException
                ' for any other type.
                TW.WriteAttributeString("Maximal_Current", CType(wert, PSU_Output).Maximal_Current_PSU)
                TW.WriteAttributeString("Controlmode", CType(wert, PSU_Output).Controlmode_PSU)
                TW.WriteAttributeString("Channel", CType(wert, PSU_Output).Channel_PSU)
                ' The state is written with a "0x" prefix followed by the StringModule.Hexxxx text
                ' of State_PSU.
                TW.WriteAttributeString("State", "0x" & StringModule.Hexxxx(CType(wert, PSU_Output).State_PSU))
                TW.WriteAttributeString("Output_Voltage", CType(wert, PSU_Output).Output_Voltage_PSU)
                TW.WriteAttributeString("Output_Current", CType(wert, PSU_Output).Output_Current_PSU)
                TW.WriteEndElement()

            Case Else
                TW.WriteStartElement(ElementString)
                TW.WriteAttributeString(attribtype, wert)
                TW.WriteEndElement()
        End Select
    End Sub
    ''' <summary>
    ''' Appends one semicolon-separated record to csvdatei, creating the file if it does not exist.
    ''' CRLF is written before the record, not after, so a new file starts with a blank line. For
    ''' example, an input named "DMX_Input1" with priority 100, subnet 0 and universe 1 gives
    ''' "DMX_Input1;Priority=100;Subnet=0;Universe=1".
    ''' </summary>
    Private Sub Write_CSV_Entry(ByVal csvdatei As String, ByVal name As String, ByVal wert As Object)

        Using so = System.IO.File.Open(csvdatei, IO.FileMode.Append)
            Dim nl() As Byte = {13, 10}
            so.Write(nl, 0, nl.Length)

            ' ASCIIEncoding replaces any character outside ASCII with "?" in the file.
            Dim enco As New System.Text.ASCIIEncoding

            Select Case True
                Case name.StartsWith("DMX_Input")
                    If TypeOf (wert) Is BufferProperty Then
                        Dim b() As Byte = enco.GetBytes(name & ";Priority=" & wert.TXPriority.ToString & ";Subnet=" & wert.TXSubnet.ToString & ";Universe=" & wert.TXUniverse.ToString)
                        so.Write(b, 0, b.Length)
                        b = Nothing
                    Else
                        Dim b() As Byte = enco.GetBytes(name & ";Priority=" & wert.Priority.ToString & ";Subnet=" & wert.Subnet.ToString & ";Universe=" & wert.Universe.ToString)
                        so.Write(b, 0, b.Length)
                        b = Nothing
                    End If


                ' Unlike the XML writer, CSV records for outputs leave out RDM_Enable and
                ' RDM_Discovery, and names starting with MAC fall through to the generic case.
                Case name.StartsWith("DMX_Output"), name.StartsWith("PDim_DMX_")
                    If TypeOf (wert) Is BufferProperty Then
                        Dim b() As Byte = enco.GetBytes(name & ";Mergemode=" & wert.Mergemode.ToString & ";Subnet=" & wert.RXSubnet.ToString & ";Universe=" & wert.RXUniverse.ToString)
                        so.Write(b, 0, b.Length)
                        b = Nothing
                    Else
                        Dim b() As Byte = enco.GetBytes(name & ";Mergemode=" & wert.Mergemode.ToString & ";Subnet=" & wert.Subnet.ToString & ";Universe=" & wert.Universe.ToString)
                        so.Write(b, 0, b.Length)
                        b = Nothing
                    End If
                Case name.StartsWith("PSU_Out")
                    Dim b() As Byte = enco.GetBytes(name & ";Maximal_Current=" & CType(wert, PSU_Output).Maximal_Current_PSU & ";Controlmode=" & CType(wert, PSU_Output).Controlmode_PSU & ";Channel=" & CType(wert, PSU_Output).Channel_PSU & ";State=0x" & StringModule.Hexxxx(CType(wert, PSU_Output).State_PSU) & ";Output_Voltage=" & CType(wert, PSU_Output).Output_Voltage_PSU & ";Output_Current=" & CType(wert, PSU_Output).Output_Current_PSU)
                    so.Write(b, 0, b.Length)
                    b = Nothing

                ' The fallback writes the name and wert.ToString; if wert is Nothing, this throws
                ' NullReferenceException after the line break has already been written.
                Case Else
                    Dim b() As Byte = enco.GetBytes(name & ";" & wert.ToString)
                    so.Write(b, 0, b.Length)
                    b = Nothing
            End Select
            so.Close()
            enco = Nothing
            nl = Nothing
        End Using

    End Sub

End Class

End Namespace
