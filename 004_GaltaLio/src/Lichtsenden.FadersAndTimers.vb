' Keeps a 32-fader view over the kreis level array and sends those levels out on timers.
' HScrollBar1 picks a page of 32 slots. Each vertical fader writes its value into kreis at page*32
' plus its position, and HScrollBar1_Scroll or View_Refresh reads the same slots back into the
' faders and labels. Timer2 sends the data as ArtDMX or sACN, every 20 ms while an effect flag is
' set or right after a fader move, and every 500 ms otherwise; Timer3 and Timer1 are one-shot
' helpers that restore that rate or clear effect flags. set_text turns a string into add_char
' glyph calls or clears textfeld, and OnTimedEvent hides the panel and clears _running once OK has
' been clicked.
Partial Public Class Lichtsenden
    Implements IDisposable

    ''' <summary>
    ''' Fader 6 owns slot 5 of the current page, so with HScrollBar1 at 2 it writes kreis(69).
    ''' Dropping Timer2 to 20 ms gets the change sent soon instead of after up to 500 ms. Enabling
    ''' Timer3 makes one later tick put Timer2 back to the rate the effect flags call for, and
    ''' Timer2_Tick applies the same rule on its own next tick. Every fader handler below follows
    ''' this pattern and differs only in its slot.
    ''' </summary>
    Private Sub VScrollBar6_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 5) = VScrollBar6.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    ''' <summary>
    ''' Slot 6: page 0 writes kreis(6), page 1 writes kreis(38).
    ''' </summary>
    Private Sub VScrollBar7_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 6) = VScrollBar7.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub

    Private Sub VScrollBar8_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 7) = VScrollBar8.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar9_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 8) = VScrollBar9.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    ''' <summary>
    ''' Slot 9: page 0 writes kreis(9), page 3 writes kreis(105).
    ''' </summary>
    Private Sub VScrollBar10_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 9) = VScrollBar10.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar11_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 10) = VScrollBar11.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar12_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 11) = VScrollBar12.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar13_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 12) = VScrollBar13.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub

    Private Sub VScrollBar14_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 13) = VScrollBar14.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    ''' <summary>
    ''' Slot 14: page 1 writes kreis(46).
    ''' </summary>
    Private Sub VScrollBar15_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 14) = VScrollBar15.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar16_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 15) = VScrollBar16.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar17_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 16) = VScrollBar17.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar18_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 17) = VScrollBar18.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar19_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 18) = VScrollBar19.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    ''' <summary>
    ''' Slot 19: page 2 writes kreis(83).
    ''' </summary>
    Private Sub VScrollBar20_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 19) = VScrollBar20.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar21_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 20) = VScrollBar21.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar22_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 21) = VScrollBar22.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar23_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 22) = VScrollBar23.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar24_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 23) = VScrollBar24.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    ''' <summary>
    ''' Slot 24: page 0 writes kreis(24), page 1 writes kreis(56).
    ''' </summary>
    Private Sub VScrollBar25_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 24) = VScrollBar25.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar26_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 25) = VScrollBar26.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar27_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 26) = VScrollBar27.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar28_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 27) = VScrollBar28.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    Private Sub VScrollBar29_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 28) = VScrollBar29.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    ''' <summary>
    ''' Slot 29: page 1 writes kreis(61).
    ''' </summary>
    Private Sub VScrollBar30_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 29) = VScrollBar30.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub

    Private Sub VScrollBar31_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 30) = VScrollBar31.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub


    ''' <summary>
    ''' Last fader of a page, slot 31. Page 0 ends at kreis(31), and page 1 starts again at
    ''' kreis(32) on VScrollBar1, so pages never overlap.
    ''' </summary>
    Private Sub VScrollBar32_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 31) = VScrollBar32.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub

    ''' <summary>
    ''' Changing the page only reloads the view and stores nothing. Each fader is set from kreis at
    ''' HScrollBar1.Value*32 plus 0 to 31, and the labels show those indices plus one: page 2 reads
    ''' kreis(64) to kreis(95) and labels them 65 to 96. kreis must hold (highest page + 1) * 32
    ''' entries. Every stored value must lie within its fader's Minimum to Maximum range, because
    ''' ScrollBar.Value throws outside that range. Setting Value in code does not raise Scroll, so
    ''' this reload neither writes back into kreis nor speeds up Timer2.
    ''' </summary>
    Private Sub HScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Lb_Bereich.Text = My.Resources.Strings.Str_Bereich

        VScrollBar1.Value = kreis(HScrollBar1.Value * 32 + 0)
        VScrollBar2.Value = kreis(HScrollBar1.Value * 32 + 1)
        VScrollBar3.Value = kreis(HScrollBar1.Value * 32 + 2)
        VScrollBar4.Value = kreis(HScrollBar1.Value * 32 + 3)
        VScrollBar5.Value = kreis(HScrollBar1.Value * 32 + 4)
        VScrollBar6.Value = kreis(HScrollBar1.Value * 32 + 5)
        VScrollBar7.Value = kreis(HScrollBar1.Value * 32 + 6)
        VScrollBar8.Value = kreis(HScrollBar1.Value * 32 + 7)
        VScrollBar9.Value = kreis(HScrollBar1.Value * 32 + 8)
        VScrollBar10.Value = kreis(HScrollBar1.Value * 32 + 9)
        VScrollBar11.Value = kreis(HScrollBar1.Value * 32 + 10)
        VScrollBar12.Value = kreis(HScrollBar1.Value * 32 + 11)
        VScrollBar13.Value = kreis(HScrollBar1.Value * 32 + 12)
        VScrollBar14.Value = kreis(HScrollBar1.Value * 32 + 13)
        VScrollBar15.Value = kreis(HScrollBar1.Value * 32 + 14)
        VScrollBar16.Value = kreis(HScrollBar1.Value * 32 + 15)
        VScrollBar17.Value = kreis(HScrollBar1.Value * 32 + 16)
        VScrollBar18.Value = kreis(HScrollBar1.Value * 32 + 17)
        VScrollBar19.Value = kreis(HScrollBar1.Value * 32 + 18)
        VScrollBar20.Value = kreis(HScrollBar1.Value * 32 + 19)
        VScrollBar21.Value = kreis(HScrollBar1.Value * 32 + 20)
        VScrollBar22.Value = kreis(HScrollBar1.Value * 32 + 21)
        VScrollBar23.Value = kreis(HScrollBar1.Value * 32 + 22)
        VScrollBar24.Value = kreis(HScrollBar1.Value * 32 + 23)
        VScrollBar25.Value = kreis(HScrollBar1.Value * 32 + 24)
        VScrollBar26.Value = kreis(HScrollBar1.Value * 32 + 25)
        VScrollBar27.Value = kreis(HScrollBar1.Value * 32 + 26)
        VScrollBar28.Value = kreis(HScrollBar1.Value * 32 + 27)
        VScrollBar29.Value = kreis(HScrollBar1.Value * 32 + 28)
        VScrollBar30.Value = kreis(HScrollBar1.Value * 32 + 29)
        VScrollBar31.Value = kreis(HScrollBar1.Value * 32 + 30)
        VScrollBar32.Value = kreis(HScrollBar1.Value * 32 + 31)


        ' Labels are one-based, while their faders use zero-based slots: on page 0, LB_Kreis_0
        ' shows 1 and VScrollBar1 holds kreis(0).
        LB_Kreis_0.Text = (HScrollBar1.Value * 32 + 1).ToString
        LB_Kreis_1.Text = (HScrollBar1.Value * 32 + 2).ToString
        LB_Kreis_2.Text = (HScrollBar1.Value * 32 + 3).ToString
        LB_Kreis_3.Text = (HScrollBar1.Value * 32 + 4).ToString
        LB_Kreis_4.Text = (HScrollBar1.Value * 32 + 5).ToString
        LB_Kreis_5.Text = (HScrollBar1.Value * 32 + 6).ToString
        LB_Kreis_6.Text = (HScrollBar1.Value * 32 + 7).ToString
        LB_Kreis_7.Text = (HScrollBar1.Value * 32 + 8).ToString
        LB_Kreis_8.Text = (HScrollBar1.Value * 32 + 9).ToString
        LB_Kreis_9.Text = (HScrollBar1.Value * 32 + 10).ToString
        LB_Kreis_10.Text = (HScrollBar1.Value * 32 + 11).ToString
        LB_Kreis_11.Text = (HScrollBar1.Value * 32 + 12).ToString
        LB_Kreis_12.Text = (HScrollBar1.Value * 32 + 13).ToString
        LB_Kreis_13.Text = (HScrollBar1.Value * 32 + 14).ToString
        LB_Kreis_14.Text = (HScrollBar1.Value * 32 + 15).ToString
        LB_Kreis_15.Text = (HScrollBar1.Value * 32 + 16).ToString
        LB_Kreis_16.Text = (HScrollBar1.Value * 32 + 17).ToString
        LB_Kreis_17.Text = (HScrollBar1.Value * 32 + 18).ToString
        LB_Kreis_18.Text = (HScrollBar1.Value * 32 + 19).ToString
        LB_Kreis_19.Text = (HScrollBar1.Value * 32 + 20).ToString
        LB_Kreis_20.Text = (HScrollBar1.Value * 32 + 21).ToString
        LB_Kreis_21.Text = (HScrollBar1.Value * 32 + 22).ToString
        LB_Kreis_22.Text = (HScrollBar1.Value * 32 + 23).ToString
        LB_Kreis_23.Text = (HScrollBar1.Value * 32 + 24).ToString
        LB_Kreis_24.Text = (HScrollBar1.Value * 32 + 25).ToString
        LB_Kreis_25.Text = (HScrollBar1.Value * 32 + 26).ToString
        LB_Kreis_26.Text = (HScrollBar1.Value * 32 + 27).ToString
        LB_Kreis_27.Text = (HScrollBar1.Value * 32 + 28).ToString
        LB_Kreis_28.Text = (HScrollBar1.Value * 32 + 29).ToString
        LB_Kreis_29.Text = (HScrollBar1.Value * 32 + 30).ToString
        LB_Kreis_30.Text = (HScrollBar1.Value * 32 + 31).ToString
        LB_Kreis_31.Text = (HScrollBar1.Value * 32 + 32).ToString
    End Sub

    ''' <summary>
    ''' Stopping first makes this a one-shot. laola and heartbeat are cleared once, and Timer2 then
    ''' falls back to 500 ms unless another effect flag is still set.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Timer1.Stop()
        laola = False
        heartbeat = False
    End Sub

    ''' <summary>
    ''' The rate and the protocol are both checked again on each tick, so a changed effect flag or
    ''' protocol flag takes hold on the next send without restarting the timer.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Or does not short-circuit, so all five flags are read. Any one set keeps the 20 ms rate;
        ' only when all are clear does it drop to 500 ms.
        If aufab_on Or laola Or schrift_on Or s16bitaufab_on Or heartbeat Then
            Timer2.Interval = 20
        Else
            Timer2.Interval = 500
        End If
        ' senden_proto_art2 wins over senden_proto_art10, and sACN is used when neither is set.
        ' Val reads the leading number of each text box and CInt rounds it, so empty or
        ' non-numeric text sends 0 and "3.6" sends 4.
        If senden_proto_art2 Then
            senden_ArtDMX(CInt(Val(TB_Universe_Art.Text)), CInt(Val(TB_Subnet_Art.Text)), _
                          CInt(Val(TB_NetSwitch_Art.Text)), "2")
        ElseIf senden_proto_art10 Then
            senden_ArtDMX(CInt(Val(TB_Universe_Art.Text)), CInt(Val(TB_Subnet_Art.Text)), _
                          CInt(Val(TB_NetSwitch_Art.Text)), "10")
        Else
            ' Only the sACN path uses sequence. It is passed before being incremented, so each
            ' packet carries the current value.
            senden_sACN(Mainform.Programmeinstellungen.sACNVersion, CInt(Val(TB_Universe_ACN.Text)), CID, sequence)
            sequence += 1
            ' The counter wraps from 255 to 1, so the packet after 255 carries 1, and the wrap
            ' never produces 0.
            If sequence = 256 Then sequence = 1
        End If

    End Sub

    ''' <summary>
    ''' Disabling itself first means this runs once per fader move. It applies the same rate rule as
    ''' Timer2_Tick, undoing the 20 ms a fader handler set when no effect is running.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Timer3.Enabled = False
        If aufab_on Or laola Or schrift_on Or s16bitaufab_on Or heartbeat Then
            Timer2.Interval = 20
        Else
            Timer2.Interval = 500
        End If

    End Sub

    ''' <summary>
    ''' Called repeatedly for the panel pn. After OK it hides pn, disposes jetzt and clears
    ''' _running, which stops View_Refresh from touching the faders. Until then it disables pn while
    ''' the main form reports an input-text window and enables it again once that window is gone.
    ''' </summary>
    Public Sub OnTimedEvent(ByVal source As Object, ByVal e As EventArgs)

        If _clickedOK Then
            pn.Visible = False
            jetzt.Dispose()
            jetzt = Nothing
            _running = False
            ' Leaving here skips the enable check, since pn is already hidden.
            Exit Sub
        End If

        If Mainform.exist_inputtext_window = True Then
            pn.Enabled = False
        ElseIf Mainform.exist_inputtext_window = False Then
            pn.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' wheelmax keeps the value wheelcounter reached since the previous tick, giving a count per
    ''' timer period. The counter restarts at 1, not 0.
    ''' </summary>
    Private Sub wheeltimer_lo_tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        wheelmax = wheelcounter
        wheelcounter = 1
    End Sub

    ''' <summary>
    ''' True until OnTimedEvent sees the OK click and clears _running.
    ''' </summary>
    Public ReadOnly Property Running() As Boolean
        Get
            Return _running
        End Get
    End Property

