''' <summary>
''' Extends the grid so that pressing Return raises CellEnterPress with the row and column of the
''' cell last entered. OnCellEnter records that position and ProcessCmdKey reads it. A handler that
''' sets Cancel keeps the key from the grid's own handling; otherwise base processing runs.
''' </summary>
Public Class MyGrid
  Inherits DataGridView

  ''' <summary>
  ''' Stays -1 until a cell is first entered, so an early Return reports -1.
  ''' </summary>
  Private m_LastRowIndex As Integer = -1
  Private m_LastColumnIndex As Integer = -1

  <System.ComponentModel.Description("Tritt ein, wenn in einer Zelle dieEnter-Taste gedrückt wird")> _
  Public Event CellEnterPress As CellEnterPressEventHandler

  Public Delegate Sub CellEnterPressEventHandler(ByVal sender As Object, ByVal e As EnterCellEventArgs)

  Protected Overrides Sub OnCellEnter(ByVal e As DataGridViewCellEventArgs)
    m_LastColumnIndex = e.ColumnIndex
    m_LastRowIndex = e.RowIndex
    MyBase.OnCellEnter(e)
  End Sub

  Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
    ' Only a bare Return matches; with Shift or Ctrl held, keyData carries modifier flags and no
    ' event is raised.
    If keyData = Keys.Return Then
      Dim args As New EnterCellEventArgs(m_LastRowIndex, m_LastColumnIndex)
      RaiseEvent CellEnterPress(Me, args)
      If args.Cancel Then Return True
    End If
    Return MyBase.ProcessCmdKey(msg, keyData)
  End Function

  Public Class EnterCellEventArgs
    Inherits EventArgs

    Private m_Cancel As Boolean = False
    Private m_RowIndex As Integer = -1
    Private m_ColumnIndex As Integer = -1

    Public Sub New(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer)
      m_RowIndex = RowIndex
      m_ColumnIndex = ColumnIndex
    End Sub

    Public ReadOnly Property RowIndex() As Integer
      Get
        Return m_RowIndex
      End Get
    End Property

    Public ReadOnly Property ColumnIndex() As Integer
      Get
        Return m_ColumnIndex
      End Get
    End Property

    Public Property Cancel() As Boolean
      Get
        Return m_Cancel
      End Get
      Set(ByVal value As Boolean)
        m_Cancel = value
      End Set
    End Property
  End Class

End Class
