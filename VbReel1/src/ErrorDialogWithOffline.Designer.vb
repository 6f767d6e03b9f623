<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErrorDialogWithOffline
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
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LabelLine1 = New System.Windows.Forms.Label()
        Me.LabelLine2 = New System.Windows.Forms.Label()
        Me.Retry_Button = New System.Windows.Forms.Button()
        Me.OffLine_Button = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(16, 20)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'LabelLine1
        '
        Me.LabelLine1.Location = New System.Drawing.Point(60, 16)
        Me.LabelLine1.Name = "LabelLine1"
        Me.LabelLine1.Size = New System.Drawing.Size(328, 36)
        Me.LabelLine1.TabIndex = 2
        Me.LabelLine1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelLine2
        '
        Me.LabelLine2.Location = New System.Drawing.Point(60, 56)
        Me.LabelLine2.Name = "LabelLine2"
        Me.LabelLine2.Size = New System.Drawing.Size(328, 36)
        Me.LabelLine2.TabIndex = 3
        Me.LabelLine2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Retry_Button
        '
        Me.Retry_Button.Location = New System.Drawing.Point(154, 104)
        Me.Retry_Button.Name = "Retry_Button"
        Me.Retry_Button.Size = New System.Drawing.Size(114, 31)
        Me.Retry_Button.TabIndex = 0
        Me.Retry_Button.Text = "Retry"
        '
        'OffLine_Button
        '
        Me.OffLine_Button.Location = New System.Drawing.Point(274, 104)
        Me.OffLine_Button.Name = "OffLine_Button"
        Me.OffLine_Button.Size = New System.Drawing.Size(114, 31)
        Me.OffLine_Button.TabIndex = 1
        Me.OffLine_Button.Text = "Work Off-Line"
        '
        'ErrorDialogWithOffline
        '
        Me.AcceptButton = Me.Retry_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 147)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LabelLine1)
        Me.Controls.Add(Me.LabelLine2)
        Me.Controls.Add(Me.Retry_Button)
        Me.Controls.Add(Me.OffLine_Button)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ErrorDialogWithOffline"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Error"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelLine1 As System.Windows.Forms.Label
    Friend WithEvents LabelLine2 As System.Windows.Forms.Label
    Friend WithEvents Retry_Button As System.Windows.Forms.Button
    Friend WithEvents OffLine_Button As System.Windows.Forms.Button
End Class
