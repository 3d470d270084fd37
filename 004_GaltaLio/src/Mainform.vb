Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports System.Math

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field keeps Handles-clause handlers tied to the field rather than to one
    ''' object: assigning a new item rehooks every method that names it in a Handles clause, and
    ''' assigning Nothing unhooks them.
    ''' </summary>
    Friend WithEvents ExtrasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FirmwareUpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PollingAusToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SnapshotToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoCSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FirmwareDebugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HilfeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DebugtxtÖffnenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MessagesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HilfeToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Licht2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendenToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EmpfangenToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LastErrorsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' These layout panels follow the same WithEvents rule, so replacing a panel at run time moves
    ''' its Handles-clause handlers to the new panel instead of leaving them on the old one.
    ''' </summary>
    Friend WithEvents tlp_overall As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlp_Status As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlp_IP1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlp_IP2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlp_IP3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlp_IP4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlp_Main As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlp_Mainleft As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlp_Choices As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlp_Treeview_Buttons As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlp_Treeview_State As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlp_Up_Down As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlp_Buttons As System.Windows.Forms.TableLayoutPanel
    ''' <summary>
    ''' Button_set and Button_Polloff are WithEvents, so their Click handlers can be wired with
    ''' Handles and survive reassignment of the field.
    ''' </summary>
    Friend WithEvents Button_set As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Button_Polloff As System.Windows.Forms.Button
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents tlp_inaktiv As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlp_aktiv As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents tlp_Progressbar As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents RoutinginformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProtokolleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    'version strings
    Public BUILD As String
    ''' <summary>
    ''' Unlike the controls above, helpProvider1 is not WithEvents and starts as Nothing, so it must
    ''' be created before any control is registered with it.
    ''' </summary>
    Private helpProvider1 As HelpProvider

    ''' <summary>
    ''' These forms are not WithEvents, so their events can only be hooked with AddHandler. Handlers
    ''' added that way stay on the old instance when the field is reassigned.
    ''' </summary>
    Public NWInfo As Form
    Public RInfo As Form
    Public DiagInfo As Form 'Fenster zum Diagnoseausgabe

    ''' <summary>
    ''' These grids and the text box are Public, so code outside Mainform can reach or replace them;
    ''' until something assigns them they hold Nothing.
    ''' </summary>
    Public NWInfoGrid As PropertyGrid
    Public RInfoGrid As PropertyGrid
    Public DiagTextBox As TextBox

    ''' <summary>
    ''' sACNsocket and SendSocket (declared further down) are separate UdpClient fields, each
    ''' Nothing until created, so code using either must not assume the other exists.
    ''' </summary>
    Public sACNsocket As UdpClient
    Private state As UdpState 'UDP state storage (for BeginReceice/EndReceive)

    ''' <summary>
    ''' The same applies to this list view: its events need AddHandler, not Handles.
    ''' </summary>
    Private DMXSender As ListView

    '###########################################################mainform start

    Public IPList As StringList

    ''' <summary>
    ''' Public fields are shared with any class holding a Mainform reference, so changes made
    ''' elsewhere are seen here and the reverse.
    ''' </summary>
    Public channelpos As ChannelPosition

    ''' <summary>
    ''' A Boolean field starts False, so expertflag is off until some code sets it.
    ''' </summary>
    Public expertflag As Boolean

    Public fwresult As String

    Public akt_snap_path As String

    Public AktStateProt As Protocol.DALDARELState
    Public AktPatchProt As Protocol.DALDARELPatchReply

    ''' <summary>
    ''' Both numeric fields start at 0 until assigned.
    ''' </summary>
    Public fwoffset As Integer
    Public firm_ack As Byte

    ''' <summary>
    ''' A Date that was never assigned holds Date.MinValue, so measuring elapsed time against it
    ''' gives a very large span.
    ''' </summary>
    Private initialtime As Date

    'variablen f?r Mastereinstellungen
    Dim StrOem As String
    ''' <summary>
    ''' sorted starts False; StrNode_IP and the string fields below start as Nothing rather than an
    ''' empty string, so comparisons on them must allow for Nothing.
    ''' </summary>
    Public sorted As Boolean
    Public StrNode_IP As String

    Public messagetext As String
    Public Passwort As String ' session password for login
    Public speed As String

    ''' <summary>
    ''' Both TreeNode fields start as Nothing, so any code reading them before a node is chosen must
    ''' test for Nothing first.
    ''' </summary>
    Public actualnode As TreeNode
    Public actualnode2 As TreeNode


    Public Programmeinstellungen As Protocol.Settings
    Public RCParameter As Protocol.Uebernahme

    ''' <summary>
    ''' These helpers are Private, so only code inside Mainform's partial parts can reach them, and
    ''' each stays Nothing until created there.
    ''' </summary>
    Private lichtsender As Lichtsenden
    Private Lichtempfaenger As Lichtempfangen
    Private FWProcessor As FirmwareGUI

    Public requestor As String
    Private kr As Kreisel

    ''' <summary>
    ''' SendSocket is Public like sACNsocket, yet it is a separate field, so assigning or clearing
    ''' one leaves the other unchanged.
    ''' </summary>
    Public SendSocket As UdpClient

    ''' <summary>
    ''' DiagFIFO is Public and Nothing until assigned, so anything that writes to it before creation
    ''' must check for Nothing first.
    ''' </summary>
    Public DiagFIFO As StringBuffer



End Class
