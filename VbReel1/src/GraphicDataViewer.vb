' A WinForms dialog that plots up to eight dataset tracks on one line chart, each rescaled to
' 0–100 % of its own min–max range so all tracks share the same Y axis. Samples reach the chart in
' three ways. In live mode, a timer drains them from ZalvoviaLib. In history mode, pages are read
' from the trace file through the scroll bar. An import parses a semicolon CSV into a temporary
' header and binary trace and then replays it. SetupGraphDataSet must run before any plotting
' handler, because it creates the series, the per-track scale factors and mTracksNum that every
' loop relies on. readXmlParameter or an import supplies updatePeriodDO, the milliseconds per
' sample used for every samples-to-seconds conversion. Starting live acquisition locks main-window
' controls, and stopping or closing the dialog gives them back.
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO
Imports System.IO.Compression
Imports System.Xml

''' <summary>
''' Plots up to MAX_TRACKS_NUM dataset tracks as percentage curves. In live mode Timer1 pulls
''' samples from ZalvoviaLib; in history mode HScrollBar1 pages through the trace file. Series i, track
''' button i and swatch mLineArray(i) always describe the same track.
''' </summary>
Public Class GraphicDataViewer

    ''' <summary>
    ''' Sizes the button, swatch, factor and offset arrays, so the dataset may supply at most this
    ''' many tracks; SetupGraphDataSet indexes these arrays directly by track number.
    ''' </summary>
    Private Const MAX_TRACKS_NUM As Integer = 8
  ''' <summary>
  ''' Int32.MaxValue held as Long; it caps the import loop in ReadTrackFile and is the modulus that
  ''' wraps the imported sample counter.
  ''' </summary>
  Private Const MAX_SAMPLES As Long = 2147483647

  Private mTotalFileTime As String

    ''' <summary>
    ''' Flipped by ButtonStartStop_Click; True while live acquisition runs and the Start button
    ''' reads "Stop".
    ''' </summary>
    Private mRunGraph As Boolean
    ''' <summary>
    ''' Track list from DatasetGetTrackList, passed to ZALVOVIA_ReadDataSet when live acquisition
    ''' starts.
    ''' </summary>
    Private mTrackList As String
    ''' <summary>
    ''' Number of series actually created; every per-track loop runs 0 to mTracksNum - 1, so series
    ''' index, button index and swatch index stay aligned.
    ''' </summary>
    Private mTracksNum As Integer
    ''' <summary>
    ''' Time in seconds of the newest live or replayed sample; zero means no real sample yet, which
    ''' is the signal to remove the phantom points.
    ''' </summary>
    Private mTimeTick As Single


    ''' <summary>
    ''' Seconds per X division, indexed by mScaleIndexX in 0..8; index 2 (1 s) is the starting
    ''' value.
    ''' </summary>
    Private mIntervalTab As Single() = {0.1F, 0.5F, 1.0F, 2.0F, 5.0F, 10.0F, 20.0F, 50.0F, 100.0F}
    Private mSecsPerDivX As Single
    ''' <summary>
    ''' Width in whole seconds of the visible X window, e.g. 11 divisions at 1 s gives 11;
    ''' multiplied by 1000 / updatePeriodDO it becomes samples per page.
    ''' </summary>
    Private mSecsPerPageX As Integer

    Private mScaleIndexX As Integer = 0
    ''' <summary>
    ''' Index 0..14 into mScaleTextY; 7 is the unscaled "x 1" that SetupGraphDataSet selects, and
    ''' each step doubles or halves the Y range.
    ''' </summary>
    Private mScaleIndexY As Single = 0
    Public mScaleTextY As String() = {"/ 128", "/ 64", "/ 32", "/ 16", "/ 8", "/ 4", "/ 2", "x 1", "x 2", "x 4", "x 8", "x 16", "x 32", "x 64", "x 128"}
    ''' <summary>
    ''' One color per track position; after ApplyPaletteColors the series colors are copied onto the
    ''' swatch labels.
    ''' </summary>
    Private mLineArrayColor As Color() = {Color.Black, Color.Red, Color.Orange, Color.Green, Color.LightGreen, Color.LightBlue, Color.Blue, Color.Violet}

    Private mMaxX As Single
    Private mMinX As Single
    Private mMaxY As Single
    Private mMinY As Single
    Private mInterval As Single

    ''' <summary>
    ''' Number of X divisions in one window, so window width = 11 × mSecsPerDivX; import replay also
    ''' waits this many seconds before it starts scrolling.
    ''' </summary>
    Dim MAX_SECONDS_PER_WINDOW As Integer = 11
    ''' <summary>
    ''' Filled in Load; button i toggles series i through its Tag.
    ''' </summary>
    Private mButtonArray As CheckBox() = New CheckBox(MAX_TRACKS_NUM - 1) {}
    Private mLineArray As System.Windows.Forms.Label() = New System.Windows.Forms.Label(MAX_TRACKS_NUM - 1) {}

    ''' <summary>
    ''' Together with mPercOffs, maps a raw value v to (v - MinVal) × 100 / (MaxVal - MinVal);
    ''' Chart1_MouseMove applies the inverse to show raw values.
    ''' </summary>
    Private mPercFactor As Single() = New Single(MAX_TRACKS_NUM - 1) {}
    Private mPercOffs As Single() = New Single(MAX_TRACKS_NUM - 1) {}
  ''' <summary>
  ''' Device parameter id from deviceconfig.xml; must be nonzero for live start and is handed to
  ''' ZALVOVIA_ReadDataSet.
  ''' </summary>
  Dim cycleStampIndernalId As UInt32
  ''' <summary>
  ''' Milliseconds per sample; stays 0 until readXmlParameter or an import sets it, and the start
  ''' and history paths check it before dividing by it.
  ''' </summary>
  Dim updatePeriodDO As UInt32 = 0

  ''' <summary>
  ''' Filled by ReadTrackFile with the imported sample period and the count of imported samples.
  ''' </summary>
  Private CsvImportData As T_CSV_IMPORT_DATA

  Public Sub New()
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        ' Aggiungere il codice di inizializzazione dopo la chiamata InitializeComponent().

    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

  ''' <summary>
  ''' Builds the eight track buttons first, then loads the dataset and device parameters; the Start
  ''' button state at the end depends on values that readXmlParameter sets.
  ''' </summary>
  Private Sub GraphicDataViewer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Const BUTTON_HEIGHT As Integer = 26
    Const BUTTON_ADV As Integer = BUTTON_HEIGHT + 8

    Dim Index As Integer

    Me.Text = IniVar.ApplicationInfo.ProductName
    Me.Icon = IniVar.ResourcesInfo.Icon

    ' Setting SelectedIndex raises ComboMode_SelectedIndexChanged here, before any series exist,
    ' so that handler runs with mTracksNum = 0 and only selects data source 0.
    With ComboMode
      .Items.Add("Live")
      .Items.Add("History")
      .SelectedIndex = 0
    End With

    Dim newButton As CheckBox
    Dim newLabel As Label
    Dim buttonSize As Drawing.Size = New System.Drawing.Size(110, BUTTON_HEIGHT)
    Dim squareSize As Drawing.Size = New System.Drawing.Size(10, 10)

    ' Buttons sit at the right edge, 110 px wide with a 28 px margin, and each swatch sits 14 px
    ' to their left; Anchor Right keeps them there when the form resizes.
    Dim StartX As Integer = Me.Width - 110 - 28
    Dim StartY As Integer = Chart1.Top

    ' All eight button/swatch pairs are created up front, BUTTON_ADV = 34 px apart starting at the
    ' chart top; SetupGraphDataSet later shows only the first mTracksNum of them.
    For Index = 0 To MAX_TRACKS_NUM - 1
      newButton = New CheckBox()
      newLabel = New Label()

      newButton.Name = "chkCH" & Index
      newButton.Text = "Track " & Index
      newButton.Location = New System.Drawing.Point(StartX, StartY)
      newButton.Size = buttonSize
      newButton.TextAlign = ContentAlignment.MiddleCenter
      newButton.Appearance = Appearance.Button
      newButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
      ' OnChanClick converts this string tag back into the series index.
      newButton.Tag = CStr(Index)

      newLabel.Name = "lblCH" & Index
      newLabel.Text = ""
      newLabel.Location = New Point(StartX - 14, StartY + 6)
      newLabel.Size = squareSize
      newLabel.BackColor = Color.Black
      newLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
      newLabel.AutoSize = False

      Me.Controls.Add(newButton)
      Me.Controls.Add(newLabel)

      mButtonArray(Index) = newButton
      mLineArray(Index) = newLabel
      AddHandler newButton.Click, AddressOf OnChanClick
      StartY += BUTTON_ADV
    Next

    'Workaround Time Label Location
    LblSec.Left = Me.Width - 160 - 40
    LblSec.Top = Me.Height - 113 - 16 + 40
    ' Mono scales the controls to its font after Resize sized the chart, which then covers the track
    ' buttons: size it again
    GraphicDataViewer_Resize(Me, EventArgs.Empty)


    ' These Y values and scale indexes are overwritten by SetupGraphDataSet whenever a dataset
    ' loads.
    mMinY = -200
    mMaxY = 200

    mScaleIndexX = 2
    mSecsPerDivX = 1
    mScaleIndexY = 1
    mTimeTick = 0
    mTracksNum = 0

    ' A nonzero result means a dataset was loaded; current.dds is copied into TempDir before the
    ' series are built from it.
    If (DataSetLoadFromFile() <> 0) Then
      System.IO.File.Copy(IniVar.mIniVar.UserConfigDir & "\" & IniVar.mIniVar.DeviceName & "\current.dds", IniVar.mIniVar.TempDir & "\current.dds", True)
      SetupGraphDataSet()
    End If
    ' Must run before the Start button state is computed below, because it fills updatePeriodDO
    ' and cycleStampIndernalId.
    readXmlParameter()
    mRunGraph = False
    ButtonStartStop.Text = "Start"
    Timer1.Enabled = False

    ' Live start needs a responding, known device and both device parameters nonzero.
    ButtonStartStop.Enabled = (IniVar.mIniVar.Alive And Not IniVar.mIniVar.UnknownDevice And updatePeriodDO <> 0 And cycleStampIndernalId <> 0)
    ButtonExport.Enabled = (IniVar.mIniVar.Alive And Not IniVar.mIniVar.UnknownDevice)

  End Sub

  Private Sub GraphicDataViewer_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
    ' The timer stops before the transfer is aborted, so no tick asks for samples afterward.
    Timer1.Enabled = False
    ZalvoviaLib.ZALVOVIA_AbortFileTransfer()
  End Sub

  ''' <summary>
  ''' Gives back the main-window buttons and menu items locked while the graph ran; the supervision
  ''' controls come back only when supervision restarts.
  ''' </summary>
  Private Sub GraphicDataViewer_Closed(sender As Object, e As EventArgs) Handles Me.Closed
    My.Forms.Form1.ButtonBar1.Enabled = True
    My.Forms.Form1.ReadDataMenuItem3.Enabled = True
    My.Forms.Form1.ButtonBar2.Enabled = True
    My.Forms.Form1.WriteDataMenuItem8.Enabled = True
    ' The track file is deleted on every close, whether or not a run took place.
    ZalvoviaLib.ZALVOVIA_DeleteTrackFile()
    If (DeviceXml.StartSupervisionData()) Then
      My.Forms.Form1.ButtonBar3.Enabled = True
      My.Forms.Form1.SupervisorToolStripMenuItem.Enabled = True
    End If

  End Sub


    ''' <summary>
    ''' Drains every sample ZalvoviaLib has ready on each 50 ms tick, so no backlog builds up between
    ''' ticks. Each sample advances time by updatePeriodDO ms, e.g. 100 ms gives 10 samples per
    ''' second.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        ' Eight slots, one per possible track; ZALVOVIA_GetDataSet fills them starting at
        ' DataSet(0).
        Dim DataSet(7) As Single
        Dim index As Integer
        Dim ScrollWindow As Boolean = False
        Dim TimeStep As UInt32

        TimeStep = updatePeriodDO
        ' Keeps reading while the call returns 1, so every waiting sample is plotted in this tick.
        While ZalvoviaLib.ZALVOVIA_GetDataSet(DataSet(0)) = 1

            ' On the first real sample, the (0,0) points from AddPhantomPoints are removed so the
            ' curves begin at real data.
            If mTimeTick = 0 Then RemovePhantomPoints()
            mTimeTick += TimeStep / 1000


            For index = 0 To mTracksNum - 1
                Dim ser As Series = Chart1.Series(index)
                ' Trimming and scrolling only begin once about one second of data exists and every
                ' series holds points, e.g. after roughly ten samples at 100 ms.
                If mTimeTick >= 1 Then
                    ' A point past the right edge in any series flags a scroll. Only one point per
                    ' series is dropped from the left per sample, which matches the one-step shift
                    ' below.
                    If ser.Points(ser.Points.Count - 1).XValue > Chart1.ChartAreas(0).AxisX.Maximum Then
                        ScrollWindow = True
                    End If
                    If ser.Points(0).XValue < Chart1.ChartAreas(0).AxisX.Minimum Then
                        ser.Points.RemoveAt(0)
                    End If
                End If
                ' Example: MinVal 0, MaxVal 500 and raw 250 give factor 0.2 and offset 0, so y =
                ' 50 %.
                ser.Points.AddXY(mTimeTick, DataSet(index) * mPercFactor(index) - mPercOffs(index))
            Next

            ' Moves both edges by one sample period, e.g. 0.1 s at 100 ms, so the window keeps its
            ' width and follows the newest sample.
            If ScrollWindow Then
                With Chart1.ChartAreas(0).AxisX
                    .Minimum += TimeStep / 1000
                    .Maximum += TimeStep / 1000
                End With
                ScrollWindow = False
            End If
        End While
    End Sub

    ''' <summary>
    ''' Toggles live acquisition. Starting suspends supervision data, requests the dataset stream
    ''' and enables the timer; while it runs, the dialog's mode, dataset, import, export and clear
    ''' controls and the main window's read/write controls stay disabled. Stopping aborts the
    ''' transfer, restarts supervision and restores all of them.
    ''' </summary>
    Private Sub ButtonStartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStartStop.Click
        mRunGraph = Not mRunGraph

        If mRunGraph Then

            ButtonStartStop.Text = "Stop"

            DeviceXml.SuspendSupervisionData()

            My.Forms.Form1.ButtonBar3.Enabled = False
            My.Forms.Form1.SupervisorToolStripMenuItem.Enabled = False

            ' The stream for mTrackList is requested before Timer1 is enabled, so the first tick
            ' already finds data being produced.
            ZalvoviaLib.ZALVOVIA_ReadDataSet(mTrackList, cycleStampIndernalId)
            ComboMode.Enabled = False
            ButtonDataSet.Enabled = False
            ButtonExport.Enabled = False
            ButtonImport.Enabled = False
            ButtonClear.Enabled = False
            Timer1.Enabled = True

            My.Forms.Form1.ButtonBar1.Enabled = False
            My.Forms.Form1.ReadDataMenuItem3.Enabled = False
            My.Forms.Form1.ButtonBar2.Enabled = False
            My.Forms.Form1.WriteDataMenuItem8.Enabled = False

        Else
            ButtonStartStop.Text = "Start"
            ZalvoviaLib.ZALVOVIA_AbortFileTransfer()

            ' Supervision controls come back only if supervision actually restarts.
            If (DeviceXml.StartSupervisionData()) Then
                My.Forms.Form1.ButtonBar3.Enabled = True
                My.Forms.Form1.SupervisorToolStripMenuItem.Enabled = True
            End If


            ComboMode.Enabled = True
            ButtonDataSet.Enabled = True
            ButtonExport.Enabled = True
            ButtonImport.Enabled = True
            ButtonClear.Enabled = True

            Timer1.Enabled = False
            My.Forms.Form1.ButtonBar1.Enabled = True
            My.Forms.Form1.ReadDataMenuItem3.Enabled = True
            My.Forms.Form1.ButtonBar2.Enabled = True
            My.Forms.Form1.WriteDataMenuItem8.Enabled = True

        End If

    End Sub


    ''' <summary>
    ''' The dialog edits the dataset; on OK the series are rebuilt from scratch, which discards all
    ''' plotted points.
    ''' </summary>
    Private Sub ButtonDataSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDataSet.Click
        Dim DataSetupDlg = New GraphDataSetupDialog()

        DataSetupDlg.ShowDialog()
        If DataSetupDlg.DialogResult = DialogResult.OK Then
            SetupGraphDataSet()
        End If
    End Sub

    ''' <summary>
    ''' Shifts the Y window by one twelfth of its span, upward for d &gt;= 0; e.g. -10..110 has span
    ''' 120, so dm = 10 and the window becomes 0..120. BtnDn passes 1 and BtnUp passes -1.
    ''' </summary>
    Private Sub SetPosY(ByVal d As Integer)
    Dim dm As Single = (mMaxY - mMinY) / 12

        If d < 0 Then
            dm = -dm
        End If
        mMinY += dm
        mMaxY += dm

        With Chart1.ChartAreas(0).AxisY
            .Minimum = mMinY
            .Maximum = mMaxY
        End With

    End Sub

    ''' <summary>
    ''' Doubles or halves the Y range and grid interval together, within index 0..14; at either
    ''' limit nothing changes. Example: at index 7 with -10..110 and interval 10, d = 1 gives index
    ''' 8, -20..220, interval 20 and the label "x 2".
    ''' </summary>
    Private Sub SetScaleY(ByVal d As Integer)
        Dim OK As Boolean = False

        If d < 0 Then
            If mScaleIndexY > 0 Then
                mScaleIndexY -= 1
                mInterval /= 2
                ' Min and max are scaled about zero, not about the window centre.
                mMinY /= 2
                mMaxY /= 2
                OK = True
            End If
        Else
            If mScaleIndexY < 14 Then
                mScaleIndexY += 1
                mInterval *= 2
                mMinY *= 2
                mMaxY *= 2
                OK = True
            End If
        End If

        If OK Then


            With Chart1.ChartAreas(0).AxisY
                .Minimum = mMinY
                .Maximum = mMaxY
                .Interval = mInterval
            End With

            LabelScaleY.Text = mScaleTextY(mScaleIndexY)
        End If
    End Sub

    ''' <summary>
    ''' Steps through mIntervalTab within 0..8. Widening (d &gt; 0) keeps the left edge and extends
    ''' the window to 11 divisions. Narrowing anchors the right edge at the last point of series 0
    ''' so the newest data stays in view, which requires series 0 to hold at least one point.
    ''' Example: index 2 to 3 changes 1 s to 2 s per division, and a window starting at 0 becomes
    ''' 0..22 s.
    ''' </summary>
    Private Sub SetScaleX(ByVal d As Integer)
        Dim OK As Boolean = False

        If d < 0 Then
            If mScaleIndexX > 0 Then
                mScaleIndexX -= 1
                OK = True
            End If
        Else
            If mScaleIndexX < 8 Then
                mScaleIndexX += 1
                OK = True
            End If
        End If

        If OK Then
      Dim Series As Series

            mSecsPerDivX = mIntervalTab(mScaleIndexX)
            With Chart1.ChartAreas(0).AxisX
                .Interval = mSecsPerDivX
                If (d > 0) Then
                    .Maximum = .Minimum + (MAX_SECONDS_PER_WINDOW * mSecsPerDivX)
                Else
                    Series = Chart1.Series(0)
                    .Maximum = Series.Points(Series.Points.Count - 1).XValue
                    .Minimum = Series.Points(Series.Points.Count - 1).XValue - (MAX_SECONDS_PER_WINDOW * mSecsPerDivX)
                End If
            ' Stored as Integer, so a 1.1 s window at 0.1 s per division is kept as 1.
            mSecsPerPageX = .Maximum - .Minimum
            End With

            LabelScaleX.Text = mSecsPerDivX & " [s] per Div"

            ' In history mode the page size in samples changes with the window, so the page count
            ' and scroll bar are recomputed and the current page is redrawn.
            If (ComboMode.SelectedIndex = 1 And updatePeriodDO <> 0) Then
                Dim PageNum As Long

                ' Called with -1, the samples per window (e.g. 11 s at 100 ms gives 110) and the
                ' track count; the returned value becomes the scroll bar maximum.
                PageNum = ZalvoviaLib.ZALVOVIA_SetDataFilePage(-1, mSecsPerPageX * (1000 / updatePeriodDO), mTracksNum)
                With HScrollBar1
                    ' LargeChange is one window of samples and SmallChange one second, e.g. 110
                    ' and 10 at 100 ms.
                    .LargeChange = mSecsPerPageX * 1000 / updatePeriodDO
                    .SmallChange = 1000 / updatePeriodDO
                    .Maximum = PageNum
                End With
                HScrollBar1_Scroll(Nothing, Nothing)
            End If
        End If

    End Sub

    Private Sub BtnDn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDn.Click
        SetPosY(1)
    End Sub

    Private Sub BtnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUp.Click
        SetPosY(-1)
    End Sub

    Private Sub BtnSyDn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSyDn.Click
        SetScaleY(-1)
    End Sub


    Private Sub BtnSyUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSyUp.Click
        SetScaleY(1)
    End Sub

    Private Sub BtnSxDn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSxDn.Click
        SetScaleX(-1)
    End Sub

    Private Sub BtnSxUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSxUp.Click
        SetScaleX(1)
    End Sub

    ''' <summary>
    ''' Shows or hides the series named by the button's Tag. The loop stops at the first enabled
    ''' series, so chk ends at 0 or 1. If it is 0, the user has just unchecked the last visible
    ''' track, and that button is checked again so at least one track stays visible.
    ''' </summary>
    Private Sub OnChanClick(ByVal sender As Object, ByVal eventArgs As EventArgs)
    Dim cb = DirectCast(sender, System.Windows.Forms.CheckBox)
    Dim ind As Integer = cb.Tag
    Dim i As Integer


        Chart1.Series(ind).Enabled = cb.Checked

        Dim chk As Integer = 0
        For i = 0 To mTracksNum - 1
            If (Chart1.Series(i).Enabled = True) Then
                chk += 1
        Exit For
            End If
        Next

        If (chk = 0) Then
            cb.Checked = True
            Chart1.Series(ind).Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' The chart leaves 160 px at the right for the track buttons and 129 px vertically for the
    ''' controls; the time label follows the lower right corner.
    ''' </summary>
    Private Sub GraphicDataViewer_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Dim ChartWidth As Integer = Me.Width - 160
        Dim ChartHeigth As Integer = Me.Height - 113 - 16

        Chart1.Size = New Drawing.Size(ChartWidth, ChartHeigth)
        HScrollBar1.Size = New Drawing.Size(Me.Width - 160, HScrollBar1.Height)

        'Workaround Time Label Location
        LblSec.Left = Me.Width - 160 - 40
        LblSec.Top = Me.Height - 113 - 16 + 40

    End Sub

    ''' <summary>
    ''' Rebuilds everything from the current dataset: series, cursor list, button captions, axes and
    ''' scale indexes, discarding old points with scm.Clear. Series are named "S1".."Sn", one-based,
    ''' matching the ComboCursor positions, where item 0 is "Cursor Off"; Chart1_MouseMove relies on
    ''' that pairing.
    ''' </summary>
    Private Sub SetupGraphDataSet()
        Dim track As TRACK_DESCR
        Dim series As Series
        Dim Index As Integer
        Dim scm As SeriesCollection

        mTrackList = DatasetGetTrackList()

        mTracksNum = 0
        mTimeTick = 0
        ComboCursor.Items.Clear()
        ComboCursor.Items.Add("Cursor Off")


        mScaleIndexX = 2
        mSecsPerDivX = 1

        mScaleIndexY = 7
        mMinY = -200
        mMaxY = 200
        mInterval = 10

        scm = Chart1.Series

        scm.Clear()
        Index = 0

        ' DataSetGetTrack returns False after the last track; Index and mTracksNum advance
        ' together.
        While DataSetGetTrack(Index, track)
            'Adjusting the Y-Axis values range in accordance with the dataset
            If (track.MinVal < mMinY) Then
                mMinY = track.MinVal
            End If

            If (track.MaxVal > mMaxY) Then
                mMaxY = track.MaxVal
            End If

            'calculating the Y-value of each track ensures by a "x / %" function, to be easy
            'viewed alltogether in the same Y-Axis range [0%-100%]
            mPercFactor(Index) = 100.0 / (track.MaxVal - track.MinVal)
            ' Example: MinVal -100 and MaxVal 100 give factor 0.5 and offset -50, so raw 0 maps to
            ' 0 - (-50) = 50 %.
            mPercOffs(Index) = track.MinVal * mPercFactor(Index)

            series = New Series
            series.Name = "S" + CStr(Index + 1)
            series.ChartArea = Chart1.ChartAreas(0).Name
            series.ChartType = SeriesChartType.Line
            series.LegendText = track.Name
            series.XValueType = ChartValueType.[Single]
            series.YValueType = ChartValueType.[Single]
            series.Color = mLineArrayColor(Index)
            series.BorderWidth = 2
            scm.Add(series)

            ComboCursor.Items.Add(track.Name)

            ' mTracksNum equals Index here, so button, swatch and series positions coincide.
            With mButtonArray(mTracksNum)
                .Text = track.Name
                .Visible = True
                .Checked = True
            End With
            mLineArray(Index).Visible = True
            Index += 1

            mTracksNum += 1
        End While

        ' Slots beyond the dataset's track count are hidden, so stale buttons from a larger
        ' earlier dataset do not stay on screen.
        For Index = mTracksNum To MAX_TRACKS_NUM - 1
            mButtonArray(Index).Visible = False
            mLineArray(Index).Visible = False
        Next



        ' The X window starts at 0 s and spans 11 divisions of 1 s; values are labelled with one
        ' decimal.
        With Chart1.ChartAreas(0).AxisX
            .Interval = 1
            .Minimum = 0
            .Maximum = MAX_SECONDS_PER_WINDOW * mSecsPerDivX
            .LabelStyle.Format = "0.0"

            mSecsPerPageX = .Maximum - .Minimum
        End With

        LabelScaleX.Text = mSecsPerDivX & " [s] per Div"

        'Stretch to the minimum
        mMinY = -10
        mMaxY = 100 + 10

        With Chart1.ChartAreas(0).AxisY
            .LabelStyle.Format = "0.00"
            .Minimum = mMinY
            .Maximum = mMaxY
            .IntervalAutoMode = DataVisualization.Charting.IntervalAutoMode.FixedCount
            .Interval = mInterval
        End With
        LabelScaleY.Text = mScaleTextY(mScaleIndexY)

    ' ApplyPaletteColors resolves the final series colors before they are copied to the swatches.
    Chart1.ApplyPaletteColors()

    For Index = 0 To mTracksNum - 1
      mLineArray(Index).BackColor = Chart1.Series(Index).Color
    Next

    ' Each empty series gets one point at (0,0); Timer1_Tick and the import replay remove it at
    ' the first real sample.
    AddPhantomPoints()
    ' Selecting item 0 leaves the chart cursor off after a rebuild.
    ComboCursor.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Index 0 is Live and 1 is History. Live clears the chart to an empty window at 0 s and
    ''' selects data source 0. History selects source 1 and loads a page through HScrollBar1_Scroll,
    ''' which needs tracks and a nonzero period. Resetting mTimeTick makes the next live sample
    ''' remove the phantom points again.
    ''' </summary>
    Private Sub ComboMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboMode.SelectedIndexChanged
    Dim index As Integer = ComboMode.SelectedIndex
    Dim visible As Boolean

        visible = (index = 0)
        ButtonStartStop.Enabled = (visible And IniVar.mIniVar.Alive And Not IniVar.mIniVar.UnknownDevice And updatePeriodDO <> 0 And cycleStampIndernalId <> 0)
        ButtonDataSet.Enabled = visible
        ButtonExport.Enabled = (visible And IniVar.mIniVar.Alive And Not IniVar.mIniVar.UnknownDevice)
        ButtonImport.Enabled = visible
        ButtonClear.Enabled = visible
        HScrollBar1.Enabled = Not visible

        mTimeTick = 0

        If (visible) Then
            For index = 0 To mTracksNum - 1
                Chart1.Series(index).Points.Clear()
            Next

            With Chart1.ChartAreas(0).AxisX

                .Minimum = 0
                .Maximum = mSecsPerPageX
            End With

            AddPhantomPoints()
            ZalvoviaLib.ZALVOVIA_SetDataSource(0)
        Else

            Dim PageNum As Long

            If (mTracksNum > 0 And updatePeriodDO <> 0) Then
                ZalvoviaLib.ZALVOVIA_SetDataSource(1)
                ' Same paging setup as in SetScaleX: samples per page from mSecsPerPageX and the
                ' period, and the returned page count becomes the scroll maximum.
                PageNum = ZalvoviaLib.ZALVOVIA_SetDataFilePage(-1, mSecsPerPageX * (1000 / updatePeriodDO), mTracksNum)

                With HScrollBar1
                    .LargeChange = mSecsPerPageX * 1000 / updatePeriodDO
                    .SmallChange = 1000 / updatePeriodDO
                    .Maximum = PageNum
                End With
                HScrollBar1_Scroll(Nothing, Nothing)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The scroll bar Value is the sample index of the window's left edge; e.g. 250 at 100 ms gives
    ''' 25 s and, with an 11 s page, a window of 25..36 s. Samples are read from that position until
    ''' ZALVOVIA_ReadDataFilePage returns 0 or less, each placed one period after the previous.
    ''' SetScaleX and ComboMode_SelectedIndexChanged call this with Nothing arguments.
    ''' </summary>
    Private Sub HScrollBar1_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles HScrollBar1.Scroll
        Dim Index As Integer
        ' Sixteen slots, although at most eight tracks are plotted from them.
        Dim DataSet(15) As Single
        Dim sec As Single
        Dim Ticks As Integer

        ' Maximum holds the page count from ZALVOVIA_SetDataFilePage; zero or less is treated as
        ' no trace file.
        If HScrollBar1.Maximum <= 0 Then
            ServiceFunctions.ErrorBox("Trace File not available")
        Else
            Ticks = HScrollBar1.Value
            sec = Ticks / (1000 / updatePeriodDO)
            With Chart1.ChartAreas(0).AxisX
                .Minimum = sec
                .Maximum = sec + mSecsPerPageX
            End With
            ' Positions reading at sample Ticks; the other two arguments are passed as 0 here.
            ZalvoviaLib.ZALVOVIA_SetDataFilePage(Ticks, 0, 0)
            For Index = 0 To mTracksNum - 1
                Chart1.Series(Index).Points.Clear()

            Next


            While (ZalvoviaLib.ZALVOVIA_ReadDataFilePage(DataSet(0)) > 0)
                For Index = 0 To mTracksNum - 1
                    Chart1.Series(Index).Points.AddXY(sec, DataSet(Index) * mPercFactor(Index) - mPercOffs(Index))
                Next
                sec += updatePeriodDO / 1000

            End While
        End If
    End Sub


    ''' <summary>
    ''' Export goes ahead only when ZALVOVIA_CheckTrackFile accepts the "|"-joined track names of the
    ''' current dataset.
    ''' </summary>
    Private Sub ButtonExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonExport.Click
    Dim TrackNum As Integer = DataloggerDataSet.DataSetGetTrackNum
    Dim TrackFileName As String = ""
    Dim i As Integer

      ' Export requires at least one series and at least one point in series 0.
      If (Chart1.Series.Count = 0 OrElse Chart1.Series(0).Points.Count = 0) Then
            ServiceFunctions.ErrorBox("No data to export")
            Exit Sub
        End If

        Dim track As TRACK_DESCR
        For i = 0 To TrackNum - 1
            DataloggerDataSet.DataSetGetTrack(i, track)
            ' Track names joined with "|", e.g. A, B and C become "A|B|C".
            TrackFileName &= IIf(i > 0, "|", "") & track.Name
        Next
        ' A result of 0 means the track file does not match this dataset; setting TrackNum to 0
        ' routes to the error branch.
        If (ZalvoviaLib.ZALVOVIA_CheckTrackFile(TrackFileName) = 0) Then
            TrackNum = 0

        End If

        If (TrackNum > 0) Then
            Dim SaveFileDialog1 As New SaveFileDialog()

            Dim deviceSwVers As String = ""
            Dim DeviceInfoHeader As String = ""

            SaveFileDialog1.Filter = "Comma-Separated Values|*.csv|All Files|*.*"
            SaveFileDialog1.Title = "Export Track Data..."

            If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                deviceSwVers = CType(IniVar.ApplicationInfo.VersionMajor, String) & "." & CStr(IniVar.ApplicationInfo.VersionMinor) & "." & CStr(IniVar.ApplicationInfo.VersionBuild)
                ' Three fields, each ended by a NUL character: product name,
                ' major.minor.build.revision, and the sample period in ms.
                DeviceInfoHeader = (IniVar.ApplicationInfo.ProductName & Chr(0) & deviceSwVers & "." & CType(IniVar.ApplicationInfo.VersionRevision, String) & Chr(0) & updatePeriodDO & Chr(0))

                ZalvoviaLib.ZALVOVIA_ExportTrackFile(SaveFileDialog1.FileName, DeviceInfoHeader)
                ServiceFunctions.InfoBox2("Track Data exported to file", SaveFileDialog1.FileName)

            End If
        Else
            ServiceFunctions.ErrorBox2("Track data file not found", "or invalid dataset")
        End If

    End Sub

    ''' <summary>
    ''' Parses the CSV with ReadTrackFile into a temporary header and binary trace. The header is
    ''' adopted as the dataset when none exists or the user confirms a different one, and the trace
    ''' is installed as reeldm.dat and replayed into the chart. After a successful parse the
    ''' temporary files are deleted whether or not the user proceeds; on a failed parse
    ''' ReadTrackFile deletes them itself.
    ''' </summary>
    Private Sub ButtonImport_Click(sender As Object, e As EventArgs) Handles ButtonImport.Click

        Dim OpenFileDialog1 As New OpenFileDialog()
        Dim tmpResult As Boolean
        Dim writeDSDDS As Boolean = False

        OpenFileDialog1.Filter = "Comma-Separated Values|*.csv|All Files|*.*"
        OpenFileDialog1.Title = "Import Track Data..."



        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            Dim FileName As String

            FileName = OpenFileDialog1.FileName
            If FileName = "" Then
                Exit Sub
            End If

            Dim CsvImportHeaderFile As String = IniVar.mIniVar.TempDir & "\CSV_import_current.dds"
            Dim CsvImportReeldmFile As String = IniVar.mIniVar.TempDir & "\CSV_import_reeldm.dat"

            tmpResult = ReadTrackFile(FileName, CsvImportHeaderFile, CsvImportReeldmFile)

            If tmpResult = True Then

                Dim OriginalDdsFileName As String = IniVar.mIniVar.UserConfigDir & "\" & IniVar.mIniVar.DeviceName & "\current.dds"
                Dim tempDdsFileName As String = IniVar.mIniVar.TempDir & "\current.dds"
                Dim OriginalReeldmFileName As String = IniVar.mIniVar.TempDir & "\reeldm.dat"

                If System.IO.File.Exists(OriginalDdsFileName) Then

                    ' Any difference anywhere in the text counts as a different dataset.
                    Dim OriginalDdsText As String = System.IO.File.ReadAllText(OriginalDdsFileName)
                    Dim CsvImportHeaderText As String = System.IO.File.ReadAllText(CsvImportHeaderFile)

                    ' The header written by ReadTrackFile holds only the cleaned channel lines, so
                    ' current.dds must match them character for character.
                    If (OriginalDdsText <> CsvImportHeaderText) Then
                        If System.Windows.Forms.MessageBox.Show("A Trace File for a different DataSet was found on disk." + Chr(13) + "If you click Yes, the Trace File will be overwritten." + Chr(13) + "Do you want To proceed ?", "New DataSet", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                            writeDSDDS = True
                        Else
                            ' Declining keeps the current dataset and skips the replay entirely.
                            tmpResult = False
                        End If
                    End If
                Else
                    writeDSDDS = True
                End If

                If tmpResult = True Then

                    If writeDSDDS = True Then

                        ' The imported header overwrites current.dds, the dataset is reloaded and
                        ' the series rebuilt; readXmlParameter then reads the device parameters
                        ' again.
                        System.IO.File.Copy(CsvImportHeaderFile, OriginalDdsFileName, True)
                        If (DataSetLoadFromFile() <> 0) Then
                            System.IO.File.Copy(OriginalDdsFileName, tempDdsFileName, True)
                            SetupGraphDataSet()
                        End If
                        readXmlParameter()
            End If

                    ' The imported trace replaces reeldm.dat in TempDir.
                    System.IO.File.Copy(CsvImportReeldmFile, OriginalReeldmFileName, True)


                    ' The file's period replaces the device's, so the replay time steps and later
                    ' history paging follow the imported file.
                    updatePeriodDO = CsvImportData.updatePeriodDO

                    Dim DataSet(7) As Single
                    Dim index As Integer
                    Dim ScrollWindow As Boolean = False
                    Dim TimeStep As UInt32

                    TimeStep = updatePeriodDO
                    mTimeTick = 0
                    ' The replay starts an empty window at 0 s, also over the samples of a live run
                    For index = 0 To mTracksNum - 1
                        Chart1.Series(index).Points.Clear()
                    Next
                    With Chart1.ChartAreas(0).AxisX
                        .Minimum = 0
                        .Maximum = mSecsPerPageX
                    End With
                    AddPhantomPoints()

                    If System.IO.File.Exists(OriginalReeldmFileName) Then

                        Dim reader As BinaryReader

            ' The binary trace holds mTracksNum Single values per sample, in channel order and
            ' without the index column.
            reader = New BinaryReader(System.IO.File.Open(OriginalReeldmFileName, FileMode.Open))

                        Try
                            ' The loop has no normal exit: it ends when ReadSingle throws at the
                            ' end of the file (or inside a partial sample), and the empty Catch
                            ' absorbs that exception.
                            While True

                                For index = 0 To mTracksNum - 1
                                    DataSet(index) = reader.ReadSingle()
                                Next

                                If mTimeTick = 0 Then
                                    RemovePhantomPoints()
                                End If

                                mTimeTick += TimeStep / 1000


                                For index = 0 To mTracksNum - 1
                                    Dim ser As Series = Chart1.Series(index)
                                    ' Unlike the live path, scrolling begins only after
                                    ' MAX_SECONDS_PER_WINDOW (11 s), when the first window at 1 s
                                    ' per division has filled.
                                    If mTimeTick >= MAX_SECONDS_PER_WINDOW Then
                                        If ser.Points(ser.Points.Count - 1).XValue > Chart1.ChartAreas(0).AxisX.Maximum Then
                                            ScrollWindow = True
                                        End If
                                        If ser.Points(0).XValue < Chart1.ChartAreas(0).AxisX.Minimum Then
                                            ser.Points.RemoveAt(0)
                                        End If
                                    End If
                                    ser.Points.AddXY(mTimeTick, DataSet(index) * mPercFactor(index) - mPercOffs(index))
                                Next

                                If ScrollWindow Then
                                    With Chart1.ChartAreas(0).AxisX
                                        .Minimum += TimeStep / 1000
                                        .Maximum += TimeStep / 1000
                                    End With
                                    ScrollWindow = False
                                End If

                            End While

                        Catch ex As Exception

                        End Try

                        reader.Close()
                    End If

                End If

                If (System.IO.File.Exists(CsvImportHeaderFile)) Then
                    System.IO.File.Delete(CsvImportHeaderFile)
                End If

                If (System.IO.File.Exists(CsvImportReeldmFile)) Then
                    System.IO.File.Delete(CsvImportReeldmFile)
                End If

            End If


        End If

    End Sub

    Private Sub ButtonClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonClear.Click
    ' Does nothing while the dataset has no tracks; otherwise asks first, because the track file
    ' is deleted.
    If DataloggerDataSet.DataSetGetTrackNum = 0 Then Exit Sub

    If (System.Windows.Forms.MessageBox.Show("Clearing graphics will delete track data file." & vbCr & "Do you want to continue?", "Clear", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question)) <> System.Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If

        Dim index As Integer

        ' Reset to 0 so the next live sample removes the phantom points added below.
        mTimeTick = 0

        For index = 0 To mTracksNum - 1
            Chart1.Series(index).Points.Clear()
        Next
        With Chart1.ChartAreas(0).AxisX
            .Minimum = 0
            .Maximum = mSecsPerPageX
        End With

        AddPhantomPoints()

        ZalvoviaLib.ZALVOVIA_DeleteTrackFile()

  End Sub

    ''' <summary>
    ''' Item 0 turns the cursor off; item k follows track k - 1 and takes its swatch color. Interval
    ''' 0 lets the cursors sit at any position instead of snapping to steps.
    ''' </summary>
    Private Sub ComboCursor_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboCursor.SelectedIndexChanged
    Dim cursorSelected As Boolean = ComboCursor.SelectedIndex > 0
    Dim lineIndex As Integer = ComboCursor.SelectedIndex - 1


        With Chart1.ChartAreas(0).CursorX
            .IsUserEnabled = cursorSelected
            .IsUserSelectionEnabled = False
            .Interval = 0

            If cursorSelected Then
                .LineColor = mLineArray(lineIndex).BackColor
            Else
                ' Turning the cursor off places the lines at -1 and -1000000, below the X start of
                ' 0 and far below the Y bounds this form normally sets.
                .Position = -1
            End If

        End With

        With Chart1.ChartAreas(0).CursorY
            .IsUserEnabled = cursorSelected
            .IsUserSelectionEnabled = False
            .Interval = 0

            If cursorSelected Then
                .LineColor = mLineArray(lineIndex).BackColor
            Else
                .Position = -1000000
            End If
        End With

    End Sub

    ''' <summary>
    ''' Moves the crosshair to the mouse over the plot area or a data point. Over a point of the
    ''' selected track's series, it also shows that point's time and raw value.
    ''' </summary>
    Private Sub Chart1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseMove
    Dim mousePoint As Point = New Point(e.X, e.Y)
    Dim area As DataVisualization.Charting.ChartArea

        If ComboCursor.SelectedIndex > 0 Then
        area = Chart1.ChartAreas(0)
        Dim result = Chart1.HitTest(e.X, e.Y)

            If (result.ChartElementType = DataVisualization.Charting.ChartElementType.DataPoint) Or (result.ChartElementType = DataVisualization.Charting.ChartElementType.PlottingArea) Then
                area.CursorX.SetCursorPixelPosition(mousePoint, False)
                area.CursorY.SetCursorPixelPosition(mousePoint, False)
                If (result.ChartElementType = System.Windows.Forms.DataVisualization.Charting.ChartElementType.DataPoint) Then
                    Dim iTrk As Integer = ComboCursor.SelectedIndex
                    ' Series names and ComboCursor positions are both one-based, so item k matches
                    ' series "Sk".
                    If (result.Series.Name = "S" + CStr(iTrk)) Then
                        Dim dpp As DataVisualization.Charting.DataPoint = result.Object
                        Me.LabelX.Text = ServiceFunctions.FormatDoubleS(dpp.XValue, 1)
                        ' Inverts the percent mapping: raw = (y + offset) / factor; e.g. y 50 with
                        ' factor 0.2 and offset 0 gives 250.
                        Me.LabelY.Text = ServiceFunctions.FormatDoubleS((dpp.YValues(0) + mPercOffs(iTrk - 1)) / mPercFactor(iTrk - 1), 1)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Paired with RemovePhantomPoints, which drops point 0 of every series, so that call is only
    ''' made while mTimeTick is 0 and the phantom point is still first.
    ''' </summary>
    Private Sub AddPhantomPoints()
    Dim index As Integer

        For index = 0 To mTracksNum - 1
            Chart1.Series(index).Points.AddXY(0, 0)
        Next
    End Sub

    Private Sub RemovePhantomPoints()
        Dim index As Integer

        For index = 0 To mTracksNum - 1
            Chart1.Series(index).Points.RemoveAt(0)
        Next
    End Sub

#Region "XML parameters"

    ''' <summary>
    ''' Reads the cycleStamp id and the appTaskCycle period from deviceconfig.xml inside the device
    ''' package zip. Both parameters must appear (totParamCount) and give nonzero values
    ''' (gotParamsCount); otherwise Start is disabled with a message. Offline the period is fixed at
    ''' 100 ms; online it is read from the device.
    ''' </summary>
    Private Sub readXmlParameter()

        Dim xtr As XmlTextReader
        Dim param As String
        Dim intParamValue As UInt16
        Dim totParamCount As Int32 = 0
        Dim paramInternalId As UInt16
        Dim readParamsValue As String
        Dim readParamResult As Int32
        Dim gotParamsCount As Integer = 0
        ' Archive path: ConfigDir\DeviceName\DeviceName-PackageVersion.zip.
        Dim deviceConfigFileName As String = IniVar.mIniVar.ConfigDir & "\" & IniVar.mIniVar.DeviceName & "\" & IniVar.mIniVar.DeviceName & "-" & IniVar.mIniVar.PackageVersion & ".zip"
        Dim tempFileName As String = Nothing

        Me.Cursor = Windows.Forms.Cursors.WaitCursor

        Using deviceConfigZipFile = Compression.ZipFile.OpenRead(deviceConfigFileName)

            For Each paramEntry In deviceConfigZipFile.Entries
                ' Matched case-insensitively. An earlier extraction is deleted first because
                ' ExtractToFile without an overwrite flag fails on an existing file. The archive
                ' must contain this entry, since tempFileName stays Nothing otherwise.
                If String.Compare(paramEntry.Name, "deviceconfig.xml", True) = 0 Then
                    tempFileName = System.IO.Path.Combine(IniVar.mIniVar.TempDir & "\Xml\" & IniVar.mIniVar.DeviceName, paramEntry.Name)
                    If (System.IO.File.Exists(tempFileName)) Then
                        System.IO.File.Delete(tempFileName)
                    End If
                    paramEntry.ExtractToFile(tempFileName)
                    Exit For
                End If
            Next

            xtr = New XmlTextReader(tempFileName)
            While xtr.Read
                If (xtr.NodeType = System.Xml.XmlNodeType.Element) Then
                    Select Case xtr.Name
                        Case "DeviceFunctionParameter"
                            param = xtr.GetAttribute("parameter")
                            Select Case param
                                Case "cycleStamp"
                                    totParamCount += 1
                                    MyTryParseUInt16(xtr.GetAttribute("internalId"), cycleStampIndernalId)
                                    ' Counted as obtained only when the parsed id is nonzero.
                                    If (cycleStampIndernalId <> 0) Then
                                        gotParamsCount += 1
                                    End If
                                Case "appTaskCycle"
                                    totParamCount += 1
                                    If (IniVar.mIniVar.OffLine = True) Then
                                        ' With no device to ask offline, the period is fixed at
                                        ' 100 ms and counted as obtained.
                                        updatePeriodDO = 100
                                        gotParamsCount += 1
                                    Else
                                        MyTryParseUInt16(xtr.GetAttribute("internalId"), paramInternalId)
                                        DeviceXml.XlatType(xtr.GetAttribute("dataType"))
                                        ' Preallocates a 256-character buffer for the value
                                        ' returned as text.
                                        readParamsValue = Space(32 * 8)
                                        ' 1 means the read succeeded; the text is trimmed and
                                        ' converted to whole milliseconds, and only a nonzero
                                        ' result counts.
                                        readParamResult = ZalvoviaLib.ZALVOVIA_ReadValue(paramInternalId, intParamValue, readParamsValue)
                                        If (readParamResult = 1) Then
                                            readParamsValue = ZalvoviaLib.Trim0(readParamsValue)
                                            updatePeriodDO = CType(readParamsValue, Integer)
                                            If (updatePeriodDO <> 0) Then
                                                gotParamsCount += 1
                                            End If
                                        End If
                                    End If '!IniVar.mIniVar.OffLine
                            End Select
                    End Select
                End If
            End While
            xtr.Close()

        End Using 'zipFile

        ' Fewer than two parameters found gives the firmware message; found but unreadable or zero
        ' gives the read error.
        If (totParamCount < 2) Then
            ServiceFunctions.ErrorBox("Function not available. Please update FW")
            ButtonStartStop.Enabled = False
        ElseIf (gotParamsCount < 2) Then
            ServiceFunctions.ErrorBox("Unable to read parameters")
            ButtonStartStop.Enabled = False
        End If

        Me.Cursor = Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Parses a semicolon-separated file with a [File] section carrying the period, a [CSV] marker,
    ''' up to eight [Channels] lines, and a [Data] header followed by rows "index;v1;...;vk".
    ''' Markers are matched case-insensitively on a line's first field. The trimmed channel lines
    ''' are written to CsvImportHeaderFile and each row's k values to CsvImporTraceFile as Singles.
    ''' Every error path closes the three streams, deletes both outputs, shows a message and returns
    ''' False.
    ''' </summary>
    Public Function ReadTrackFile(ByVal FileName As String, ByVal CsvImportHeaderFile As String, ByVal CsvImporTraceFile As String) As Boolean


        Dim tr1 As TextReader
        Dim tw1 As TextWriter

        Dim TotalLine As String = ""
        Dim StrValue As String = ""
        Dim tmpSingleValue As Single
        Dim Value(7) As String
        Dim Min(7) As Double
        Dim Max(7) As Double

        Dim i As Integer
        Dim J As Integer
        Dim J1 As Long
        Dim k As Integer
        Dim val_fin As Long
        Dim CampioneFin As Long
        Dim ColonnaFin As Integer
        Dim ColumnData As String = ""

        Dim binW As BinaryWriter

        tr1 = New StreamReader(FileName)
        tw1 = New StreamWriter(CsvImportHeaderFile)
        ' CrLf as in the current.dds that the import compares this header with (not Mono's Lf)
        tw1.NewLine = vbCrLf

        binW = New BinaryWriter(System.IO.File.Open(CsvImporTraceFile, FileMode.Create))

        ' Lines without ';' are skipped; only the text before the first ';' is compared with the
        ' marker.
        While True

            TotalLine = tr1.ReadLine()

            If TotalLine Is Nothing Then
                Exit While
            End If

            i = InStr(TotalLine, ";")

            If (i > 0) Then

                TotalLine = Strings.Left(TotalLine, i - 1)
                If UCase(TotalLine) = "[FILE]" Then
                    Exit While
                End If

            End If

        End While

    If TotalLine Is Nothing Then

      tr1.Close()
      tw1.Close()
      binW.Close()

      If (System.IO.File.Exists(CsvImportHeaderFile)) Then
        System.IO.File.Delete(CsvImportHeaderFile)
      End If

    If (System.IO.File.Exists(CsvImporTraceFile)) Then
      System.IO.File.Delete(CsvImporTraceFile)
    End If

    ServiceFunctions.ErrorBox2("File corrupted (missing [File] section)!", FileName)

    Return (False)
    End If

    ' The marker line is already consumed, so these three reads take the lines after it, and only
    ' the third is parsed.
    TotalLine = tr1.ReadLine '[File]
    TotalLine = tr1.ReadLine 'Comment
    TotalLine = tr1.ReadLine 'Version

    i = InStr(TotalLine, ";")


    ' The second field must parse as a UShort period and be followed by ';'; e.g. "a;100;b" gives
    ' 100 ms.
    If (i > 0) Then
      TotalLine = Mid(TotalLine, i + 1)
      i = InStr(TotalLine, ";")
    End If
    If i > 0 AndAlso UShort.TryParse(Strings.Left(TotalLine, i - 1), CsvImportData.updatePeriodDO) Then


      'viene letto ma non è letto il resto della dinea

        Else

            tr1.Close()
            tw1.Close()
            binW.Close()

      If (System.IO.File.Exists(CsvImportHeaderFile)) Then
        System.IO.File.Delete(CsvImportHeaderFile)
      End If

    If (System.IO.File.Exists(CsvImporTraceFile)) Then
      System.IO.File.Delete(CsvImporTraceFile)
    End If

    ServiceFunctions.ErrorBox2("File corrupted (wrong [File] section)!", FileName)
      Return (False)

        End If

        TotalLine = tr1.ReadLine

        ' The next line must hold at least two ';' separators, the [CSV] marker after the second.
        i = InStr(TotalLine, ";")

        If (i > 0) Then

      TotalLine = Mid(TotalLine, i + 1)
      i = InStr(TotalLine, ";")
    End If

    ' The text after the second ';' must be the whole marker, case-insensitively, e.g. "x;y;[csv]"
    ' passes and anything after the marker fails.
    If (i > 0) Then
      StrValue = Mid(TotalLine, i + 1)
      If (UCase(StrValue) = "[CSV]") Then
    Else

    ' non trovato
        tr1.Close()
        tw1.Close()
    binW.Close()

    If (System.IO.File.Exists(CsvImportHeaderFile)) Then
      System.IO.File.Delete(CsvImportHeaderFile)
    End If

    If (System.IO.File.Exists(CsvImporTraceFile)) Then
      System.IO.File.Delete(CsvImporTraceFile)
    End If

    ServiceFunctions.ErrorBox2("This is not a .csv file !", FileName)
    Return (False)

      End If

        Else

            tr1.Close()
            tw1.Close()
            binW.Close()

      If (System.IO.File.Exists(CsvImportHeaderFile)) Then
        System.IO.File.Delete(CsvImportHeaderFile)
      End If

    If (System.IO.File.Exists(CsvImporTraceFile)) Then
      System.IO.File.Delete(CsvImporTraceFile)
    End If

    ServiceFunctions.ErrorBox2("File corrupted (missing [File] section)!", FileName)
      Return (False)

    End If


        While (True)

            TotalLine = tr1.ReadLine

            If TotalLine Is Nothing Then
                Exit While
            End If

            i = InStr(TotalLine, ";")

            If (i > 0) Then

                TotalLine = Strings.Left(TotalLine, i - 1)
                If UCase(TotalLine) = "[CHANNELS]" Then
                    Exit While
                End If

            End If

        End While

    If TotalLine Is Nothing Then

        tr1.Close()
        tw1.Close()
        binW.Close()

      If (System.IO.File.Exists(CsvImportHeaderFile)) Then
        System.IO.File.Delete(CsvImportHeaderFile)
      End If

    If (System.IO.File.Exists(CsvImporTraceFile)) Then
      System.IO.File.Delete(CsvImporTraceFile)
    End If

    ServiceFunctions.ErrorBox2("File corrupted (missing [Channels] section)!", FileName)
    Return False

    End If

    ' Reads channel lines until end of file, a line starting with ';', or eight lines; k then
    ' equals the number of channel lines accepted.
    For k = 0 To 7


      TotalLine = tr1.ReadLine

      i = InStr(TotalLine, ";")

      If (TotalLine Is Nothing Or i = 1) Then

        Exit For

      End If

      ' Strips up to five trailing ';' so padded lines compare equal to the stored dataset text.
      For J1 = 0 To 4

        StrValue = Strings.Right(TotalLine, 1)

        If StrValue = ";" Then

          TotalLine = Strings.Left(TotalLine, Len(TotalLine) - 1)

        Else

          Exit For

        End If

            Next J1

      ' The cleaned line goes to the header file with CrLf line ends.
      tw1.WriteLine(TotalLine)

      J = 0

      i = InStr(TotalLine, ";")


      ' Each channel needs name;field;min;max; e.g. "Speed;u;0;3000" adds "Speed;" to ColumnData
      ' and sets Min 0, Max 3000 and J 3.
      If (i > 0) Then

        Value(k) = Strings.Left(TotalLine, i)
        ColumnData &= Value(k)


        TotalLine = Mid(TotalLine, i + 1)

        For J1 = 0 To 2

          i = InStr(TotalLine, ";")


          If (i > 0) Then

            J += 1

            If J1 = 1 Then

              StrValue = Strings.Left(TotalLine, i - 1)
              Min(k) = ZalvoviaLib.ConvertToDouble(StrValue)

            End If

            TotalLine = Mid(TotalLine, i + 1)

          ElseIf Len(TotalLine) <> 0 And J1 = 2 Then

            J += 1

            Max(k) = ZalvoviaLib.ConvertToDouble(TotalLine)
            Exit For

          Else

            Exit For

          End If

        Next J1

      End If

      ' Anything other than exactly three fields after the name rejects the file.
      If J <> 3 Then

        tr1.Close()
        tw1.Close()
        binW.Close()

    If (System.IO.File.Exists(CsvImportHeaderFile)) Then
      System.IO.File.Delete(CsvImportHeaderFile)
    End If

    If (System.IO.File.Exists(CsvImporTraceFile)) Then
      System.IO.File.Delete(CsvImporTraceFile)
    End If

    ServiceFunctions.ErrorBox2("File corrupted (wrong data for [Channels] section)!", FileName)
    Return False

      End If

    Next

    ' A [Channels] section without a single channel line is rejected.
    If k = 0 Then

      tr1.Close()
      tw1.Close()
      binW.Close()

    If (System.IO.File.Exists(CsvImportHeaderFile)) Then
      System.IO.File.Delete(CsvImportHeaderFile)
    End If

    If (System.IO.File.Exists(CsvImporTraceFile)) Then
      System.IO.File.Delete(CsvImporTraceFile)
    End If

    ServiceFunctions.ErrorBox2("File corrupted (wrong info for [Channels] section)!", FileName)
    Return False

    End If

    ' Reaching end of file inside the channel section means no [Data] section can follow.
    If TotalLine Is Nothing Then

        tr1.Close()
        tw1.Close()
        binW.Close()

      If (System.IO.File.Exists(CsvImportHeaderFile)) Then
        System.IO.File.Delete(CsvImportHeaderFile)
      End If

    If (System.IO.File.Exists(CsvImporTraceFile)) Then
      System.IO.File.Delete(CsvImporTraceFile)
    End If

    ServiceFunctions.ErrorBox2("File corrupted (incorrect [Channels] section)!", FileName)
    Return False

    End If

    While (True)

            TotalLine = tr1.ReadLine
            If TotalLine Is Nothing Then
                Exit While
            End If

            i = InStr(TotalLine, ";")

            If (i > 0) Then

                TotalLine = Strings.Left(TotalLine, i - 1)
                If UCase(TotalLine) = "[DATA]" Then
                    Exit While
                End If

            End If
        End While

    If TotalLine Is Nothing Then
      tr1.Close()
      tw1.Close()
      binW.Close()

      If (System.IO.File.Exists(CsvImportHeaderFile)) Then
        System.IO.File.Delete(CsvImportHeaderFile)
      End If

      If (System.IO.File.Exists(CsvImporTraceFile)) Then
        System.IO.File.Delete(CsvImporTraceFile)
      End If

      ServiceFunctions.ErrorBox2("File corrupted (missing [Data] section)!", FileName)
      Return False
    End If

    TotalLine = tr1.ReadLine

    ' Normalises the header so the part after "Index;" ends with ';' like ColumnData: one channel
    ' strips a trailing ';', three or more append one, and two leaves the line unchanged. Example
    ' with k = 3: "Index;A;B;C" becomes "A;B;C;", equal to ColumnData.
    If k = 1 Then

      StrValue = Strings.Right(TotalLine, 1)

      If StrValue = ";" Then

        TotalLine = Strings.Left(TotalLine, Len(TotalLine) - 1)

      Else

        tr1.Close()
        tw1.Close()
        binW.Close()

        If (System.IO.File.Exists(CsvImportHeaderFile)) Then
          System.IO.File.Delete(CsvImportHeaderFile)
        End If

        If (System.IO.File.Exists(CsvImporTraceFile)) Then
          System.IO.File.Delete(CsvImporTraceFile)
        End If

        ServiceFunctions.ErrorBox2("File corrupted (wrong [Data] section)!", FileName)
        Return False

      End If

    ElseIf k > 2 Then

      TotalLine = TotalLine + ";"

    End If

    i = InStr(TotalLine, ";")

    If (i > 0) Then

      StrValue = Strings.Left(TotalLine, i - 1)

      If (UCase(StrValue) = "INDEX") Then

        TotalLine = Mid(TotalLine, i + 1)

      Else

        tr1.Close()
        tw1.Close()
        binW.Close()

        If (System.IO.File.Exists(CsvImportHeaderFile)) Then
          System.IO.File.Delete(CsvImportHeaderFile)
        End If

        If (System.IO.File.Exists(CsvImporTraceFile)) Then
          System.IO.File.Delete(CsvImporTraceFile)
        End If

        ServiceFunctions.ErrorBox2("File corrupted (wrong [Data] section)!", FileName)
        Return False

      End If

    End If

    ' Column names must match the channel names in the same order.
    If (TotalLine <> ColumnData) Then

      tr1.Close()
      tw1.Close()
      binW.Close()

      If (System.IO.File.Exists(CsvImportHeaderFile)) Then
        System.IO.File.Delete(CsvImportHeaderFile)
      End If

      If (System.IO.File.Exists(CsvImporTraceFile)) Then
        System.IO.File.Delete(CsvImporTraceFile)
      End If

      ServiceFunctions.ErrorBox2("File corrupted (wrong [Data] section)!", FileName)
      Return False

    End If

    CampioneFin = 0
    CsvImportData.N_campioni_acquisiti = 0

    While (CampioneFin < MAX_SAMPLES)


      TotalLine = tr1.ReadLine
      If TotalLine Is Nothing Then
        Exit While
      End If

            i = InStr(TotalLine, ";")

            ' The first field must parse as a Long sample index.
            If (i > 0) AndAlso Long.TryParse(Strings.Left(TotalLine, i - 1), val_fin) Then

                TotalLine = Mid(TotalLine, i + 1)

          Else

            tr1.Close()
            tw1.Close()
            binW.Close()

            If (System.IO.File.Exists(CsvImportHeaderFile)) Then
              System.IO.File.Delete(CsvImportHeaderFile)
            End If

            If (System.IO.File.Exists(CsvImporTraceFile)) Then
              System.IO.File.Delete(CsvImporTraceFile)
            End If

            ServiceFunctions.ErrorBox2("File corrupted (incorrect [Data] value)!", FileName)
            Return False

        End If

            ' Rows whose index is MAX_SAMPLES or more are skipped without writing anything.
            If val_fin < MAX_SAMPLES Then

                ' Writes k values as 4-byte Singles; e.g. "0;12.5;300;7" with k = 3 writes 12
                ' bytes, and the last field without a trailing ';' is taken from the rest of the
                ' line.
                For ColonnaFin = 0 To k - 1

                    i = InStr(TotalLine, ";")

                    If (i > 0) Then

                        StrValue = Strings.Left(TotalLine, i - 1)
                        tmpSingleValue = ZalvoviaLib.ConvertToDouble(StrValue)

                        binW.Write(tmpSingleValue)
                        TotalLine = Mid(TotalLine, i + 1)

                    Else
                        tmpSingleValue = ZalvoviaLib.ConvertToDouble(TotalLine)
                        binW.Write(tmpSingleValue)

                    End If

                Next ColonnaFin

            If ColonnaFin <> k Then

                tr1.Close()
                tw1.Close()
                binW.Close()

                If (System.IO.File.Exists(CsvImportHeaderFile)) Then
                    System.IO.File.Delete(CsvImportHeaderFile)
                End If

                If (System.IO.File.Exists(CsvImporTraceFile)) Then
                    System.IO.File.Delete(CsvImporTraceFile)
                End If

                ServiceFunctions.ErrorBox2("File corrupted (incorrect [Data] value)!", FileName)
                Return False

            End If

            ' The count wraps at MAX_SAMPLES, and a wrap to 0 is recorded as MAX_SAMPLES, so the
            ' count never reads 0 once data has been imported.
            CampioneFin = (CampioneFin + 1) Mod MAX_SAMPLES

            If CampioneFin = 0 Then
                CsvImportData.N_campioni_acquisiti = MAX_SAMPLES
            Else : CsvImportData.N_campioni_acquisiti = CampioneFin
            End If

        End If

    End While

        ' On success both output files stay on disk for ButtonImport_Click to compare, install and
        ' delete.
        tr1.Close()
        tw1.Close()
        binW.Close()
        Return (True)

    End Function


#End Region
End Class
