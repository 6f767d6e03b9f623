Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum ChartDashStyle
        NotSet = 0
        Dot = 4
        Solid = 5
    End Enum

    Public Enum ChartColorPalette
        None
    End Enum

    Public Enum SeriesChartType
        Line = 3
    End Enum

    Public Enum ChartValueType
        Auto = 0
        [Single] = 8
    End Enum

    Public Enum IntervalAutoMode
        FixedCount
    End Enum

    Public Enum ChartElementType
        [Nothing] = 0
        PlottingArea = 2
        DataPoint = 16
    End Enum

    ''' <summary>
    ''' A rectangle in percent of its container (the chart for an area's Position, the area for its
    ''' InnerPlotPosition); Auto leaves the placement to the chart.
    ''' </summary>
    Public Class ElementPosition
        Public Property Auto As Boolean = True
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single
        Public Property Height As Single

        ''' <summary>
        ''' With Auto set, the caller's fixed percentages are used: 3, 3, 94, 94 for an area in the
        ''' chart and 8, 3, 90, 88 for the plot in the area. The library instead lays out an
        ''' automatic position around labels, titles and legends.
        ''' </summary>
        Friend Function Place(r As RectangleF, auto As RectangleF) As RectangleF
            If Me.Auto Then Return New RectangleF(r.X + r.Width * auto.X / 100, r.Y + r.Height * auto.Y / 100, r.Width * auto.Width / 100, r.Height * auto.Height / 100)
            Return New RectangleF(r.X + r.Width * X / 100, r.Y + r.Height * Y / 100, r.Width * Width / 100, r.Height * Height / 100)
        End Function
    End Class

    Public Class LabelStyle
        Public Property Font As Font = Control.DefaultFont
        Public Property Format As String = ""
    End Class

    Public Class Grid
        Public Property LineColor As Color = Color.Black
        Public Property LineDashStyle As ChartDashStyle = ChartDashStyle.Solid
    End Class

    ''' <summary>
    ''' An axis of a chart area. Minimum and Maximum are NaN until set (then the data's range is
    ''' shown); Interval 0 spaces the grid in five steps.
    ''' </summary>
    Public Class Axis
        Friend Area As ChartArea
        Friend Horizontal As Boolean
        Private mMinimum As Double = Double.NaN
        Private mMaximum As Double = Double.NaN
        Private mInterval As Double = 0

        Friend Sub New(Area As ChartArea, Horizontal As Boolean)
            Me.Area = Area
            Me.Horizontal = Horizontal
        End Sub

        ''' <summary>
        ''' IsLabelAutoFit, TitleFont, LineDashStyle and IntervalAutoMode are only stored, and
        ''' nothing in this stub reads them, while the library applies them when it draws the axis.
        ''' </summary>
        Public Property IsLabelAutoFit As Boolean = True
        Public Property LabelStyle As New LabelStyle
        Public Property MajorGrid As New Grid
        Public Property TitleFont As Font = Control.DefaultFont
        Public Property LineDashStyle As ChartDashStyle = ChartDashStyle.Solid
        Public Property IntervalAutoMode As IntervalAutoMode = IntervalAutoMode.FixedCount

        Public Property Minimum As Double
            Get
                Return mMinimum
            End Get
            Set(value As Double)
                mMinimum = value
                Area.Changed()
            End Set
        End Property

        Public Property Maximum As Double
            Get
                Return mMaximum
            End Get
            Set(value As Double)
                mMaximum = value
                Area.Changed()
            End Set
        End Property

        Public Property Interval As Double
            Get
                Return mInterval
            End Get
            Set(value As Double)
                mInterval = value
                Area.Changed()
            End Set
        End Property

        ''' <summary>
        ''' The range drawn: the limits set, else those of the data in this area.
        ''' </summary>
        Friend Sub Range(ByRef Min As Double, ByRef Max As Double)
            ' Unset limits take the exact extent of the data, or 0 to 1 when there is none, unlike
            ' the library, which widens an automatic range to rounded values.
            Dim lo As Double = Double.PositiveInfinity, hi As Double = Double.NegativeInfinity
            If Double.IsNaN(mMinimum) OrElse Double.IsNaN(mMaximum) Then
                For Each p As DataPoint In Area.DataPoints()
                    Dim v As Double = If(Horizontal, p.XValue, p.YValues(0))
                    lo = Math.Min(lo, v)
                    hi = Math.Max(hi, v)
                Next
                If lo > hi Then lo = 0 : hi = 1
            End If
            Min = If(Double.IsNaN(mMinimum), lo, mMinimum)
            Max = If(Double.IsNaN(mMaximum), hi, mMaximum)
            If Max <= Min Then Max = Min + 1
        End Sub

        Public Function ValueToPixelPosition(Value As Double) As Double
            Dim r As RectangleF = Area.PlotRectangle(), min, max As Double
            Range(min, max)
            If Horizontal Then Return r.Left + (Value - min) / (max - min) * r.Width
            Return r.Bottom - (Value - min) / (max - min) * r.Height
        End Function

        Public Function PixelPositionToValue(Position As Double) As Double
            Dim r As RectangleF = Area.PlotRectangle(), min, max As Double
            Range(min, max)
            If Horizontal Then Return min + (Position - r.Left) / r.Width * (max - min)
            Return min + (r.Bottom - Position) / r.Height * (max - min)
        End Function
    End Class

    ''' <summary>
    ''' A cursor line across the plot at Position on its axis (CursorX: a vertical line at an X
    ''' value); it is drawn while Position lies within the axis range.
    ''' </summary>
    Public Class Cursor
        Private ReadOnly mAxis As Axis
        Private mPosition As Double = Double.NaN

        Friend Sub New(Axis As Axis)
            mAxis = Axis
        End Sub

        ''' <summary>
        ''' IsUserEnabled and IsUserSelectionEnabled are only stored, since this stub handles no
        ''' mouse input; in the library they let a click move the cursor and a drag select a range.
        ''' </summary>
        Public Property IsUserEnabled As Boolean
        Public Property IsUserSelectionEnabled As Boolean
        Public Property Interval As Double = 1
        Public Property LineColor As Color = Color.Red

        Public Property Position As Double
            Get
                Return mPosition
            End Get
            Set(value As Double)
                mPosition = value
                mAxis.Area.Changed()
            End Set
        End Property

        Public Sub SetCursorPixelPosition(Point As PointF, RoundToBoundary As Boolean)
            Dim v As Double = mAxis.PixelPositionToValue(If(mAxis.Horizontal, Point.X, Point.Y))
            If Interval > 0 Then v = Math.Round(v / Interval) * Interval
            If RoundToBoundary Then
                Dim min, max As Double
                mAxis.Range(min, max)
                v = Math.Max(min, Math.Min(max, v))
            End If
            Position = v
        End Sub
    End Class

    Public Class ChartArea
        Friend Owner As Chart

        Public Sub New()
            AxisX = New Axis(Me, True)
            AxisX2 = New Axis(Me, True)
            AxisY = New Axis(Me, False)
            AxisY2 = New Axis(Me, False)
            CursorX = New Cursor(AxisX)
            CursorY = New Cursor(AxisY)
        End Sub

        Public Property Name As String = ""
        Public ReadOnly Property AxisX As Axis
        Public ReadOnly Property AxisX2 As Axis
        Public ReadOnly Property AxisY As Axis
        Public ReadOnly Property AxisY2 As Axis
        Public ReadOnly Property CursorX As Cursor
        Public ReadOnly Property CursorY As Cursor
        Public Property BorderDashStyle As ChartDashStyle = ChartDashStyle.NotSet
        Public Property Position As New ElementPosition
        Public Property InnerPlotPosition As New ElementPosition
        Public Property IsSameFontSizeForAllAxes As Boolean

        Friend Sub Changed()
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Sub

        ''' <summary>
        ''' The enabled series drawn in this area.
        ''' </summary>
        Friend Function Drawn() As IEnumerable(Of Series)
            If Owner Is Nothing Then Return New Series() {}
            Return Owner.Series.Where(Function(s) s.Enabled AndAlso (s.ChartArea = Name OrElse (s.ChartArea = "" AndAlso Owner.ChartAreas.IndexOf(Me) = 0)))
        End Function

        Friend Function DataPoints() As IEnumerable(Of DataPoint)
            Return Drawn().SelectMany(Function(s) s.Points)
        End Function

        Friend Function PlotRectangle() As RectangleF
            Dim c As Size = If(Owner Is Nothing, New Size(100, 100), Owner.ClientSize)
            Dim area As RectangleF = Position.Place(New RectangleF(0, 0, c.Width, c.Height), New RectangleF(3, 3, 94, 94))
            Return InnerPlotPosition.Place(area, New RectangleF(8, 3, 90, 88))
        End Function
    End Class

    Public Class DataPoint
        Public Sub New(XValue As Double, YValue As Double)
            Me.XValue = XValue
            YValues = New Double() {YValue}
        End Sub

        Public Property XValue As Double
        Public Property YValues As Double()
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)
        Private ReadOnly mSeries As Series

        Friend Sub New(Series As Series)
            mSeries = Series
        End Sub

        Public Function AddXY(XValue As Object, ParamArray YValue As Object()) As Integer
            ' Only the first Y value is kept and X must convert to Double, unlike the library,
            ' whose AddXY stores every Y value it is given.
            Add(New DataPoint(Convert.ToDouble(XValue), Convert.ToDouble(YValue(0))))
            Return Count - 1
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As DataPoint)
            MyBase.InsertItem(index, item)
            mSeries.Changed()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            mSeries.Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            mSeries.Changed()
        End Sub
    End Class

    Public Class Series
        Friend Owner As Chart
        Private mEnabled As Boolean = True

        Public Sub New()
            Points = New DataPointCollection(Me)
        End Sub

        Public Property Name As String = ""
        Public Property ChartArea As String = ""
        ''' <summary>
        ''' Line is the default here, unlike the library's Column. This stub draws every series as a
        ''' line and never reads ChartType, MarkerBorderWidth, XValueType, YValueType or LegendText.
        ''' </summary>
        Public Property ChartType As SeriesChartType = SeriesChartType.Line
        Public Property MarkerBorderWidth As Integer = 1
        Public Property XValueType As ChartValueType
        Public Property YValueType As ChartValueType
        Public Property LegendText As String = ""
        Public Property Color As Color = Color.Empty
        Public Property BorderWidth As Integer = 1
        Public ReadOnly Property Points As DataPointCollection

        Public Property Enabled As Boolean
            Get
                Return mEnabled
            End Get
            Set(value As Boolean)
                mEnabled = value
                Changed()
            End Set
        End Property

        Friend Sub Changed()
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Sub
    End Class

    Public Class ChartAreaCollection
        Inherits Collection(Of ChartArea)
        Private ReadOnly mChart As Chart

        Friend Sub New(Chart As Chart)
            mChart = Chart
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As ChartArea)
            item.Owner = mChart
            MyBase.InsertItem(index, item)
            mChart.Invalidate()
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits Collection(Of Series)
        Private ReadOnly mChart As Chart

        Friend Sub New(Chart As Chart)
            mChart = Chart
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Series)
            item.Owner = mChart
            MyBase.InsertItem(index, item)
            mChart.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each s As Series In Me
                s.Owner = Nothing
            Next
            MyBase.ClearItems()
            mChart.Invalidate()
        End Sub
    End Class

    Public Class HitTestResult
        Public Property ChartElementType As ChartElementType = ChartElementType.Nothing
        Public Property Series As Series
        Public Property [Object] As Object
    End Class

    ''' <summary>
    ''' Line charts: per chart area a plot with grid, axis labels, the enabled series as lines and
    ''' the cursor lines.
    ''' </summary>
    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Public Sub New()
            ChartAreas = New ChartAreaCollection(Me)
            Series = New SeriesCollection(Me)
            BackColor = Color.White
            DoubleBuffered = True
            ResizeRedraw = True
        End Sub

        Public ReadOnly Property ChartAreas As ChartAreaCollection
        Public ReadOnly Property Series As SeriesCollection
        Public Property IsSoftShadows As Boolean
        ''' <summary>
        ''' Palette defaults to None here, unlike the library's BrightPastel. A series left with an
        ''' empty Color is drawn black rather than given a palette colour, and IsSoftShadows is
        ''' never read.
        ''' </summary>
        Public Property Palette As ChartColorPalette = ChartColorPalette.None

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' With the None palette each series keeps the colour it was given.
        ''' </summary>
        Public Sub ApplyPaletteColors()
        End Sub

        ''' <summary>
        ''' The data point whose stretch of line (half the segment on each side) passes within a few
        ''' pixels of (X, Y), the top series first; else the plotting area there; else Nothing.
        ''' </summary>
        Public Function HitTest(X As Integer, Y As Integer) As HitTestResult
            ' Only PlottingArea, DataPoint or Nothing is reported, unlike the library, which also
            ' reports axes, labels, gridlines, titles and legends.
            Dim result As New HitTestResult
            For Each area As ChartArea In ChartAreas
                Dim r As RectangleF = area.PlotRectangle()
                If Not r.Contains(X, Y) Then Continue For
                result.ChartElementType = ChartElementType.PlottingArea
                For Each s As Series In area.Drawn().Reverse()
                    Dim near As Double = Math.Max(3, s.BorderWidth)
                    Dim pts As List(Of PointF) = s.Points.Select(Function(p) Pixel(area, p)).ToList()
                    For i As Integer = 0 To pts.Count - 1
                        ' the segment from point i to the next (the point itself for the last)
                        Dim j As Integer = Math.Min(i + 1, pts.Count - 1), t As Double
                        If SegmentDistance(pts(i), pts(j), X, Y, t) <= near Then
                            If t >= 0.5 Then i = j
                            result.ChartElementType = ChartElementType.DataPoint
                            result.Series = s
                            result.Object = s.Points(i)
                            Return result
                        End If
                    Next
                Next
                Return result
            Next
            Return result
        End Function

        Private Shared Function Pixel(Area As ChartArea, P As DataPoint) As PointF
            Return New PointF(CSng(Area.AxisX.ValueToPixelPosition(P.XValue)), CSng(Area.AxisY.ValueToPixelPosition(P.YValues(0))))
        End Function

        Private Shared Function SegmentDistance(A As PointF, B As PointF, X As Double, Y As Double, ByRef t As Double) As Double
            Dim dx As Double = B.X - A.X, dy As Double = B.Y - A.Y
            t = If(dx = 0 AndAlso dy = 0, 0, ((X - A.X) * dx + (Y - A.Y) * dy) / (dx * dx + dy * dy))
            t = Math.Max(0, Math.Min(1, t))
            Return Math.Sqrt((A.X + t * dx - X) ^ 2 + (A.Y + t * dy - Y) ^ 2)
        End Function

        ''' <summary>
        ''' The grid and label values of an axis: the multiples of its interval within its range.
        ''' </summary>
        Private Shared Function Ticks(A As Axis) As List(Of Double)
            Dim min, max As Double, list As New List(Of Double)
            A.Range(min, max)
            Dim stepV As Double = If(A.Interval > 0, A.Interval, (max - min) / 5)
            If (max - min) / stepV > 500 Then Return list
            For v As Double = Math.Ceiling(min / stepV - 0.000001) * stepV To max + stepV * 0.000001 Step stepV
                list.Add(v)
            Next
            Return list
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            For Each area As ChartArea In ChartAreas
                Dim r As RectangleF = area.PlotRectangle()
                If r.Width < 2 OrElse r.Height < 2 Then Continue For
                Dim minX, maxX, minY, maxY As Double
                area.AxisX.Range(minX, maxX)
                area.AxisY.Range(minY, maxY)
                For Each a As Axis In {area.AxisX, area.AxisY}
                    Using pen As New Pen(a.MajorGrid.LineColor) With {.DashStyle = If(a.MajorGrid.LineDashStyle = ChartDashStyle.Dot, DashStyle.Dot, DashStyle.Solid)}, brush As New SolidBrush(ForeColor)
                        For Each v As Double In Ticks(a)
                            Dim px As Single = CSng(a.ValueToPixelPosition(v))
                            Dim text As String = v.ToString(a.LabelStyle.Format)
                            Dim sz As SizeF = g.MeasureString(text, a.LabelStyle.Font)
                            If a.Horizontal Then
                                g.DrawLine(pen, px, r.Top, px, r.Bottom)
                                g.DrawString(text, a.LabelStyle.Font, brush, px - sz.Width / 2, r.Bottom + 2)
                            Else
                                g.DrawLine(pen, r.Left, px, r.Right, px)
                                g.DrawString(text, a.LabelStyle.Font, brush, r.Left - sz.Width - 2, px - sz.Height / 2)
                            End If
                        Next
                    End Using
                Next
                g.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height)
                Dim clip As Region = g.Clip
                g.SetClip(r)
                g.SmoothingMode = SmoothingMode.AntiAlias
                For Each s As Series In area.Drawn()
                    If s.Points.Count < 2 Then Continue For
                    Using pen As New Pen(If(s.Color.IsEmpty, Color.Black, s.Color), s.BorderWidth)
                        g.DrawLines(pen, s.Points.Select(Function(p) Pixel(area, p)).ToArray())
                    End Using
                Next
                g.SmoothingMode = SmoothingMode.Default
                If area.CursorX.Position >= minX AndAlso area.CursorX.Position <= maxX Then
                    Using pen As New Pen(area.CursorX.LineColor)
                        Dim px As Single = CSng(area.AxisX.ValueToPixelPosition(area.CursorX.Position))
                        g.DrawLine(pen, px, r.Top, px, r.Bottom)
                    End Using
                End If
                If area.CursorY.Position >= minY AndAlso area.CursorY.Position <= maxY Then
                    Using pen As New Pen(area.CursorY.LineColor)
                        Dim py As Single = CSng(area.AxisY.ValueToPixelPosition(area.CursorY.Position))
                        g.DrawLine(pen, r.Left, py, r.Right, py)
                    End Using
                End If
                g.Clip = clip
            Next
        End Sub
    End Class

End Namespace
