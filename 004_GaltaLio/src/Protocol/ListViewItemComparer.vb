' Orders ListView rows by the text of one subitem column, either as strings or as decimal numbers,
' for any caller that takes a non-generic IComparer, such as ListView sorting. Column and Numeric
' are read on every Compare call, so changing them between sorts changes the order without needing
' a new instance.
Imports System.Collections
Imports System.Windows.Forms

Namespace Protocol
''' <summary>
''' ListViewItemComparer
''' </summary>
Public Class ListViewItemComparer
    Implements IComparer
    Private _Column As Int32
    Private _Numeric As Boolean = False

    Public Property Column() As Int32
        Get
            Return _Column
        End Get
        Set(ByVal value As Int32)
            _Column = value
        End Set
    End Property

    Public Property Numeric() As Boolean
        Get
            Return _Numeric
        End Get
        Set(ByVal value As Boolean)
            _Numeric = value
        End Set
    End Property

    ''' <summary>
    ''' Only the column is set here. Numeric stays False until it is assigned, so a new comparer
    ''' compares text.
    ''' </summary>
    Public Sub New(ByVal columnIndex As Int32)
        Column = columnIndex
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Int32 Implements IComparer.Compare
        Dim i1 As ListViewItem = CType(x, ListViewItem)
        Dim i2 As ListViewItem = CType(y, ListViewItem)

        If Not Numeric Then
            Dim s1 As String = i1.SubItems(Column).Text
            Dim s2 As String = i2.SubItems(Column).Text
            ' Text order uses the current culture and compares characters, not values, so "10"
            ' sorts before "9".
            Return String.Compare(s1, s2)
        Else
            Dim n1 As Decimal
            Dim n2 As Decimal

            ' Any failure to read or parse a cell counts as 0 and is only logged. For example,
            ' "n/a" against "5" compares as 0 against 5, so it sorts first.
            Try
                n1 = Decimal.Parse(i1.SubItems(Column).Text)
            Catch ex As System.NullReferenceException
                GaltaLio.Helper.CCoreHelper.DebugPrint("NullReferenceException 0x40160:  " & ex.ToString)
                n1 = 0
            Catch ex As System.Exception
                GaltaLio.Helper.CCoreHelper.DebugPrint("Exception 0x40161: " & ex.ToString)
                n1 = 0
            End Try

            Try
                n2 = Decimal.Parse(i2.SubItems(Column).Text)
            Catch ex As System.NullReferenceException
                GaltaLio.Helper.CCoreHelper.DebugPrint("NullReferenceException 0x40162: " & ex.ToString)
                n2 = 0
            Catch ex As System.Exception
                GaltaLio.Helper.CCoreHelper.DebugPrint("Exception 0x40163: " & ex.ToString)
                n2 = 0
            End Try
            Return Decimal.Compare(n1, n2)
        End If
    End Function

End Class
End Namespace
