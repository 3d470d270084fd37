Imports System.Threading 'Threading einbinden
Imports System.Net.Sockets

Partial Public Class Lichtsenden

    Implements IDisposable

    ''' <summary>
    ''' pn is not WithEvents, so no Handles clause can bind to its events.
    ''' </summary>
    Private pn As Panel

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these radio buttons. Assigning another control to
    ''' one of these fields moves its bound handlers from the old control to the new one, and
    ''' assigning Nothing unhooks them.
    ''' </summary>
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Boolean fields start False until set.
    ''' </summary>
    Private _running As Boolean
    Private _clickedOK As Boolean

    ''' <summary>
    ''' MasterScrollBar and VScrollBar1 to VScrollBar32 are 33 separate MyScroll2 fields, not an
    ''' array. Code that must reach every bar has to name each field or gather them into a
    ''' collection itself.
    ''' </summary>
    Friend WithEvents MasterScrollBar As MyScroll2
    Friend WithEvents VScrollBar1 As MyScroll2
    Friend WithEvents VScrollBar2 As MyScroll2
    Friend WithEvents VScrollBar3 As MyScroll2
    Friend WithEvents VScrollBar4 As MyScroll2
    Friend WithEvents VScrollBar5 As MyScroll2
    Friend WithEvents VScrollBar6 As MyScroll2
    Friend WithEvents VScrollBar7 As MyScroll2
    Friend WithEvents VScrollBar8 As MyScroll2
    Friend WithEvents VScrollBar9 As MyScroll2
    Friend WithEvents VScrollBar10 As MyScroll2
    Friend WithEvents VScrollBar11 As MyScroll2
    Friend WithEvents VScrollBar12 As MyScroll2
    Friend WithEvents VScrollBar13 As MyScroll2
    Friend WithEvents VScrollBar14 As MyScroll2
    Friend WithEvents VScrollBar15 As MyScroll2
    Friend WithEvents VScrollBar16 As MyScroll2
    Friend WithEvents VScrollBar17 As MyScroll2
    Friend WithEvents VScrollBar18 As MyScroll2
    Friend WithEvents VScrollBar19 As MyScroll2
    Friend WithEvents VScrollBar20 As MyScroll2
    Friend WithEvents VScrollBar21 As MyScroll2
    Friend WithEvents VScrollBar22 As MyScroll2
    Friend WithEvents VScrollBar23 As MyScroll2
    Friend WithEvents VScrollBar24 As MyScroll2
    Friend WithEvents VScrollBar25 As MyScroll2
    Friend WithEvents VScrollBar26 As MyScroll2
    Friend WithEvents VScrollBar27 As MyScroll2
    Friend WithEvents VScrollBar28 As MyScroll2
    Friend WithEvents VScrollBar29 As MyScroll2
    Friend WithEvents VScrollBar30 As MyScroll2
    Friend WithEvents VScrollBar31 As MyScroll2
    Friend WithEvents VScrollBar32 As MyScroll2

    ''' <summary>
    ''' HScrollBar1 is the only MyHScroll2 field, and it is declared apart from the 33 MyScroll2
    ''' bars.
    ''' </summary>
    Friend WithEvents HScrollBar1 As MyHScroll2

    Friend WithEvents Lb_Summe As System.Windows.Forms.Label
    Friend WithEvents Lb_Bereich As System.Windows.Forms.Label
    Friend WithEvents Lb_Universe As System.Windows.Forms.Label
    Friend WithEvents Lb_Subnet As System.Windows.Forms.Label
    Friend WithEvents Lb_NetSwitch As System.Windows.Forms.Label
    Friend WithEvents Lb_Priority As System.Windows.Forms.Label
    Friend WithEvents Lb_Statisch As System.Windows.Forms.Label
    Friend WithEvents Lb_Dynamisch As System.Windows.Forms.Label

    Friend WithEvents Lb_abs As System.Windows.Forms.Label

    ''' <summary>
    ''' The 32 labels run from LB_Kreis_0 to LB_Kreis_31, while the vertical bars run from
    ''' VScrollBar1 to VScrollBar32, so their numbering is offset by one. The out-of-order
    ''' declarations change nothing, since each field is reached by name.
    ''' </summary>
    Friend WithEvents LB_Kreis_0 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_1 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_2 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_3 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_7 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_6 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_5 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_4 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_11 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_10 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_9 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_8 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_15 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_14 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_13 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_12 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_16 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_17 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_18 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_19 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_20 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_21 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_22 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_23 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_24 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_25 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_26 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_27 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_28 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_29 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_30 As System.Windows.Forms.Label
    Friend WithEvents LB_Kreis_31 As System.Windows.Forms.Label

    ''' <summary>
    ''' components is Nothing until assigned, so any disposal step that walks this container must
    ''' check for Nothing first.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' An array declared without bounds stays Nothing until it is sized or assigned. Reading an
    ''' element before that throws NullReferenceException.
    ''' </summary>
    Private kreis() As Integer                             'Array für Kreiswert
    Private masterscroll As Double
    ''' <summary>
    ''' doublekreis is sized apart from kreis, so nothing in these declarations keeps their lengths
    ''' equal. Each one must be sized before its elements are read.
    ''' </summary>
    Private doublekreis() As Double

    ''' <summary>
    ''' Muster is also Nothing until sized, so checking it against Nothing before reading its length
    ''' or elements avoids a NullReferenceException.
    ''' </summary>
    Private Muster() As Integer

    Private laola As Boolean
    Private heartbeat As Boolean
    Private wheelcounter As Integer
    ''' <summary>
    ''' Until it is set, wheelmax is 0, and any integer division or Mod by it would throw
    ''' DivideByZeroException.
    ''' </summary>
    Private wheelmax As Integer

    ''' <summary>
    ''' Being Public, code outside the class can read or swap the socket. A UdpClient holds an
    ''' operating-system socket until it is closed or disposed.
    ''' </summary>
    Public sACNsocket As UdpClient

    Private startflag As Boolean

    ''' <summary>
    ''' Long is 64-bit, so each CID element can hold values beyond the Integer range.
    ''' </summary>
    Private CID() As Long                                   'CID-Speicherplatz
    ''' <summary>
    ''' MAC holds bytes, so each element is limited to 0 through 255. Like CID, it stays Nothing
    ''' until sized.
    ''' </summary>
    Private MAC() As Byte                                   'MAC-Speicherplatz
    Private starttime As Long

    ''' <summary>
    ''' If sequence is only ever incremented, stepping past Integer.MaxValue raises
    ''' OverflowException unless integer overflow checks are turned off.
    ''' </summary>
    Private sequence As Integer
    ''' <summary>
    ''' acn_ip is Nothing until assigned, so calling an instance method on it before then throws
    ''' NullReferenceException.
    ''' </summary>
    Private acn_ip As String

    ''' <summary>
    ''' textfeld is two-dimensional and Nothing until sized, so both bounds must be set before use.
    ''' </summary>
    Private textfeld(,) As Integer

    Private schrift_on As Boolean
    ''' <summary>
    ''' aufab_on and s16bitaufab_on are separate flags, and nothing in these declarations stops both
    ''' being True at once.
    ''' </summary>
    Private aufab_on As Boolean
    Private s16bitaufab_on As Boolean
    Private bitpos As Integer
    ''' <summary>
    ''' Integer fields start at 0 until assigned.
    ''' </summary>
    Private maxkreis As Integer
    Private maxkreiswert As Integer
    Private _aufab_schrittweite As Integer

    Private sendcnt As Integer
    ''' <summary>
    ''' senden_proto_art2 and senden_proto_art10 are independent flags, so both can be True
    ''' together.
    ''' </summary>
    Private senden_proto_art2 As Boolean
    Private senden_proto_art10 As Boolean

    ' Klein TEXTFELD
    Public Key_a As Byte(,)
    ''' <summary>
    ''' Each glyph is a two-dimensional Byte array. Being Public, any code can replace a glyph, and
    ''' each one stays Nothing until assigned.
    ''' </summary>
    Public Key_b As Byte(,)
    ''' <summary>
    ''' The glyph fields are instance fields, not Shared, so each Lichtsenden object holds its own
    ''' references. Because arrays are reference types, assigning one glyph field to another makes
    ''' both share one array, and changing a cell through either changes both.
    ''' </summary>
    Public Key_c As Byte(,)
    Public Key_d As Byte(,)
    Public Key_e As Byte(,)
    Public Key_f As Byte(,)
    Public Key_g As Byte(,)
    Public Key_h As Byte(,)
    Public Key_i As Byte(,)
    Public Key_j As Byte(,)
    Public Key_k As Byte(,)
    Public Key_l As Byte(,)
    Public Key_m As Byte(,)
    Public Key_n As Byte(,)
    Public Key_o As Byte(,)
    Public Key_p As Byte(,)
    Public Key_q As Byte(,)
    Public Key_r As Byte(,)
    Public Key_s As Byte(,)
    Public Key_t As Byte(,)
    Public Key_u As Byte(,)
    Public Key_v As Byte(,)
    Public Key_w As Byte(,)
    Public Key_x As Byte(,)
    Public Key_y As Byte(,)
    Public Key_z As Byte(,)

    ' Groß TEXTFELD
    Public Key_gA As Byte(,)
    ''' <summary>
    ''' Visual Basic identifiers are case-insensitive, so a field named Key_A would clash with
    ''' Key_a. The g prefix is the only thing that keeps these 26 uppercase fields apart from the
    ''' lowercase ones.
    ''' </summary>
    Public Key_gB As Byte(,)
    Public Key_gC As Byte(,)
    Public Key_gD As Byte(,)
    Public Key_gE As Byte(,)
    Public Key_gF As Byte(,)
    Public Key_gG As Byte(,)
    Public Key_gH As Byte(,)
    Public Key_gI As Byte(,)
    Public Key_gJ As Byte(,)
    Public Key_gK As Byte(,)
    Public Key_gL As Byte(,)
    Public Key_gM As Byte(,)
    Public Key_gN As Byte(,)
    Public Key_gO As Byte(,)
    Public Key_gP As Byte(,)
    Public Key_gQ As Byte(,)
    Public Key_gR As Byte(,)
    Public Key_gS As Byte(,)
    Public Key_gT As Byte(,)
    Public Key_gU As Byte(,)
    Public Key_gV As Byte(,)
    Public Key_gW As Byte(,)
    Public Key_gX As Byte(,)
    Public Key_gY As Byte(,)
    Public Key_gZ As Byte(,)

    ' Zahlen
    Public Key_0 As Byte(,)
    ''' <summary>
    ''' Key_0 to Key_9 are the ten digit glyphs of this set, and they carry no g prefix.
    ''' </summary>
    Public Key_1 As Byte(,)
    Public Key_2 As Byte(,)
    Public Key_3 As Byte(,)
    Public Key_4 As Byte(,)
    Public Key_5 As Byte(,)
    Public Key_6 As Byte(,)
    Public Key_7 As Byte(,)
    Public Key_8 As Byte(,)
    Public Key_9 As Byte(,)

    ' Sonderzeichen
    Public Key_at As Byte(,)
    ''' <summary>
    ''' Key_at through Key_bomb make 28 symbol fields. Among them, Key_My, Key_sorry, Key_smile,
    ''' Key_schaedel and Key_bomb have no Key8_ counterpart.
    ''' </summary>
    Public Key_esszett As Byte(,)
    Public Key_grad As Byte(,)
    Public Key_groesser As Byte(,)
    Public Key_klammerauf As Byte(,)
    Public Key_klammerzu As Byte(,)
    Public Key_kleiner As Byte(,)
    Public Key_plus As Byte(,)
    Public Key_und As Byte(,)
    Public Key_Leer As Byte(,)
    Public Key_back As Byte(,)
    Public Key_stern As Byte(,)
    Public Key_doppelkreuz As Byte(,)
    Public Key_frage As Byte(,)
    Public Key_ausrufe As Byte(,)
    Public Key_punkt As Byte(,)
    Public Key_komma As Byte(,)
    Public Key_doppel As Byte(,)
    Public Key_semikolon As Byte(,)
    Public Key_slash As Byte(,)
    Public Key_My As Byte(,)
    Public Key_Euro As Byte(,)
    Public Key_gleich As Byte(,)
    Public Key_Binde As Byte(,)
    Public Key_sorry As Byte(,)
    Public Key_smile As Byte(,)
    Public Key_schaedel As Byte(,)
    Public Key_bomb As Byte(,)

    ''' <summary>
    ''' Byte limits every entry to 0 through 255. Both tables are Nothing until filled.
    ''' </summary>
    Public DMX_to_Level As Byte()
    ''' <summary>
    ''' Level_to_DMX and DMX_to_Level are separate arrays with independent lengths. Indexing either
    ''' with a value past its last element throws IndexOutOfRangeException.
    ''' </summary>
    Public Level_to_DMX As Byte()

    ''' <summary>
    ''' The Key8_ set has uppercase letters, digits and symbols only. It has no lowercase letters
    ''' and no Key8_ form of Key_My, Key_sorry, Key_smile, Key_schaedel or Key_bomb.
    ''' </summary>
    Public Key8_gA As Byte(,)
    ''' <summary>
    ''' Key8_gA to Key8_gZ use the same g prefix as Key_gA to Key_gZ, so a Key8_ letter maps to its
    ''' Key_ counterpart by swapping only the Key8_ and Key_ prefixes.
    ''' </summary>
    Public Key8_gB As Byte(,)
    Public Key8_gC As Byte(,)
    Public Key8_gD As Byte(,)
    Public Key8_gE As Byte(,)
    Public Key8_gF As Byte(,)
    Public Key8_gG As Byte(,)
    Public Key8_gH As Byte(,)
    Public Key8_gI As Byte(,)
    Public Key8_gJ As Byte(,)
    Public Key8_gK As Byte(,)
    Public Key8_gL As Byte(,)
    Public Key8_gM As Byte(,)
    Public Key8_gN As Byte(,)
    Public Key8_gO As Byte(,)
    Public Key8_gP As Byte(,)
    Public Key8_gQ As Byte(,)
    Public Key8_gR As Byte(,)
    Public Key8_gS As Byte(,)
    Public Key8_gT As Byte(,)
    Public Key8_gU As Byte(,)
    Public Key8_gV As Byte(,)
    Public Key8_gW As Byte(,)
    Public Key8_gX As Byte(,)
    Public Key8_gY As Byte(,)
    Public Key8_gZ As Byte(,)

    ''' <summary>
    ''' The Key8_ digits keep the g prefix, so Key8_g0 pairs with Key_0. Code that builds a glyph
    ''' field name from a digit must add g for this set but not for the Key_ set.
    ''' </summary>
    Public Key8_g0 As Byte(,)
    Public Key8_g1 As Byte(,)
    Public Key8_g2 As Byte(,)
    Public Key8_g3 As Byte(,)
    Public Key8_g4 As Byte(,)
    Public Key8_g5 As Byte(,)
    Public Key8_g6 As Byte(,)
    Public Key8_g7 As Byte(,)
    Public Key8_g8 As Byte(,)
    Public Key8_g9 As Byte(,)

    ' Sonderzeichen
    Public Key8_back As Byte(,)
    ''' <summary>
    ''' The Key8_ symbols are declared in a different order from the Key_ symbols, so code that
    ''' pairs the two sets must match them by name, not by position.
    ''' </summary>
    Public Key8_und As Byte(,)
    Public Key8_plus As Byte(,)

    Public Key8_at As Byte(,)
    Public Key8_groesser As Byte(,)
    Public Key8_kleiner As Byte(,)
    Public Key8_esszett As Byte(,)
    Public Key8_grad As Byte(,)
    Public Key8_klammerauf As Byte(,)
    Public Key8_klammerzu As Byte(,)

    Public Key8_stern As Byte(,)
    Public Key8_doppelkreuz As Byte(,)

    Public Key8_frage As Byte(,)
    Public Key8_ausrufe As Byte(,)
    Public Key8_punkt As Byte(,)
    Public Key8_komma As Byte(,)
    Public Key8_doppel As Byte(,)
    Public Key8_semikolon As Byte(,)
    Public Key8_slash As Byte(,)

    Public Key8_Euro As Byte(,)
    Public Key8_gleich As Byte(,)
    Public Key8_Binde As Byte(,)
    ''' <summary>
    ''' Key8_Leer closes the Key8_ set, which holds 59 glyph fields (26 letters, 10 digits and 23
    ''' symbols) against 90 in the Key_ set.
    ''' </summary>
    Public Key8_Leer As Byte(,)

End Class
