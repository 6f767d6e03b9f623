<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataObjectDialog
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataObjectDialog))
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
		Me.GroupBoxSpeedReference = New System.Windows.Forms.GroupBox()
		Me.TorqueRefLabel = New System.Windows.Forms.Label()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.SpeedReferenceTxt = New System.Windows.Forms.TextBox()
		Me.SpeedReferenceBar = New System.Windows.Forms.TrackBar()
		Me.ListBoxAlarm = New System.Windows.Forms.ListBox()
		Me.GroupBoxAlarms = New System.Windows.Forms.GroupBox()
		Me.GroupBoxWarnings = New System.Windows.Forms.GroupBox()
		Me.ListBoxWarning = New System.Windows.Forms.ListBox()
		Me.GroupBoxStatus = New System.Windows.Forms.GroupBox()
		Me.Status8 = New System.Windows.Forms.Button()
		Me.Status9 = New System.Windows.Forms.Button()
		Me.Status10 = New System.Windows.Forms.Button()
		Me.Status11 = New System.Windows.Forms.Button()
		Me.Status12 = New System.Windows.Forms.Button()
		Me.Status13 = New System.Windows.Forms.Button()
		Me.Status14 = New System.Windows.Forms.Button()
		Me.Status15 = New System.Windows.Forms.Button()
		Me.Status7 = New System.Windows.Forms.Button()
		Me.Status6 = New System.Windows.Forms.Button()
		Me.Status5 = New System.Windows.Forms.Button()
		Me.Status4 = New System.Windows.Forms.Button()
		Me.Status3 = New System.Windows.Forms.Button()
		Me.Status2 = New System.Windows.Forms.Button()
		Me.Status1 = New System.Windows.Forms.Button()
		Me.Status0 = New System.Windows.Forms.Button()
		Me.GroupBoxCommands = New System.Windows.Forms.GroupBox()
		Me.Command15 = New System.Windows.Forms.Button()
		Me.Command14 = New System.Windows.Forms.Button()
		Me.Command13 = New System.Windows.Forms.Button()
		Me.Command12 = New System.Windows.Forms.Button()
		Me.Command11 = New System.Windows.Forms.Button()
		Me.Command10 = New System.Windows.Forms.Button()
		Me.Command6 = New System.Windows.Forms.Button()
		Me.Command5 = New System.Windows.Forms.Button()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.Command3 = New System.Windows.Forms.Button()
		Me.Command4 = New System.Windows.Forms.Button()
		Me.Command8 = New System.Windows.Forms.Button()
		Me.Command9 = New System.Windows.Forms.Button()
		Me.Command7 = New System.Windows.Forms.Button()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Command0 = New System.Windows.Forms.Button()
		Me.GroupBoxTorqueReference = New System.Windows.Forms.GroupBox()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.TorqueReferenceTxt = New System.Windows.Forms.TextBox()
		Me.TorqueReferenceBar = New System.Windows.Forms.TrackBar()
		Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
		Me.GroupBoxSpeedReference.SuspendLayout()
		CType(Me.SpeedReferenceBar, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupBoxAlarms.SuspendLayout()
		Me.GroupBoxWarnings.SuspendLayout()
		Me.GroupBoxStatus.SuspendLayout()
		Me.GroupBoxCommands.SuspendLayout()
		Me.GroupBoxTorqueReference.SuspendLayout()
		CType(Me.TorqueReferenceBar, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Timer2
		'
		Me.Timer2.Interval = 1000
		'
		'GroupBoxSpeedReference
		'
		Me.GroupBoxSpeedReference.Anchor = System.Windows.Forms.AnchorStyles.None
		Me.GroupBoxSpeedReference.Controls.Add(Me.TorqueRefLabel)
		Me.GroupBoxSpeedReference.Controls.Add(Me.Label12)
		Me.GroupBoxSpeedReference.Controls.Add(Me.SpeedReferenceTxt)
		Me.GroupBoxSpeedReference.Controls.Add(Me.SpeedReferenceBar)
		Me.GroupBoxSpeedReference.Location = New System.Drawing.Point(12, 349)
		Me.GroupBoxSpeedReference.MinimumSize = New System.Drawing.Size(625, 65)
		Me.GroupBoxSpeedReference.Name = "GroupBoxSpeedReference"
		Me.GroupBoxSpeedReference.Size = New System.Drawing.Size(625, 65)
		Me.GroupBoxSpeedReference.TabIndex = 15
		Me.GroupBoxSpeedReference.TabStop = False
		Me.GroupBoxSpeedReference.Text = "Speed reference"
		'
		'TorqueRefLabel
		'
		Me.TorqueRefLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TorqueRefLabel.AutoSize = True
		Me.TorqueRefLabel.Location = New System.Drawing.Point(0, 82)
		Me.TorqueRefLabel.Name = "TorqueRefLabel"
		Me.TorqueRefLabel.Size = New System.Drawing.Size(0, 14)
		Me.TorqueRefLabel.TabIndex = 14
		'
		'Label12
		'
		Me.Label12.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label12.AutoSize = True
		Me.Label12.Location = New System.Drawing.Point(54, 24)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(19, 14)
		Me.Label12.TabIndex = 13
		Me.Label12.Text = "%"
		'
		'SpeedReferenceTxt
		'
		Me.SpeedReferenceTxt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.SpeedReferenceTxt.BackColor = System.Drawing.SystemColors.Window
		Me.SpeedReferenceTxt.Location = New System.Drawing.Point(9, 21)
		Me.SpeedReferenceTxt.MaximumSize = New System.Drawing.Size(40, 22)
		Me.SpeedReferenceTxt.MaxLength = 3
		Me.SpeedReferenceTxt.MinimumSize = New System.Drawing.Size(40, 22)
		Me.SpeedReferenceTxt.Name = "SpeedReferenceTxt"
		Me.SpeedReferenceTxt.Size = New System.Drawing.Size(40, 22)
		Me.SpeedReferenceTxt.TabIndex = 12
		Me.SpeedReferenceTxt.Text = "0"
		Me.SpeedReferenceTxt.WordWrap = False
		'
		'SpeedReferenceBar
		'
		Me.SpeedReferenceBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.SpeedReferenceBar.LargeChange = 10
		Me.SpeedReferenceBar.Location = New System.Drawing.Point(79, 17)
		Me.SpeedReferenceBar.Maximum = 100
		Me.SpeedReferenceBar.Name = "SpeedReferenceBar"
		Me.SpeedReferenceBar.Size = New System.Drawing.Size(540, 45)
		Me.SpeedReferenceBar.TabIndex = 11
		'
		'ListBoxAlarm
		'
		Me.ListBoxAlarm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ListBoxAlarm.FormattingEnabled = True
		Me.ListBoxAlarm.ItemHeight = 14
		Me.ListBoxAlarm.Location = New System.Drawing.Point(6, 20)
		Me.ListBoxAlarm.Name = "ListBoxAlarm"
		Me.ListBoxAlarm.Size = New System.Drawing.Size(298, 74)
		Me.ListBoxAlarm.TabIndex = 17
		'
		'GroupBoxAlarms
		'
		Me.GroupBoxAlarms.Anchor = System.Windows.Forms.AnchorStyles.None
		Me.GroupBoxAlarms.Controls.Add(Me.ListBoxAlarm)
		Me.GroupBoxAlarms.Location = New System.Drawing.Point(12, 127)
		Me.GroupBoxAlarms.MinimumSize = New System.Drawing.Size(310, 100)
		Me.GroupBoxAlarms.Name = "GroupBoxAlarms"
		Me.GroupBoxAlarms.Size = New System.Drawing.Size(310, 100)
		Me.GroupBoxAlarms.TabIndex = 18
		Me.GroupBoxAlarms.TabStop = False
		Me.GroupBoxAlarms.Text = "Active alarms"
		'
		'GroupBoxWarnings
		'
		Me.GroupBoxWarnings.Anchor = System.Windows.Forms.AnchorStyles.None
		Me.GroupBoxWarnings.Controls.Add(Me.ListBoxWarning)
		Me.GroupBoxWarnings.Location = New System.Drawing.Point(327, 127)
		Me.GroupBoxWarnings.Margin = New System.Windows.Forms.Padding(2, 3, 3, 3)
		Me.GroupBoxWarnings.MinimumSize = New System.Drawing.Size(310, 100)
		Me.GroupBoxWarnings.Name = "GroupBoxWarnings"
		Me.GroupBoxWarnings.Size = New System.Drawing.Size(310, 100)
		Me.GroupBoxWarnings.TabIndex = 19
		Me.GroupBoxWarnings.TabStop = False
		Me.GroupBoxWarnings.Text = "Active warnings"
		'
		'ListBoxWarning
		'
		Me.ListBoxWarning.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ListBoxWarning.FormattingEnabled = True
		Me.ListBoxWarning.ItemHeight = 14
		Me.ListBoxWarning.Location = New System.Drawing.Point(6, 20)
		Me.ListBoxWarning.Name = "ListBoxWarning"
		Me.ListBoxWarning.Size = New System.Drawing.Size(298, 74)
		Me.ListBoxWarning.TabIndex = 18
		'
		'GroupBoxStatus
		'
		Me.GroupBoxStatus.Anchor = System.Windows.Forms.AnchorStyles.None
		Me.GroupBoxStatus.Controls.Add(Me.Status8)
		Me.GroupBoxStatus.Controls.Add(Me.Status9)
		Me.GroupBoxStatus.Controls.Add(Me.Status10)
		Me.GroupBoxStatus.Controls.Add(Me.Status11)
		Me.GroupBoxStatus.Controls.Add(Me.Status12)
		Me.GroupBoxStatus.Controls.Add(Me.Status13)
		Me.GroupBoxStatus.Controls.Add(Me.Status14)
		Me.GroupBoxStatus.Controls.Add(Me.Status15)
		Me.GroupBoxStatus.Controls.Add(Me.Status7)
		Me.GroupBoxStatus.Controls.Add(Me.Status6)
		Me.GroupBoxStatus.Controls.Add(Me.Status5)
		Me.GroupBoxStatus.Controls.Add(Me.Status4)
		Me.GroupBoxStatus.Controls.Add(Me.Status3)
		Me.GroupBoxStatus.Controls.Add(Me.Status2)
		Me.GroupBoxStatus.Controls.Add(Me.Status1)
		Me.GroupBoxStatus.Controls.Add(Me.Status0)
		Me.GroupBoxStatus.Location = New System.Drawing.Point(12, 12)
		Me.GroupBoxStatus.MinimumSize = New System.Drawing.Size(625, 110)
		Me.GroupBoxStatus.Name = "GroupBoxStatus"
		Me.GroupBoxStatus.Size = New System.Drawing.Size(625, 110)
		Me.GroupBoxStatus.TabIndex = 20
		Me.GroupBoxStatus.TabStop = False
		Me.GroupBoxStatus.Text = "Status"
		'
		'Status8
		'
		Me.Status8.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status8.Enabled = False
		Me.Status8.Location = New System.Drawing.Point(6, 64)
		Me.Status8.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status8.Name = "Status8"
		Me.Status8.Size = New System.Drawing.Size(75, 40)
		Me.Status8.TabIndex = 15
		Me.Status8.Text = "Status8"
		Me.Status8.UseVisualStyleBackColor = True
		'
		'Status9
		'
		Me.Status9.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status9.Enabled = False
		Me.Status9.Location = New System.Drawing.Point(83, 64)
		Me.Status9.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status9.Name = "Status9"
		Me.Status9.Size = New System.Drawing.Size(75, 40)
		Me.Status9.TabIndex = 14
		Me.Status9.Text = "Status9"
		Me.Status9.UseVisualStyleBackColor = True
		'
		'Status10
		'
		Me.Status10.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status10.Enabled = False
		Me.Status10.Location = New System.Drawing.Point(160, 64)
		Me.Status10.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status10.Name = "Status10"
		Me.Status10.Size = New System.Drawing.Size(75, 40)
		Me.Status10.TabIndex = 13
		Me.Status10.Text = "Status10"
		Me.Status10.UseVisualStyleBackColor = True
		'
		'Status11
		'
		Me.Status11.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status11.Enabled = False
		Me.Status11.Location = New System.Drawing.Point(237, 64)
		Me.Status11.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status11.Name = "Status11"
		Me.Status11.Size = New System.Drawing.Size(75, 40)
		Me.Status11.TabIndex = 12
		Me.Status11.Text = "Status11"
		Me.Status11.UseVisualStyleBackColor = True
		'
		'Status12
		'
		Me.Status12.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status12.Enabled = False
		Me.Status12.Location = New System.Drawing.Point(314, 64)
		Me.Status12.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status12.Name = "Status12"
		Me.Status12.Size = New System.Drawing.Size(75, 40)
		Me.Status12.TabIndex = 11
		Me.Status12.Text = "Status12"
		Me.Status12.UseVisualStyleBackColor = True
		'
		'Status13
		'
		Me.Status13.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status13.Enabled = False
		Me.Status13.Location = New System.Drawing.Point(391, 64)
		Me.Status13.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status13.Name = "Status13"
		Me.Status13.Size = New System.Drawing.Size(75, 40)
		Me.Status13.TabIndex = 10
		Me.Status13.Text = "Status13"
		Me.Status13.UseVisualStyleBackColor = True
		'
		'Status14
		'
		Me.Status14.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status14.Enabled = False
		Me.Status14.Location = New System.Drawing.Point(468, 64)
		Me.Status14.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status14.Name = "Status14"
		Me.Status14.Size = New System.Drawing.Size(75, 40)
		Me.Status14.TabIndex = 9
		Me.Status14.Text = "Status14"
		Me.Status14.UseVisualStyleBackColor = True
		'
		'Status15
		'
		Me.Status15.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status15.Enabled = False
		Me.Status15.Location = New System.Drawing.Point(545, 64)
		Me.Status15.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status15.Name = "Status15"
		Me.Status15.Size = New System.Drawing.Size(75, 40)
		Me.Status15.TabIndex = 8
		Me.Status15.Text = "Status15"
		Me.Status15.UseVisualStyleBackColor = True
		'
		'Status7
		'
		Me.Status7.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status7.Enabled = False
		Me.Status7.Location = New System.Drawing.Point(545, 18)
		Me.Status7.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status7.Name = "Status7"
		Me.Status7.Size = New System.Drawing.Size(75, 40)
		Me.Status7.TabIndex = 7
		Me.Status7.Text = "Status7"
		Me.Status7.UseVisualStyleBackColor = True
		'
		'Status6
		'
		Me.Status6.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status6.Enabled = False
		Me.Status6.Location = New System.Drawing.Point(468, 18)
		Me.Status6.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status6.Name = "Status6"
		Me.Status6.Size = New System.Drawing.Size(75, 40)
		Me.Status6.TabIndex = 6
		Me.Status6.Text = "Status6"
		Me.Status6.UseVisualStyleBackColor = True
		'
		'Status5
		'
		Me.Status5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status5.Enabled = False
		Me.Status5.Location = New System.Drawing.Point(391, 18)
		Me.Status5.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status5.Name = "Status5"
		Me.Status5.Size = New System.Drawing.Size(75, 40)
		Me.Status5.TabIndex = 5
		Me.Status5.Text = "Status5"
		Me.Status5.UseVisualStyleBackColor = True
		'
		'Status4
		'
		Me.Status4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status4.Enabled = False
		Me.Status4.Location = New System.Drawing.Point(314, 18)
		Me.Status4.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status4.Name = "Status4"
		Me.Status4.Size = New System.Drawing.Size(75, 40)
		Me.Status4.TabIndex = 4
		Me.Status4.Text = "Status4"
		Me.Status4.UseVisualStyleBackColor = True
		'
		'Status3
		'
		Me.Status3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status3.Enabled = False
		Me.Status3.Location = New System.Drawing.Point(237, 18)
		Me.Status3.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status3.Name = "Status3"
		Me.Status3.Size = New System.Drawing.Size(75, 40)
		Me.Status3.TabIndex = 3
		Me.Status3.Text = "Status3"
		Me.Status3.UseVisualStyleBackColor = True
		'
		'Status2
		'
		Me.Status2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status2.Enabled = False
		Me.Status2.Location = New System.Drawing.Point(160, 18)
		Me.Status2.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status2.Name = "Status2"
		Me.Status2.Size = New System.Drawing.Size(75, 40)
		Me.Status2.TabIndex = 2
		Me.Status2.Text = "Status2"
		Me.Status2.UseVisualStyleBackColor = True
		'
		'Status1
		'
		Me.Status1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status1.Enabled = False
		Me.Status1.Location = New System.Drawing.Point(83, 18)
		Me.Status1.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status1.Name = "Status1"
		Me.Status1.Size = New System.Drawing.Size(75, 40)
		Me.Status1.TabIndex = 1
		Me.Status1.Text = "Status1"
		Me.Status1.UseVisualStyleBackColor = True
		'
		'Status0
		'
		Me.Status0.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Status0.Enabled = False
		Me.Status0.Location = New System.Drawing.Point(6, 18)
		Me.Status0.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Status0.Name = "Status0"
		Me.Status0.Size = New System.Drawing.Size(75, 40)
		Me.Status0.TabIndex = 0
		Me.Status0.Text = "Status0"
		Me.Status0.UseVisualStyleBackColor = True
		'
		'GroupBoxCommands
		'
		Me.GroupBoxCommands.Anchor = System.Windows.Forms.AnchorStyles.None
		Me.GroupBoxCommands.Controls.Add(Me.Command15)
		Me.GroupBoxCommands.Controls.Add(Me.Command14)
		Me.GroupBoxCommands.Controls.Add(Me.Command13)
		Me.GroupBoxCommands.Controls.Add(Me.Command12)
		Me.GroupBoxCommands.Controls.Add(Me.Command11)
		Me.GroupBoxCommands.Controls.Add(Me.Command10)
		Me.GroupBoxCommands.Controls.Add(Me.Command6)
		Me.GroupBoxCommands.Controls.Add(Me.Command5)
		Me.GroupBoxCommands.Controls.Add(Me.Command2)
		Me.GroupBoxCommands.Controls.Add(Me.Command3)
		Me.GroupBoxCommands.Controls.Add(Me.Command4)
		Me.GroupBoxCommands.Controls.Add(Me.Command8)
		Me.GroupBoxCommands.Controls.Add(Me.Command9)
		Me.GroupBoxCommands.Controls.Add(Me.Command7)
		Me.GroupBoxCommands.Controls.Add(Me.Command1)
		Me.GroupBoxCommands.Controls.Add(Me.Command0)
		Me.GroupBoxCommands.Location = New System.Drawing.Point(12, 233)
		Me.GroupBoxCommands.MinimumSize = New System.Drawing.Size(625, 110)
		Me.GroupBoxCommands.Name = "GroupBoxCommands"
		Me.GroupBoxCommands.Size = New System.Drawing.Size(625, 110)
		Me.GroupBoxCommands.TabIndex = 21
		Me.GroupBoxCommands.TabStop = False
		Me.GroupBoxCommands.Text = "Commands"
		'
		'Command15
		'
		Me.Command15.Enabled = False
		Me.Command15.Location = New System.Drawing.Point(545, 64)
		Me.Command15.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command15.Name = "Command15"
		Me.Command15.Size = New System.Drawing.Size(75, 40)
		Me.Command15.TabIndex = 15
		Me.Command15.Text = "Command15"
		Me.Command15.UseVisualStyleBackColor = True
		'
		'Command14
		'
		Me.Command14.Enabled = False
		Me.Command14.Location = New System.Drawing.Point(468, 64)
		Me.Command14.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command14.Name = "Command14"
		Me.Command14.Size = New System.Drawing.Size(75, 40)
		Me.Command14.TabIndex = 14
		Me.Command14.Text = "Command14"
		Me.Command14.UseVisualStyleBackColor = True
		'
		'Command13
		'
		Me.Command13.Enabled = False
		Me.Command13.Location = New System.Drawing.Point(391, 64)
		Me.Command13.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command13.Name = "Command13"
		Me.Command13.Size = New System.Drawing.Size(75, 40)
		Me.Command13.TabIndex = 13
		Me.Command13.Text = "Command13"
		Me.Command13.UseVisualStyleBackColor = True
		'
		'Command12
		'
		Me.Command12.Enabled = False
		Me.Command12.Location = New System.Drawing.Point(314, 64)
		Me.Command12.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command12.Name = "Command12"
		Me.Command12.Size = New System.Drawing.Size(75, 40)
		Me.Command12.TabIndex = 12
		Me.Command12.Text = "Command12"
		Me.Command12.UseVisualStyleBackColor = True
		'
		'Command11
		'
		Me.Command11.Enabled = False
		Me.Command11.Location = New System.Drawing.Point(237, 64)
		Me.Command11.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command11.Name = "Command11"
		Me.Command11.Size = New System.Drawing.Size(75, 40)
		Me.Command11.TabIndex = 11
		Me.Command11.Text = "Command11"
		Me.Command11.UseVisualStyleBackColor = True
		'
		'Command10
		'
		Me.Command10.Enabled = False
		Me.Command10.Location = New System.Drawing.Point(160, 64)
		Me.Command10.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command10.Name = "Command10"
		Me.Command10.Size = New System.Drawing.Size(75, 40)
		Me.Command10.TabIndex = 10
		Me.Command10.Text = "Command10"
		Me.Command10.UseVisualStyleBackColor = True
		'
		'Command6
		'
		Me.Command6.Enabled = False
		Me.Command6.Location = New System.Drawing.Point(468, 19)
		Me.Command6.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command6.Name = "Command6"
		Me.Command6.Size = New System.Drawing.Size(75, 40)
		Me.Command6.TabIndex = 8
		Me.Command6.Text = "Command6"
		Me.Command6.UseVisualStyleBackColor = True
		'
		'Command5
		'
		Me.Command5.Enabled = False
		Me.Command5.Location = New System.Drawing.Point(391, 19)
		Me.Command5.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command5.Name = "Command5"
		Me.Command5.Size = New System.Drawing.Size(75, 40)
		Me.Command5.TabIndex = 9
		Me.Command5.Text = "Command5"
		Me.Command5.UseVisualStyleBackColor = True
		'
		'Command2
		'
		Me.Command2.Enabled = False
		Me.Command2.Location = New System.Drawing.Point(160, 19)
		Me.Command2.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command2.Name = "Command2"
		Me.Command2.Size = New System.Drawing.Size(75, 40)
		Me.Command2.TabIndex = 2
		Me.Command2.Text = "Command2"
		Me.Command2.UseVisualStyleBackColor = True
		'
		'Command3
		'
		Me.Command3.Enabled = False
		Me.Command3.Location = New System.Drawing.Point(237, 19)
		Me.Command3.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command3.Name = "Command3"
		Me.Command3.Size = New System.Drawing.Size(75, 40)
		Me.Command3.TabIndex = 3
		Me.Command3.Text = "Command3"
		Me.Command3.UseVisualStyleBackColor = True
		'
		'Command4
		'
		Me.Command4.Enabled = False
		Me.Command4.Location = New System.Drawing.Point(314, 19)
		Me.Command4.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command4.Name = "Command4"
		Me.Command4.Size = New System.Drawing.Size(75, 40)
		Me.Command4.TabIndex = 4
		Me.Command4.Text = "Command4"
		Me.Command4.UseVisualStyleBackColor = True
		'
		'Command8
		'
		Me.Command8.Enabled = False
		Me.Command8.Location = New System.Drawing.Point(6, 64)
		Me.Command8.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command8.Name = "Command8"
		Me.Command8.Size = New System.Drawing.Size(75, 40)
		Me.Command8.TabIndex = 5
		Me.Command8.Text = "Command8"
		Me.Command8.UseVisualStyleBackColor = True
		'
		'Command9
		'
		Me.Command9.Enabled = False
		Me.Command9.Location = New System.Drawing.Point(83, 64)
		Me.Command9.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command9.Name = "Command9"
		Me.Command9.Size = New System.Drawing.Size(75, 40)
		Me.Command9.TabIndex = 6
		Me.Command9.Text = "Command9"
		Me.Command9.UseVisualStyleBackColor = True
		'
		'Command7
		'
		Me.Command7.Enabled = False
		Me.Command7.Location = New System.Drawing.Point(545, 19)
		Me.Command7.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command7.Name = "Command7"
		Me.Command7.Size = New System.Drawing.Size(75, 40)
		Me.Command7.TabIndex = 7
		Me.Command7.Text = "Command7"
		Me.Command7.UseVisualStyleBackColor = True
		'
		'Command1
		'
		Me.Command1.Enabled = False
		Me.Command1.Location = New System.Drawing.Point(83, 18)
		Me.Command1.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command1.Name = "Command1"
		Me.Command1.Size = New System.Drawing.Size(75, 40)
		Me.Command1.TabIndex = 1
		Me.Command1.Text = "Command1"
		Me.Command1.UseVisualStyleBackColor = True
		'
		'Command0
		'
		Me.Command0.Enabled = False
		Me.Command0.Location = New System.Drawing.Point(6, 18)
		Me.Command0.Margin = New System.Windows.Forms.Padding(1, 3, 1, 3)
		Me.Command0.Name = "Command0"
		Me.Command0.Size = New System.Drawing.Size(75, 40)
		Me.Command0.TabIndex = 0
		Me.Command0.Text = "Command0"
		Me.Command0.UseVisualStyleBackColor = True
		'
		'GroupBoxTorqueReference
		'
		Me.GroupBoxTorqueReference.Anchor = System.Windows.Forms.AnchorStyles.None
		Me.GroupBoxTorqueReference.Controls.Add(Me.Label9)
		Me.GroupBoxTorqueReference.Controls.Add(Me.TorqueReferenceTxt)
		Me.GroupBoxTorqueReference.Controls.Add(Me.TorqueReferenceBar)
		Me.GroupBoxTorqueReference.Location = New System.Drawing.Point(12, 421)
		Me.GroupBoxTorqueReference.MinimumSize = New System.Drawing.Size(625, 65)
		Me.GroupBoxTorqueReference.Name = "GroupBoxTorqueReference"
		Me.GroupBoxTorqueReference.Size = New System.Drawing.Size(625, 65)
		Me.GroupBoxTorqueReference.TabIndex = 22
		Me.GroupBoxTorqueReference.TabStop = False
		Me.GroupBoxTorqueReference.Text = "Torque reference"
		'
		'Label9
		'
		Me.Label9.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label9.AutoSize = True
		Me.Label9.Location = New System.Drawing.Point(54, 24)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(19, 14)
		Me.Label9.TabIndex = 20
		Me.Label9.Text = "%"
		'
		'TorqueReferenceTxt
		'
		Me.TorqueReferenceTxt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TorqueReferenceTxt.Location = New System.Drawing.Point(9, 21)
		Me.TorqueReferenceTxt.MaximumSize = New System.Drawing.Size(40, 22)
		Me.TorqueReferenceTxt.MaxLength = 4
		Me.TorqueReferenceTxt.MinimumSize = New System.Drawing.Size(40, 22)
		Me.TorqueReferenceTxt.Name = "TorqueReferenceTxt"
		Me.TorqueReferenceTxt.Size = New System.Drawing.Size(40, 22)
		Me.TorqueReferenceTxt.TabIndex = 19
		Me.TorqueReferenceTxt.Text = "0"
		'
		'TorqueReferenceBar
		'
		Me.TorqueReferenceBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TorqueReferenceBar.BackColor = System.Drawing.SystemColors.Control
		Me.TorqueReferenceBar.LargeChange = 10
		Me.TorqueReferenceBar.Location = New System.Drawing.Point(79, 17)
		Me.TorqueReferenceBar.Maximum = 100
		Me.TorqueReferenceBar.Minimum = -100
		Me.TorqueReferenceBar.Name = "TorqueReferenceBar"
		Me.TorqueReferenceBar.Size = New System.Drawing.Size(540, 45)
		Me.TorqueReferenceBar.TabIndex = 18
		Me.TorqueReferenceBar.TickFrequency = 2
		'
		'Timer3
		'
		'
		'DataObjectDialog
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.ClientSize = New System.Drawing.Size(649, 497)
		Me.Controls.Add(Me.GroupBoxTorqueReference)
		Me.Controls.Add(Me.GroupBoxSpeedReference)
		Me.Controls.Add(Me.GroupBoxCommands)
		Me.Controls.Add(Me.GroupBoxStatus)
		Me.Controls.Add(Me.GroupBoxWarnings)
		Me.Controls.Add(Me.GroupBoxAlarms)
		Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.MinimumSize = New System.Drawing.Size(665, 535)
		Me.Name = "DataObjectDialog"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Synoptic"
		Me.GroupBoxSpeedReference.ResumeLayout(false)
		Me.GroupBoxSpeedReference.PerformLayout
		CType(Me.SpeedReferenceBar,System.ComponentModel.ISupportInitialize).EndInit
		Me.GroupBoxAlarms.ResumeLayout(false)
		Me.GroupBoxWarnings.ResumeLayout(false)
		Me.GroupBoxStatus.ResumeLayout(false)
		Me.GroupBoxCommands.ResumeLayout(false)
		Me.GroupBoxTorqueReference.ResumeLayout(false)
		Me.GroupBoxTorqueReference.PerformLayout
		CType(Me.TorqueReferenceBar,System.ComponentModel.ISupportInitialize).EndInit
		Me.ResumeLayout(false)

End Sub
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
	Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents GroupBoxSpeedReference As GroupBox
    Friend WithEvents TorqueRefLabel As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents SpeedReferenceTxt As TextBox
    Friend WithEvents SpeedReferenceBar As TrackBar
    Friend WithEvents ListBoxAlarm As ListBox
    Friend WithEvents GroupBoxAlarms As GroupBox
    Friend WithEvents GroupBoxWarnings As GroupBox
    Friend WithEvents ListBoxWarning As ListBox
    Friend WithEvents GroupBoxStatus As GroupBox
    Friend WithEvents GroupBoxCommands As GroupBox
    Friend WithEvents Command6 As Button
    Friend WithEvents Command5 As Button
    Friend WithEvents Command2 As Button
    Friend WithEvents Command3 As Button
    Friend WithEvents Command4 As Button
    Friend WithEvents Command8 As Button
    Friend WithEvents Command9 As Button
    Friend WithEvents Command7 As Button
    Friend WithEvents Command1 As Button
    Friend WithEvents Command0 As Button
    Friend WithEvents Status7 As Button
    Friend WithEvents Status6 As Button
    Friend WithEvents Status5 As Button
    Friend WithEvents Status4 As Button
    Friend WithEvents Status3 As Button
    Friend WithEvents Status2 As Button
    Friend WithEvents Status1 As Button
    Friend WithEvents Status0 As Button
    Friend WithEvents Status8 As Button
    Friend WithEvents Status9 As Button
    Friend WithEvents Status10 As Button
    Friend WithEvents Status11 As Button
    Friend WithEvents Status12 As Button
    Friend WithEvents Status13 As Button
    Friend WithEvents Status14 As Button
    Friend WithEvents Status15 As Button
    Friend WithEvents Command15 As Button
    Friend WithEvents Command14 As Button
    Friend WithEvents Command13 As Button
    Friend WithEvents Command12 As Button
    Friend WithEvents Command11 As Button
    Friend WithEvents Command10 As Button
    Friend WithEvents GroupBoxTorqueReference As GroupBox
    Friend WithEvents Label9 As Label
    Friend WithEvents TorqueReferenceTxt As TextBox
    Friend WithEvents TorqueReferenceBar As TrackBar
    Friend WithEvents Timer3 As Timer

End Class
