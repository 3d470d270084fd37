Imports System
Imports System.Xml.Linq
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports System.Net.Sockets
Imports System.ValueType
Imports GaltaLio.MS_CODE
Imports GaltaLio.Helper.CCoreHelper


Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Horizontal slider with values 0 to 15. A value v puts the knob picture at x = 30 * v, and a
''' pixel position p maps back to Round(p / 30), with positions clamped to 1 through 450.
''' </summary>
Public Class MyHScroll2
    Inherits ScrollableControl

    ''' <summary>
    ''' The knob picture; dragging it is handled by up_mousemove.
    ''' </summary>
    Friend WithEvents up As PictureBox
    Dim delay As System.Windows.Forms.Timer
    ''' <summary>
    ''' Cycles 1, 2, 0 in Paint_SliderCap; the knob moves only on the call that brings it back to 0.
    ''' </summary>
    Dim paintcnt As Integer = 0
    ''' <summary>
    ''' Last position drawn by Paint_SliderCap; the mouse wheel steps from here.
    ''' </summary>
    Dim oldposx As Integer = 1
    Dim posx As Integer = 1

    Event ValueChanged(sender As Object, e As EventArgs)
    Dim _visible As Boolean = False
    Dim _value As Integer
    Dim _oldvalue As Integer
    ''' <summary>
    ''' Wheel step in pixels, set to 1.5 times the constructor's step count.
    ''' </summary>
    Dim _Stepsize As Integer
    Dim g As Graphics
    Dim mybrush_ohne_Verlauf As Brush
    ''' <summary>
    ''' The slider starts hidden, so visibility must be set True to show it. The colors text picks
    ''' the knob background: "ControlDark", "Control", or ControlLight for any other text.
    ''' </summary>
    Public Sub New(_steps As Integer, _getval As Integer, Optional colors As String = "ControlDark")
        MyBase.SuspendLayout()
        MyBase.Visible = False
        ' The Integer assignment rounds half to even: _steps 20 gives 30, exactly one value step,
        ' while _steps 3 gives 4.5, which becomes 4.
        _Stepsize = _steps * 1.5
        delay = New System.Windows.Forms.Timer()
        delay.Interval = 100
        AddHandler delay.Tick, AddressOf delay_tick
        _value = _getval
        posx = 1

        up = New PictureBox()
        If colors.Equals("ControlDark") Then
            up.BackColor = SystemColors.ControlDark
        ElseIf colors.Equals("Control") Then
            up.BackColor = SystemColors.Control
        Else
            up.BackColor = SystemColors.ControlLight
        End If
        up.Cursor = Cursors.Default
        up.ForeColor = Color.White
        up.Location = New Point(0, 7)
        up.Name = "up"
        up.RightToLeft = RightToLeft.No
        up.Size = New Size(16, 17)
        up.TabIndex = 9
        up.TabStop = False
        Me.Controls.Add(up)
        AddHandler up.MouseMove, AddressOf up_mousemove
        up.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("up.bmp"))
        MyBase.ResumeLayout()
    End Sub

    Public Property Value() As Integer
        Get
            Return _value
        End Get
        Set(ByVal val As Integer)
            ' Only a real change repositions the knob and raises ValueChanged, with Nothing for
            ' both sender and arguments; setting the same value again does nothing.
            _oldvalue = _value
            _value = val
            If _oldvalue <> _value Then
                View_Refresh()
                RaiseEvent ValueChanged(Nothing, Nothing)
            End If
        End Set
    End Property
    Public Property visibility() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal val As Boolean)
            _visible = val
            If _visible = True Then
                MyBase.Visible = True
            Else
                MyBase.Visible = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Snaps the knob to the pixel position of the current value, for example value 4 to x 120.
    ''' </summary>
    Public Sub View_Refresh()
        posx = 30 * _value
        Me.Paint_SliderCap(posx)
    End Sub
    ''' <summary>
    ''' Math.Round rounds half to even, so 45 (1.5) gives 2 and 75 (2.5) also gives 2; 1 gives 0 and
    ''' 450 gives 15.
    ''' </summary>
    Public Function wert(ByVal pos As Integer) As Integer
        Return Math.Round(pos / 30)
    End Function
    ''' <summary>
    ''' Fills the slider face in the knob colour and draws a 5 px gradient strip along the top. The
    ''' 16 marks on that strip sit 30 px apart, the same spacing as one value step. The knob area is
    ''' redrawn last.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        mybrush_ohne_Verlauf = New System.Drawing.Drawing2D.LinearGradientBrush(e.ClipRectangle, up.BackColor, up.BackColor, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        Dim mybrush As Brush = New System.Drawing.Drawing2D.LinearGradientBrush(e.ClipRectangle, SystemColors.ControlDarkDark, SystemColors.Control, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
        e.Graphics.FillRectangle(mybrush_ohne_Verlauf, 1, 1, 469, 24)
        e.Graphics.FillRectangle(mybrush, 1, 1, 465, 5)
        mybrush_ohne_Verlauf.Dispose()
        mybrush.Dispose()

        e.Graphics.DrawLine(Pens.LightBlue, 7, 1, 7, 5)
        e.Graphics.DrawLine(Pens.LightBlue, 37, 1, 37, 5)
        e.Graphics.DrawLine(Pens.LightBlue, 67, 1, 67, 5)
        e.Graphics.DrawLine(Pens.LightBlue, 97, 1, 97, 5)
        e.Graphics.DrawLine(Pens.LightBlue, 127, 1, 127, 5)

        e.Graphics.DrawLine(Pens.LightBlue, 157, 1, 157, 5)
        e.Graphics.DrawLine(Pens.LightBlue, 187, 1, 187, 5)
        e.Graphics.DrawLine(Pens.LightBlue, 217, 1, 217, 5)
        e.Graphics.DrawLine(Pens.LightBlue, 247, 1, 247, 5)
        e.Graphics.DrawLine(Pens.LightBlue, 277, 1, 277, 5)

        e.Graphics.DrawLine(Pens.LightBlue, 307, 1, 307, 5)
        e.Graphics.DrawLine(Pens.LightBlue, 337, 1, 337, 5)
        e.Graphics.DrawLine(Pens.LightBlue, 367, 1, 367, 5)
        e.Graphics.DrawLine(Pens.LightBlue, 397, 1, 397, 5)
        e.Graphics.DrawLine(Pens.LightBlue, 427, 1, 427, 5)
        e.Graphics.DrawLine(Pens.LightBlue, 457, 1, 457, 5)
        Paint_SliderCap(posx)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' The knob's left edge lands 5 px left of the pointer.
        posx = e.X - 5

        If e.Button = Windows.Forms.MouseButtons.Left = True Then
            If posx > 450 Then
                posx = 450
            End If
            If posx < 1 Then
                posx = 1
            End If
        Else
            ' Buttons other than the left one jump to an end: a click left of 226 goes to 11,
            ' which rounds to value 0; otherwise the position is 450, value 15.
            If posx < 226 Then
                posx = 11
            Else
                posx = 450
            End If
        End If
        Paint_SliderCap(posx)
        ' Example: a left click at x 100 gives posx 95 and value Round(3.17) = 3, and View_Refresh
        ' then snaps the knob to x 90.
        Me.Value = Me.wert(posx)
        Me.View_Refresh()
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left = True Then
            posx = e.X - 5

            If posx > 450 Then
                posx = 450
            End If
            If posx < 1 Then
                posx = 1
            End If
            Paint_SliderCap(posx)
            Me.Value = Me.wert(posx)
            Me.View_Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Wheel down (negative Delta) moves right by _Stepsize from oldposx, and wheel up moves left.
    ''' With a step under 15 px the rounded value may not change, and View_Refresh puts the knob
    ''' back: from 90 with a step of 10, position 100 rounds to 3 again.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        Dim newposition As Integer
        If e.Delta < 0 Then
            newposition = Me.oldposx + _Stepsize
        Else
            newposition = Me.oldposx - _Stepsize
        End If
        If newposition > 450 Then
            newposition = 450
        End If
        If newposition < 1 Then
            newposition = 1
        End If
        Paint_SliderCap(newposition)
        Me.Value = Me.wert(newposition)
        newposition = 0
        Me.View_Refresh()
    End Sub
    ''' <summary>
    ''' e.X is relative to the knob, so the knob's own offset, Value * 30, is added to get a
    ''' position within the slider.
    ''' </summary>
    Public Sub up_mousemove(sender As Object, e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left = True Then
            posx = (Value * 30) + e.X - 5
            If posx > 450 Then
                posx = 450
            End If
            If posx < 1 Then
                posx = 1
            End If
            Paint_SliderCap(posx)
            Me.Value = Me.wert(posx)
            Me.View_Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Draws straight onto the control through CreateGraphics, outside OnPaint. It clears the 40 px
    ''' band from y 24 down, writes Value at newposx and redraws the frame. The value label is drawn
    ''' on every call, but the knob itself moves only on every third call.
    ''' </summary>
    Private Sub Paint_SliderCap(newposx As Integer)
        paintcnt += 1
        If paintcnt = 3 Then
            paintcnt = 0
        End If
        oldposx = newposx
        g = MyBase.CreateGraphics()
        Dim mybrushx As Brush
        mybrushx = New System.Drawing.Drawing2D.LinearGradientBrush(New System.Drawing.Rectangle(0, 24, 470, 40), SystemColors.ControlDark, SystemColors.ControlDark, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(mybrushx, 0, 24, 470, 40)
        mybrushx.Dispose()
        g.DrawString(Value, MyFont("Microsoft Sans Serif", 7.25, FontStyle.Regular), Brushes.Black, newposx, 25)
        g.DrawRectangle(Pens.Gray, New Rectangle(1, 1, 464, 40))
        g.DrawRectangle(Pens.LightGray, New Rectangle(0, 0, 463, 39))
        g.Dispose()
        If paintcnt > 0 Then
            Exit Sub
        End If

        up.Location = New Point(newposx, 7)
    End Sub
    ''' <summary>
    ''' Turns its own timer off, so it runs once per start, and reloads the knob image from the
    ''' up.bmp resource.
    ''' </summary>
    Private Sub delay_tick(sender As Object, e As EventArgs)
        delay.Enabled = False
        up.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("up.bmp"))
    End Sub
    Private Sub MyHScroll2_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

    End Sub
    ''' <summary>
    ''' Taking focus on hover lets the slider receive mouse wheel events, which go to the focused
    ''' control.
    ''' </summary>
    Private Sub MyHScroll2_MouseHover(sender As Object, e As EventArgs) Handles Me.MouseHover
        Me.Focus()
    End Sub
End Class