#Region " View_Refresh "
    ''' <summary>
    ''' Same reload as HScrollBar1_Scroll but without resetting Lb_Bereich. It does nothing once
    ''' _running is False, so the controls of a closed panel are not written.
    ''' </summary>
    Private Sub View_Refresh()
        If _running = True Then

            VScrollBar1.Value = kreis(HScrollBar1.Value * 32 + 0)
            VScrollBar2.Value = kreis(HScrollBar1.Value * 32 + 1)
            VScrollBar3.Value = kreis(HScrollBar1.Value * 32 + 2)
            VScrollBar4.Value = kreis(HScrollBar1.Value * 32 + 3)
            VScrollBar5.Value = kreis(HScrollBar1.Value * 32 + 4)
            VScrollBar6.Value = kreis(HScrollBar1.Value * 32 + 5)
            VScrollBar7.Value = kreis(HScrollBar1.Value * 32 + 6)
            VScrollBar8.Value = kreis(HScrollBar1.Value * 32 + 7)
            VScrollBar9.Value = kreis(HScrollBar1.Value * 32 + 8)
            VScrollBar10.Value = kreis(HScrollBar1.Value * 32 + 9)
            VScrollBar11.Value = kreis(HScrollBar1.Value * 32 + 10)
            VScrollBar12.Value = kreis(HScrollBar1.Value * 32 + 11)
            VScrollBar13.Value = kreis(HScrollBar1.Value * 32 + 12)
            VScrollBar14.Value = kreis(HScrollBar1.Value * 32 + 13)
            VScrollBar15.Value = kreis(HScrollBar1.Value * 32 + 14)
            VScrollBar16.Value = kreis(HScrollBar1.Value * 32 + 15)
            VScrollBar17.Value = kreis(HScrollBar1.Value * 32 + 16)
            VScrollBar18.Value = kreis(HScrollBar1.Value * 32 + 17)
            VScrollBar19.Value = kreis(HScrollBar1.Value * 32 + 18)
            VScrollBar20.Value = kreis(HScrollBar1.Value * 32 + 19)
            VScrollBar21.Value = kreis(HScrollBar1.Value * 32 + 20)
            VScrollBar22.Value = kreis(HScrollBar1.Value * 32 + 21)
            VScrollBar23.Value = kreis(HScrollBar1.Value * 32 + 22)
            VScrollBar24.Value = kreis(HScrollBar1.Value * 32 + 23)
            VScrollBar25.Value = kreis(HScrollBar1.Value * 32 + 24)
            VScrollBar26.Value = kreis(HScrollBar1.Value * 32 + 25)
            VScrollBar27.Value = kreis(HScrollBar1.Value * 32 + 26)
            VScrollBar28.Value = kreis(HScrollBar1.Value * 32 + 27)
            VScrollBar29.Value = kreis(HScrollBar1.Value * 32 + 28)
            VScrollBar30.Value = kreis(HScrollBar1.Value * 32 + 29)
            VScrollBar31.Value = kreis(HScrollBar1.Value * 32 + 30)
            VScrollBar32.Value = kreis(HScrollBar1.Value * 32 + 31)


            LB_Kreis_0.Text = (HScrollBar1.Value * 32 + 1).ToString
            LB_Kreis_1.Text = (HScrollBar1.Value * 32 + 2).ToString
            LB_Kreis_2.Text = (HScrollBar1.Value * 32 + 3).ToString
            LB_Kreis_3.Text = (HScrollBar1.Value * 32 + 4).ToString
            LB_Kreis_4.Text = (HScrollBar1.Value * 32 + 5).ToString
            LB_Kreis_5.Text = (HScrollBar1.Value * 32 + 6).ToString
            LB_Kreis_6.Text = (HScrollBar1.Value * 32 + 7).ToString
            LB_Kreis_7.Text = (HScrollBar1.Value * 32 + 8).ToString
            LB_Kreis_8.Text = (HScrollBar1.Value * 32 + 9).ToString
            LB_Kreis_9.Text = (HScrollBar1.Value * 32 + 10).ToString
            LB_Kreis_10.Text = (HScrollBar1.Value * 32 + 11).ToString
            LB_Kreis_11.Text = (HScrollBar1.Value * 32 + 12).ToString
            LB_Kreis_12.Text = (HScrollBar1.Value * 32 + 13).ToString
            LB_Kreis_13.Text = (HScrollBar1.Value * 32 + 14).ToString
            LB_Kreis_14.Text = (HScrollBar1.Value * 32 + 15).ToString
            LB_Kreis_15.Text = (HScrollBar1.Value * 32 + 16).ToString
            LB_Kreis_16.Text = (HScrollBar1.Value * 32 + 17).ToString
            LB_Kreis_17.Text = (HScrollBar1.Value * 32 + 18).ToString
            LB_Kreis_18.Text = (HScrollBar1.Value * 32 + 19).ToString
            LB_Kreis_19.Text = (HScrollBar1.Value * 32 + 20).ToString
            LB_Kreis_20.Text = (HScrollBar1.Value * 32 + 21).ToString
            LB_Kreis_21.Text = (HScrollBar1.Value * 32 + 22).ToString
            LB_Kreis_22.Text = (HScrollBar1.Value * 32 + 23).ToString
            LB_Kreis_23.Text = (HScrollBar1.Value * 32 + 24).ToString
            LB_Kreis_24.Text = (HScrollBar1.Value * 32 + 25).ToString
            LB_Kreis_25.Text = (HScrollBar1.Value * 32 + 26).ToString
            LB_Kreis_26.Text = (HScrollBar1.Value * 32 + 27).ToString
            LB_Kreis_27.Text = (HScrollBar1.Value * 32 + 28).ToString
            LB_Kreis_28.Text = (HScrollBar1.Value * 32 + 29).ToString
            LB_Kreis_29.Text = (HScrollBar1.Value * 32 + 30).ToString
            LB_Kreis_30.Text = (HScrollBar1.Value * 32 + 31).ToString
            LB_Kreis_31.Text = (HScrollBar1.Value * 32 + 32).ToString

        End If
    End Sub
