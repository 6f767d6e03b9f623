Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.IO.Ports
Imports System.Threading
Imports System.Xml

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents WithXMLDefaultsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer3 As System.Windows.Forms.Timer

    ''' <summary>
    ''' A Const without As takes its type from the literal, so this is an Integer in milliseconds.
    ''' </summary>
    Const TIMER1_INTERVAL = 100 ' 100 msec.

    ''' <summary>
    ''' VB gives the upper bound here, so this array holds 64 results, indexed 0 to 63.
    ''' </summary>
    Dim downloadResult(63) As FW_DOWNLOAD_RESULT
    ''' <summary>
    ''' This counter starts at zero for each new form instance.
    ''' </summary>
    Dim nOfDownload As Integer = 0
    Dim downloadedZipFile As String
    Dim IDT_RSTDT1 As Integer
    Dim IDT_RSTDT2 As Integer
    Dim mDT1BackColor As System.Drawing.Color

    ''' <summary>
    ''' These start as empty strings rather than Nothing, so string methods on them work before they
    ''' are first assigned.
    ''' </summary>
    Dim mProtocolFileName0 As String = ""
    Dim mDeviceName0 As String = ""

    ''' <summary>
    ''' Entries at the same index describe one link status: 0 is red "Disconnected", 1 is lime
    ''' "Connected", 2 is button face with empty text. A new status needs one entry in each of these
    ''' four arrays, at the same position.
    ''' </summary>
    Dim mLinkStatusName() As String = {"Disconnected", "Connected", ""}

    ''' <summary>
    ''' The back colour, fore colour and LED bitmap arrays must stay the same length and order as
    ''' mLinkStatusName.
    ''' </summary>
    Dim mLinkStatusBackColor() As System.Drawing.Color = {System.Drawing.Color.Red, System.Drawing.Color.Lime, System.Drawing.SystemColors.ButtonFace}
    Dim mLinkStatusForeColor() As System.Drawing.Color = {System.Drawing.Color.White, System.Drawing.Color.Black, System.Drawing.Color.Black}
    ''' <summary>
    ''' These bitmaps are loaded from the resources when the form is constructed, before the
    ''' constructor body runs.
    ''' </summary>
    Dim mLinkStatusLed() As System.Drawing.Bitmap = {My.Resources.led_red_80, My.Resources.led_grn_80, My.Resources.led_drk_80}

    ' Assume the first item is the DISCONECTED value of the device_status() array variable
    ' Set to link_status() values
    Dim mLinkStatus0 As LinkStatus = LinkStatus.INVALID

    ' Column definitions based on AlarmDB.fieldSelectionSequence()
    ' from AlarmDefaultsDB.xml
    ' "AlarmType|AckAlias|Challenge|SentQueue|Code|PresentStatus|OccurrenceDateTime|" & _
    ' "AcknowledgeDateTime|ClearanceDateTime|Bitmap1|Bitmap2|Bitmap3|Bitmap4|Bitmap5|" & _
    ' "ID|Description|Supervisor|Category|Type|DependentAlarms"
    ' Width values based historically on the reference device: NPC-1210 & COMPACT
    Dim mAlarmColumnDefs As String = "60|100|60|220|140|140|140"

    ''' <summary>
    ''' The log is shown by default.
    ''' </summary>
    Dim mShowLog As Boolean = True
    Dim mAutoLoadFileName As String = ""
    ''' <summary>
    ''' This is typed Object, so member calls on it are late-bound. A misspelled member fails at run
    ''' time, not at compile time.
    ''' </summary>
    Public synopticObj As Object

    ''' <summary>
    ''' InitializeComponent must run before any code touches the controls. Until then, every
    ''' WithEvents field above is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Dispose still runs if disposing the components
        ' throws.
        Try
            ' components stays Nothing when the designer created nothing that needs it. When
            ' disposing is False, this is the finalizer path, and managed objects must not be
            ' touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
