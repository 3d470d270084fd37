' Declares the instance state shared by the other partial parts of the Mainform window, and gives
' its constructor and disposal. The state includes flags, counters, address arrays, UDP socket
' slots, toolbar buttons and several secondary forms with their layout panels. Every field with an
' initializer is set when the form is constructed, after the base Form constructor and before
' InitializeComponent runs. So designer code and event handlers wired through WithEvents can
' already see these objects. Dispose releases the designer component container before handing
' disposal to the base Form.
Option Explicit On
Option Infer Off

Imports System
Imports System.Threading
Imports System.Timers
Imports System.Data.SqlClient
Imports System.Net.Sockets
Imports System.Management
Imports System.Net
Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports GaltaLio.Helper
Imports GaltaLio.Helper.CCoreHelper
Imports GaltaLio.Crypto
Imports System.Runtime.CompilerServices

Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both WithEvents fields are declared without New, so they stay Nothing until something
    ''' assigns them, and their handlers only fire after that.
    ''' </summary>
    Public WithEvents Picture1 As PictureBox
    Public WithEvents Timer2 As System.Windows.Forms.Timer

    'Für Polling
    Private pollcnt As Short = 0

    'FEHLERMELDUNGEN
    Public errStr As String = String.Empty

    'Für FirmwareDownload
    Public fpb As String = String.Empty


    'Allgemein
    Private index As Long = 0
    Private tempindex As Integer = 0

    ''' <summary>
    ''' VB array bounds are upper indices, so New Byte(1500) allocates 1501 zeroed bytes, indices 0
    ''' to 1500.
    ''' </summary>
    Private Artprot() As Byte = New Byte(1500) {}


    'Wine
    Public wine As Boolean = False

    ''' <summary>
    ''' Unlike Timer2, these timers are created here with New, so they exist from construction on. A
    ''' newly created Windows Forms timer is disabled until started.
    ''' </summary>
    Public WithEvents ofd_centering As New System.Windows.Forms.Timer
    Public WithEvents wait As New System.Windows.Forms.Timer

    Public going_down As Boolean = False
    Public waitflag As Boolean = False

    Private clicked As Boolean = False
    Private clicked2 As Boolean = False

    Public oldoem As String = ""

    Public channelpaint As Boolean = False
    Public progressbar1_value As Integer = 0

    Public ipchanged As Boolean = False
    Public changed_ip As String = String.Empty

    Private choiceevent As Boolean = False
    Private ortevent As Boolean = False

    Private packetcounter As Long = 0

    Public shortnamedflag As Boolean = False
    Public longnamedflag As Boolean = False

    ''' <summary>
    ''' Typed as Short rather than Boolean, so it can hold more than two states.
    ''' </summary>
    Public messagelock As Short = 0

    'Ergebnis vom longnamed state machine
    Public longmessageresult As Short = 0

    'Ergebnis vom Firmwareskript

    Public statepn As Panel = New Panel()
    ''' <summary>
    ''' All of these labels, the button and the panel above are created eagerly with the form, even
    ''' before anything places them on screen.
    ''' </summary>
    Public statelb1 As Label = New Label()
    Public statelb2 As Label = New Label()
    Public statelb3 As Label = New Label()
    Public statelb4 As Label = New Label()
    Public statelb5 As Label = New Label()
    Public statelb6 As Label = New Label()
    Public Btn_OK As Button = New Button()

    Public akt_ofd_pfad As String = "c:\"

    Public akt_snap_cancel As Boolean = False


    ''' <summary>
    ''' Each of these arrays declares upper bound 20, giving 21 slots, indices 0 to 20. Slots are
    ''' Nothing until filled.
    ''' </summary>
    Public ipsfromargs(20) As IPAddress
    Public ipsfromreg(20) As IPAddress
    Public subsfromreg(20) As IPAddress
    Public alleaddr(20) As Addr

    Private tagFont As New Font("Helvetica", 8, FontStyle.Bold)

    Public imageList As New ImageList()

    Private WithEvents tbnews As New ToolStripTextBox()
    Private WithEvents tbset As New ToolStripTextBox()
    Private WithEvents btn_news As New ToolStripButton()
    Private WithEvents btn_save As New ToolStripButton()
    Private WithEvents btn_restore As New ToolStripButton()
    Private WithEvents btn_langname As New ToolStripButton()
    Private WithEvents btn_Geraeteliste_einlesen As New ToolStripButton()
    Private WithEvents btn_Geraeteliste_speichern As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_Mastergate As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_MastergateP4 As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_Mastergate2 As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_Masterport1_4in As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_Masterport1_4out As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_Masterport1_2in2out As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_Masterport2_4in As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_Masterport2_4out As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_Masterport2_2in2out As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_Masterport3_4in As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_Masterport3_4out As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_Masterport3_2in2out As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_MasterportPSU_Typ1 As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_MasterportPSU_Typ2 As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_MasterportPSU_Typ3 As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_MasterPortRM As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_Railcontroller As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_Powerdim2 As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_Powerdim3 As New ToolStripButton()
    Private WithEvents btn_neue_Parameterdatei_PowerdimWM As New ToolStripButton()

    ''' <summary>
    ''' These three click flags start True, while the other boolean flags in this file start False.
    ''' </summary>
    Private clickevent As Boolean = True
    Private btn_save_clickevent As Boolean = True
    Private btn_restore_clickevent As Boolean = True
    Public exist_inputtext_window As Boolean = False

    Private lockflag As Boolean = True
    '-----------------------------------------

    Public senden_netswitch_art As String = "0"
    ''' <summary>
    ''' These values are kept as numeric text ("0", "1", "100") rather than as numbers, so any
    ''' arithmetic on them needs a conversion first.
    ''' </summary>
    Public senden_univ_art As String = "0"
    Public senden_subn_art As String = "0"

    Public senden_univ_acn As String = "1"
    Public senden_prio_acn As String = "100"

    Public sendnachricht As Boolean = False

    ''' <summary>
    ''' Upper bound 20 gives 21 string slots, each Nothing until assigned.
    ''' </summary>
    Public change(20) As String

    Public shutdownflag As Boolean = False

    Private resizeflag As Boolean = False

    Public vbar As VScrollBar = New VScrollBar()

    Public updatestop As Boolean = False
    ''' <summary>
    ''' Upper bound 9 gives ten UdpClient slots, indices 0 to 9, all Nothing at construction.
    ''' </summary>
    Public ListenSocket(9) As UdpClient
    ''' <summary>
    ''' ReadOnly fixes only the array reference. Its ten elements can still be assigned, and
    ''' SyncLock on an element that is still Nothing throws.
    ''' </summary>
    Private ReadOnly UDPReadLock(9) As Object

    Public DiagString As String = String.Empty
    Public DoDiag As IPAddress = IPAddress.None

    Public debugform As Form = New Form()
    Public debugTLP As New TableLayoutPanel()
    Public debugButtonsTLP As New TableLayoutPanel()
    Public WithEvents debug_btn_hide As New Button()
    Public WithEvents debug_btn_stop As New Button()

    Public mapform As Form = New Form()
    Public mapTLP As New TableLayoutPanel()
    Public mapButtonsTLP As New TableLayoutPanel()
    Public WithEvents map_btn_hide As New Button()
    Public WithEvents map_btn_save As New Button()

    Public protdebugform As Form = New Form()
    Public protdebugTLP As New TableLayoutPanel()
    Public protdebugButtonsTLP As New TableLayoutPanel()

    Public WithEvents btn_hide As New Button()
    Public WithEvents btn_stop As New Button()

    Public Diagprintbox As New TextBox()
    Public ProtDiagprintbox As New TextBox()
    Public mapPicturebox As New PictureBox()

    ''' <summary>
    ''' Evaluated once, when the form instance is constructed, from the local clock through
    ''' GetTimestamp.
    ''' </summary>
    Public oldunixtime As Long = GetTimestamp(DateTime.Now)
    Public protcnt As Integer = 0
    Private pollindex As Integer = 0

    ''' <summary>
    ''' &amp;HFF sets all eight bits, so a byte ANDed with the initial mask comes back unchanged.
    ''' </summary>
    Public mask As Byte = &HFF

    Public dont_ask As Boolean = False
    Private tlp As TableLayoutPanel = New TableLayoutPanel()

    Public protdebugflag As Boolean = False
    Private mergegriditem As Boolean = False
    Private pn As Panel = New Panel()

    ''' <summary>
    ''' InitializeComponent runs after the field initializers above, so the controls it builds and
    ''' the handlers it wires find these fields already created.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call (Disposing = True), not
        ' when called from finalization. The Nothing check covers the case where the designer
        ' created no component container.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Form disposal runs on both paths, so window handles and child controls it owns
        ' are released even when Disposing is False.
        MyBase.Dispose(Disposing)
    End Sub

End Class
