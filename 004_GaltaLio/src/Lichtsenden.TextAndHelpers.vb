' Renders text into the shared pixel grid textfeld as a run of bitmap glyphs, and holds small
' helpers for the same form: a busy-wait delay, MAC-string parsing, button placement, and checks
' on the form's address list. set_text2 maps each character to an 8-row glyph array and hands it
' to add_char8, which copies that glyph's columns into textfeld at the shared cursor bitpos and
' advances it; add_char does the same with 16-row glyphs. Because the cursor is shared, calling
' set_text2 with Nothing (which resets bitpos and clears the grid) must come before a fresh run of
' text, or new glyphs are appended after the old ones. IsArtType and RadioButtonLocation both scan
' Mainform.alleaddr for addresses whose text begins "2." or "10." and turn what they find into a
' yes/no answer or a control position.
Partial Public Class Lichtsenden
    Implements IDisposable
    ''' <summary>
    ''' Two named states; no member sets an explicit value, so draft is 0 and release is 1.
    ''' </summary>
    Enum acn_version
        draft
        release
    End Enum
    ''' <summary>
    ''' Explicit values start at 1, so a sendprot holding 0 matches no named member.
    ''' </summary>
    Enum sendprot
        art = 1
        acn = 2
    End Enum


    ''' <summary>
    ''' Nothing acts as a reset: it zeroes bitpos through add_char and blanks the grid. Any other
    ''' string is drawn starting at the current bitpos without clearing first, so it lands after
    ''' whatever was drawn before unless a Nothing call came first.
    ''' </summary>
    Private Sub set_text2(ByVal gettext As String)
        If gettext Is Nothing Then
            add_char(Nothing)
            ' Clears rows 0 to 15 and columns 0 to 2047, which covers both the 8-row and the
            ' 16-row glyph heights.
            For a As Int16 = 0 To 15 Step 1
                For i As Int16 = 0 To 2047 Step 1
                    textfeld(a, i) = 0
                Next i
            Next a
            Return
        End If
        Dim render As String
        ' The three leading spaces render as three blank glyphs of width 6, so the first real
        ' character starts 18 columns past the cursor; after a reset, "AB" puts A at columns 18 to
        ' 24 (width 7) and B at 25 to 30 (width 6), leaving bitpos at 31.
        render = "   " & gettext
        Dim ltext As Integer = render.Length
        Dim chararr() As Char = render.ToCharArray
        Dim zeichen As Char
        Dim f As Int16
        ' Walks every character including the padding; each pass appends exactly one glyph,
        ' because every branch of the Select calls add_char8.
        For f = 0 To ltext - 1 Step 1
            zeichen = chararr(f)
            Select Case zeichen
                ' Only upper-case letters have their own glyphs; the lower-case letters further
                ' down fall to the blank glyph.
                Case "A"
                    add_char8(Key8_gA)
                Case "B"
                    add_char8(Key8_gB)
                Case "C"
                    add_char8(Key8_gC)
                Case "D"
                    add_char8(Key8_gD)
                Case "E"
                    add_char8(Key8_gE)
                Case "F"
                    add_char8(Key8_gF)
                Case "G"
                    add_char8(Key8_gG)
                Case "H"
                    add_char8(Key8_gH)
                Case "I"
                    add_char8(Key8_gI)
                Case "J"
                    add_char8(Key8_gJ)
                Case "K"
                    add_char8(Key8_gK)
                Case "L"
                    add_char8(Key8_gL)
                Case "M"
                    add_char8(Key8_gM)
                Case "N"
                    add_char8(Key8_gN)
                Case "O"
                    add_char8(Key8_gO)
                Case "P"
                    add_char8(Key8_gP)
                Case "Q"
                    add_char8(Key8_gQ)
                Case "R"
                    add_char8(Key8_gR)
                Case "S"
                    add_char8(Key8_gS)
                Case "T"
                    add_char8(Key8_gT)
                Case "U"
                    add_char8(Key8_gU)
                Case "V"
                    add_char8(Key8_gV)
                Case "W"
                    add_char8(Key8_gW)
                Case "X"
                    add_char8(Key8_gX)
                Case "Y"
                    add_char8(Key8_gY)
                Case "Z"
                    add_char8(Key8_gZ)

                ' Digits map one-to-one onto the Key8_g0 to Key8_g9 glyphs.
                Case "0"
                    add_char8(Key8_g0)
                Case "1"
                    add_char8(Key8_g1)
                Case "2"
                    add_char8(Key8_g2)
                Case "3"
                    add_char8(Key8_g3)
                Case "4"
                    add_char8(Key8_g4)
                Case "5"
                    add_char8(Key8_g5)
                Case "6"
                    add_char8(Key8_g6)
                Case "7"
                    add_char8(Key8_g7)
                Case "8"
                    add_char8(Key8_g8)
                Case "9"
                    add_char8(Key8_g9)

                ' Backslash maps to the Key8_back glyph; the rest of this group are punctuation
                ' marks with their own glyphs.
                Case "\"
                    add_char8(Key8_back)
                Case "&"
                    add_char8(Key8_und)
                Case "+"
                    add_char8(Key8_plus)
                Case "@"
                    add_char8(Key8_at)
                Case ">"
                    add_char8(Key8_groesser)
                Case "<"
                    add_char8(Key8_kleiner)
                Case "ß"
                    add_char8(Key8_esszett)
                Case "°"
                    add_char8(Key8_grad)
                Case "("
                    add_char8(Key8_klammerauf)
                Case ")"
                    add_char8(Key8_klammerzu)
                Case "*"
                    add_char8(Key8_stern)
                Case "#"
                    add_char8(Key8_doppelkreuz)
                Case "?"
                    add_char8(Key8_frage)
                Case "!"
                    add_char8(Key8_ausrufe)
                Case "."
                    add_char8(Key8_punkt)
                Case ","
                    add_char8(Key8_komma)
                Case ":"
                    add_char8(Key8_doppel)
                Case ";"
                    add_char8(Key8_semikolon)
                Case "/"
                    add_char8(Key8_slash)
                Case "="
                    add_char8(Key8_gleich)
                Case "-"
                    add_char8(Key8_Binde)
                ' From here on every listed character, including all lower-case letters a to r,
                ' draws the blank Key8_Leer glyph, giving the same result as Case Else below.
                Case """"
                    add_char8(Key8_Leer)
                Case "$"
                    add_char8(Key8_Leer)
                Case "%"
                    add_char8(Key8_Leer)
                Case "'"
                    add_char8(Key8_Leer)
                Case "["
                    add_char8(Key8_Leer)
                Case "]"
                    add_char8(Key8_Leer)
                Case "^"
                    add_char8(Key8_Leer)
                Case "_"
                    add_char8(Key8_Leer)
                Case "`"
                    add_char8(Key8_Leer)
                Case "a"
                    add_char8(Key8_Leer)
                Case "b"
                    add_char8(Key8_Leer)
                Case "c"
                    add_char8(Key8_Leer)
                Case "d"
                    add_char8(Key8_Leer)
                Case "e"
                    add_char8(Key8_Leer)
                Case "f"
                    add_char8(Key8_Leer)
                Case "g"
                    add_char8(Key8_Leer)
                Case "h"
                    add_char8(Key8_Leer)
                Case "i"
                    add_char8(Key8_Leer)
                Case "j"
                    add_char8(Key8_Leer)
                Case "k"
                    add_char8(Key8_Leer)
                Case "l"
                    add_char8(Key8_Leer)
                Case "m"
                    add_char8(Key8_Leer)
                Case "n"
                    add_char8(Key8_Leer)
                Case "o"
                    add_char8(Key8_Leer)
                Case "p"
                    add_char8(Key8_Leer)
                Case "q"
                    add_char8(Key8_Leer)
                Case "r"
                    add_char8(Key8_Leer)
                ' Any character not matched above, such as lower-case s to z, accented letters or
                ' a tab, also becomes a 6-column blank, so unknown input never stops the loop.
                Case Else
                    add_char8(Key8_Leer)
            End Select
        Next f
        render = Nothing
        ltext = Nothing
        chararr = Nothing
    End Sub

    ''' <summary>
    ''' Draws a 16-row glyph at column bitpos and advances bitpos by the glyph's width; Nothing
    ''' instead resets bitpos to 0 without touching the grid.
    ''' </summary>
    Private Sub add_char(ByVal buchstabe(,) As Byte)
        Dim breite As Int16
        If buchstabe Is Nothing Then
            bitpos = 0
        Else
            ' Width is picked by reference identity (Is), not by comparing pixel content, so only
            ' the exact shared Key_ arrays get a width; any other array, even with equal contents,
            ' leaves breite at 0, copies nothing and leaves bitpos unchanged.
            If buchstabe Is Key_a Then breite = 9
            If buchstabe Is Key_b Then breite = 9
            If buchstabe Is Key_c Then breite = 8
            If buchstabe Is Key_d Then breite = 9
            If buchstabe Is Key_e Then breite = 8
            If buchstabe Is Key_f Then breite = 5
            If buchstabe Is Key_g Then breite = 9
            If buchstabe Is Key_h Then breite = 7
            If buchstabe Is Key_i Then breite = 3
            If buchstabe Is Key_j Then breite = 3
            If buchstabe Is Key_k Then breite = 8
            If buchstabe Is Key_l Then breite = 3
            If buchstabe Is Key_m Then breite = 12
            If buchstabe Is Key_n Then breite = 8
            If buchstabe Is Key_o Then breite = 8
            If buchstabe Is Key_p Then breite = 9
            If buchstabe Is Key_q Then breite = 9
            If buchstabe Is Key_r Then breite = 5
            If buchstabe Is Key_s Then breite = 8
            If buchstabe Is Key_t Then breite = 6
            If buchstabe Is Key_u Then breite = 8
            If buchstabe Is Key_v Then breite = 8
            If buchstabe Is Key_w Then breite = 12
            If buchstabe Is Key_x Then breite = 9
            If buchstabe Is Key_y Then breite = 9
            If buchstabe Is Key_z Then breite = 8

            If buchstabe Is Key_gA Then breite = 10
            If buchstabe Is Key_gB Then breite = 10
            If buchstabe Is Key_gC Then breite = 10
            If buchstabe Is Key_gD Then breite = 11
            If buchstabe Is Key_gE Then breite = 10
            If buchstabe Is Key_gF Then breite = 9
            If buchstabe Is Key_gG Then breite = 11
            If buchstabe Is Key_gH Then breite = 10
            If buchstabe Is Key_gI Then breite = 3
            If buchstabe Is Key_gJ Then breite = 7
            If buchstabe Is Key_gK Then breite = 10
            If buchstabe Is Key_gL Then breite = 9
            If buchstabe Is Key_gM Then breite = 12
            If buchstabe Is Key_gN Then breite = 10
            If buchstabe Is Key_gO Then breite = 11
            If buchstabe Is Key_gP Then breite = 10
            If buchstabe Is Key_gQ Then breite = 11
            If buchstabe Is Key_gR Then breite = 10
            If buchstabe Is Key_gS Then breite = 10
            If buchstabe Is Key_gT Then breite = 10
            If buchstabe Is Key_gU Then breite = 10
            If buchstabe Is Key_gV Then breite = 10
            If buchstabe Is Key_gW Then breite = 16
            If buchstabe Is Key_gX Then breite = 12
            If buchstabe Is Key_gY Then breite = 10
            If buchstabe Is Key_gZ Then breite = 10

            If buchstabe Is Key_0 Then breite = 8
            If buchstabe Is Key_1 Then breite = 6
            If buchstabe Is Key_2 Then breite = 8
            If buchstabe Is Key_3 Then breite = 8
            If buchstabe Is Key_4 Then breite = 9
            If buchstabe Is Key_5 Then breite = 8
            If buchstabe Is Key_6 Then breite = 8
            If buchstabe Is Key_7 Then breite = 8
            If buchstabe Is Key_8 Then breite = 8
            If buchstabe Is Key_9 Then breite = 8

            If buchstabe Is Key_back Then breite = 6
            If buchstabe Is Key_und Then breite = 9
            If buchstabe Is Key_plus Then breite = 8
            If buchstabe Is Key_at Then breite = 16
            If buchstabe Is Key_groesser Then breite = 8
            If buchstabe Is Key_kleiner Then breite = 8
            If buchstabe Is Key_esszett Then breite = 8
            If buchstabe Is Key_grad Then breite = 5
            If buchstabe Is Key_klammerauf Then breite = 5
            If buchstabe Is Key_klammerzu Then breite = 5

            If buchstabe Is Key_stern Then breite = 8
            If buchstabe Is Key_doppelkreuz Then breite = 12
            If buchstabe Is Key_frage Then breite = 8
            If buchstabe Is Key_ausrufe Then breite = 4
            If buchstabe Is Key_punkt Then breite = 3
            If buchstabe Is Key_komma Then breite = 3
            If buchstabe Is Key_doppel Then breite = 3
            If buchstabe Is Key_semikolon Then breite = 3
            If buchstabe Is Key_slash Then breite = 6
            If buchstabe Is Key_My Then breite = 8
            If buchstabe Is Key_Euro Then breite = 10
            If buchstabe Is Key_gleich Then breite = 6
            If buchstabe Is Key_Binde Then breite = 6
            If buchstabe Is Key_smile Then breite = 14
            If buchstabe Is Key_sorry Then breite = 14
            If buchstabe Is Key_schaedel Then breite = 10
            If buchstabe Is Key_bomb Then breite = 16

            If buchstabe Is Key_Leer Then breite = 6

            ' Copies columns 0 to breite-1 of all 16 rows; the glyph array must be at least 16 by
            ' breite, and bitpos plus breite must stay inside textfeld's columns or the assignment
            ' throws.
            Dim y As Int16
            For y = 0 To 15 Step 1
                For io As Int16 = 0 To breite - 1 Step 1
                    textfeld(y, bitpos + io) = buchstabe(y, io)
                Next io
            Next y
            ' Advancing by exactly the glyph width packs glyphs edge to edge, with no spacing
            ' column added beyond what the glyph array itself contains.
            bitpos = bitpos + breite
            breite = Nothing
        End If
    End Sub


    ''' <summary>
    ''' 8-row counterpart of add_char used by set_text2: same cursor, same reset on Nothing, and the
    ''' same reference-based width lookup, here over the Key8_ arrays.
    ''' </summary>
    Private Sub add_char8(ByVal buchstabe(,) As Byte)
        Dim breite As Int16
        If buchstabe Is Nothing Then
            bitpos = 0
        Else
            ' Widths here run from 2 (brackets and most punctuation) to 8 (N and V); an array not
            ' listed leaves breite at 0, so it draws nothing and does not move the cursor.
            If buchstabe Is Key8_gA Then breite = 7
            If buchstabe Is Key8_gB Then breite = 6
            If buchstabe Is Key8_gC Then breite = 6
            If buchstabe Is Key8_gD Then breite = 6
            If buchstabe Is Key8_gE Then breite = 6
            If buchstabe Is Key8_gF Then breite = 6
            If buchstabe Is Key8_gG Then breite = 7
            If buchstabe Is Key8_gH Then breite = 7
            If buchstabe Is Key8_gI Then breite = 5
            If buchstabe Is Key8_gJ Then breite = 6
            If buchstabe Is Key8_gK Then breite = 7
            If buchstabe Is Key8_gL Then breite = 6
            If buchstabe Is Key8_gM Then breite = 7
            If buchstabe Is Key8_gN Then breite = 8
            If buchstabe Is Key8_gO Then breite = 7
            If buchstabe Is Key8_gP Then breite = 6
            If buchstabe Is Key8_gQ Then breite = 7
            If buchstabe Is Key8_gR Then breite = 7
            If buchstabe Is Key8_gS Then breite = 6
            If buchstabe Is Key8_gT Then breite = 7
            If buchstabe Is Key8_gU Then breite = 7
            If buchstabe Is Key8_gV Then breite = 8
            If buchstabe Is Key8_gW Then breite = 7
            If buchstabe Is Key8_gX Then breite = 7
            If buchstabe Is Key8_gY Then breite = 7
            If buchstabe Is Key8_gZ Then breite = 5

            If buchstabe Is Key8_g0 Then breite = 6
            If buchstabe Is Key8_g1 Then breite = 5
            If buchstabe Is Key8_g2 Then breite = 5
            If buchstabe Is Key8_g3 Then breite = 5
            If buchstabe Is Key8_g4 Then breite = 6
            If buchstabe Is Key8_g5 Then breite = 6
            If buchstabe Is Key8_g6 Then breite = 5
            If buchstabe Is Key8_g7 Then breite = 6
            If buchstabe Is Key8_g8 Then breite = 6
            If buchstabe Is Key8_g9 Then breite = 6

            If buchstabe Is Key8_back Then breite = 5
            If buchstabe Is Key8_und Then breite = 5
            If buchstabe Is Key8_plus Then breite = 7
            If buchstabe Is Key8_at Then breite = 5
            If buchstabe Is Key8_groesser Then breite = 6
            If buchstabe Is Key8_kleiner Then breite = 6
            If buchstabe Is Key8_esszett Then breite = 6
            If buchstabe Is Key8_grad Then breite = 4
            If buchstabe Is Key8_klammerauf Then breite = 2
            If buchstabe Is Key8_klammerzu Then breite = 2
            If buchstabe Is Key8_stern Then breite = 5
            If buchstabe Is Key8_doppelkreuz Then breite = 6
            If buchstabe Is Key8_frage Then breite = 5
            If buchstabe Is Key8_ausrufe Then breite = 2
            If buchstabe Is Key8_punkt Then breite = 2
            If buchstabe Is Key8_komma Then breite = 2
            If buchstabe Is Key8_doppel Then breite = 2
            If buchstabe Is Key8_semikolon Then breite = 2
            If buchstabe Is Key8_slash Then breite = 5
            If buchstabe Is Key8_Euro Then breite = 7
            If buchstabe Is Key8_gleich Then breite = 6
            If buchstabe Is Key8_Binde Then breite = 6
            If buchstabe Is Key8_Leer Then breite = 6

            ' Only rows 0 to 7 are written; rows 8 to 15 keep whatever an earlier 16-row draw or
            ' the clear left there.
            Dim y As Int16
            For y = 0 To 7 Step 1
                For io As Int16 = 0 To breite - 1 Step 1
                    textfeld(y, bitpos + io) = buchstabe(y, io)
                Next io
            Next y
            bitpos = bitpos + breite
            breite = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Delays by spinning the CPU: two nested loops from 0 to time run (time+1)² passes, so time
    ''' 100 gives 10,201 passes. The sum in the body is discarded, so the real duration depends on
    ''' machine speed, not on a clock, and a negative time runs no passes.
    ''' </summary>
    Public Sub Waittime(ByVal time As Integer)
        Dim c As Int16
        For c = 0 To time Step 1
            Dim c2 As Int16
            For c2 = 0 To time Step 1
                Dim c3 As Integer = c + c2
            Next c2
        Next c
    End Sub

    ''' <summary>
    ''' Expects six colon-separated hex fields, e.g. "00:1A:2B:3C:4D:5E" gives bytes 0, 26, 43, 60,
    ''' 77, 94. Fewer than six fields throws when indexing the split result, fields past the sixth
    ''' are ignored, and a field above FF overflows CByte.
    ''' </summary>
    Private Function GetMACbytes(ByVal macstr As String) As Byte()
        Dim macarr(5) As Byte
        Dim ich As Int16
        For ich = 0 To 5 Step 1
            ' The string is split again on every pass; prefixing "&H" makes Val read the field as
            ' hexadecimal.
            macarr(ich) = CByte(Val("&H" & macstr.Split(":"c)(ich)))
        Next ich
        Return macarr
    End Function

    ''' <summary>
    ''' Moves the button to (x, y + 15), so callers pass coordinates 15 pixels above the final spot;
    ''' it then shows the button and raises it above overlapping controls.
    ''' </summary>
    Private Sub Setkey(ByVal bt As Button, ByVal x As Int32, ByVal y As Int32)
        bt.Location = New System.Drawing.Point(x, y + 15)
        bt.Visible = True
        bt.BringToFront()
    End Sub

    Private Function IsArtType(ByVal arttype As Int16) As Boolean
        Dim bln24er As Boolean = False
        Dim blnEthernet As Boolean = False
        Select Case arttype
            Case 0
                Dim idx As Int16
                ' Stops at the first match; the flag starts False, so no match means False.
                For idx = 0 To Mainform.alleaddr.Length - 1 Step 1
                    If Mainform.alleaddr(idx).ipaddr.StartsWith("2.") Then
                        bln24er = True
                        Exit For
                    End If
                Next idx
                Return bln24er
            Case 1
                Dim idx As Int16
                For idx = 0 To Mainform.alleaddr.Length - 1 Step 1
                    If Mainform.alleaddr(idx).ipaddr.StartsWith("10.") Then
                        blnEthernet = True
                        Exit For
                    End If
                Next idx
                Return blnEthernet
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Returns a position at Y 51 whose X steps by 59 pixels for each address family found: 14 with
    ''' none, 73 with one, 132 with both. For arttype 1 only "2." addresses count; for arttype 2
    ''' both "2." and "10." are checked.
    ''' </summary>
    Private Function RadioButtonLocation(ByVal arttype As Int16) As System.Drawing.Point
        Dim ict As New System.Drawing.Point
        Dim bln24er As Boolean = False
        Dim blnEthernet As Boolean = False
        Select Case arttype
            Case 1
                Dim idx As Int16
                For idx = 0 To Mainform.alleaddr.Length - 1 Step 1
                    If Mainform.alleaddr(idx).ipaddr.StartsWith("2.") Then
                        bln24er = True
                        Exit For
                    End If
                Next idx
                If bln24er Then
                    ict.X = 73
                    ict.Y = 51
                Else
                    ict.X = 14
                    ict.Y = 51
                End If
                Return ict
            Case 2
                Dim idx As Int16
                For idx = 0 To Mainform.alleaddr.Length - 1 Step 1
                    If Mainform.alleaddr(idx).ipaddr.StartsWith("2.") Then
                        bln24er = True
                        Exit For
                    End If
                Next idx
                For idx = 0 To Mainform.alleaddr.Length - 1 Step 1
                    If Mainform.alleaddr(idx).ipaddr.StartsWith("10.") Then
                        blnEthernet = True
                        Exit For
                    End If
                Next idx
                ' The four branches cover every combination, so exactly one assigns; "10." alone
                ' lands at the same X as "2." alone.
                If bln24er = True And blnEthernet = False Then
                    ict.X = 73
                    ict.Y = 51
                ElseIf bln24er = True And blnEthernet = True Then
                    ict.X = 132
                    ict.Y = 51
                ElseIf bln24er = False And blnEthernet = True Then
                    ict.X = 73
                    ict.Y = 51
                ElseIf bln24er = False And blnEthernet = False Then
                    ict.X = 14
                    ict.Y = 51
                End If
                Return ict
        End Select
        ' Reached only for an arttype other than 1 or 2, returning ict untouched at (0, 0).
        Return ict
    End Function
End Class
