<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataCompareDialog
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
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.ColumnMenu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnParameter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAddress = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnValue1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnValue2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Close_Button = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnMenu, Me.ColumnParameter, Me.ColumnAddress, Me.ColumnType, Me.ColumnValue1, Me.ColumnValue2})
        Me.DataGridView1.Location = New System.Drawing.Point(12, 12)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(672, 340)
        Me.DataGridView1.TabIndex = 1
        '
        'ColumnMenu
        '
        Me.ColumnMenu.HeaderText = "Menu"
        Me.ColumnMenu.Name = "ColumnMenu"
        Me.ColumnMenu.ReadOnly = True
        Me.ColumnMenu.Width = 110
        '
        'ColumnParameter
        '
        Me.ColumnParameter.HeaderText = "Parameter"
        Me.ColumnParameter.Name = "ColumnParameter"
        Me.ColumnParameter.ReadOnly = True
        Me.ColumnParameter.Width = 200
        '
        'ColumnAddress
        '
        Me.ColumnAddress.HeaderText = "Address"
        Me.ColumnAddress.Name = "ColumnAddress"
        Me.ColumnAddress.ReadOnly = True
        Me.ColumnAddress.Width = 70
        '
        'ColumnType
        '
        Me.ColumnType.HeaderText = "Type"
        Me.ColumnType.Name = "ColumnType"
        Me.ColumnType.ReadOnly = True
        Me.ColumnType.Width = 70
        '
        'ColumnValue1
        '
        Me.ColumnValue1.HeaderText = "Value 1"
        Me.ColumnValue1.Name = "ColumnValue1"
        Me.ColumnValue1.ReadOnly = True
        '
        'ColumnValue2
        '
        Me.ColumnValue2.HeaderText = "Value 2"
        Me.ColumnValue2.Name = "ColumnValue2"
        Me.ColumnValue2.ReadOnly = True
        '
        'Close_Button
        '
        Me.Close_Button.Location = New System.Drawing.Point(291, 364)
        Me.Close_Button.Name = "Close_Button"
        Me.Close_Button.Size = New System.Drawing.Size(114, 31)
        Me.Close_Button.TabIndex = 0
        Me.Close_Button.Text = "Close"
        '
        'DataCompareDialog
        '
        Me.AcceptButton = Me.Close_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Close_Button
        Me.ClientSize = New System.Drawing.Size(696, 407)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Close_Button)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataCompareDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Compare Data"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnMenu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnParameter As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnAddress As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnValue1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnValue2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Close_Button As System.Windows.Forms.Button
End Class
