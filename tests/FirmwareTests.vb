''' <summary>
''' Device > Update Firmware... and Device > Send File... on the sample device (address 247).
''' </summary>
Public Class FirmwareTests
    ''' <summary>
    ''' The title and separator a transfer dialog shows while it sends a file; log entries are
    ''' compared against it.
    ''' </summary>
    Const Sending As String = "Sending File to Device...: "

    ''' <summary>
    ''' A click on the tick of Row; Row -1 is the column header.
    ''' </summary>
    Private Shared Sub ClickTick(d As FirmwareUpdateDialog, Row As Integer)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        If Row >= 0 Then
            ' Column 5 holds the tick. The protected handlers are called through reflection, so
            ' the grid reacts as to a real click.
            GetType(DataGridView).GetMethod("OnCellContentClick", flags).Invoke(d.DataGridView1, {New DataGridViewCellEventArgs(5, Row)})
        Else
            GetType(DataGridView).GetMethod("OnColumnHeaderMouseClick", flags).Invoke(d.DataGridView1, {New DataGridViewCellMouseEventArgs(5, -1, 10, 10, New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))})
        End If
    End Sub

    Private Shared Function Ticks(d As FirmwareUpdateDialog) As String
        ' One character per row: X for ticked, - for not ticked.
        Return String.Concat(d.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) If(CBool(r.Cells(5).Value), "X", "-")))
    End Function

    ''' <summary>
    ''' Lets the next Count transfer dialogs run to their end, noting their title and status texts.
    ''' </summary>
    Private Shared Sub Follow(Count As Integer, Log As List(Of String))
        For i = 1 To Count
            Dialogs.Answer(Of DataTransferDialog)(
                Sub(d) Pump(Function()
                         ' An entry is added only when the title and status differ from the last
                         ' entry, so a long run adds each distinct text once; the dialog counts as
                         ' ended once it has a DialogResult.
                         If Log.LastOrDefault() <> d.Text & ": " & d.Label1.Text Then Log.Add(d.Text & ": " & d.Label1.Text)
                         Return d.DialogResult <> DialogResult.None
                     End Function, 30, "the transfer"))
        Next
    End Sub

    ''' <summary>
    ''' The result dialog's rows: module and "check", "cross" or "" for the download result of its
    ''' file, which picks the row's image (the images are blank placeholders).
    ''' </summary>
    Private Shared Function Results(d As FirmwareUpdateResult) As String
        Dim files As New Dictionary(Of String, String) From {{"uC1", "sdrive_uc1_v5.hex"}, {"uC2", "sdrive_uc2_v3.hex"}, {"IO", "sdrive_io16_v2.s19"}}
        Dim f As Form1 = VbReel1.My.MyProject.Forms.Form1
        Return String.Join(" ", d.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(
            Function(r) r.Cells(0).Value & "=" & {"", "cross", "check"}(f.getDownloadResult(files(CStr(r.Cells(0).Value))) + 1)))
    End Function

    Private Shared Sub Password(Text As String)
        Dialogs.Answer(Of RequestPassword)(
            Sub(d)
                d.TextPassword.Text = Text
                d.OK_Button.PerformClick()
            End Sub)
    End Sub

    Private Shared Sub NoFault(Optional AlsoErrors As Boolean = False)
        ' With AlsoErrors, any seen text that contains "Error" also fails the test.
        Assert.False(Dialogs.Seen.Any(Function(s) s.StartsWith("EXCEPTION") OrElse s.StartsWith("UNEXPECTED") OrElse (AlsoErrors AndAlso s.Contains("Error"))), String.Join(" / ", Dialogs.Seen))
    End Sub

    <Fact>
    Public Sub UpdateFirmwareSendsTheTickedFilesAndShowsTheirResults()
        Ui.Run(Sub()
            Dim f As Form1 = StartProgram()
            Dialogs.Seen.Clear()
            ' A 500 ms delay between files keeps the delay dialogs short.
            mIniVar.InterFileDelay = 500
            Dim rows As String = "", marks As New List(Of String), result As String = "", log As New List(Of String)
            Dialogs.Answer(Of FirmwareUpdateDialog)(
                Sub(d)
                    ' Each row is joined from its first five cells, so the tick column is left
                    ' out.
                    rows = d.ComboBox1.Text & ": " & String.Join(" ", d.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Take(5).Select(Function(c) c.Value))))
                    marks.Add(Ticks(d))
                    ' A header click inverts each tick: X-X becomes -X-.
                    ClickTick(d, -1)
                    marks.Add(Ticks(d))
                    d.ButtonSelectAll.PerformClick()
                    marks.Add(Ticks(d))
                    d.ButtonSelectNone.PerformClick()
                    marks.Add(Ticks(d))
                    ClickTick(d, 0)
                    ClickTick(d, 2)
                    marks.Add(Ticks(d))
                    Pump(Function() d.OK_Button.Enabled, 5, "OK")
                    d.OK_Button.PerformClick()
                End Sub)
            ' Four transfer dialogs are expected: the two ticked files, each followed by a delay
            ' dialog.
            Follow(4, log)
            Dialogs.Answer(Of FirmwareUpdateResult)(
                Sub(d)
                    result = d.ComboBox1.Text & ": " & Results(d)
                    ' the updated device reports a new version
                    File.WriteAllText(DeviceFile, File.ReadAllText(DeviceFile).Replace("identity=1001;2.1;", "identity=1001;2.2;"))
                    File.SetLastWriteTime(DeviceFile, Now.AddSeconds(1))
                    d.Ok_Button.PerformClick()
                End Sub)
            f.UpdateFirmwareToolStripMenuItem.PerformClick()

            Assert.Equal("SampleDrive-1.0.zip: uC1|Application|sdrive_uc1_v5.hex|5|4 uC2|Motor control|sdrive_uc2_v3.hex|3|3 IO|I/O board|sdrive_io16_v2.s19|2|1", rows)
            Assert.Equal({"X-X", "-X-", "XXX", "---", "X-X"}, marks)
            Assert.Equal({Sending & "Erasing Flash...", Sending & "COMPLETE", "File Transfer Delay: COMPLETE",
                          Sending & "Erasing Flash...", Sending & "COMPLETE", "File Transfer Delay: COMPLETE"},
                         log.Where(Function(s) Not s.EndsWith("%") AndAlso Not s.EndsWith(" sec") AndAlso Not s.EndsWith(": ")))
            ' At least one progress step between 0 % and 100 % must have been seen.
            Assert.Contains(log, Function(s) s.StartsWith(Sending) AndAlso s.EndsWith("%") AndAlso s <> Sending & "0%" AndAlso s <> Sending & "100%")
            ' uC2 was not ticked, so it has no result and shows "".
            Assert.Equal("SampleDrive-1.0.zip: uC1=check uC2= IO=check", result)
            ' The firmware files taken out for sending must be gone from the temporary folder
            ' afterwards.
            Assert.Empty(Directory.GetFiles(Path.Combine(mIniVar.TempDir, "Firmware")))
            Assert.Equal("2.2", mIniVar.DeviceVersion)
            Assert.True(Dialogs.SeenText("Using Version 2.1 instead"))
            NoFault(True)
        End Sub)
    End Sub

    <Fact>
    Public Sub AFileTheDeviceRefusesStopsTheUpdate()
        Ui.Run(Sub()
            Dim f As Form1 = StartProgram()
            Dialogs.Seen.Clear()
            mIniVar.InterFileDelay = 500
            Dim result As String = "", log As New List(Of String)
            Dialogs.Answer(Of FirmwareUpdateDialog)(
                Sub(d)
                    Pump(Function() d.OK_Button.Enabled, 5, "OK")
                    d.OK_Button.PerformClick()
                End Sub)
            ' Only the first file is followed; the next transfer dialog is the delay, whose answer
            ' deletes the second file.
            Follow(1, log)
            ' while the delay between the files runs, the second file goes missing
            Dialogs.Answer(Of DataTransferDialog)(Sub(d) File.Delete(Path.Combine(mIniVar.TempDir, "Firmware", "sdrive_io16_v2.s19")))
            Dialogs.Answer(Of FirmwareUpdateResult)(
                Sub(d)
                    result = Results(d)
                    d.Ok_Button.PerformClick()
                End Sub)
            f.UpdateFirmwareToolStripMenuItem.PerformClick()

            Assert.Equal(Sending & "COMPLETE", log.Last())
            Assert.True(Dialogs.SeenText("Error uploading File"))
            ' With the default ticks X-X, the first file succeeds, uC2 is not sent and IO fails.
            Assert.Equal("uC1=check uC2= IO=cross", result)
            Assert.Single(Dialogs.Seen.Where(Function(s) s.StartsWith("File Transfer Delay"))) ' none after the failed file
            NoFault()

            ' a newer package without the device config, preselected and chosen again after the old
            ' one: no file listed, neither the last package's nor after an exception
            Dim dir As String = Path.Combine(Root, "Devices", "SampleDrive"), counts As New List(Of Integer)
            Directory.CreateDirectory(dir)
            File.Copy(Path.Combine(mIniVar.ConfigDir, "SampleDrive", "SampleDrive-1.0.zip"), Path.Combine(dir, "SampleDrive-1.0.zip"))
            ' The 1.1 package holds only an empty hex file and no device configuration.
            Using zip = IO.Compression.ZipFile.Open(Path.Combine(dir, "SampleDrive-1.1.zip"), IO.Compression.ZipArchiveMode.Create)
                zip.CreateEntry("sdrive_uc1_v6.hex")
            End Using
            mIniVar.ConfigDir = Path.Combine(Root, "Devices")
            Dialogs.Seen.Clear()
            Dialogs.Answer(Of FirmwareUpdateDialog)(
                Sub(d) d.BeginInvoke(New Action(Sub()
                                                    counts.Add(d.DataGridView1.Rows.Count)
                                                    d.ComboBox1.SelectedItem = "SampleDrive-1.0.zip"
                                                    counts.Add(d.DataGridView1.Rows.Count)
                                                    d.ComboBox1.SelectedItem = "SampleDrive-1.1.zip"
                                                    counts.Add(d.DataGridView1.Rows.Count)
                                                    d.Cancel_Button.PerformClick()
                                                End Sub)))
            f.UpdateFirmwareToolStripMenuItem.PerformClick()
            ' Three counts: 0 rows for the preselected 1.1, 3 rows for 1.0, and 0 again for 1.1,
            ' so no rows are kept from the earlier package.
            Assert.Equal({0, 3, 0}, counts)
            ' The warning must appear twice: once for the preselected 1.1 and once when 1.1 is
            ' chosen again.
            Assert.Equal(2, Dialogs.Seen.Where(Function(s) s.Contains("Unable to identify connected modules")).Count())
            NoFault()
        End Sub)
    End Sub

    <Fact>
    Public Sub SendFileSendsTheChosenFileWithItsTypeAfterTheServicePassword()
        Ui.Run(Sub()
            Dim f As Form1 = StartProgram()
            Dialogs.Seen.Clear()
            Dim name As String = Path.Combine(Root, "recipe.bin"), log As New List(Of String), line As String = Space(800), lines As New List(Of String)
            ' 6000 zero bytes; the sent size appears in the log line checked below.
            File.WriteAllBytes(name, New Byte(5999) {})
            Password("1234")
            Dialogs.Answer(Of SendFileDialog)(
                Sub(d)
                    d.TextFileName.Text = name
                    d.NumericFileType.Value = 7
                    d.OK_Button.PerformClick()
                End Sub)
            Follow(1, log)
            ' Drains log lines left from start-up, so only lines from the send are read later.
            Do While ZalvoviaLib.ZALVOVIA_GetLogData(Space(800)) <> 0
            Loop
            f.SendFileToolStripMenuItem.PerformClick()

            Assert.Equal({Sending & "Erasing Flash...", Sending & "COMPLETE"}, log.Where(Function(s) Not s.EndsWith("%") AndAlso Not s.EndsWith(": ")))
            Do While ZalvoviaLib.ZALVOVIA_GetLogData(line) <> 0
                lines.Add(ZalvoviaLib.Trim0(line))
                ' The buffer is filled with spaces again before each read, so text from a longer
                ' earlier line does not remain.
                line = Space(800)
            Loop
            ' The log line must carry the file name, the type 7 chosen in the dialog and 6000
            ' bytes.
            Assert.Contains(lines, Function(l) l.EndsWith("TX Download " & name & " (file id 7, protocol , select 6000, 6000 bytes)"))
            NoFault(True)
        End Sub)
    End Sub

    <Fact>
    Public Sub SendFileStopsAtAWrongPasswordAndReportsAFailedSend()
        Ui.Run(Sub()
            Dim f As Form1 = StartProgram()
            Dialogs.Seen.Clear()
            Dim name As String = Path.Combine(Root, "recipe.bin")
            File.WriteAllBytes(name, New Byte(99) {})
            ' the customer password is not the service password: the box stays open, Cancel ends
            Dialogs.Answer(Of RequestPassword)(
                Sub(d)
                    d.TextPassword.Text = "1111"
                    ' BeginInvoke lets the password box finish opening first. The OK click with
                    ' the wrong password leaves the box open, and only Cancel closes it.
                    d.BeginInvoke(New Action(Sub()
                                                 d.OK_Button.PerformClick()
                                                 d.Cancel_Button.PerformClick()
                                             End Sub))
                End Sub)
            f.SendFileToolStripMenuItem.PerformClick()
            Assert.True(Dialogs.SeenText("Wrong password"))
            NoFault() ' an unanswered SendFileDialog would be UNEXPECTED

            ' the file goes missing before it is sent
            Password("1234")
            Dialogs.Answer(Of SendFileDialog)(
                Sub(d)
                    d.TextFileName.Text = name
                    d.OK_Button.PerformClick()
                    ' The file is deleted after OK, so it exists when chosen but is missing when
                    ' it is sent.
                    File.Delete(name)
                End Sub)
            f.SendFileToolStripMenuItem.PerformClick()
            Assert.True(Dialogs.SeenText("Error uploading File"))
            NoFault()
        End Sub)
    End Sub

    <Fact>
    Public Sub SupervisionResumesWhenNoDefinitionFitsTheUpdatedDevice()
        Ui.Run(Sub()
            Dim f As Form1 = StartProgram()
            DeviceMenuTests.ShowMenu(f, "3")
            Dim bus As Control = DeviceMenuTests.Box(f, "3.3")
            SetDeviceValue("1102", "590")
            Pump(Function() bus.Text = "590", 5, "supervision to run")
            Dialogs.Answer(Of FirmwareUpdateDialog)(
                Sub(d)
                    Pump(Function() d.OK_Button.Enabled, 5, "OK")
                    d.OK_Button.PerformClick()
                    ' The only ticked file left is the first, so no delay dialog follows it.
                    File.Delete(Path.Combine(mIniVar.TempDir, "Firmware", "sdrive_uc1_v5.hex")) ' no delay dialog follows
                End Sub)
            Dialogs.Answer(Of FirmwareUpdateResult)(
                Sub(d)
                    ' the device now reports an identity that no definition file fits
                    File.WriteAllText(DeviceFile, File.ReadAllText(DeviceFile).Replace("identity=1001;2.1;SampleDrive", "identity=1001;2.1;OtherDrive"))
                    File.SetLastWriteTime(DeviceFile, Now.AddSeconds(1))
                    d.Ok_Button.PerformClick()
                End Sub)
            f.UpdateFirmwareToolStripMenuItem.PerformClick()
            Assert.True(Dialogs.SeenText("Cannot find  Device Data Definition file"))
            SetDeviceValue("1102", "600")
            ' After the failed lookup, supervision of 3.3 must run again and show the next device
            ' value within 5 s.
            Pump(Function() bus.Text = "600", 5, "supervision to resume")
        End Sub)
    End Sub

End Class
