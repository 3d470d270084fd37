Imports System.Net.Sockets
Imports System.Text


Imports System
Imports System.Diagnostics
Imports System.ValueType
Imports GaltaLio.MS_CODE


''' <summary>
''' Keeps the last ten written messages in a ring of ten slots and hands them back oldest first.
''' </summary>
Public Class StringBuffer

    Private Structure Bin_data
        Dim text As String
        Dim timestamp As Long
    End Structure
    Private ix As Integer
    Private enc As Encoding = Encoding.ASCII
    Private binaerdaten(9) As Bin_data

    Public Sub New()
        ix = 0
    End Sub


    ''' <summary>
    ''' The text length is read big-endian from bytes 16 and 17 (for example, 1 and 4 give 260) and
    ''' is cut to the bytes actually present after offset 18. Byte 13 picks a level label padded to
    ''' 8 characters. ix wraps from 9 to 0, so the earliest written slot is overwritten next.
    ''' </summary>
    Public Sub Write(data() As Byte)
        Try
            Dim len As Integer = data(16) * 256 + data(17)
            If len > data.Length - 18 Then len = data.Length - 18
            Dim config As Byte = data(13)
            Dim MsgType As String = String.Empty
            Select Case config
                Case &HE0
                    MsgType = "EMERG" & "   "
                Case &H80
                    MsgType = "ALERT" & "   "
                Case &H40
                    MsgType = "WARN" & "    "
                Case &HF0
                    MsgType = "NOTICE" & "  "
                Case Else
                    MsgType = "DEBUG" & "   "
            End Select
            binaerdaten(ix).text = MsgType & enc.GetString(data, 18, len)
            binaerdaten(ix).timestamp = DateTime.Now.Ticks

            ix += 1
            If ix = 10 Then
                ix = 0
            End If
        Catch e As NullReferenceException
        End Try
    End Sub

    ''' <summary>
    ''' Picks the slot with the smallest timestamp above 0. Never-written slots hold 0, and slots
    ''' already read hold Long.MaxValue, which never beats the starting min, so both kinds are
    ''' skipped. The chosen slot is cleared after reading. If no slot qualifies, slot 0 is returned
    ''' and cleared.
    ''' </summary>
    Public Function Read2() As String
        ' Liefert den ältesten eintrag zurück
        Dim arr() As Long = New Long(9) {}
        Dim minix As Int16 = 0
        Dim min As Long = Long.MaxValue
        Dim i As Int16
        For i = 0 To arr.Length - 1
            If binaerdaten(i).text Is String.Empty Then
            Else
                arr(i) = binaerdaten(i).timestamp
                If (arr(i) < min) And (arr(i) > 0) Then
                    min = arr(i)
                    minix = i
                End If
            End If
        Next
        arr(minix) = 0
        Read2 = binaerdaten(minix).text
        binaerdaten(minix).text = String.Empty
        binaerdaten(minix).timestamp = Long.MaxValue
    End Function
End Class
