Imports System.Threading

Imports System
Imports System.Xml.Linq
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Net.Sockets
Imports System.ValueType
Imports GaltaLio.MS_CODE
Imports GaltaLio.Helper.CCoreHelper


Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Draws a spinning arc on a small round panel placed on a form. Each timer tick advances the arc
''' by 6 degrees and shifts its grey shade, until Stopped is set or the object is disposed.
''' </summary>
Public Class Kreisel
    Implements IDisposable

    ' dieser Kompilierschalter bestimmt, ob die Scrollbars als lollipops (=true) oder vereinfachte (=false) dargestellt werden sollen
    Public Const LOLLIPOP As Boolean = True

    Private pn As Panel                         ' Der Hintergrund, auf dem alles gezeichnet wird
    Private gr As Graphics                      ' GraphicsOBjekt, das zum Reden von Zeichnungen gebraucht wird
    ''' <summary>
    ''' Pen for the moving arc, 4 px wide; RotateOn changes its colour on every step.
    ''' </summary>
    Private stift As Pen

    ''' <summary>
    ''' Pen in the panel's background colour and 2 px wider than stift, so drawing with it fully
    ''' covers the previous arc segment.
    ''' </summary>
    Private radierer As Pen
    ''' <summary>
    ''' Grey level for stift, running 0, 6, ... 240 and then back to 0.
    ''' </summary>
    Private col As Integer = 0
    ''' <summary>
    ''' The paint loop checks this after each DoEvents round, so setting it ends the animation.
    ''' </summary>
    Private _stopped As Boolean = False
    Private painting As Boolean = False           ' the loop of the first paint runs; a paint that comes in through its DoEvents returns at once
    ''' <summary>
    ''' One-shot pacing timer: pn_paint enables it, and its Tick disables it again, which ends the
    ''' wait for one animation step.
    ''' </summary>
    Dim Timer1 As System.Windows.Forms.Timer               ' Timer

    ''' <summary>
    ''' Sets _stopped first, so a paint loop still running inside DoEvents leaves on its next check.
    ''' It then detaches the timer, disposes the children of every control on Mainform named
    ''' "Kreisel", and releases the panel, the timer and both pens.
    ''' </summary>
    Protected Overridable Shadows Sub dispose(ByVal disposing As Boolean)
        If disposing Then
            _stopped = True
            If Timer1 IsNot Nothing Then
                Timer1.Enabled = False
                RemoveHandler Timer1.Tick, AddressOf Timer1_Tick
            End If
            Dim i As Short
            For i = 1 To 10
                For Each x As Control In Mainform.Controls
                    If x.Name.Equals("Kreisel") = True Then
                        For Each y As Control In x.Controls
                            y.Dispose()
                        Next
                    End If
                Next
            Next
            pn.Dispose()
            pn = Nothing
            If Timer1 IsNot Nothing Then
                Timer1.Dispose()
                Timer1 = Nothing
            End If
            stift.Dispose()
            radierer.Dispose()
        End If
    End Sub
    Public Shadows Sub Dispose() Implements System.IDisposable.Dispose
        dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Builds the 60 by 60 panel at (x, y) in colour farbe and puts it on top of frm's controls.
    ''' The timer is created disabled, so the animation starts only with the first Paint of the
    ''' panel.
    ''' </summary>
    Public Sub New(frm As Form, x As Integer, y As Integer, farbe As Color)
        pn = New Panel()
        pn.BackColor = farbe
        pn.Size = New Size(60, 60)
        pn.Location = New Point(x, y)
        AddHandler pn.Paint, AddressOf pn_paint
        AddHandler pn.Click, AddressOf pn_click

        ' With a corner size of 60 on a 60 by 60 panel, each corner arc spans the whole panel box,
        ' so the clip region comes out round.
        abrunden(pn, 0, 0, pn.Width, pn.Height, 60)
        frm.Controls.Add(pn)
        pn.BringToFront()
        stift = New Pen(Color.DarkRed, 4)
        radierer = New Pen(farbe, 6)
        col = 0

        Timer1 = New System.Windows.Forms.Timer()
        Timer1.Interval = 15
        AddHandler Timer1.Tick, AddressOf Timer1_Tick
    End Sub
    ''' <summary>
    ''' Clicking toggles the step interval between 15 ms and 100 ms, switching the spin between fast
    ''' and slow.
    ''' </summary>
    Private Sub pn_click(sender As Object, e As EventArgs)
        If Timer1.Interval < 100 Then
            Timer1.Interval = 100
        Else
            Timer1.Interval = 15
        End If
    End Sub
    ''' <summary>
    ''' Stays inside the first Paint call for the whole animation. It draws one step, starts the
    ''' timer, and pumps messages with DoEvents until the Tick turns the timer off, then draws the
    ''' next step. e.Graphics from that first call is kept in gr for every later step.
    ''' </summary>
    Private Sub pn_paint(sender As Object, e As PaintEventArgs)
        If painting Then Exit Sub
        painting = True
        gr = e.Graphics
        gr.SmoothingMode = SmoothingMode.HighSpeed
        gr.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
        gr.PixelOffsetMode = PixelOffsetMode.HighSpeed
        gr.CompositingQuality = CompositingQuality.HighSpeed
        gr.InterpolationMode = InterpolationMode.Low
        Dim gradx As Integer = 0
        While True
            ' gradx grows by 6 per step, and Mod 360 keeps the angle between 0 and 354; step 61,
            ' for example, gives 366 Mod 360 = 6.
            RotateOn(Me, 30, 30, gradx Mod 360)
            gradx += 6
            Timer1.Enabled = True
            ' Waits here while other events, including the Tick, are handled. A Tick ends this
            ' wait, and _stopped ends the whole loop.
            While (Timer1.Enabled)
                Application.DoEvents()
                If _stopped = True Then
                    Exit While
                End If
            End While
            If _stopped = True Then
                Exit While
            End If
        End While
        painting = False
        ' When the loop ends because of stopping, the panel is released here as well.
        If _stopped = True AndAlso pn IsNot Nothing Then
            pn.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Ends one wait in pn_paint; the timer stays off until the next step enables it again.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs)
        Timer1.Enabled = False
    End Sub
    Public Property Stopped As Boolean
        Get
            Return _stopped
        End Get
        Set(ByVal val As Boolean)
            _stopped = val
            ' Setting True also frees the panel; the paint loop notices _stopped after its current
            ' DoEvents.
            If val Then pn.Dispose()
        End Set
    End Property
    ''' <summary>
    ''' Draws one step on the 50 by 50 circle centred at (x, y). The eraser arc covers grad-7 to
    ''' grad, wiping the segment from the previous step (drawn at grad-6 over 7 degrees). The new
    ''' segment is then drawn from grad over 7 degrees, and the 1 degree overlap leaves no gap. A
    ''' NullReferenceException, for example while gr is still Nothing, just skips the step.
    ''' </summary>
    Private Sub RotateOn(cont As Object, x As Single, y As Single, grad As Integer)
        Dim cx As Integer = x
        Dim cy As Integer = y
        Dim radius As Integer = 30
        Dim rad = 2 * Math.PI * grad / 360
        Dim x1 As Single = cx + CSng(radius * 0.85 * Math.Cos(rad))
        Dim y1 As Single = cy + CSng(radius * 0.85 * Math.Sin(rad))
        Dim x2 As Single = cx + CSng(radius * Math.Cos(rad))
        Dim y2 As Single = cy + CSng(radius * Math.Sin(rad))

        Dim x1ra As Single = cx + CSng(radius * 0.78 * Math.Cos(rad))
        Dim y1ra As Single = cy + CSng(radius * 0.78 * Math.Sin(rad))
        Dim x2ra As Single = cx + CSng(radius * 1.02 * Math.Cos(rad))
        Dim y2ra As Single = cy + CSng(radius * 1.02 * Math.Sin(rad))

        ' Example: col 240 sets the shade, then becomes 246 and wraps to 0, so 41 shades repeat.
        stift.Color = Color.FromArgb(col, col, col)
        col += 6
        If col > 245 Then
            col = 0
        End If
        Try
            gr.DrawArc(radierer, cx - 25, cy - 25, 50, 50, grad - 7, 7)

            gr.DrawArc(stift, cx - 25, cy - 25, 50, 50, grad, 7)
        Catch e As NullReferenceException
        End Try

    End Sub
    ''' <summary>
    ''' Clips was to a rectangle with rounded corners. radius is the side of each corner arc's
    ''' square, so it acts as the corner diameter. was needs a settable region property, since that
    ''' property is set through late binding.
    ''' </summary>
    Public Sub abrunden(was As Object, x As Integer, y As Integer, width As Integer, height As Integer, radius As Integer)
        Dim p As GraphicsPath = New GraphicsPath()
        p.AddLine(x + radius, y, x + width - radius, y)
        p.AddArc(x + width - radius, y, radius, radius, 270, 90)
        p.AddLine(x + width, y + radius, x + width, y + height - radius)
        p.AddArc(x + width - radius, y + height - radius, radius, radius, 0, 90)
        p.AddLine(x + width - radius, y + height, x + radius, y + height)
        p.AddArc(x, y + height - radius, radius, radius, 90, 90)
        p.AddLine(x, y + height - radius, x, y + radius)
        p.AddArc(x, y, radius, radius, 180, 90)
        p.CloseFigure()

        was.region = New Region(p)
        p.Dispose()
    End Sub


End Class
