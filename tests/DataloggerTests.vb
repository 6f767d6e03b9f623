Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' The datalogger (View > Datalogger) on the sample device: dataset, live sampling, history,
''' export, import and clear.
''' </summary>
Public Class DataloggerTests
    ''' <summary>
    ''' The track names as the setup dialog lists them; the tests pick tracks by these texts.
    ''' </summary>
    Const Speed As String = "Motor speed", Current As String = "Motor current", Temp As String = "Heatsink temperature"
    ''' <summary>
    ''' Binding flags for private instance members, used to read viewer fields and call protected
    ''' event raisers by reflection.
    ''' </summary>
    Const Hidden = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    Private Shared Function TraceFile() As String
        ' The binary trace file under the test root's temp folder, which recording fills and
        ' clearing or a dataset change removes.
        Return Path.Combine(Root, "temp", "reeldm.dat")
    End Function

    Private Shared Function Trace() As Single()
        ' The file is read as consecutive 4-byte Single values, and trailing bytes short of four
        ' are dropped. With several tracks, the values are interleaved one per track per sample,
        ' so two tracks over 15 samples give 30 values.
        Dim b() As Byte = File.ReadAllBytes(TraceFile())
        Return Enumerable.Range(0, b.Length \ 4).Select(Function(i) BitConverter.ToSingle(b, i * 4)).ToArray()
    End Function

    Private Shared Function Dds() As String
        ' The dataset file in the user config folder under the device name, one track per line as
        ' name;address;min;max.
        Return Path.Combine(mIniVar.UserConfigDir, "SampleDrive", "current.dds")
    End Function

    Private Shared Function Field(v As GraphicDataViewer, Name As String) As Object
        ' GetField gives Nothing for an unknown name, so a renamed field fails here with an
        ' exception instead of returning a wrong value.
        Return GetType(GraphicDataViewer).GetField(Name, Hidden).GetValue(v)
    End Function

    ' a control's event, as a user's click, mouse move or scroll raises it
    Private Shared Sub Raise(c As Control, Method As String, e As EventArgs)
        ' Method must name an instance method taking one argument, such as OnClick, OnMouseMove or
        ' OnScroll. A wrong name leaves GetMethod with Nothing, and the call fails.
        c.GetType().GetMethod(Method, Hidden).Invoke(c, {e})
    End Sub

    Private Shared Function OpenViewer(f As Form1) As GraphicDataViewer
        ' Waits up to 5 seconds for the viewer to become visible, and returns the project's
        ' default instance of it.
        f.GraphicalDataLogToolStripMenuItem.PerformClick()
        Dim v As GraphicDataViewer = VbReel1.My.MyProject.Forms.GraphicDataViewer
        Pump(Function() v.Visible, 5, "the datalogger")
        Return v
    End Function

    ' Data Set...: adds the tracks and confirms (after this answer, as OK may ask)
    Private Shared Sub ChooseTracks(v As GraphicDataViewer, ParamArray Names As String())
        ' The answer is registered before ButtonDataSet is clicked below. Each name is selected
        ' and added. OK is clicked later through BeginInvoke, so this callback returns first and a
        ' question that OK opens can still be answered.
        Dialogs.Answer(Of GraphDataSetupDialog)(
            Sub(d)
                For Each n As String In Names
                    d.ComboVarName.SelectedItem = n
                    Add(d)
                Next
                Pump(Function() d.OK_Button.Enabled, 3, "OK")
                d.BeginInvoke(Sub() d.OK_Button.PerformClick())
            End Sub)
        v.ButtonDataSet.PerformClick()
    End Sub

    Private Shared Sub Add(d As GraphDataSetupDialog)
        ' Add must become enabled within 3 seconds, and each click must grow the grid by exactly
        ' one row.
        Pump(Function() d.ButtonAdd.Enabled, 3, "Add")
        Dim n As Integer = d.DataGridView1.Rows.Count
        d.ButtonAdd.PerformClick()
        Assert.Equal(n + 1, d.DataGridView1.Rows.Count)
    End Sub

    Private Shared Function StartWith(ParamArray Names As String()) As GraphicDataViewer
        Dim v As GraphicDataViewer = OpenViewer(StartProgram())
        ChooseTracks(v, Names)
        Return v
    End Function

    Private Shared Sub Record(v As GraphicDataViewer, Seconds As Double)
        ' The same button starts and stops, so Seconds is the length of the recording.
        v.ButtonStartStop.PerformClick()
        Wait(Seconds)
        v.ButtonStartStop.PerformClick()
    End Sub

    Private Shared Function Ys(s As Series) As Double()
        ' Only the first Y value of each point is taken, in point order.
        Return s.Points.Select(Function(p) p.YValues(0)).ToArray()
    End Function

    <Fact>
    Public Sub OpensEmptyFirstWithTheDevicePeriodAndDataSetBuildsTheSeries()
        Ui.Run(Sub()
            Dim f As Form1 = StartProgram()
            Assert.False(File.Exists(Dds())) ' first use
            Dim v As GraphicDataViewer = OpenViewer(f)
            Assert.Equal("", File.ReadAllText(Dds()))
            Assert.Equal(0, v.Chart1.Series.Count)
            Assert.Equal(200UI, Field(v, "updatePeriodDO"))
            Assert.Equal(1310UI, Field(v, "cycleStampIndernalId"))
            Assert.True(v.ButtonStartStop.Enabled)

            ChooseTracks(v, Speed, Current)
            Assert.Equal({"Motor speed;0x44C;-3000;3000", "Motor current;0x44D;0;100"}, File.ReadAllLines(Dds()))
            Assert.Equal(File.ReadAllText(Dds()), File.ReadAllText(Path.Combine(Root, "temp\current.dds")))
            Assert.Equal(2, v.Chart1.Series.Count)
            Assert.Equal({Speed, Current}, {0, 1}.Select(Function(i) v.Controls("chkCH" & i).Text).ToArray())
            Assert.False(v.Controls("chkCH2").Visible)
        End Sub)
    End Sub

    <Fact>
    Public Sub OffLineItOpensWithoutStart()
        Ui.Run(Sub()
            Fresh()
            ' The changed device address makes connecting fail. The answer chooses off-line, and
            ' the test waits up to 20 seconds for the status to read "Off-Line" with the
            ' datalogger item enabled.
            File.WriteAllText(DeviceFile, File.ReadAllText(DeviceFile).Replace("address=247", "address=9"))
            Dialogs.Answer(Of ErrorDialogWithOffline)(Sub(d) d.OffLine_Button.PerformClick())
            Dim f As Form1 = VbReel1.My.MyProject.Forms.Form1
            f.Show()
            SetField(f, "mAutoLoadFileName", "")
            Pump(Function() f.ToolStripOffLine.Text = "Off-Line" AndAlso f.GraphicalDataLogToolStripMenuItem.Enabled, 20, "off-line")
            Dim v As GraphicDataViewer = OpenViewer(f)
            ' Off-line, the private period field holds 100, and neither Start nor Export can be
            ' used.
            Assert.Equal(100UI, Field(v, "updatePeriodDO"))
            Assert.False(v.ButtonStartStop.Enabled Or v.ButtonExport.Enabled)
        End Sub)
    End Sub

    <Fact>
    Public Sub TheSetupDialogOffersTheNumericTracksAndEditsTheList()
        Ui.Run(Sub()
            Dim v As GraphicDataViewer = OpenViewer(StartProgram())
            Dim offered As List(Of String) = Nothing
            Dialogs.Answer(Of GraphDataSetupDialog)(
                Sub(d)
                    ' The offered list is kept so later rows can be compared with its entries.
                    ' String variables such as the drive name are not offered.
                    offered = d.ComboVarName.Items.Cast(Of String)().ToList()
                    Assert.DoesNotContain("Drive name", offered) ' a string
                    ' Indexes 0 to 7 fill the list to eight rows, so index 8 can no longer be
                    ' added.
                    For i As Integer = 0 To 7
                        d.ComboVarName.SelectedIndex = i
                        Add(d)
                    Next
                    d.ComboVarName.SelectedIndex = 8
                    Wait(0.5)
                    Assert.False(d.ButtonAdd.Enabled) ' eight at most
                    ' Removing the row at index 7 leaves seven rows, which is why seven dataset
                    ' lines and seven series follow.
                    d.DataGridView1.CurrentCell = d.DataGridView1.Rows(7).Cells(1)
                    d.ButtonRemove.PerformClick()
                    d.DataGridView1.ClearSelection() ' rows but none selected
                    Wait(0.5)
                    Assert.False(d.ButtonRemove.Enabled Or d.ButtonLimits.Enabled Or d.ButtonMoveUp.Enabled Or d.ButtonMoveDown.Enabled)
                    Assert.True(d.OK_Button.Enabled)
                    ' Worked order: rows start o0,o1,o2. Selecting row 1 and moving up gives
                    ' o1,o0,o2. Moving down twice carries o1 to row 2, giving o0,o2,o1.
                    d.DataGridView1.CurrentCell = d.DataGridView1.Rows(1).Cells(1)
                    Wait(0.5)
                    d.ButtonMoveUp.PerformClick()
                    d.ButtonMoveDown.PerformClick()
                    d.ButtonMoveDown.PerformClick()
                    Assert.Equal({offered(0), offered(2), offered(1)}, {0, 1, 2}.Select(Function(i) CStr(d.DataGridView1.Rows(i).Cells(1).Value)).ToArray())
                    ' The limits answer is registered first. Inside BeginInvoke, the Limits button
                    ' opens the dialog for the selected row, which holds offered(1) at row 2, and
                    ' OK then closes the setup.
                    Dialogs.Answer(Of LimitsDialog)(Sub(l)
                        l.TextBoxMin.Text = "250"
                        l.TextBoxMax.Text = "-50.5"
                        l.OK_Button.PerformClick()
                    End Sub)
                    d.BeginInvoke(Sub()
                        d.ButtonLimits.PerformClick()
                        d.OK_Button.PerformClick()
                    End Sub)
                End Sub)
            v.ButtonDataSet.PerformClick()
            Dim lines() As String = File.ReadAllLines(Dds())
            Assert.Equal(7, lines.Length)
            Assert.StartsWith(offered(1) & ";0x", lines(2))
            Assert.EndsWith(";-50.5;250.0", lines(2)) ' reversed limits swapped
            Assert.Equal(7, v.Chart1.Series.Count)
            ' No dialog starting with "EXCEPTION" may have shown during all this.
            Assert.DoesNotContain(Dialogs.Seen, Function(x) x.StartsWith("EXCEPTION"))
        End Sub)
    End Sub

    <Fact>
    Public Sub WithoutTheDevicePeriodStartStaysOff()
        Ui.Run(Sub()
            ' Missing address 1311 makes the parameter read fail when the viewer opens. Start
            ' stays disabled, and neither choosing a track nor switching the mode to history and
            ' back enables it.
            Dim v As GraphicDataViewer = OpenViewer(StartProgram(Lacking:={"1311"}))
            Assert.True(Dialogs.SeenText("Unable to read parameters"))
            Assert.False(v.ButtonStartStop.Enabled)
            ChooseTracks(v, Current)
            v.ComboMode.SelectedIndex = 1
            v.ComboMode.SelectedIndex = 0
            Assert.False(v.ButtonStartStop.Enabled)
        End Sub)
    End Sub

    <Fact>
    Public Sub LimitsNeedTwoNumbersAndARange()
        Ui.Run(Sub()
            Fresh()
            ' Each case is (min and max texts, expected message). An empty minimum fails as a
            ' number, and equal limits fail as a range. The message is answered OK, and the dialog
            ' must stay visible without an OK result.
            For Each c In {({"", "10"}, "Invalid Number Format"), ({"5", "5"}, "Invalid Numeric Range")}
                Dim l As New LimitsDialog
                l.Show()
                l.TextBoxMin.Text = c.Item1(0)
                l.TextBoxMax.Text = c.Item1(1)
                Dialogs.Click(c.Item2, "OK")
                l.OK_Button.PerformClick()
                Assert.True(Dialogs.SeenText(c.Item2) And l.Visible And l.DialogResult <> DialogResult.OK)
                l.Close()
            Next
        End Sub)
    End Sub

    <Fact>
    Public Sub LiveSamplesInPercentScrollsAndLocksTheMainWindow()
        Ui.Run(Sub()
            Dim v As GraphicDataViewer = StartWith(Speed, Current)
            Dim f As Form1 = VbReel1.My.MyProject.Forms.Form1
            ' Each BtnSxDn click lowers the seconds per division, and two clicks give 0.1.
            v.BtnSxDn.PerformClick()
            v.BtnSxDn.PerformClick() ' 0.1 s per division: a 1.1 s window
            Assert.Equal("0.1 [s] per Div", v.LabelScaleX.Text)
            v.ButtonStartStop.PerformClick()
            ' While recording, the main window's read, write, toolbar and supervisor items are all
            ' disabled.
            Assert.False(f.ButtonBar1.Enabled Or f.ButtonBar2.Enabled Or f.ButtonBar3.Enabled Or f.ReadDataMenuItem3.Enabled Or f.WriteDataMenuItem8.Enabled Or f.SupervisorToolStripMenuItem.Enabled)
            Wait(3)
            v.ButtonStartStop.PerformClick()
            Assert.True(f.ButtonBar1.Enabled And f.ButtonBar2.Enabled And f.ReadDataMenuItem3.Enabled And f.WriteDataMenuItem8.Enabled, "unlocked")
            ' The point count taken just after stopping must be unchanged 0.6 seconds later.
            Dim s0 As Series = v.Chart1.Series(0), n As Integer = s0.Points.Count
            Wait(0.6)
            Assert.Equal(n, s0.Points.Count) ' stopped
            ' Two tracks give two floats per sample, so 3 seconds at 200 ms is about 15 samples,
            ' checked loosely as 13 to 17.
            Assert.InRange(Trace().Length \ 2, 13, 17) ' 3 s at 200 ms
            ' Values plot as percent of the track's range: (1450+3000)/6000×100 ≈ 74.17 and
            ' (1550+3000)/6000×100 ≈ 75.83.
            Assert.All(Ys(s0), Sub(y) Assert.InRange(y, 74.16, 75.84)) ' 1450..1550 of -3000..3000
            Assert.All(Ys(v.Chart1.Series(1)), Sub(y) Assert.InRange(y, 8, 12))
            ' Neighbouring points lie 0.2 seconds apart, matching the 200 ms period.
            Assert.Equal(0.2, s0.Points(1).XValue - s0.Points(0).XValue, 3)
            With v.Chart1.ChartAreas(0).AxisX
                ' After 3 seconds the window has moved right and kept its 1.1-second width. Points
                ' more than one sample before its left edge have been removed.
                Assert.True(.Minimum > 0, "scrolled") ' from -1.1
                Assert.Equal(1.1, .Maximum - .Minimum, 3)
                Assert.True(s0.Points(0).XValue >= .Minimum - 0.21, "trimmed")
            End With
        End Sub)
    End Sub

    <Fact>
    Public Sub TrackScaleAndPositionButtonsAndTheCursor()
        Ui.Run(Sub()
            Dim v As GraphicDataViewer = StartWith(Speed, Current)
            Record(v, 1.5)
            ' Hiding the first track disables its series; hiding the second as well is refused.
            Raise(v.Controls("chkCH0"), "OnClick", EventArgs.Empty)
            Assert.False(v.Chart1.Series(0).Enabled)
            Raise(v.Controls("chkCH1"), "OnClick", EventArgs.Empty) ' the last one shown stays
            Assert.True(CType(v.Controls("chkCH1"), CheckBox).Checked And v.Chart1.Series(1).Enabled)

            Dim a As ChartArea = v.Chart1.ChartAreas(0), y As Axis = a.AxisY
            ' One Y scale-up click gives -20..220 with a step of 20 and the label "x 2". BtnDn
            ' then moves the range by 20 to 0..240, and BtnSxUp sets the X maximum to 22.
            v.BtnSyUp.PerformClick()
            Assert.Equal({-20.0, 220.0, 20.0}, {y.Minimum, y.Maximum, y.Interval})
            Assert.Equal("x 2", v.LabelScaleY.Text)
            v.BtnDn.PerformClick()
            Assert.Equal({0.0, 240.0}, {y.Minimum, y.Maximum})
            v.BtnSxUp.PerformClick()
            Assert.Equal(22.0, a.AxisX.Maximum)

            ' With cursor mode 2, the mouse is moved onto point 3 of the second track, converted
            ' to pixels through the axes. The labels must then show that point's X and Y as
            ' FormatDoubleS gives them with 1, and the X cursor must move there.
            v.ComboCursor.SelectedIndex = 2
            Dim p As DataPoint = v.Chart1.Series(1).Points(3)
            Raise(v.Chart1, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, CInt(a.AxisX.ValueToPixelPosition(p.XValue)), CInt(y.ValueToPixelPosition(p.YValues(0))), 0))
            Assert.Equal(FormatDoubleS(p.XValue, 1), v.LabelX.Text)
            Assert.Equal(FormatDoubleS(p.YValues(0), 1), v.LabelY.Text) ' 0..100: the value is the percentage
            Assert.Equal(p.XValue, a.CursorX.Position, 1)
        End Sub)
    End Sub

    <Fact>
    Public Sub HistoryPagesTheTraceFile()
        Ui.Run(Sub()
            Dim v As GraphicDataViewer = StartWith(Current)
            ' History mode needs the trace file, so before any recording it shows a message.
            v.ComboMode.SelectedIndex = 1
            Assert.True(Dialogs.SeenText("Trace File not available"))
            v.ComboMode.SelectedIndex = 0
            Record(v, 3)
            Dim t() As Double = Trace().Select(Function(x) CDbl(x)).ToArray()
            ' With one track each float is one sample, so the scroll bar's maximum equals the
            ' trace length and the series shows every value.
            v.ComboMode.SelectedIndex = 1
            Assert.Equal(t.Length, v.HScrollBar1.Maximum)
            Assert.Equal(t, Ys(v.Chart1.Series(0)))
            ' Setting Value alone raises no Scroll event, so OnScroll is raised by hand. The view
            ' then starts at sample 5, whose X is 5 × 0.2 s = 1.0.
            v.HScrollBar1.Value = 5
            Raise(v.HScrollBar1, "OnScroll", New ScrollEventArgs(ScrollEventType.ThumbPosition, 5))
            Assert.Equal(t.Skip(5), Ys(v.Chart1.Series(0)))
            Assert.Equal(1.0, v.Chart1.Series(0).Points(0).XValue, 3)
        End Sub)
    End Sub

    <Fact>
    Public Sub ExportImportAndANewDataSetOverATrace()
        Ui.Run(Sub()
            Dim v As GraphicDataViewer = OpenViewer(StartProgram())
            ' Export before any dataset has nothing to write.
            v.ButtonExport.PerformClick()
            Assert.True(Dialogs.SeenText("No data to export"))
            ChooseTracks(v, Speed, Temp)
            Record(v, 2)
            Dim t() As Single = Trace(), csv As String = Path.Combine(Root, "trace.csv")
            Dialogs.ChooseFile(csv)
            v.ButtonExport.PerformClick()
            Assert.True(Dialogs.SeenText("Track Data exported to file"))
            Dim lines() As String = File.ReadAllLines(csv)
            ' The line at index 10 of the export is the column header, Index followed by each
            ' track name and a closing ";". Every later line is one sample, so the data lines
            ' number half the two-track trace.
            Assert.Equal("Index;" & Speed & ";" & Temp & ";", lines(10))
            Assert.Equal(t.Length \ 2, lines.Length - 11)

            Dialogs.ChooseFile(csv) ' the same dataset: no question
            v.ButtonImport.PerformClick()
            ' Importing replaces the trace with the file's data, which equals the recorded values.
            ' The first speed plots as (t(0)+3000)/60, its percent of the 6000 range.
            Assert.Equal(t, Trace())
            Assert.Equal(t.Length \ 2, v.Chart1.Series(0).Points.Count) ' the file's samples, not the run's
            Assert.True(Math.Abs((t(0) + 3000.0) / 60 - v.Chart1.Series(0).Points(0).YValues(0)) < 0.001)
            ' The dataset text is kept to show that answering No leaves it as it was.
            Dim before As String = File.ReadAllText(Dds())
            ' Answering No to the dataset-change question keeps the setup dialog open, so Cancel
            ' closes it, and both the dataset and the trace stay.
            Dialogs.Click("different DataSet", "No")
            Dialogs.Answer(Of GraphDataSetupDialog)(
                Sub(d)
                    d.ComboVarName.SelectedItem = Current
                    Add(d)
                    d.BeginInvoke(Sub()
                        d.OK_Button.PerformClick() ' No: it stays open
                        d.Cancel_Button.PerformClick()
                    End Sub)
                End Sub)
            v.ButtonDataSet.PerformClick()
            Assert.Equal(before, File.ReadAllText(Dds()))
            Assert.True(File.Exists(TraceFile()))
            ' With Yes, the third track is added and the trace file is removed.
            Dialogs.Click("different DataSet", "Yes")
            ChooseTracks(v, Current) ' a third track
            Assert.False(File.Exists(TraceFile()))
            Dim saved As String = File.ReadAllText(Dds()), broken As String = Path.Combine(Root, "broken.csv")
            ' Each broken copy damages one part: the [Data] line dropped, the Period line
            ' rewritten, the line at index 7 blanked, or the first sample line prefixed with "#".
            ' Each must be reported with its section and leave no CSV_import_ temp files.
            For Each c In {(lines.Where(Function(l) Not l.StartsWith("[Data]")), "missing [Data] section"),
                           (lines.Select(Function(l) If(l.StartsWith("Period;"), "Period;200 ms;;", l)), "wrong [File] section"),
                           (lines.Select(Function(l, i) If(i = 7, "", l)), "wrong data for [Channels] section"),
                           (lines.Select(Function(l, i) If(i = 11, "#" & l, l)), "incorrect [Data] value")}
                File.WriteAllLines(broken, c.Item1)
                Dialogs.ChooseFile(broken)
                v.ButtonImport.PerformClick()
                Assert.True(Dialogs.SeenText("File corrupted (" & c.Item2 & ")"))
                Assert.Empty(Directory.GetFiles(Path.Combine(Root, "temp"), "CSV_import_*"))
            Next
            File.WriteAllLines(broken, lines.Select(Function(l) If(l.StartsWith("Format;"), "Format;CSV;.", l)))
            Dialogs.ChooseFile(broken) ' no [CSV] marker
            v.ButtonImport.PerformClick()
            Assert.True(Dialogs.SeenText("This is not a .csv file"))
            ' Failed imports leave the three-track dataset and its series as they were.
            Assert.Equal(saved, File.ReadAllText(Dds()))
            Assert.Equal(3, v.Chart1.Series.Count)

            Dialogs.ChooseFile(csv) ' another dataset: asks, then takes the file's
            Dialogs.Click("different DataSet", "Yes")
            v.ButtonImport.PerformClick()
            ' The file's two tracks replace the three, and the trace again equals the exported
            ' one.
            Assert.Equal({Speed, Temp}, v.Chart1.Series.Select(Function(s) s.LegendText).ToArray())
            Assert.Equal(t, Trace())
            ' Even indexes hold the first track's values because samples are stored interleaved.
            ' Each converts to percent as (x+3000)/60.
            Dim speeds = t.Where(Function(x, i) i Mod 2 = 0).Select(Function(x) (x + 3000.0) / 60) ' in percent
            Assert.Equal(speeds.Count(), v.Chart1.Series(0).Points.Count)
            Assert.True(speeds.Zip(Ys(v.Chart1.Series(0)), Function(a, b) Math.Abs(a - b)).Max() < 0.001)
            ' Three questions in all: the No from the setup dialog, the Yes for the third track
            ' and the Yes for this import.
            Assert.Equal(3, Dialogs.Seen.Where(Function(x) x.Contains("different DataSet")).Count())
        End Sub)
    End Sub

    <Fact>
    Public Sub ClearAsksThenEmptiesChartAndTrace()
        Ui.Run(Sub()
            Dim v As GraphicDataViewer = StartWith(Current)
            Record(v, 1)
            ' No keeps the trace file and the recorded points; Yes deletes the trace and leaves
            ' the series with a single point.
            Dialogs.Click("Clearing graphics", "No")
            v.ButtonClear.PerformClick()
            Assert.True(File.Exists(TraceFile()))
            Assert.True(v.Chart1.Series(0).Points.Count > 2)
            Dialogs.Click("Clearing graphics", "Yes")
            v.ButtonClear.PerformClick()
            Assert.False(File.Exists(TraceFile()))
            Assert.Equal(1, v.Chart1.Series(0).Points.Count)
        End Sub)
    End Sub
End Class
