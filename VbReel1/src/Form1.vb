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
    ''' <summary>
    ''' Reads the settings (window placement, folders, connection, last device, language, last
    ''' workspace), makes the folders the program writes into and arms the startup connection
    ''' (Timer2). A workspace file named on the command line is opened by that first tick.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        IniLoad()
        With mIniVar
            If Not .WindowSize.IsEmpty Then
                StartPosition = FormStartPosition.Manual
                Location = .WindowLocation
                Size = .WindowSize
            End If
            WindowState = .WindowState
            IO.Directory.CreateDirectory(.TempDir & "\Xml")
            IO.Directory.CreateDirectory(.TempDir & "\Firmware")
            ZALVOVIA_SetIniVar("Temp Dir", .TempDir)
        End With
        mDT1BackColor = DateTime1.BackColor
        InitGridView(DataGridViewA0, mAlarmColumnDefs)
        InitGridView(DataGridViewA1, mAlarmColumnDefs)
        If My.Application.CommandLineArgs.Count > 0 Then mAutoLoadFileName = My.Application.CommandLineArgs(0)
        If mIniVar.DeviceName <> "" Then LoadDeviceDefinition()
        Timer1.Interval = TIMER1_INTERVAL
        Timer1.Enabled = True
        Timer2.Enabled = True
    End Sub

    Private mLoadedDevice As String = ""

    ''' <summary>
    ''' Loads the definition of the device that mIniVar names, for its version, from the newest
    ''' package in ConfigDir, and builds the Device Menu tree from it. Nothing is reloaded while the
    ''' same device stays, so its values in the variable table are kept.
    ''' </summary>
    Private Function LoadDeviceDefinition() As Boolean
        Dim Version As String = IIf(mIniVar.DeviceVersion <> "", mIniVar.DeviceVersion, mIniVar.DeviceFileVersion)
        If mIniVar.DeviceName & ";" & Version = mLoadedDevice Then Return True
        mLoadedDevice = ""
        IO.Directory.CreateDirectory(mIniVar.UserConfigDir & "\" & mIniVar.DeviceName)
        Cursor = Cursors.WaitCursor
        RescanDeviceFiles()
        If Not GetCompatibleDeviceFileName(mIniVar.DeviceFileName, mIniVar.DeviceFileVersion, Version, mIniVar.PackageVersion) OrElse Not ReadDeviceDefinitionFile() Then
            Cursor = Cursors.Default
            ErrorBox2("Cannot open Device Data Definition file (default.xml)", "for this Device: " & FormatDeviceName(mIniVar.DeviceID, mIniVar.DeviceName, Version))
            Return False
        End If
        BuildMenuTree()
        Cursor = Cursors.Default
        mLoadedDevice = mIniVar.DeviceName & ";" & Version
        Return True
    End Function

#Region "File Menu"

    ''' <summary>
    ''' A workspace with no file: the connection, the connected device's identity and definition,
    ''' then data setup from the device.
    ''' </summary>
    Private Sub NewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewToolStripMenuItem.Click
        Dim Dlg As New CommSettingsDialog
        If Dlg.ShowDialog() <> DialogResult.OK Then Return
        SetConnectionParams(Dlg.ConnectionString)
        If Dlg.WorkOffLine Then
            mIniVar.OffLine = True
            Return
        End If
        mIniVar.ProjectFileName = ""
        mIniVar.DeviceID = Dlg.DeviceID
        mIniVar.DeviceName = Dlg.DeviceName
        mIniVar.DeviceVersion = Dlg.DeviceVersion
        mIniVar.OffLine = False
        InitialDataSetup()
    End Sub

    ''' <summary>
    ''' Opens a workspace (the one named on the command line, or one chosen here): its project line
    ''' gives the device and the connection, which is then made as at start; off-line the file's
    ''' values are loaded without a device.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click
        Dim FileName As String = mAutoLoadFileName
        Dim AtStart As Boolean = FileName <> ""
        mAutoLoadFileName = ""
        If FileName = "" Then
            Dim Dlg As New OpenFileDialog
            Dlg.Filter = "Workspace Files|*.xml|All Files|*.*"
            Dlg.Title = "Open Device Workspace..."
            If Dlg.ShowDialog() <> DialogResult.OK Then Return
            FileName = Dlg.FileName
        End If
        If Not LoadDeviceWorkspaceFile(FileName, 0) Then
            ' A missing file changes nothing: a start goes on with the settings' connection.
            If AtStart Then Timer2_Tick(sender, e)
            Return
        End If
        mIniVar.ProjectFileName = FileName
        mIniVar.DeviceVersion = mIniVar.DeviceFileVersion
        LoadDeviceDefinition()
        If mIniVar.OffLine Then
            LoadDeviceWorkspaceFile(FileName, 1)
            ZALVOVIA_ResetDirtyFlag()
            RedrawEditablePanel()
            UpdateMenuTreeVisibility()
        Else
            Timer2_Tick(sender, e)
        End If
    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        If Len(mIniVar.ProjectFileName) = 0 Then
            SaveAsToolStripMenuItem_Click(sender, e)
        Else
            SaveDeviceWorkspaceFile(mIniVar.ProjectFileName)
        End If
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveAsToolStripMenuItem.Click
        Dim Dlg As New SaveFileDialog
        Dlg.Filter = "Workspace Files|*.xml|All Files|*.*"
        Dlg.Title = "Save Device Workspace As..."
        If Dlg.ShowDialog() = DialogResult.OK Then
            SaveDeviceWorkspaceFile(Dlg.FileName)
            mIniVar.ProjectFileName = Dlg.FileName
        End If
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Close()
    End Sub

#End Region

#Region "Device Data"

    ' Read Data from Device
    Private Sub ReadDataMenuItem3_Click(sender As Object, e As EventArgs) Handles ReadDataMenuItem3.Click
        SuspendSupervisionData()
        UpdateDeviceData()
        RedrawEditablePanel()
        UpdateMenuTreeVisibility()
        StartSupervisionCommunication(1000)
    End Sub

    ''' <summary>
    ''' Reads every variable from the device into the variable table and lists those the device
    ''' could not give (shown only when the read dialog reports OK); data setup reads the same way.
    ''' </summary>
    Public Sub UpdateDeviceData()
        Dim Dlg As New DataTransferDialog
        Dlg.SetReadVars()
        Dlg.ShowDialog()
        If Dlg.DialogResult = DialogResult.OK Then
            If ZALVOVIA_GetTransferErrorCount() > 0 Then
                Dim Dlg1 As New TransferErrorDialog
                Dlg1.ShowDialog()
            End If
        Else
            ErrorBox("Cannot read Device Data")
        End If
    End Sub

    ''' <summary>
    ''' Opens the synoptic of the current device, not modal and one at a time; synopticObj keeps it
    ''' so that supervision goes on while it is open.
    ''' </summary>
    Private Sub SupervisorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SupervisorToolStripMenuItem.Click
        If synopticObj IsNot Nothing AndAlso synopticObj.running Then
            synopticObj.Activate()
            Return
        End If
        Dim Dlg As New ClassServiceM.DataObjectDialog
        With Dlg.exchangeData
            .TempDir = mIniVar.TempDir
            .ConfigDir = mIniVar.ConfigDir
            .PackageVersion = mIniVar.PackageVersion
            .DeviceName = mIniVar.DeviceName
            .LanguageID = mIniVar.LanguageID
        End With
        synopticObj = Dlg
        Dlg.Show()
    End Sub

#End Region

#Region "Tabs"

    Private Sub UpdateDeviceInfo()
        With DataGridView1.Rows
            .Clear()
            .Add("Device ID", mIniVar.DeviceID)
            .Add("Device Name", mIniVar.DeviceName)
            .Add("Device Version", mIniVar.DeviceVersion)
            .Add("Data Model File", mIniVar.DeviceFileName)
            .Add("Data Model Version", mIniVar.DeviceFileVersion)
            .Add("Package Version", mIniVar.PackageVersion)
            .Add("Connection", mIniVar.ConnectionString)
            .Add("Protocol", mIniVar.ProtocolType)
        End With
    End Sub

    ''' <summary>
    ''' The port list, the baud rates and the address, as CommSettingsDialog_Load shows them.
    ''' </summary>
    Private Sub UpdateCommParams()
        Dim buf As String = Space(256)
        GetCommPortList(buf)
        With cboPort
            .Items.Clear()
            .Items.AddRange(Split(Trim0(buf), "|"))
            .SelectedIndex = .Items.IndexOf("COM" & mIniVar.CommPort)
        End With
        With cboBaud
            .Items.Clear()
            .Items.AddRange(Split("115200|57600|38400|19200|9600", "|"))
            .SelectedIndex = .Items.IndexOf(CStr(mIniVar.BaudRate))
        End With
        txtAddress.Text = mIniVar.DeviceAddr
    End Sub

    ''' <summary>
    ''' Fills the pending (0) or historical (1) alarm grid, one row per alarm record
    ''' "ID;State;Type;Occurred;Acknowledged;Cleared", with the Alert's code and text as Error.
    ''' </summary>
    Private Sub UpdateAlarmList(AlarmType As ALARM_TYPE)
        Dim dgv As DataGridView = IIf(AlarmType = ALARM_TYPE.active, DataGridViewA0, DataGridViewA1)
        Dim List As String = ""
        Dim Code As String = "", Descr As String = ""
        dgv.Rows.Clear()
        If ReadAlarmList(AlarmType, List) = 0 Then Return
        For Each Rec As String In Split(List, "|")
            Dim f() As String = Split(Rec, ";")
            If f.Length < 6 Then Continue For
            If Not XlatAlarmText(f(0), Code, Descr) Then
                Code = ""
                Descr = ""
            End If
            dgv.Rows.Add(f(0), f(1), f(2), Trim(Code & " " & Descr), f(3), f(4), f(5))
        Next
    End Sub

    ' The device clock, shown for 5 s (50 ticks of Timer1)
    Private Sub UpdateDateTime()
        Dim buf As String = Space(256)
        If ZALVOVIA_ReadDateTime(buf) <> 0 Then
            DateTime2.Text = Trim0(buf)
        Else
            DateTime2.Text = ""
        End If
        IDT_RSTDT2 = 50
    End Sub

    Private Sub ButtonReadFromDevice_Click(sender As Object, e As EventArgs) Handles ButtonReadFromDevice.Click
        UpdateDateTime()
    End Sub

    ''' <summary>
    ''' Sets the device clock to this computer's; DateTime1 shows green (written) or red (refused)
    ''' for 2 s.
    ''' </summary>
    Private Sub ButtonWriteDateTime_Click(sender As Object, e As EventArgs) Handles ButtonWriteDateTime.Click
        Dim buf As String = Space(256)
        ZALVOVIA_GetLocalTime(buf)
        DateTime1.Text = Trim0(buf)
        DateTime1.BackColor = IIf(ZALVOVIA_WriteDateTime(Trim0(buf)) <> 0, Color.Lime, Color.Red)
        IDT_RSTDT1 = 20
    End Sub

#End Region

End Class