#End Region

    ''' <summary>
    ''' Builds the text as one add_char call per character, each passing a glyph constant. Nothing
    ''' means clear: add_char receives Nothing and every cell of textfeld is zeroed.
    ''' </summary>
    Private Sub set_text(ByVal gettext As String)
        Dim given As String
        Dim textlen As Integer
        Dim char_work() As Char
        Dim iii As Int16

        If gettext Is Nothing Then      'wenn nichts übergeben wurde, dann löschen des feldes
            add_char(Nothing)

            ' Both bounds are inclusive, so textfeld must be at least 16 by 2048.
            For ix As Int16 = 0 To 15
                For iy As Int16 = 0 To 2047
                    textfeld(ix, iy) = 0
                Next iy
            Next ix

            Exit Sub
        End If

        ' The three leading spaces become three Key_Leer glyphs before the text: "Hi" produces
        ' Leer, Leer, Leer, gH, i.
        given = ("   " & gettext)
        textlen = given.Length
        char_work = given.ToCharArray()     'Textstring übergeben

        ' Each matched case calls add_char and then Continue For skips the Key_Leer call at the
        ' end of the loop body. So exactly one add_char runs per character.
        For iii = 0 To (textlen - 1)

            Select Case (char_work(iii))

                ' Lower-case letters map to Key_a through Key_z, and upper-case letters to the
                ' Key_g names further down. Matching is on the exact character.
                Case "a"
                    add_char(Key_a)
                    Continue For

                Case "b"
                    add_char(Key_b)
                    Continue For

                Case "c"
                    add_char(Key_c)
                    Continue For

                Case "d"
                    add_char(Key_d)
                    Continue For

                Case "e"
                    add_char(Key_e)
                    Continue For

                Case "f"
                    add_char(Key_f)
                    Continue For

                Case "g"
                    add_char(Key_g)
                    Continue For

                Case "h"
                    add_char(Key_h)
                    Continue For

                Case "i"
                    add_char(Key_i)
                    Continue For

                Case "j"
                    add_char(Key_j)
                    Continue For

                Case "k"
                    add_char(Key_k)
                    Continue For

                Case "l"
                    add_char(Key_l)
                    Continue For

                Case "m"
                    add_char(Key_m)
                    Continue For

                Case "n"
                    add_char(Key_n)
                    Continue For

                Case "o"
                    add_char(Key_o)
                    Continue For

                Case "p"
                    add_char(Key_p)
                    Continue For

                Case "q"
                    add_char(Key_q)
                    Continue For

                Case "r"
                    add_char(Key_r)
                    Continue For

                Case "s"
                    add_char(Key_s)
                    Continue For

                Case "t"
                    add_char(Key_t)
                    Continue For

                Case "u"
                    add_char(Key_u)
                    Continue For

                Case "v"
                    add_char(Key_v)
                    Continue For

                Case "w"
                    add_char(Key_w)
                    Continue For

                Case "x"
                    add_char(Key_x)
                    Continue For

                Case "y"
                    add_char(Key_y)
                    Continue For

                Case "z"
                    add_char(Key_z)
                    Continue For

                Case "A"
                    add_char(Key_gA)
                    Continue For

                Case "B"
                    add_char(Key_gB)
                    Continue For

                Case "C"
                    add_char(Key_gC)
                    Continue For

                Case "D"
                    add_char(Key_gD)
                    Continue For

                Case "E"
                    add_char(Key_gE)
                    Continue For

                Case "F"
                    add_char(Key_gF)
                    Continue For

                Case "G"
                    add_char(Key_gG)
                    Continue For

                Case "H"
                    add_char(Key_gH)
                    Continue For

                Case "I"
                    add_char(Key_gI)
                    Continue For

                Case "J"
                    add_char(Key_gJ)
                    Continue For

                Case "K"
                    add_char(Key_gK)
                    Continue For

                Case "L"
                    add_char(Key_gL)
                    Continue For

                Case "M"
                    add_char(Key_gM)
                    Continue For

                Case "N"
                    add_char(Key_gN)
                    Continue For

                Case "O"
                    add_char(Key_gO)
                    Continue For

                Case "P"
                    add_char(Key_gP)
                    Continue For

                Case "Q"
                    add_char(Key_gQ)
                    Continue For

                Case "R"
                    add_char(Key_gR)
                    Continue For

                Case "S"
                    add_char(Key_gS)
                    Continue For

                Case "T"
                    add_char(Key_gT)
                    Continue For

                Case "U"
                    add_char(Key_gU)
                    Continue For

                Case "V"
                    add_char(Key_gV)
                    Continue For

                Case "W"
                    add_char(Key_gW)
                    Continue For

                Case "X"
                    add_char(Key_gX)
                    Continue For

                Case "Y"
                    add_char(Key_gY)
                    Continue For

                Case "Z"
                    add_char(Key_gZ)
                    Continue For

                ' Digits map one to one onto Key_0 through Key_9.
                Case "0"
                    add_char(Key_0)
                    Continue For

                Case "1"
                    add_char(Key_1)
                    Continue For

                Case "2"
                    add_char(Key_2)
                    Continue For

                Case "3"
                    add_char(Key_3)
                    Continue For

                Case "4"
                    add_char(Key_4)
                    Continue For

                Case "5"
                    add_char(Key_5)
                    Continue For

                Case "6"
                    add_char(Key_6)
                    Continue For

                Case "7"
                    add_char(Key_7)
                    Continue For

                Case "8"
                    add_char(Key_8)
                    Continue For

                Case "9"
                    add_char(Key_9)
                    Continue For

                ' Symbols each have a named glyph; the names need not match the character, as the
                ' last few cases show.
                Case "\"
                    add_char(Key_back)
                    Continue For

                Case "&"
                    add_char(Key_und)
                    Continue For

                Case "+"
                    add_char(Key_plus)
                    Continue For

                Case "@"
                    add_char(Key_at)
                    Continue For

                Case ">"
                    add_char(Key_groesser)
                    Continue For

                Case "<"
                    add_char(Key_kleiner)
                    Continue For

                Case "°"
                    add_char(Key_grad)
                    Continue For

                Case "("
                    add_char(Key_klammerauf)
                    Continue For

                Case ")"
                    add_char(Key_klammerzu)
                    Continue For

                Case "*"
                    add_char(Key_stern)
                    Continue For

                Case "#"
                    add_char(Key_doppelkreuz)
                    Continue For

                Case "?"
                    add_char(Key_frage)
                    Continue For

                Case "!"
                    add_char(Key_ausrufe)
                    Continue For

                Case "."
                    add_char(Key_punkt)
                    Continue For

                Case ","
                    add_char(Key_komma)
                    Continue For

                Case ":"
                    add_char(Key_doppel)
                    Continue For

                Case ";"
                    add_char(Key_semikolon)
                    Continue For

                Case "/"
                    add_char(Key_slash)
                    Continue For

                Case "µ"
                    add_char(Key_My)
                    Continue For

                Case "€"
                    add_char(Key_Euro)
                    Continue For

                Case "="
                    add_char(Key_gleich)
                    Continue For

                Case "-"
                    add_char(Key_Binde)
                    Continue For

                ' ³ selects Key_smile, _ selects Key_sorry, ~ selects Key_schaedel and | selects
                ' Key_bomb.
                Case "³"
                    add_char(Key_smile)
                    Continue For

                Case "_"
                    add_char(Key_sorry)
                    Continue For

                Case "~"
                    add_char(Key_schaedel)
                    Continue For

                Case "|"
                    add_char(Key_bomb)
                    Continue For


                ' These characters have no glyph here. Listing them changes nothing: with no
                ' Continue For they reach Key_Leer exactly like a space or any character no case
                ' names, so "a$b" gives a, Leer, b.
                Case """", "$", "%", "'", "[", "]", "^", "`", "{", "}", ChrW(&H7F), ChrW(&H80), _
                ChrW(&H81), ChrW(&H82), ChrW(&H83), ChrW(&H84), ChrW(&H85), ChrW(&H86), ChrW(&H87), ChrW(&H88), _
                ChrW(&H89), ChrW(&H8A), ChrW(&H8B), ChrW(&H8C), ChrW(&H8D), ChrW(&H8E), ChrW(&H8F), ChrW(&H90), _
                ChrW(&H91), ChrW(&H92), ChrW(&H93), ChrW(&H94), ChrW(&H95), ChrW(&H96), ChrW(&H97), ChrW(&H98), _
                ChrW(&H99), ChrW(&H9A), ChrW(&H9B), ChrW(&H9C), ChrW(&H9D), ChrW(&H9E), ChrW(&H9F), ChrW(&HA0), _
                "¡", "¢", "£", "¤", "¥", "¦", "§", "¨", "©", "ª", "«", "¬", ChrW(&HAD), "®", "¯", "±", _
                "²", "´"

            End Select

            ' Reached only when no case above matched, which turns spaces and unsupported
            ' characters into a blank glyph of their own.
            add_char(Key_Leer)

        Next iii

        ' Resetting the locals afterwards leaves textfeld and the glyphs already passed to
        ' add_char as they are. Erase sets char_work to Nothing, and assigning Nothing to textlen
        ' makes it 0.
        given = Nothing
        textlen = Nothing
        Erase char_work

    End Sub


End Class
