<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GraphicDataViewer
  Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
    Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
    Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GraphicDataViewer))
    Me.ButtonStartStop = New System.Windows.Forms.Button()
    Me.ButtonDataSet = New System.Windows.Forms.Button()
    Me.ButtonExport = New System.Windows.Forms.Button()
    Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
    Me.LabelScaleX = New System.Windows.Forms.Label()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.BtnSxUp = New System.Windows.Forms.Button()
    Me.BtnSxDn = New System.Windows.Forms.Button()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.BtnSyUp = New System.Windows.Forms.Button()
    Me.BtnSyDn = New System.Windows.Forms.Button()
    Me.BtnUp = New System.Windows.Forms.Button()
    Me.BtnDn = New System.Windows.Forms.Button()
    Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
    Me.ComboMode = New System.Windows.Forms.ComboBox()
    Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
    Me.ButtonClear = New System.Windows.Forms.Button()
    Me.ComboCursor = New System.Windows.Forms.ComboBox()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.LabelX = New System.Windows.Forms.Label()
    Me.LabelY = New System.Windows.Forms.Label()
    Me.Label9 = New System.Windows.Forms.Label()
    Me.LabelScaleY = New System.Windows.Forms.Label()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.ButtonImport = New System.Windows.Forms.Button()
    Me.LblPerc = New System.Windows.Forms.Label()
    Me.LblSec = New System.Windows.Forms.Label()
    CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'ButtonStartStop
    '
    Me.ButtonStartStop.Location = New System.Drawing.Point(3, 7)
    Me.ButtonStartStop.Name = "ButtonStartStop"
    Me.ButtonStartStop.Size = New System.Drawing.Size(93, 26)
    Me.ButtonStartStop.TabIndex = 3
    Me.ButtonStartStop.Text = "Start"
    Me.ButtonStartStop.UseVisualStyleBackColor = True
    '
    'ButtonDataSet
    '
    Me.ButtonDataSet.Location = New System.Drawing.Point(102, 7)
    Me.ButtonDataSet.Name = "ButtonDataSet"
    Me.ButtonDataSet.Size = New System.Drawing.Size(93, 26)
    Me.ButtonDataSet.TabIndex = 4
    Me.ButtonDataSet.Text = "DataSet..."
    '
    'ButtonExport
    '
    Me.ButtonExport.Location = New System.Drawing.Point(323, 7)
    Me.ButtonExport.Name = "ButtonExport"
    Me.ButtonExport.Size = New System.Drawing.Size(109, 26)
    Me.ButtonExport.TabIndex = 5
    Me.ButtonExport.Text = "Save PLOT..."
    '
    'Timer1
    '
    Me.Timer1.Interval = 50
    '
    'LabelScaleX
    '
    Me.LabelScaleX.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
    Me.LabelScaleX.Location = New System.Drawing.Point(908, 41)
    Me.LabelScaleX.Name = "LabelScaleX"
    Me.LabelScaleX.Size = New System.Drawing.Size(90, 23)
    Me.LabelScaleX.TabIndex = 30
    Me.LabelScaleX.Text = "."
    Me.LabelScaleX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Label4
    '
    Me.Label4.BackColor = System.Drawing.SystemColors.ActiveCaption
    Me.Label4.Location = New System.Drawing.Point(738, 41)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(65, 23)
    Me.Label4.TabIndex = 29
    Me.Label4.Text = "X-Scale"
    Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'BtnSxUp
    '
    Me.BtnSxUp.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.BtnSxUp.Location = New System.Drawing.Point(857, 39)
    Me.BtnSxUp.Name = "BtnSxUp"
    Me.BtnSxUp.Size = New System.Drawing.Size(42, 26)
    Me.BtnSxUp.TabIndex = 28
    Me.BtnSxUp.Text = "+"
    Me.BtnSxUp.UseVisualStyleBackColor = True
    '
    'BtnSxDn
    '
    Me.BtnSxDn.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.BtnSxDn.Location = New System.Drawing.Point(809, 39)
    Me.BtnSxDn.Name = "BtnSxDn"
    Me.BtnSxDn.Size = New System.Drawing.Size(42, 26)
    Me.BtnSxDn.TabIndex = 27
    Me.BtnSxDn.Text = "-"
    Me.BtnSxDn.UseVisualStyleBackColor = True
    '
    'Label3
    '
    Me.Label3.BackColor = System.Drawing.SystemColors.ActiveCaption
    Me.Label3.Location = New System.Drawing.Point(738, 10)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(65, 23)
    Me.Label3.TabIndex = 26
    Me.Label3.Text = "Y-Scale"
    Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Label2
    '
    Me.Label2.BackColor = System.Drawing.SystemColors.ActiveCaption
    Me.Label2.Location = New System.Drawing.Point(545, 10)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(66, 23)
    Me.Label2.TabIndex = 25
    Me.Label2.Text = "Y-Pos"
    Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'BtnSyUp
    '
    Me.BtnSyUp.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.BtnSyUp.Location = New System.Drawing.Point(857, 7)
    Me.BtnSyUp.Name = "BtnSyUp"
    Me.BtnSyUp.Size = New System.Drawing.Size(42, 26)
    Me.BtnSyUp.TabIndex = 24
    Me.BtnSyUp.Text = "+"
    Me.BtnSyUp.UseVisualStyleBackColor = True
    '
    'BtnSyDn
    '
    Me.BtnSyDn.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.BtnSyDn.Location = New System.Drawing.Point(809, 7)
    Me.BtnSyDn.Name = "BtnSyDn"
    Me.BtnSyDn.Size = New System.Drawing.Size(42, 26)
    Me.BtnSyDn.TabIndex = 23
    Me.BtnSyDn.Text = "-"
    Me.BtnSyDn.UseVisualStyleBackColor = True
    '
    'BtnUp
    '
    Me.BtnUp.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.BtnUp.Location = New System.Drawing.Point(673, 7)
    Me.BtnUp.Name = "BtnUp"
    Me.BtnUp.Size = New System.Drawing.Size(59, 26)
    Me.BtnUp.TabIndex = 22
    Me.BtnUp.Text = "+"
    Me.BtnUp.UseVisualStyleBackColor = True
    '
    'BtnDn
    '
    Me.BtnDn.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.BtnDn.Location = New System.Drawing.Point(625, 7)
    Me.BtnDn.Name = "BtnDn"
    Me.BtnDn.Size = New System.Drawing.Size(59, 26)
    Me.BtnDn.TabIndex = 21
    Me.BtnDn.Text = "-"
    Me.BtnDn.UseVisualStyleBackColor = True
    '
    'Chart1
    '
    ChartArea1.AxisX.IsLabelAutoFit = False
    ChartArea1.AxisX.LabelStyle.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    ChartArea1.AxisX.MajorGrid.LineColor = System.Drawing.Color.DimGray
    ChartArea1.AxisX.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.[Dot]
    ChartArea1.AxisX.TitleFont = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    ChartArea1.AxisX2.IsLabelAutoFit = False
    ChartArea1.AxisX2.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.[Dot]
    ChartArea1.AxisY.IsLabelAutoFit = False
    ChartArea1.AxisY.LabelStyle.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    ChartArea1.AxisY.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.[Dot]
    ChartArea1.AxisY.MajorGrid.LineColor = System.Drawing.Color.DimGray
    ChartArea1.AxisY.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.[Dot]
    ChartArea1.AxisY.TitleFont = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    ChartArea1.AxisY2.IsLabelAutoFit = False
    ChartArea1.AxisY2.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.[Dot]
    ChartArea1.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
    ChartArea1.InnerPlotPosition.Auto = False
    ChartArea1.InnerPlotPosition.Height = 90.55851!
    ChartArea1.InnerPlotPosition.Width = 94.15791!
    ChartArea1.InnerPlotPosition.X = 5.18761!
    ChartArea1.InnerPlotPosition.Y = 2.23404!
    ChartArea1.IsSameFontSizeForAllAxes = True
    ChartArea1.Name = "ChartArea1"
    ChartArea1.Position.Auto = False
    ChartArea1.Position.Height = 94.0!
    ChartArea1.Position.Width = 94.0!
    ChartArea1.Position.X = 3.0!
    ChartArea1.Position.Y = 3.0!
    Me.Chart1.ChartAreas.Add(ChartArea1)
    Me.Chart1.IsSoftShadows = False
    Me.Chart1.Location = New System.Drawing.Point(3, 67)
    Me.Chart1.Name = "Chart1"
    Me.Chart1.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.None
    Series1.ChartArea = "ChartArea1"
    Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
    Series1.MarkerBorderWidth = 10
    Series1.Name = "Data 1"
    Series1.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.[Single]
    Series1.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.[Single]
    Series2.ChartArea = "ChartArea1"
    Series2.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
    Series2.Name = "Series2"
    Series2.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.[Single]
    Series2.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.[Single]
    Me.Chart1.Series.Add(Series1)
    Me.Chart1.Series.Add(Series2)
    Me.Chart1.Size = New System.Drawing.Size(772, 480)
    Me.Chart1.TabIndex = 20
    Me.Chart1.Text = "Data Viewer"
    '
    'ComboMode
    '
    Me.ComboMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboMode.FormattingEnabled = True
    Me.ComboMode.Location = New System.Drawing.Point(3, 39)
    Me.ComboMode.Name = "ComboMode"
    Me.ComboMode.Size = New System.Drawing.Size(93, 22)
    Me.ComboMode.TabIndex = 32
    '
    'HScrollBar1
    '
    Me.HScrollBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.HScrollBar1.LargeChange = 60
    Me.HScrollBar1.Location = New System.Drawing.Point(3, 551)
    Me.HScrollBar1.Name = "HScrollBar1"
    Me.HScrollBar1.Size = New System.Drawing.Size(689, 22)
    Me.HScrollBar1.TabIndex = 37
    '
    'ButtonClear
    '
    Me.ButtonClear.Location = New System.Drawing.Point(201, 7)
    Me.ButtonClear.Name = "ButtonClear"
    Me.ButtonClear.Size = New System.Drawing.Size(93, 26)
    Me.ButtonClear.TabIndex = 39
    Me.ButtonClear.Text = "Clear"
    '
    'ComboCursor
    '
    Me.ComboCursor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboCursor.FormattingEnabled = True
    Me.ComboCursor.Location = New System.Drawing.Point(154, 38)
    Me.ComboCursor.Name = "ComboCursor"
    Me.ComboCursor.Size = New System.Drawing.Size(160, 22)
    Me.ComboCursor.TabIndex = 41
    '
    'Label6
    '
    Me.Label6.BackColor = System.Drawing.Color.Transparent
    Me.Label6.Location = New System.Drawing.Point(490, 39)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(25, 23)
    Me.Label6.TabIndex = 43
    Me.Label6.Text = "X:"
    Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'LabelX
    '
    Me.LabelX.BackColor = System.Drawing.Color.Gainsboro
    Me.LabelX.Location = New System.Drawing.Point(521, 41)
    Me.LabelX.Name = "LabelX"
    Me.LabelX.Size = New System.Drawing.Size(90, 23)
    Me.LabelX.TabIndex = 44
    Me.LabelX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'LabelY
    '
    Me.LabelY.BackColor = System.Drawing.Color.Gainsboro
    Me.LabelY.Location = New System.Drawing.Point(642, 41)
    Me.LabelY.Name = "LabelY"
    Me.LabelY.Size = New System.Drawing.Size(90, 23)
    Me.LabelY.TabIndex = 46
    Me.LabelY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Label9
    '
    Me.Label9.BackColor = System.Drawing.Color.Transparent
    Me.Label9.Location = New System.Drawing.Point(617, 39)
    Me.Label9.Name = "Label9"
    Me.Label9.Size = New System.Drawing.Size(19, 23)
    Me.Label9.TabIndex = 45
    Me.Label9.Text = "Y:"
    Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'LabelScaleY
    '
    Me.LabelScaleY.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
    Me.LabelScaleY.Location = New System.Drawing.Point(908, 10)
    Me.LabelScaleY.Name = "LabelScaleY"
    Me.LabelScaleY.Size = New System.Drawing.Size(90, 23)
    Me.LabelScaleY.TabIndex = 47
    Me.LabelScaleY.Text = "."
    Me.LabelScaleY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Label1
    '
    Me.Label1.BackColor = System.Drawing.SystemColors.ActiveCaption
    Me.Label1.Location = New System.Drawing.Point(99, 39)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(49, 23)
    Me.Label1.TabIndex = 48
    Me.Label1.Text = "Cursor"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'ButtonImport
    '
    Me.ButtonImport.Location = New System.Drawing.Point(323, 37)
    Me.ButtonImport.Name = "ButtonImport"
    Me.ButtonImport.Size = New System.Drawing.Size(109, 26)
    Me.ButtonImport.TabIndex = 49
    Me.ButtonImport.Text = "Load PLOT..."
    '
    'LblPerc
    '
    Me.LblPerc.AutoSize = True
    Me.LblPerc.BackColor = System.Drawing.Color.White
    Me.LblPerc.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.LblPerc.ForeColor = System.Drawing.Color.Blue
    Me.LblPerc.Location = New System.Drawing.Point(2, 77)
    Me.LblPerc.Name = "LblPerc"
    Me.LblPerc.Size = New System.Drawing.Size(31, 14)
    Me.LblPerc.TabIndex = 50
    Me.LblPerc.Text = "[%]"
    Me.LblPerc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'LblSec
    '
    Me.LblSec.AutoSize = True
    Me.LblSec.BackColor = System.Drawing.Color.White
    Me.LblSec.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.LblSec.ForeColor = System.Drawing.Color.Blue
    Me.LblSec.Location = New System.Drawing.Point(726, 524)
    Me.LblSec.Name = "LblSec"
    Me.LblSec.Size = New System.Drawing.Size(23, 14)
    Me.LblSec.TabIndex = 51
    Me.LblSec.Text = "[s]"
    Me.LblSec.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'GraphicDataViewer
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(1004, 574)
    Me.Controls.Add(Me.LblSec)
    Me.Controls.Add(Me.LblPerc)
    Me.Controls.Add(Me.ButtonImport)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.LabelScaleY)
    Me.Controls.Add(Me.LabelY)
    Me.Controls.Add(Me.Label9)
    Me.Controls.Add(Me.LabelX)
    Me.Controls.Add(Me.Label6)
    Me.Controls.Add(Me.ComboCursor)
    Me.Controls.Add(Me.ButtonClear)
    Me.Controls.Add(Me.HScrollBar1)
    Me.Controls.Add(Me.ComboMode)
    Me.Controls.Add(Me.LabelScaleX)
    Me.Controls.Add(Me.Label4)
    Me.Controls.Add(Me.BtnSxUp)
    Me.Controls.Add(Me.BtnSxDn)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.BtnSyUp)
    Me.Controls.Add(Me.BtnSyDn)
    Me.Controls.Add(Me.BtnUp)
    Me.Controls.Add(Me.BtnDn)
    Me.Controls.Add(Me.Chart1)
    Me.Controls.Add(Me.ButtonExport)
    Me.Controls.Add(Me.ButtonDataSet)
    Me.Controls.Add(Me.ButtonStartStop)
    Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(946, 523)
    Me.Name = "GraphicDataViewer"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Graphical Data Viewer"
    CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents ButtonStartStop As System.Windows.Forms.Button
  Friend WithEvents ButtonDataSet As System.Windows.Forms.Button
  Friend WithEvents ButtonExport As System.Windows.Forms.Button
  Friend WithEvents Timer1 As System.Windows.Forms.Timer
  Friend WithEvents LabelScaleX As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents BtnSxUp As System.Windows.Forms.Button
  Friend WithEvents BtnSxDn As System.Windows.Forms.Button
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents BtnSyUp As System.Windows.Forms.Button
  Friend WithEvents BtnSyDn As System.Windows.Forms.Button
  Friend WithEvents BtnUp As System.Windows.Forms.Button
  Friend WithEvents BtnDn As System.Windows.Forms.Button
  Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents ComboMode As System.Windows.Forms.ComboBox
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents ButtonClear As System.Windows.Forms.Button
    Friend WithEvents ComboCursor As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LabelX As System.Windows.Forms.Label
    Friend WithEvents LabelY As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LabelScaleY As System.Windows.Forms.Label
    Friend WithEvents Label1 As Label
    Friend WithEvents ButtonImport As Button
    Friend WithEvents LblPerc As Label
    Friend WithEvents LblSec As Label
End Class
