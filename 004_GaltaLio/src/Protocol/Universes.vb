' Tracks up to 32 universe numbers in slots 1 to 32, seeded from a received byte array and capped
' by a maximum chosen from a protocol code. The constructor reads 16 blocks of 76 bytes from
' offset 38. Add and Remove update the slots, and Filled counts the positive ones. Remove counts
' matches in the original bytes, not in the slots.
Namespace Protocol
<Serializable()> _
Public Class Universes

    Private nwprot As Byte
    Private maxuniv As Integer = 0
    Private mydata As Byte()
    Private valUnivArray(32) As Integer

    Public Sub New(ByVal data As Byte(), ByVal nwprot As Byte)
        Me.nwprot = nwprot
        mydata = data


        ' Codes outside 0 to 6 leave the maximum at 0, so Add rejects every positive universe.
        Select Case Me.nwprot
            Case 0
                maxuniv = 255
            Case 1
                maxuniv = 9012
            Case 2
                maxuniv = 9032
            Case 3
                maxuniv = 36
            Case 4
                maxuniv = 65279
            Case 5
                maxuniv = 31064
            Case 6
                maxuniv = 31256
            Case Else
                maxuniv = 0
        End Select

        For i2 As Short = 0 To 15 Step 1
            For j As Short = 0 To 14
                ' Each value read goes into the first empty slot. A read of 0 leaves that slot
                ' free, and once all 32 slots are nonzero further reads are dropped.
                For i3 As Short = 1 To 32
                    If valUnivArray(i3) = 0 Then
                        valUnivArray(i3) = Mainform.MakeInt16(mydata, CShort(38 + i2 * 76 + j))
                        Exit For
                    End If
                Next i3
            Next
        Next
    End Sub

    Public Function Add(ByVal univ As Integer) As Integer
        ' Returns 2 above the maximum (e.g. 300 with code 0, maximum 255), 0 when already present
        ' or newly stored, and 1 when all slots are taken.
        If univ > maxuniv Then Return 2

        For i As Short = 1 To 32
            If valUnivArray(i) = univ Then Return 0
        Next

        For i As Short = 1 To 32
            If valUnivArray(i) = 0 Then
                valUnivArray(i) = univ
                Return 0
            End If
        Next
        Return 1
    End Function

    Public Function Remove(ByVal univ As Integer) As Integer
        Dim lCount As Short = 0

        For ii As Short = 0 To 15
            For jj As Short = 0 To 14
                If univ = Mainform.MakeInt16(mydata, CShort(38 + ii * 76 + jj)) Then lCount = lCount + 1
            Next
        Next

        ' Found more than once in the bytes, the universe is kept and 0 returned. Found once,
        ' every matching slot is cleared. Not found, 1 is returned even if Add stored it.
        If lCount > 1 Then
            Return 0
        ElseIf lCount = 1 Then
            For i As Short = 1 To 32
                If valUnivArray(i) = univ Then
                    valUnivArray(i) = 0
                End If
            Next
            Return 0
        Else
            Return 1
        End If
    End Function

    Public ReadOnly Property Filled As Short
        Get
            Dim lTotal As Short = 0

            For i As Short = 1 To 32
                If valUnivArray(i) > 0 Then lTotal = lTotal + 1
            Next

            Return lTotal
        End Get
    End Property

End Class

End Namespace
