<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataDirectionDialog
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
        Me.RadioDevice = New System.Windows.Forms.RadioButton()
        Me.RadioWorkspace = New System.Windows.Forms.RadioButton()
        Me.LabelFileName = New System.Windows.Forms.Label()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioDevice)
        Me.GroupBox1.Controls.Add(Me.RadioWorkspace)
        Me.GroupBox1.Controls.Add(Me.LabelFileName)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(400, 110)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parameters"
        '
        'RadioDevice
        '
        Me.RadioDevice.Checked = True
        Me.RadioDevice.Location = New System.Drawing.Point(16, 24)
        Me.RadioDevice.Name = "RadioDevice"
        Me.RadioDevice.Size = New System.Drawing.Size(370, 22)
        Me.RadioDevice.TabIndex = 0
        Me.RadioDevice.TabStop = True
        Me.RadioDevice.Text = "Read parameters from Device"
        Me.RadioDevice.UseVisualStyleBackColor = True
        '
        'RadioWorkspace
        '
        Me.RadioWorkspace.Location = New System.Drawing.Point(16, 52)
        Me.RadioWorkspace.Name = "RadioWorkspace"
        Me.RadioWorkspace.Size = New System.Drawing.Size(370, 22)
        Me.RadioWorkspace.TabIndex = 1
        Me.RadioWorkspace.Text = "Load parameters from Workspace file"
        Me.RadioWorkspace.UseVisualStyleBackColor = True
        '
        'LabelFileName
        '
        Me.LabelFileName.AutoEllipsis = True
        Me.LabelFileName.Location = New System.Drawing.Point(34, 78)
        Me.LabelFileName.Name = "LabelFileName"
        Me.LabelFileName.Size = New System.Drawing.Size(352, 20)
        Me.LabelFileName.TabIndex = 2
        Me.LabelFileName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(155, 134)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(114, 31)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'DataDirectionDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 177)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.OK_Button)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataDirectionDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Initial Data Setup"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioDevice As System.Windows.Forms.RadioButton
    Friend WithEvents RadioWorkspace As System.Windows.Forms.RadioButton
    Friend WithEvents LabelFileName As System.Windows.Forms.Label
    Friend WithEvents OK_Button As System.Windows.Forms.Button
End Class
