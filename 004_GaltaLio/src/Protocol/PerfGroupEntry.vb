' Keeps group membership in an XML file in the working directory. Each group is a child element of
' the root, and each member is an attribute whose name encodes an IP and a MAC and whose value is
' the group name. Add creates the file if it is missing, then either appends the member attribute
' to the existing group element or builds a new group element stamped with its creation time.
' Getgroup and get_macs_of_group read the same file forward-only, matching on attribute name and
' on attribute value respectively.
Imports System.Xml
Namespace Protocol
''' <summary>
''' The class handles the Perfrence Group Database.
''' </summary>
Public Class PerfGroupEntry

    ''' <summary>
    ''' Adds a new MAC address and IP address to the group if not exist
    ''' </summary>
    Public Sub Add(ByVal perfgroup As String, ByVal strMAC As String, ByVal strIP As String)

        ' If it doesnt exist, create an empty DALDAREL_MSPerf.xml file so that we can add values to it...
        If Not System.IO.File.Exists("DALDAREL_MSPerf.xml") Then
            ' An empty root element is written so that the Load and root lookup below have a
            ' document to work on.
            Dim swperf As New System.IO.StreamWriter("DALDAREL_MSPerf.xml")
            Dim twperf As New System.Xml.XmlTextWriter(swperf)
            twperf.WriteStartDocument()
            twperf.WriteStartElement("GaltaLio_MSPerf")
            twperf.WriteEndElement()
            twperf.WriteEndDocument()
            twperf.Close()
        End If

        Dim xmldoc As New System.Xml.XmlDocument
        Dim newnode As System.Xml.XmlNode
        ' With no resolver, external references in the file are not fetched while loading.
        xmldoc.XmlResolver = Nothing
        xmldoc.Load("DALDAREL_MSPerf.xml")
        newnode = xmldoc.SelectSingleNode("/GaltaLio_MSPerf")
        Dim appended As Boolean = False

        Try
            ' Spaces become underscores and any other character an element name cannot hold is
            ' encoded, so the group name fits an element name. If the group element is missing,
            ' newnode is Nothing and Append throws. The catch then falls through to create the
            ' group below.
            newnode = xmldoc.SelectSingleNode("/GaltaLio_MSPerf/" & XmlConvert.EncodeLocalName(perfgroup.Replace(" ", "_")))
            Dim groupnodeAttr As XmlAttribute = xmldoc.CreateAttribute("_" + strIP.Replace(".", "_") + "_" + strMAC.Replace(":", "_"))
            groupnodeAttr.Value = perfgroup
            ' If the element already has an attribute with this name, Append removes the old one,
            ' so re-adding the same IP and MAC replaces its value.
            newnode.Attributes.Append(groupnodeAttr)
            appended = True
            xmldoc.Save("DALDAREL_MSPerf.xml")
            Return
        Catch ex As System.NullReferenceException
            GaltaLio.Helper.CCoreHelper.DebugPrint("NullReferenceException 0x40164: " & ex.ToString)
            'No nodes was selected
        Catch ex As System.Exception
            GaltaLio.Helper.CCoreHelper.DebugPrint("Exception 0x40165: " & ex.ToString)
            'No nodes was selected
        End Try
        ' This is reached only after the catch, so from here on a new group element is created.
        If appended Then Return

        Dim strnode As String
        ' Encoded the same way as the lookup above, so "Sales Team" becomes "Sales_Team" and a
        ' later Add finds this element.
        strnode = XmlConvert.EncodeLocalName(perfgroup.Replace(" ", "_"))
        Dim groupnode As XmlElement = xmldoc.CreateElement(strnode)
        With groupnode
            Dim createdNode As XmlElement = xmldoc.CreateElement("created")
            ' The timestamp text follows the current culture's date format plus the time of day.
            createdNode.InnerText = CStr(Now.Date) + " " + Now.TimeOfDay.ToString
            .AppendChild(createdNode)
            Dim groupnodeAttr As XmlAttribute = xmldoc.CreateAttribute("_" + strIP.Replace(".", "_") + "_" + strMAC.Replace(":", "_"))
            groupnodeAttr.Value = perfgroup
            .Attributes.Append(groupnodeAttr)
        End With
        ' The new group goes under the root, beside any existing groups.
        xmldoc.DocumentElement.AppendChild(groupnode)
        xmldoc.Save("DALDAREL_MSPerf.xml")
    End Sub

    Public Function Getgroup(ByVal strMAC As String, ByVal strIP As String) As String
        Dim strgroup As String = Nothing

        ' Read errors are logged and the method returns whatever was found so far, which is
        ' Nothing if there was no match.
        Dim xtr As XmlReader = New XmlTextReader("DALDAREL_MSPerf.xml") With {.XmlResolver = Nothing}
        Try
            Do While xtr.Read()
                Select Case xtr.NodeType
                    Case XmlNodeType.Element
                        If xtr.AttributeCount > 0 Then
                            While xtr.MoveToNextAttribute()
                                ' Exit Do leaves both loops at the first match, so if the same IP
                                ' and MAC appear under several groups, the group earliest in the
                                ' file wins.
                                If xtr.Name = "_" + strIP.Replace(".", "_") + "_" + strMAC.Replace(":", "_") Then
                                    strgroup = xtr.Value
                                    Exit Do
                                End If
                            End While
                        End If
                    Case XmlNodeType.Text
                    Case XmlNodeType.Comment
                    Case Else
                End Select
            Loop
            xtr.Close()
            xtr = Nothing
        Catch ex As System.NullReferenceException
            GaltaLio.Helper.CCoreHelper.DebugPrint("NullReferenceException 0x40166: " & ex.ToString)
        Catch ex As System.Exception
            GaltaLio.Helper.CCoreHelper.DebugPrint("Exception 0x40167: " & ex.ToString)
        Finally
            If xtr IsNot Nothing Then xtr.Close()
        End Try
        Return strgroup

    End Function

    ''' <summary>
    ''' Returns the matching attribute names, in the combined "_IP_MAC" form, not bare MAC
    ''' addresses.
    ''' </summary>
    Public Function get_macs_of_group(ByVal group As String) As String()
        ' Holds at most 1001 names, indices 0 to 1000.
        Dim strMACs(1000) As String 'VT max client

        Dim i As Short = 0
        Dim xtr As XmlReader = New XmlTextReader("DALDAREL_MSPerf.xml") With {.XmlResolver = Nothing}
        Try
            While xtr.Read()
                Select Case xtr.NodeType
                    Case XmlNodeType.Element
                        If xtr.AttributeCount > 0 Then
                            While xtr.MoveToNextAttribute()
                                ' Matches on the stored group name, which is the original name
                                ' with spaces kept, not the element name.
                                If xtr.Value = group Then
                                    strMACs(i) = xtr.Name
                                    i = i + 1
                                End If
                            End While
                        End If
                    Case XmlNodeType.Text
                    Case XmlNodeType.Comment
                    Case Else
                End Select
            End While
            xtr.Close()
            xtr = Nothing
        Catch ex As System.NullReferenceException
            GaltaLio.Helper.CCoreHelper.DebugPrint("NullReferenceException 0x40168: " & ex.ToString)
        Catch ex As System.Exception
            GaltaLio.Helper.CCoreHelper.DebugPrint("Exception 0x40169: " & ex.ToString)
        Finally
            If xtr IsNot Nothing Then xtr.Close()
        End Try

        ' Sizes the result to the number of matches. When there are none, i is 0, the upper bound
        ' is -1, and an empty array is returned.
        Dim strMACs1((i - 1)) As String

        For j As Short = 0 To i - 1
            strMACs1(j) = strMACs(j)
        Next

        Return strMACs1
    End Function

End Class
End Namespace
