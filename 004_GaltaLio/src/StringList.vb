Imports System.Net
Imports GaltaLio.Helper

Public Class StringList
    ''' <summary>
    ''' Next slot Add writes to; it doubles as the entry count that Depth reports and that Index_of
    ''' and ChangeIP scan up to.
    ''' </summary>
    Public writeindex As Integer
    ''' <summary>
    ''' TargetDaten, LocalIP and LocalMACStr are parallel arrays of 500 slots, so slot i in each
    ''' describes the same entry.
    ''' </summary>
    Private TargetDaten(499) As IPAddress
    Private LocalIP(499) As IPAddress
    Private LocalMACStr(499) As String
    Private ReadDaten As Read_Data()

    Public Sub New()
        For i As Integer = 0 To TargetDaten.Length - 1
            TargetDaten(i) = System.Net.IPAddress.None
            LocalIP(i) = System.Net.IPAddress.None
            LocalMACStr(i) = String.Empty
        Next
        writeindex = 0
    End Sub

    Public Sub Add(_remoteIP As IPAddress, _localIP As IPAddress)
        Dim foundit As Boolean = False
        ' The duplicate check scans all 500 slots, not just those below writeindex.
        For i As Integer = 0 To TargetDaten.Length - 1
            ' An address already in the list is not added again.
            If TargetDaten(i).Equals(_remoteIP) Then
                foundit = True
                Exit For
            End If
        Next
        If Not foundit Then
            If Not _remoteIP.Equals(IPAddress.Parse("0.0.0.0")) Then
                TargetDaten(writeindex) = _remoteIP
                ' Each adapter's address and mask strings are passed through prepare_to_parse
                ' before parsing, as everywhere else in this class.
                For c As Int16 = 0 To MainForm.alleaddr.Length - 1
                    Dim sip As IPAddress = IPAddress.Parse(prepare_to_parse(MainForm.alleaddr(c).ipaddr))
                    Dim snm As IPAddress = IPAddress.Parse(prepare_to_parse(MainForm.alleaddr(c).subnetaddr))
                    ' An adapter is recorded only if the remote address is in its subnet and it is
                    ' the given local address. Otherwise the slot's adapter fields keep their
                    ' earlier values.
                    If MainForm.SameSubnet(sip, snm, _remoteIP) And _localIP.Equals(sip) Then
                        LocalMACStr(writeindex) = MainForm.alleaddr(c).macaddr
                        LocalIP(writeindex) = sip
                        Exit For
                    End If
                Next
                writeindex += 1
                ' After 500 entries writeindex wraps to 0, so the next Add overwrites slot 0.
                If writeindex = 500 Then writeindex = 0
            End If
        End If
    End Sub

    Private Function Index_of(rIP As IPAddress) As Integer
        ' Scans slots 0 through writeindex inclusive. If nothing matches, it returns 0, the same
        ' result as a match in slot 0.
        For k As Integer = 0 To writeindex
            If TargetDaten(k).Equals(rIP) Then Return k
        Next
        Return 0
    End Function

    Public Sub Del(_remoteIP As IPAddress)
        For i As Integer = 0 To TargetDaten.Length - 1
            ' Only the first slot equal to _remoteIP is removed. If none matches, writeindex is
            ' unchanged.
            If TargetDaten(i).Equals(_remoteIP) Then
                ' Shifts later entries down one place until the first empty slot, which then marks
                ' the new end.
                For k As Integer = i To TargetDaten.Length - 2
                    If Not TargetDaten(k + 1).Equals(IPAddress.Broadcast) Then
                        TargetDaten(k) = TargetDaten(k + 1)
                        LocalIP(k) = LocalIP(k + 1)
                        LocalMACStr(k) = LocalMACStr(k + 1)
                    Else
                        TargetDaten(k) = IPAddress.Broadcast
                        LocalIP(k) = IPAddress.Broadcast
                        LocalMACStr(k) = String.Empty
                        Exit For
                    End If
                Next
                ' A decrement from 0 goes to 499, which mirrors the wrap in Add.
                writeindex -= 1
                If writeindex < 0 Then writeindex = TargetDaten.Length - 1
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Updates only the first entry whose address equals _oldip, and only if the new address lies
    ''' in the network of _localIP or of the adapter with the stored MAC, both masked with _newsubn.
    ''' Otherwise the entry is left unchanged.
    ''' </summary>
    Public Sub ChangeIP(_localIP As String, _oldip As String, _newip As String, _newsubn As String)
        ' Only slots below writeindex are searched, so after Add wraps to 0 no slot is matched.
        For i As Integer = 0 To writeindex - 1
            If IPAddress.Parse(prepare_to_parse(_oldip)).Equals(TargetDaten(i)) Then
                Dim new_ip As IPAddress = IPAddress.Parse(prepare_to_parse(_newip))
                Dim byteIP As Byte() = new_ip.GetAddressBytes
                Dim new_snm As IPAddress = IPAddress.Parse(prepare_to_parse(_newsubn))
                Dim bytesnm As Byte() = new_snm.GetAddressBytes
                Dim bytenet As Byte() = New Byte(3) {}
                Dim temps As String = String.Empty
                For k As Int16 = 0 To 3
                    bytenet(k) = byteIP(k) And bytesnm(k)
                    temps &= bytenet(k).ToString & "."
                Next
                ' Drops the trailing "." left by the loop.
                temps = temps.Remove(temps.Length - 1, 1)
                Dim netip As IPAddress = IPAddress.Parse(prepare_to_parse(temps))

                Dim lip As IPAddress = IPAddress.Parse(prepare_to_parse(_localIP))
                Dim localbyteIP As Byte() = lip.GetAddressBytes
                Dim localbytenet As Byte() = New Byte(3) {}
                Dim localtemps As String = String.Empty
                For k As Int16 = 0 To 3
                    localbytenet(k) = localbyteIP(k) And bytesnm(k)
                    localtemps &= localbytenet(k).ToString & "."
                Next
                localtemps = localtemps.Remove(localtemps.Length - 1, 1)
                Dim netlip As IPAddress = IPAddress.Parse(prepare_to_parse(localtemps))

                If netlip.Equals(netip) Then
                    TargetDaten(i) = new_ip
                    Exit Sub
                Else
                    ' wenn IP geändert wird, aber Zielip nicht zum Interface passt
                    Dim ifdescr As String = String.Empty
                    ' Falls back to the adapter recorded for this slot by Add, found through its
                    ' MAC string in MainForm.alleaddr.
                    ifdescr = LocalMACStr(i)
                    For l As Int16 = 0 To MainForm.alleaddr.Length - 1
                        If ifdescr.Equals(MainForm.alleaddr(l).macaddr) Then
                            Dim loca As IPAddress = IPAddress.Parse(prepare_to_parse(MainForm.alleaddr(l).ipaddr))
                            Dim localbIP As Byte() = loca.GetAddressBytes
                            Dim localbnet As Byte() = New Byte(3) {}
                            Dim ltemps As String = String.Empty
                            ' Masks that adapter's address with the new mask. If any adapter with
                            ' this MAC lands on netip, the entry is replaced.
                            For k As Int16 = 0 To 3
                                localbnet(k) = localbIP(k) And bytesnm(k)
                                ltemps &= localbnet(k).ToString & "."
                            Next
                            ltemps = ltemps.Remove(ltemps.Length - 1, 1)
                            Dim nlma As IPAddress = IPAddress.Parse(prepare_to_parse(ltemps))
                            If nlma.Equals(netip) Then
                                TargetDaten(i) = new_ip
                                Exit Sub
                            End If
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    Public Function GetIP(nr As Integer) As Read_Data
        ' Only NullReferenceException is caught. In that case the index is logged and Nothing is
        ' returned, which for this structure is a Read_Data with both fields Nothing.
        Try
            Dim a1 As New Read_Data
            ' Copies only the target and local addresses. The MAC string is not part of Read_Data.
            a1.TargetDaten = TargetDaten(nr)
            a1.LocalIP = LocalIP(nr)
            Return a1
        Catch ex As System.NullReferenceException
            DebugPrint("nr=" & nr.ToString)
        End Try
        Return Nothing
    End Function

    Public Structure Read_Data
        Public TargetDaten As IPAddress
        Public LocalIP As IPAddress
    End Structure

    ''' <summary>
    ''' Reports writeindex, which falls back to 0 once Add has wrapped past 500 entries.
    ''' </summary>
    Public ReadOnly Property Depth As Integer
        Get
            Return writeindex
        End Get
    End Property

    Public Function Entry(i As Integer) As String
        ' Formats one line as the normalised target address, a tab, and the stored MAC string,
        ' which is empty if no adapter matched in Add.
        Return NormIP(TargetDaten(i).ToString) & vbTab & " on Adapter " & LocalMACStr(i)
    End Function
End Class
