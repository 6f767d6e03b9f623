<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionsDialog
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LabelTempDir = New System.Windows.Forms.Label()
        Me.TextTempDir = New System.Windows.Forms.TextBox()
        Me.ButtonTempDir = New System.Windows.Forms.Button()
        Me.LabelConfigDir = New System.Windows.Forms.Label()
        Me.TextConfigDir = New System.Windows.Forms.TextBox()
        Me.ButtonConfigDir = New System.Windows.Forms.Button()
        Me.LabelUserConfigDir = New System.Windows.Forms.Label()
        Me.TextUserConfigDir = New System.Windows.Forms.TextBox()
        Me.ButtonUserConfigDir = New System.Windows.Forms.Button()
        Me.LabelDataDir = New System.Windows.Forms.Label()
        Me.TextDataDir = New System.Windows.Forms.TextBox()
        Me.ButtonDataDir = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LabelInterFileDelay = New System.Windows.Forms.Label()
        Me.NumericInterFileDelay = New System.Windows.Forms.NumericUpDown()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.NumericInterFileDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LabelTempDir)
        Me.GroupBox1.Controls.Add(Me.TextTempDir)
        Me.GroupBox1.Controls.Add(Me.ButtonTempDir)
        Me.GroupBox1.Controls.Add(Me.LabelConfigDir)
        Me.GroupBox1.Controls.Add(Me.TextConfigDir)
        Me.GroupBox1.Controls.Add(Me.ButtonConfigDir)
        Me.GroupBox1.Controls.Add(Me.LabelUserConfigDir)
        Me.GroupBox1.Controls.Add(Me.TextUserConfigDir)
        Me.GroupBox1.Controls.Add(Me.ButtonUserConfigDir)
        Me.GroupBox1.Controls.Add(Me.LabelDataDir)
        Me.GroupBox1.Controls.Add(Me.TextDataDir)
        Me.GroupBox1.Controls.Add(Me.ButtonDataDir)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(500, 172)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Folders"
        '
        'LabelTempDir
        '
        Me.LabelTempDir.Location = New System.Drawing.Point(10, 31)
        Me.LabelTempDir.Name = "LabelTempDir"
        Me.LabelTempDir.Size = New System.Drawing.Size(130, 17)
        Me.LabelTempDir.TabIndex = 0
        Me.LabelTempDir.Text = "Temp Folder"
        Me.LabelTempDir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextTempDir
        '
        Me.TextTempDir.Location = New System.Drawing.Point(146, 28)
        Me.TextTempDir.Name = "TextTempDir"
        Me.TextTempDir.Size = New System.Drawing.Size(300, 22)
        Me.TextTempDir.TabIndex = 1
        '
        'ButtonTempDir
        '
        Me.ButtonTempDir.Location = New System.Drawing.Point(452, 27)
        Me.ButtonTempDir.Name = "ButtonTempDir"
        Me.ButtonTempDir.Size = New System.Drawing.Size(36, 24)
        Me.ButtonTempDir.TabIndex = 2
        Me.ButtonTempDir.Text = "..."
        '
        'LabelConfigDir
        '
        Me.LabelConfigDir.Location = New System.Drawing.Point(10, 67)
        Me.LabelConfigDir.Name = "LabelConfigDir"
        Me.LabelConfigDir.Size = New System.Drawing.Size(130, 17)
        Me.LabelConfigDir.TabIndex = 3
        Me.LabelConfigDir.Text = "Config Folder"
        Me.LabelConfigDir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextConfigDir
        '
        Me.TextConfigDir.Location = New System.Drawing.Point(146, 64)
        Me.TextConfigDir.Name = "TextConfigDir"
        Me.TextConfigDir.Size = New System.Drawing.Size(300, 22)
        Me.TextConfigDir.TabIndex = 4
        '
        'ButtonConfigDir
        '
        Me.ButtonConfigDir.Location = New System.Drawing.Point(452, 63)
        Me.ButtonConfigDir.Name = "ButtonConfigDir"
        Me.ButtonConfigDir.Size = New System.Drawing.Size(36, 24)
        Me.ButtonConfigDir.TabIndex = 5
        Me.ButtonConfigDir.Text = "..."
        '
        'LabelUserConfigDir
        '
        Me.LabelUserConfigDir.Location = New System.Drawing.Point(10, 103)
        Me.LabelUserConfigDir.Name = "LabelUserConfigDir"
        Me.LabelUserConfigDir.Size = New System.Drawing.Size(130, 17)
        Me.LabelUserConfigDir.TabIndex = 6
        Me.LabelUserConfigDir.Text = "User Config Folder"
        Me.LabelUserConfigDir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextUserConfigDir
        '
        Me.TextUserConfigDir.Location = New System.Drawing.Point(146, 100)
        Me.TextUserConfigDir.Name = "TextUserConfigDir"
        Me.TextUserConfigDir.Size = New System.Drawing.Size(300, 22)
        Me.TextUserConfigDir.TabIndex = 7
        '
        'ButtonUserConfigDir
        '
        Me.ButtonUserConfigDir.Location = New System.Drawing.Point(452, 99)
        Me.ButtonUserConfigDir.Name = "ButtonUserConfigDir"
        Me.ButtonUserConfigDir.Size = New System.Drawing.Size(36, 24)
        Me.ButtonUserConfigDir.TabIndex = 8
        Me.ButtonUserConfigDir.Text = "..."
        '
        'LabelDataDir
        '
        Me.LabelDataDir.Location = New System.Drawing.Point(10, 139)
        Me.LabelDataDir.Name = "LabelDataDir"
        Me.LabelDataDir.Size = New System.Drawing.Size(130, 17)
        Me.LabelDataDir.TabIndex = 9
        Me.LabelDataDir.Text = "Data Folder"
        Me.LabelDataDir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextDataDir
        '
        Me.TextDataDir.Location = New System.Drawing.Point(146, 136)
        Me.TextDataDir.Name = "TextDataDir"
        Me.TextDataDir.Size = New System.Drawing.Size(300, 22)
        Me.TextDataDir.TabIndex = 10
        '
        'ButtonDataDir
        '
        Me.ButtonDataDir.Location = New System.Drawing.Point(452, 135)
        Me.ButtonDataDir.Name = "ButtonDataDir"
        Me.ButtonDataDir.Size = New System.Drawing.Size(36, 24)
        Me.ButtonDataDir.TabIndex = 11
        Me.ButtonDataDir.Text = "..."
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LabelInterFileDelay)
        Me.GroupBox2.Controls.Add(Me.NumericInterFileDelay)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 194)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(500, 64)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Firmware Update"
        '
        'LabelInterFileDelay
        '
        Me.LabelInterFileDelay.Location = New System.Drawing.Point(10, 29)
        Me.LabelInterFileDelay.Name = "LabelInterFileDelay"
        Me.LabelInterFileDelay.Size = New System.Drawing.Size(210, 17)
        Me.LabelInterFileDelay.TabIndex = 0
        Me.LabelInterFileDelay.Text = "Delay between files (ms)"
        Me.LabelInterFileDelay.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NumericInterFileDelay
        '
        Me.NumericInterFileDelay.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericInterFileDelay.Location = New System.Drawing.Point(226, 26)
        Me.NumericInterFileDelay.Maximum = New Decimal(New Integer() {60000, 0, 0, 0})
        Me.NumericInterFileDelay.Name = "NumericInterFileDelay"
        Me.NumericInterFileDelay.Size = New System.Drawing.Size(100, 22)
        Me.NumericInterFileDelay.TabIndex = 1
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(278, 270)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(114, 31)
        Me.OK_Button.TabIndex = 2
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(398, 270)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(114, 31)
        Me.Cancel_Button.TabIndex = 3
        Me.Cancel_Button.Text = "Cancel"
        '
        'OptionsDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(524, 313)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OptionsDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preferences"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.NumericInterFileDelay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelTempDir As System.Windows.Forms.Label
    Friend WithEvents TextTempDir As System.Windows.Forms.TextBox
    Friend WithEvents ButtonTempDir As System.Windows.Forms.Button
    Friend WithEvents LabelConfigDir As System.Windows.Forms.Label
    Friend WithEvents TextConfigDir As System.Windows.Forms.TextBox
    Friend WithEvents ButtonConfigDir As System.Windows.Forms.Button
    Friend WithEvents LabelUserConfigDir As System.Windows.Forms.Label
    Friend WithEvents TextUserConfigDir As System.Windows.Forms.TextBox
    Friend WithEvents ButtonUserConfigDir As System.Windows.Forms.Button
    Friend WithEvents LabelDataDir As System.Windows.Forms.Label
    Friend WithEvents TextDataDir As System.Windows.Forms.TextBox
    Friend WithEvents ButtonDataDir As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelInterFileDelay As System.Windows.Forms.Label
    Friend WithEvents NumericInterFileDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
End Class
