''' <summary>
''' About panel on the main form: program name, build and copyright from the assembly, and a
''' close button (shown when exbutton is set; otherwise a click on the panel closes it).
''' Aboutbox polls Button_Cancel and Running.
''' </summary>
Public Class About

    Private pn As Panel
    Private WithEvents btn_close As Button
    Private lb_text As Label
    Private _clickedCancel As Boolean
    Private _running As Boolean

    Public Sub New(ByVal exbutton As Boolean, ByVal build As String)
        pn = New Panel
        lb_text = New Label
        btn_close = New Button
        Mainform.messagelock += 1S
        With pn
            .Name = "About"
            .Width = 420
            .Height = 200
            .Left = Mainform.Width \ 2 - .Width \ 2
            .Top = Mainform.Height \ 2 - .Height \ 2 - 24
            .BackColor = SystemColors.ControlLight
            .BorderStyle = BorderStyle.Fixed3D
        End With
        With lb_text
            .Location = New Point(16, 16)
            .Size = New Size(384, 120)
            .Font = MyFont("Microsoft Sans Serif", 9.75, FontStyle.Bold)
            .Text = My.Application.Info.Title & vbNewLine & "Build " & build & vbNewLine & vbNewLine & My.Application.Info.Copyright
        End With
        With btn_close
            .Text = "OK"
            .Size = New Size(80, 28)
            .Location = New Point(pn.Width - 100, pn.Height - 48)
            .Visible = exbutton
        End With
        pn.Controls.Add(lb_text)
        pn.Controls.Add(btn_close)
        AddHandler pn.Click, AddressOf Close
        AddHandler lb_text.Click, AddressOf Close
        Mainform.Controls.Add(pn)
        pn.Visible = True
        pn.BringToFront()
        _running = True
    End Sub

    Private Sub Close(ByVal sender As Object, ByVal e As EventArgs) Handles btn_close.Click
        If Not _running Then Exit Sub
        _clickedCancel = True
        _running = False
        Mainform.messagelock -= 1S
        pn.Dispose()
    End Sub

    Public Property Button_Cancel() As Boolean
        Get
            Return _clickedCancel
        End Get
        Set(ByVal Value As Boolean)
            If Value AndAlso _running Then Close(Me, EventArgs.Empty)
            _clickedCancel = Value
        End Set
    End Property

    Public ReadOnly Property Running() As Boolean
        Get
            Return _running
        End Get
    End Property

End Class
