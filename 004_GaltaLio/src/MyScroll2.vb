''' <summary>
''' Vertical level fader of the light-send panel: Value 0 (bottom) to 255 (top), set by dragging,
''' clicking or the mouse wheel (stepsize per notch), ValueChanged on every change. The page
''' selector beside it is MyHScroll2.
''' </summary>
Public Class MyScroll2
    Inherits Control

    Event ValueChanged(ByVal sender As Object, ByVal e As EventArgs)

    Private _value As Integer
    Private ReadOnly _stepsize As Integer

    Public Sub New(ByVal stepsize As Integer)
        _stepsize = Math.Max(1, stepsize)
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        Size = New Size(20, 200)
        BackColor = SystemColors.ControlDark
    End Sub

    Public Property Value() As Integer
        Get
            Return _value
        End Get
        Set(ByVal val As Integer)
            val = Math.Max(0, Math.Min(255, val))
            If val <> _value Then
                _value = val
                Invalidate()
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    Private Function ValueAt(ByVal y As Integer) As Integer
        Dim track As Integer = Math.Max(1, Height - 8)
        Return CInt(Math.Round((track - (y - 4)) * 255.0 / track))
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim track As Integer = Height - 8
        Dim capY As Integer = 4 + CInt(track - _value * track / 255.0)
        e.Graphics.Clear(BackColor)
        e.Graphics.FillRectangle(Brushes.Gold, 2, capY, Width - 4, Height - 4 - capY)
        e.Graphics.DrawLine(Pens.Black, Width \ 2, 4, Width \ 2, Height - 4)
        e.Graphics.FillRectangle(SystemBrushes.ControlLightLight, 1, capY - 3, Width - 2, 6)
        e.Graphics.DrawRectangle(Pens.Black, 1, capY - 3, Width - 3, 6)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            Value = ValueAt(e.Y)
        Else
            Value = If(e.Y < Height \ 2, 255, 0)
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If e.Button = MouseButtons.Left Then Value = ValueAt(e.Y)
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        Value += If(e.Delta > 0, _stepsize, -_stepsize)
    End Sub

End Class
