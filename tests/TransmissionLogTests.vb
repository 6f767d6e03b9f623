''' <summary>
''' View > Transmission Log on the sample device.
''' </summary>
Public Class TransmissionLogTests

    ''' <summary>
    ''' Opens the log through the main form's View menu and returns the log window that is showing.
    ''' Single fails the test when no log window is visible, or when more than one is.
    ''' </summary>
    Private Shared Function OpenLog(f As Form1) As TransmissionLogForm
        ' The menu item may not be enabled right after the start, so the click waits for it.
        Pump(Function() f.TransmissionLogToolStripMenuItem.Enabled, 5, "View > Transmission Log")
        f.TransmissionLogToolStripMenuItem.PerformClick()
        Return Application.OpenForms.OfType(Of TransmissionLogForm)().Single(Function(l) l.Visible)
    End Function

    ''' <summary>
    ''' A request to the device (a read of Addr): the log gets its request and its answer.
    ''' </summary>
    Private Shared Sub Read(Addr As UShort)
        Dim t As UShort
        ' The value read into t is not checked. Only the TX and RX lines that this call adds to
        ' the log matter to the tests.
        ZalvoviaLib.ZALVOVIA_ReadValue(Addr, t, Space(256))
    End Sub

    ''' <summary>
    ''' The context menu key on Box (WM_CONTEXTMENU).
    ''' </summary>
    Private Shared Sub ContextMenuKey(Box As Control)
        ' Mono's own text box menu, if it were left, would show (and wait) instead of the program's
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Assert.Null(GetType(Control).GetField("context_menu", flags).GetValue(Box))
        ' WndProc is protected, so it is invoked by reflection. An lParam of -1 marks the message
        ' as coming from the keyboard rather than from a mouse click at a screen point.
        GetType(Control).GetMethod("WndProc", flags).Invoke(Box, {Message.Create(Box.Handle, &H7B, Box.Handle, New IntPtr(-1))})
    End Sub

    ''' <summary>
    ''' While the log runs it only shows traffic. Once stopped, it freezes its text and enables
    ''' Export, Copy and the Copy menu. Traffic from the stopped period appears after the next
    ''' Start.
    ''' </summary>
    <Fact>
    Public Sub TheLogShowsTheTrafficAndWhenStoppedExportsCopiesAndClears()
        Ui.Run(Sub()
            Dim f As Form1 = StartProgram()
            Dim log As TransmissionLogForm = OpenLog(f)
            Assert.Equal(ApplicationInfo.ProductName, log.Text)
            Read(1010)
            Pump(Function() log.TextBox1.Text.Contains("RX 0x03F2 = Conveyor 1"), 5, "the answer in the log")
            Dim lines As String() = log.TextBox1.Lines
            ' Address 1010 is 0x03F2. The last match is taken because traffic from the start may
            ' hold earlier reads of the same address.
            Dim tx As Integer = Array.FindLastIndex(lines, Function(l) l.EndsWith("TX Read 0x03F2"))
            ' Each line starts with the time of day to the millisecond, e.g. 14:05:09.123.
            Assert.Matches("^\d\d:\d\d:\d\d\.\d\d\d TX Read 0x03F2$", lines(tx))
            ' The answer is the line right after its request.
            Assert.EndsWith("RX 0x03F2 = Conveyor 1", lines(tx + 1))
            ' While the log runs, nothing can be exported or copied and the box has no menu.
            Assert.False(log.ExportLog_Button.Enabled OrElse log.CopyLog_Button.Enabled)
            Assert.Null(log.TextBox1.ContextMenuStrip)

            log.StartStop_Button.PerformClick()
            Assert.Equal("Start", log.StartStop_Button.Text)
            Pump(Function() log.ExportLog_Button.Enabled AndAlso log.CopyLog_Button.Enabled AndAlso log.TextBox1.ContextMenuStrip Is log.ContextMenuStrip1, 2, "Export, Copy and the menu")
            Dim shown As String = log.TextBox1.Text
            Read(1011)
            Wait(0.5)
            ' Address 1011 (0x03F3) is read while stopped, yet the shown text stays as it was at
            ' the stop.
            Assert.Equal(shown, log.TextBox1.Text)

            Clipboard.SetText("before")
            ' With an empty selection, Copy leaves the clipboard untouched and the menu's Copy
            ' item is disabled.
            log.TextBox1.Select(0, 0)
            log.CopyLog_Button.PerformClick()
            Assert.Equal("before", Clipboard.GetText())
            ContextMenuKey(log.TextBox1)
            Assert.True(log.ContextMenuStrip1.Visible)
            Assert.False(log.CopyToolStripMenuItem.Enabled)
            log.ContextMenuStrip1.Close()
            ' Selecting the first line enables the menu's Copy, which puts exactly that line on
            ' the clipboard.
            log.TextBox1.Select(0, log.TextBox1.Lines(0).Length)
            ContextMenuKey(log.TextBox1)
            Assert.True(log.CopyToolStripMenuItem.Enabled)
            log.CopyToolStripMenuItem.PerformClick()
            Assert.Equal(log.TextBox1.Lines(0), Clipboard.GetText())

            Dim saved As String = Path.Combine(Root, "log.txt")
            Dialogs.ChooseFile(saved)
            log.ExportLog_Button.PerformClick()
            ' The export holds the frozen text plus a final newline, so the 0x03F3 traffic is not
            ' in it.
            Assert.Equal(shown & Environment.NewLine, File.ReadAllText(saved))
            Assert.True(Dialogs.SeenText("Saved to " & saved))

            log.ClearLog_Button.PerformClick()
            Assert.Equal("", log.TextBox1.Text)
            log.StartStop_Button.PerformClick()
            Assert.Equal("Stop", log.StartStop_Button.Text)
            ' After Clear and Start, the 0x03F3 answer read during the stop shows up, so stopped
            ' traffic is held back, not dropped.
            Pump(Function() log.TextBox1.Text.Contains("RX 0x03F3"), 5, "the lines kept while stopped")

            ' Opening the log again while it is open brings back the same window. After Close, a
            ' new one is made.
            Assert.Same(log, OpenLog(f))
            log.Close()
            Assert.Empty(Application.OpenForms.OfType(Of TransmissionLogForm)())
            Assert.NotSame(log, OpenLog(f))
        End Sub)
    End Sub

    <Fact>
    Public Sub TheLogKeepsTheNewest1000Lines()
        Ui.Run(Sub()
            Dim f As Form1 = StartProgram()
            ' Drains the log data queued by the start until the call returns 0, so only the one
            ' read below adds lines.
            Do While ZalvoviaLib.ZALVOVIA_GetLogData(Space(800)) <> 0 ' the start's traffic
            Loop
            Dim log As TransmissionLogForm = OpenLog(f)
            ' 999 lines of earlier traffic (appending each one by one takes minutes under Mono)
            log.TextBox1.Text = String.Join(Environment.NewLine, Enumerable.Range(1, 999).Select(Function(i) "line " & i))
            Read(1011)
            Pump(Function() log.TextBox1.Text.Contains("RX 0x03F3 = 240117"), 10, "the answer in the log")
            Dim lines As String() = log.TextBox1.Lines
            Assert.Equal(1000, lines.Length)
            Assert.DoesNotContain("line 1", lines)
            Assert.Contains("line 999", lines)
        End Sub)
    End Sub

End Class
