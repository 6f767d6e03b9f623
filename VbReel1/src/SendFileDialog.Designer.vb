<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SendFileDialog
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
        Me.LabelFileName = New System.Windows.Forms.Label()
        Me.TextFileName = New System.Windows.Forms.TextBox()
        Me.Browse_Button = New System.Windows.Forms.Button()
        Me.LabelFileType = New System.Windows.Forms.Label()
        Me.NumericFileType = New System.Windows.Forms.NumericUpDown()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        CType(Me.NumericFileType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelFileName
        '
        Me.LabelFileName.Location = New System.Drawing.Point(12, 15)
        Me.LabelFileName.Name = "LabelFileName"
        Me.LabelFileName.Size = New System.Drawing.Size(70, 17)
        Me.LabelFileName.TabIndex = 0
        Me.LabelFileName.Text = "File"
        Me.LabelFileName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextFileName
        '
        Me.TextFileName.Location = New System.Drawing.Point(88, 12)
        Me.TextFileName.Name = "TextFileName"
        Me.TextFileName.Size = New System.Drawing.Size(300, 22)
        Me.TextFileName.TabIndex = 1
        '
        'Browse_Button
        '
        Me.Browse_Button.Location = New System.Drawing.Point(394, 11)
        Me.Browse_Button.Name = "Browse_Button"
        Me.Browse_Button.Size = New System.Drawing.Size(36, 24)
        Me.Browse_Button.TabIndex = 2
        Me.Browse_Button.Text = "..."
        '
        'LabelFileType
        '
        Me.LabelFileType.Location = New System.Drawing.Point(12, 49)
        Me.LabelFileType.Name = "LabelFileType"
        Me.LabelFileType.Size = New System.Drawing.Size(70, 17)
        Me.LabelFileType.TabIndex = 3
        Me.LabelFileType.Text = "File Type"
        Me.LabelFileType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NumericFileType
        '
        Me.NumericFileType.Location = New System.Drawing.Point(88, 46)
        Me.NumericFileType.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericFileType.Name = "NumericFileType"
        Me.NumericFileType.Size = New System.Drawing.Size(80, 22)
        Me.NumericFileType.TabIndex = 4
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(196, 86)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(114, 31)
        Me.OK_Button.TabIndex = 5
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(316, 86)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(114, 31)
        Me.Cancel_Button.TabIndex = 6
        Me.Cancel_Button.Text = "Cancel"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "All Files|*.*"
        Me.OpenFileDialog1.Title = "Send File"
        '
        'SendFileDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(442, 129)
        Me.Controls.Add(Me.LabelFileName)
        Me.Controls.Add(Me.TextFileName)
        Me.Controls.Add(Me.Browse_Button)
        Me.Controls.Add(Me.LabelFileType)
        Me.Controls.Add(Me.NumericFileType)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SendFileDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Send File"
        CType(Me.NumericFileType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelFileName As System.Windows.Forms.Label
    Friend WithEvents TextFileName As System.Windows.Forms.TextBox
    Friend WithEvents Browse_Button As System.Windows.Forms.Button
    Friend WithEvents LabelFileType As System.Windows.Forms.Label
    Friend WithEvents NumericFileType As System.Windows.Forms.NumericUpDown
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
