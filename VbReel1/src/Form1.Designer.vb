Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeviceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadDataMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.WriteDataMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveDataAsMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CompareDataMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.WithXMLDefaultsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FromFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WithCurrentDataSetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.UpdateFirmwareToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripViewInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripViewComm = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeviceParamsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActiveAlarmsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AlarmHistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripViewDT = New System.Windows.Forms.ToolStripMenuItem()
        Me.GraphicalDataLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TransmissionLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SupervisorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreferencesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.DeviceStrip1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PortSettingsStrip1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProtocolTypeStrip1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TxStrip1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TXLedStrip1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.RXStripl1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.RXLedStrip1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripOffLine = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LinkStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LinkStatusLed1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripModStatus1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ButtonBar3 = New System.Windows.Forms.Button()
        Me.ButtonBar0 = New System.Windows.Forms.Button()
        Me.ButtonBar2 = New System.Windows.Forms.Button()
        Me.ButtonBar1 = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Description = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.SaveConnButton = New System.Windows.Forms.Button()
        Me.TestConnButton = New System.Windows.Forms.Button()
        Me.txtAddress = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboBaud = New System.Windows.Forms.ComboBox()
        Me.cboPort = New System.Windows.Forms.ComboBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.AckAllAlarms0 = New System.Windows.Forms.Button()
        Me.AckAlarm0 = New System.Windows.Forms.Button()
        Me.ExportAlarms0 = New System.Windows.Forms.Button()
        Me.DataGridViewA0 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Type = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OccurrenceDateTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AcknowledgeDateTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClearanceDateTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.ClearAllAlarms1 = New System.Windows.Forms.Button()
        Me.ExportAlarms1 = New System.Windows.Forms.Button()
        Me.DataGridViewA1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DateTime2 = New System.Windows.Forms.TextBox()
        Me.DateTime1 = New System.Windows.Forms.TextBox()
        Me.ButtonReadFromDevice = New System.Windows.Forms.Button()
        Me.ButtonWriteDateTime = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.DataGridViewA0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        CType(Me.DataGridViewA1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.DeviceToolStripMenuItem, Me.ToolStripMenuItem6, Me.OptionsToolStripMenuItem, Me.ToolStripMenuItem1})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(859, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.ToolStripMenuItem2, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.NewToolStripMenuItem.Text = "New..."
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.OpenToolStripMenuItem.Text = "Open..."
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save As..."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(120, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'DeviceToolStripMenuItem
        '
        Me.DeviceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReadDataMenuItem3, Me.WriteDataMenuItem8, Me.LoadDataToolStripMenuItem, Me.SaveDataToolStripMenuItem, Me.SaveDataAsMenuItem4, Me.CompareDataMenuItem7, Me.ToolStripMenuItem5, Me.UpdateFirmwareToolStripMenuItem, Me.SendFileToolStripMenuItem})
        Me.DeviceToolStripMenuItem.Name = "DeviceToolStripMenuItem"
        Me.DeviceToolStripMenuItem.Size = New System.Drawing.Size(54, 20)
        Me.DeviceToolStripMenuItem.Text = "Device"
        '
        'ReadDataMenuItem3
        '
        Me.ReadDataMenuItem3.Enabled = False
        Me.ReadDataMenuItem3.Name = "ReadDataMenuItem3"
        Me.ReadDataMenuItem3.Size = New System.Drawing.Size(194, 22)
        Me.ReadDataMenuItem3.Text = "Read Data from Device"
        '
        'WriteDataMenuItem8
        '
        Me.WriteDataMenuItem8.Name = "WriteDataMenuItem8"
        Me.WriteDataMenuItem8.Size = New System.Drawing.Size(194, 22)
        Me.WriteDataMenuItem8.Text = "Write Data to Device"
        '
        'LoadDataToolStripMenuItem
        '
        Me.LoadDataToolStripMenuItem.Name = "LoadDataToolStripMenuItem"
        Me.LoadDataToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.LoadDataToolStripMenuItem.Text = "Load Data from File..."
        Me.LoadDataToolStripMenuItem.Visible = True
        '
        'SaveDataToolStripMenuItem
        '
        Me.SaveDataToolStripMenuItem.Name = "SaveDataToolStripMenuItem"
        Me.SaveDataToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.SaveDataToolStripMenuItem.Text = "Save Data to File"
        '
        'SaveDataAsMenuItem4
        '
        Me.SaveDataAsMenuItem4.Name = "SaveDataAsMenuItem4"
        Me.SaveDataAsMenuItem4.Size = New System.Drawing.Size(194, 22)
        Me.SaveDataAsMenuItem4.Text = "Save Data to File As..."
        '
        'CompareDataMenuItem7
        '
        Me.CompareDataMenuItem7.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WithXMLDefaultsToolStripMenuItem, Me.FromFileToolStripMenuItem, Me.WithCurrentDataSetToolStripMenuItem})
        Me.CompareDataMenuItem7.Name = "CompareDataMenuItem7"
        Me.CompareDataMenuItem7.Size = New System.Drawing.Size(194, 22)
        Me.CompareDataMenuItem7.Text = "Compare Device Data"
        '
        'WithXMLDefaultsToolStripMenuItem
        '
        Me.WithXMLDefaultsToolStripMenuItem.Name = "WithXMLDefaultsToolStripMenuItem"
        Me.WithXMLDefaultsToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.WithXMLDefaultsToolStripMenuItem.Text = "With XML Defaults"
        '
        'FromFileToolStripMenuItem
        '
        Me.FromFileToolStripMenuItem.Name = "FromFileToolStripMenuItem"
        Me.FromFileToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.FromFileToolStripMenuItem.Text = "With File Data..."
        '
        'WithCurrentDataSetToolStripMenuItem
        '
        Me.WithCurrentDataSetToolStripMenuItem.Name = "WithCurrentDataSetToolStripMenuItem"
        Me.WithCurrentDataSetToolStripMenuItem.Size = New System.Drawing.Size(172, 22)
        Me.WithCurrentDataSetToolStripMenuItem.Text = "With Current Data"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(191, 6)
        '
        'UpdateFirmwareToolStripMenuItem
        '
        Me.UpdateFirmwareToolStripMenuItem.Name = "UpdateFirmwareToolStripMenuItem"
        Me.UpdateFirmwareToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.UpdateFirmwareToolStripMenuItem.Text = "Update Firmware..."
        '
        'SendFileToolStripMenuItem
        '
        Me.SendFileToolStripMenuItem.Name = "SendFileToolStripMenuItem"
        Me.SendFileToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.SendFileToolStripMenuItem.Text = "Send File..."
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripViewInfo, Me.ToolStripViewComm, Me.DeviceParamsToolStripMenuItem, Me.ActiveAlarmsToolStripMenuItem, Me.AlarmHistoryToolStripMenuItem, Me.ToolStripViewDT, Me.GraphicalDataLogToolStripMenuItem, Me.TransmissionLogToolStripMenuItem, Me.SupervisorToolStripMenuItem})
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(44, 20)
        Me.ToolStripMenuItem6.Text = "View"
        '
        'ToolStripViewInfo
        '
        Me.ToolStripViewInfo.Enabled = False
        Me.ToolStripViewInfo.Name = "ToolStripViewInfo"
        Me.ToolStripViewInfo.Size = New System.Drawing.Size(223, 22)
        Me.ToolStripViewInfo.Text = "Device Info"
        '
        'ToolStripViewComm
        '
        Me.ToolStripViewComm.Enabled = False
        Me.ToolStripViewComm.Name = "ToolStripViewComm"
        Me.ToolStripViewComm.Size = New System.Drawing.Size(223, 22)
        Me.ToolStripViewComm.Text = "Communication Parameters"
        '
        'DeviceParamsToolStripMenuItem
        '
        Me.DeviceParamsToolStripMenuItem.Enabled = False
        Me.DeviceParamsToolStripMenuItem.Name = "DeviceParamsToolStripMenuItem"
        Me.DeviceParamsToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.DeviceParamsToolStripMenuItem.Text = "Device Menu/Parameters"
        '
        'ActiveAlarmsToolStripMenuItem
        '
        Me.ActiveAlarmsToolStripMenuItem.Enabled = False
        Me.ActiveAlarmsToolStripMenuItem.Name = "ActiveAlarmsToolStripMenuItem"
        Me.ActiveAlarmsToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.ActiveAlarmsToolStripMenuItem.Text = "Pending Alarms"
        '
        'AlarmHistoryToolStripMenuItem
        '
        Me.AlarmHistoryToolStripMenuItem.Enabled = False
        Me.AlarmHistoryToolStripMenuItem.Name = "AlarmHistoryToolStripMenuItem"
        Me.AlarmHistoryToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.AlarmHistoryToolStripMenuItem.Text = "Historical Alarms"
        '
        'ToolStripViewDT
        '
        Me.ToolStripViewDT.Enabled = False
        Me.ToolStripViewDT.Name = "ToolStripViewDT"
        Me.ToolStripViewDT.Size = New System.Drawing.Size(223, 22)
        Me.ToolStripViewDT.Text = "Date/Time"
        '
        'GraphicalDataLogToolStripMenuItem
        '
        Me.GraphicalDataLogToolStripMenuItem.Enabled = False
        Me.GraphicalDataLogToolStripMenuItem.Name = "GraphicalDataLogToolStripMenuItem"
        Me.GraphicalDataLogToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.GraphicalDataLogToolStripMenuItem.Text = "Datalogger"
        '
        'TransmissionLogToolStripMenuItem
        '
        Me.TransmissionLogToolStripMenuItem.Enabled = False
        Me.TransmissionLogToolStripMenuItem.Name = "TransmissionLogToolStripMenuItem"
        Me.TransmissionLogToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.TransmissionLogToolStripMenuItem.Text = "Transmission Log"
        '
        'SupervisorToolStripMenuItem
        '
        Me.SupervisorToolStripMenuItem.Enabled = False
        Me.SupervisorToolStripMenuItem.Name = "SupervisorToolStripMenuItem"
        Me.SupervisorToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.SupervisorToolStripMenuItem.Text = "Synoptic"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PreferencesToolStripMenuItem, Me.LanguageToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'PreferencesToolStripMenuItem
        '
        Me.PreferencesToolStripMenuItem.Name = "PreferencesToolStripMenuItem"
        Me.PreferencesToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.PreferencesToolStripMenuItem.Text = "Preferences..."
        '
        'LanguageToolStripMenuItem
        '
        Me.LanguageToolStripMenuItem.Name = "LanguageToolStripMenuItem"
        Me.LanguageToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.LanguageToolStripMenuItem.Text = "Language..."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(24, 20)
        Me.ToolStripMenuItem1.Text = "?"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeviceStrip1, Me.PortSettingsStrip1, Me.ProtocolTypeStrip1, Me.TxStrip1, Me.TXLedStrip1, Me.RXStripl1, Me.RXLedStrip1, Me.ToolStripOffLine, Me.LinkStatusLabel1, Me.LinkStatusLed1, Me.ToolStripModStatus1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 460)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(859, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'DeviceStrip1
        '
        Me.DeviceStrip1.AutoSize = False
        Me.DeviceStrip1.Name = "DeviceStrip1"
        Me.DeviceStrip1.Size = New System.Drawing.Size(140, 17)
        '
        'PortSettingsStrip1
        '
        Me.PortSettingsStrip1.AutoSize = False
        Me.PortSettingsStrip1.Name = "PortSettingsStrip1"
        Me.PortSettingsStrip1.Size = New System.Drawing.Size(160, 17)
        '
        'ProtocolTypeStrip1
        '
        Me.ProtocolTypeStrip1.AutoSize = False
        Me.ProtocolTypeStrip1.Name = "ProtocolTypeStrip1"
        Me.ProtocolTypeStrip1.Size = New System.Drawing.Size(90, 17)
        '
        'TxStrip1
        '
        Me.TxStrip1.AutoSize = False
        Me.TxStrip1.Name = "TxStrip1"
        Me.TxStrip1.Size = New System.Drawing.Size(21, 17)
        Me.TxStrip1.Text = "TX"
        '
        'TXLedStrip1
        '
        Me.TXLedStrip1.AutoSize = False
        Me.TXLedStrip1.Image = My.Resources.Resources.led_drk_80
        Me.TXLedStrip1.Name = "TXLedStrip1"
        Me.TXLedStrip1.Size = New System.Drawing.Size(16, 17)
        '
        'RXStripl1
        '
        Me.RXStripl1.Name = "RXStripl1"
        Me.RXStripl1.Size = New System.Drawing.Size(21, 17)
        Me.RXStripl1.Text = "RX"
        '
        'RXLedStrip1
        '
        Me.RXLedStrip1.AutoSize = False
        Me.RXLedStrip1.Image = My.Resources.Resources.led_drk_80
        Me.RXLedStrip1.Name = "RXLedStrip1"
        Me.RXLedStrip1.Size = New System.Drawing.Size(16, 17)
        '
        'ToolStripOffLine
        '
        Me.ToolStripOffLine.AutoSize = False
        Me.ToolStripOffLine.Name = "ToolStripOffLine"
        Me.ToolStripOffLine.Size = New System.Drawing.Size(64, 17)
        '
        'LinkStatusLabel1
        '
        Me.LinkStatusLabel1.AutoSize = False
        Me.LinkStatusLabel1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LinkStatusLabel1.Name = "LinkStatusLabel1"
        Me.LinkStatusLabel1.Size = New System.Drawing.Size(110, 17)
        Me.LinkStatusLabel1.Text = "(" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "status)"
        '
        'LinkStatusLed1
        '
        Me.LinkStatusLed1.AutoSize = False
        Me.LinkStatusLed1.Image = My.Resources.Resources.led_drk_80
        Me.LinkStatusLed1.Name = "LinkStatusLed1"
        Me.LinkStatusLed1.Size = New System.Drawing.Size(16, 17)
        '
        'ToolStripModStatus1
        '
        Me.ToolStripModStatus1.AutoSize = False
        Me.ToolStripModStatus1.Name = "ToolStripModStatus1"
        Me.ToolStripModStatus1.Size = New System.Drawing.Size(90, 17)
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel2.Controls.Add(Me.ButtonBar3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ButtonBar0)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ButtonBar2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ButtonBar1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer1.Size = New System.Drawing.Size(859, 436)
        Me.SplitContainer1.SplitterDistance = 220
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 2
        '
        'TreeView1
        '
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Location = New System.Drawing.Point(8, 33)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.ShowNodeToolTips = True
        Me.TreeView1.Size = New System.Drawing.Size(154, 228)
        Me.TreeView1.TabIndex = 1
        '
        'ButtonBar3
        '
        Me.ButtonBar3.Location = New System.Drawing.Point(429, 0)
        Me.ButtonBar3.Name = "ButtonBar3"
        Me.ButtonBar3.Size = New System.Drawing.Size(137, 27)
        Me.ButtonBar3.TabIndex = 8
        Me.ButtonBar3.Text = "Synoptic"
        Me.ButtonBar3.UseVisualStyleBackColor = True
        '
        'ButtonBar0
        '
        Me.ButtonBar0.Location = New System.Drawing.Point(0, 0)
        Me.ButtonBar0.Name = "ButtonBar0"
        Me.ButtonBar0.Size = New System.Drawing.Size(137, 27)
        Me.ButtonBar0.TabIndex = 7
        Me.ButtonBar0.Text = "Open..."
        Me.ButtonBar0.UseVisualStyleBackColor = True
        '
        'ButtonBar2
        '
        Me.ButtonBar2.Location = New System.Drawing.Point(286, 0)
        Me.ButtonBar2.Name = "ButtonBar2"
        Me.ButtonBar2.Size = New System.Drawing.Size(137, 27)
        Me.ButtonBar2.TabIndex = 6
        Me.ButtonBar2.Text = "Write to Device"
        Me.ButtonBar2.UseVisualStyleBackColor = True
        '
        'ButtonBar1
        '
        Me.ButtonBar1.Location = New System.Drawing.Point(143, 0)
        Me.ButtonBar1.Name = "ButtonBar1"
        Me.ButtonBar1.Size = New System.Drawing.Size(137, 27)
        Me.ButtonBar1.TabIndex = 5
        Me.ButtonBar1.Text = "Read from Device"
        Me.ButtonBar1.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Location = New System.Drawing.Point(3, 83)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(563, 178)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(25, Byte), Integer), CType(CType(89, Byte), Integer), CType(CType(166, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.DataGridView1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(555, 151)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Device Info"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(21, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(109, 27)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Export..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FloralWhite
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(166, Byte), Integer))
        Me.DataGridView1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.Description})
        Me.DataGridView1.Location = New System.Drawing.Point(19, 31)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridView1.RowTemplate.ReadOnly = True
        Me.DataGridView1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.ShowEditingIcon = False
        Me.DataGridView1.Size = New System.Drawing.Size(520, 112)
        Me.DataGridView1.TabIndex = 2
        '
        'ID
        '
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        '
        'Description
        '
        Me.Description.HeaderText = "Description"
        Me.Description.Name = "Description"
        Me.Description.ReadOnly = True
        Me.Description.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Description.Width = 200
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(166, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.SaveConnButton)
        Me.TabPage2.Controls.Add(Me.TestConnButton)
        Me.TabPage2.Controls.Add(Me.txtAddress)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.cboBaud)
        Me.TabPage2.Controls.Add(Me.cboPort)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(555, 152)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Communication"
        '
        'SaveConnButton
        '
        Me.SaveConnButton.Location = New System.Drawing.Point(309, 81)
        Me.SaveConnButton.Name = "SaveConnButton"
        Me.SaveConnButton.Size = New System.Drawing.Size(155, 31)
        Me.SaveConnButton.TabIndex = 29
        Me.SaveConnButton.Text = "Save"
        Me.SaveConnButton.UseVisualStyleBackColor = True
        '
        'TestConnButton
        '
        Me.TestConnButton.Location = New System.Drawing.Point(309, 31)
        Me.TestConnButton.Name = "TestConnButton"
        Me.TestConnButton.Size = New System.Drawing.Size(155, 31)
        Me.TestConnButton.TabIndex = 28
        Me.TestConnButton.Text = "Connect"
        Me.TestConnButton.UseVisualStyleBackColor = True
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(144, 127)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(81, 22)
        Me.txtAddress.TabIndex = 27
        '
        'Label5
        '
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(30, 130)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(95, 19)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Device Address"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(53, 84)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 19)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "Baud Rate"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(53, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 19)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Comm. Port"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboBaud
        '
        Me.cboBaud.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBaud.FormattingEnabled = True
        Me.cboBaud.Location = New System.Drawing.Point(144, 81)
        Me.cboBaud.Name = "cboBaud"
        Me.cboBaud.Size = New System.Drawing.Size(81, 22)
        Me.cboBaud.TabIndex = 23
        '
        'cboPort
        '
        Me.cboPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPort.FormattingEnabled = True
        Me.cboPort.Location = New System.Drawing.Point(144, 37)
        Me.cboPort.Name = "cboPort"
        Me.cboPort.Size = New System.Drawing.Size(81, 22)
        Me.cboPort.TabIndex = 22
        '
        'TabPage3
        '
        Me.TabPage3.AutoScroll = True
        Me.TabPage3.BackColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(166, Byte), Integer))
        Me.TabPage3.ForeColor = System.Drawing.Color.Black
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(555, 152)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Device Menu/Parameters"
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.FromArgb(CType(CType(25, Byte), Integer), CType(CType(89, Byte), Integer), CType(CType(166, Byte), Integer))
        Me.TabPage4.Controls.Add(Me.AckAllAlarms0)
        Me.TabPage4.Controls.Add(Me.AckAlarm0)
        Me.TabPage4.Controls.Add(Me.ExportAlarms0)
        Me.TabPage4.Controls.Add(Me.DataGridViewA0)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(555, 152)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Pending alerts"
        '
        'AckAllAlarms0
        '
        Me.AckAllAlarms0.Location = New System.Drawing.Point(136, 4)
        Me.AckAllAlarms0.Name = "AckAllAlarms0"
        Me.AckAllAlarms0.Size = New System.Drawing.Size(109, 27)
        Me.AckAllAlarms0.TabIndex = 5
        Me.AckAllAlarms0.Text = "Acknowledge All"
        Me.AckAllAlarms0.UseVisualStyleBackColor = True
        '
        'AckAlarm0
        '
        Me.AckAlarm0.Location = New System.Drawing.Point(251, 4)
        Me.AckAlarm0.Name = "AckAlarm0"
        Me.AckAlarm0.Size = New System.Drawing.Size(109, 27)
        Me.AckAlarm0.TabIndex = 4
        Me.AckAlarm0.Text = "Acknowledge"
        Me.AckAlarm0.UseVisualStyleBackColor = True
        Me.AckAlarm0.Visible = True
        '
        'ExportAlarms0
        '
        Me.ExportAlarms0.Location = New System.Drawing.Point(21, 4)
        Me.ExportAlarms0.Name = "ExportAlarms0"
        Me.ExportAlarms0.Size = New System.Drawing.Size(109, 27)
        Me.ExportAlarms0.TabIndex = 3
        Me.ExportAlarms0.Text = "Export..."
        Me.ExportAlarms0.UseVisualStyleBackColor = True
        '
        'DataGridViewA0
        '
        Me.DataGridViewA0.AllowUserToAddRows = False
        Me.DataGridViewA0.AllowUserToDeleteRows = False
        Me.DataGridViewA0.AllowUserToResizeColumns = False
        Me.DataGridViewA0.AllowUserToResizeRows = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FloralWhite
        Me.DataGridViewA0.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewA0.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(166, Byte), Integer))
        Me.DataGridViewA0.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridViewA0.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn6, Me.Type, Me.OccurrenceDateTime, Me.AcknowledgeDateTime, Me.ClearanceDateTime})
        Me.DataGridViewA0.Location = New System.Drawing.Point(22, 27)
        Me.DataGridViewA0.MultiSelect = False
        Me.DataGridViewA0.Name = "DataGridViewA0"
        Me.DataGridViewA0.ReadOnly = True
        Me.DataGridViewA0.RowHeadersVisible = False
        Me.DataGridViewA0.RowTemplate.ReadOnly = True
        Me.DataGridViewA0.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewA0.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewA0.ShowEditingIcon = False
        Me.DataGridViewA0.Size = New System.Drawing.Size(520, 115)
        Me.DataGridViewA0.TabIndex = 2
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "State"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Type"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        '
        'Type
        '
        Me.Type.HeaderText = "Error"
        Me.Type.Name = "Type"
        Me.Type.ReadOnly = True
        '
        'OccurrenceDateTime
        '
        Me.OccurrenceDateTime.HeaderText = "Occurred"
        Me.OccurrenceDateTime.Name = "OccurrenceDateTime"
        Me.OccurrenceDateTime.ReadOnly = True
        '
        'AcknowledgeDateTime
        '
        Me.AcknowledgeDateTime.HeaderText = "Acknowledged"
        Me.AcknowledgeDateTime.Name = "AcknowledgeDateTime"
        Me.AcknowledgeDateTime.ReadOnly = True
        '
        'ClearanceDateTime
        '
        Me.ClearanceDateTime.HeaderText = "Cleared"
        Me.ClearanceDateTime.Name = "ClearanceDateTime"
        Me.ClearanceDateTime.ReadOnly = True
        '
        'TabPage5
        '
        Me.TabPage5.BackColor = System.Drawing.Color.FromArgb(CType(CType(25, Byte), Integer), CType(CType(89, Byte), Integer), CType(CType(166, Byte), Integer))
        Me.TabPage5.Controls.Add(Me.ClearAllAlarms1)
        Me.TabPage5.Controls.Add(Me.ExportAlarms1)
        Me.TabPage5.Controls.Add(Me.DataGridViewA1)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(555, 152)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Alerts history"
        '
        'ClearAllAlarms1
        '
        Me.ClearAllAlarms1.Location = New System.Drawing.Point(136, 4)
        Me.ClearAllAlarms1.Name = "ClearAllAlarms1"
        Me.ClearAllAlarms1.Size = New System.Drawing.Size(109, 27)
        Me.ClearAllAlarms1.TabIndex = 5
        Me.ClearAllAlarms1.Text = "Delete All"
        Me.ClearAllAlarms1.UseVisualStyleBackColor = True
        '
        'ExportAlarms1
        '
        Me.ExportAlarms1.Location = New System.Drawing.Point(21, 4)
        Me.ExportAlarms1.Name = "ExportAlarms1"
        Me.ExportAlarms1.Size = New System.Drawing.Size(109, 27)
        Me.ExportAlarms1.TabIndex = 4
        Me.ExportAlarms1.Text = "Export..."
        Me.ExportAlarms1.UseVisualStyleBackColor = True
        '
        'DataGridViewA1
        '
        Me.DataGridViewA1.AllowUserToAddRows = False
        Me.DataGridViewA1.AllowUserToDeleteRows = False
        Me.DataGridViewA1.AllowUserToResizeColumns = False
        Me.DataGridViewA1.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FloralWhite
        Me.DataGridViewA1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridViewA1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(166, Byte), Integer))
        Me.DataGridViewA1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridViewA1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12})
        Me.DataGridViewA1.Location = New System.Drawing.Point(21, 26)
        Me.DataGridViewA1.MultiSelect = False
        Me.DataGridViewA1.Name = "DataGridViewA1"
        Me.DataGridViewA1.ReadOnly = True
        Me.DataGridViewA1.RowHeadersVisible = False
        Me.DataGridViewA1.RowTemplate.ReadOnly = True
        Me.DataGridViewA1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewA1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewA1.ShowEditingIcon = False
        Me.DataGridViewA1.Size = New System.Drawing.Size(520, 116)
        Me.DataGridViewA1.TabIndex = 3
        '
        'Column1
        '
        Me.Column1.HeaderText = "ID"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Visible = False
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "State"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Type"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Error"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Occurred"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Acknowledged"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Cleared"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        '
        'TabPage6
        '
        Me.TabPage6.BackColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(166, Byte), Integer))
        Me.TabPage6.Controls.Add(Me.Label2)
        Me.TabPage6.Controls.Add(Me.DateTime2)
        Me.TabPage6.Controls.Add(Me.DateTime1)
        Me.TabPage6.Controls.Add(Me.ButtonReadFromDevice)
        Me.TabPage6.Controls.Add(Me.ButtonWriteDateTime)
        Me.TabPage6.Controls.Add(Me.Label1)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(555, 152)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Date/Time"
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(30, 91)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(147, 14)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Device Date/Time"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DateTime2
        '
        Me.DateTime2.Location = New System.Drawing.Point(196, 88)
        Me.DateTime2.Name = "DateTime2"
        Me.DateTime2.ReadOnly = True
        Me.DateTime2.Size = New System.Drawing.Size(144, 22)
        Me.DateTime2.TabIndex = 4
        '
        'DateTime1
        '
        Me.DateTime1.Location = New System.Drawing.Point(196, 37)
        Me.DateTime1.Name = "DateTime1"
        Me.DateTime1.ReadOnly = True
        Me.DateTime1.Size = New System.Drawing.Size(144, 22)
        Me.DateTime1.TabIndex = 1
        '
        'ButtonReadFromDevice
        '
        Me.ButtonReadFromDevice.Location = New System.Drawing.Point(362, 82)
        Me.ButtonReadFromDevice.Name = "ButtonReadFromDevice"
        Me.ButtonReadFromDevice.Size = New System.Drawing.Size(155, 32)
        Me.ButtonReadFromDevice.TabIndex = 3
        Me.ButtonReadFromDevice.Text = "Read From Device"
        Me.ButtonReadFromDevice.UseVisualStyleBackColor = True
        '
        'ButtonWriteDateTime
        '
        Me.ButtonWriteDateTime.Location = New System.Drawing.Point(362, 31)
        Me.ButtonWriteDateTime.Name = "ButtonWriteDateTime"
        Me.ButtonWriteDateTime.Size = New System.Drawing.Size(155, 32)
        Me.ButtonWriteDateTime.TabIndex = 2
        Me.ButtonWriteDateTime.Text = "Write To Device"
        Me.ButtonWriteDateTime.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(30, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(147, 14)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Current Date/Time"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Timer2
        '
        Me.Timer2.Interval = 700
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Timer3
        '
        Me.Timer3.Interval = 1000
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.ClientSize = New System.Drawing.Size(859, 482)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "Reel PRO"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        CType(Me.DataGridViewA0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        CType(Me.DataGridViewA1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
