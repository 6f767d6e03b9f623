''' <summary>
''' Workspace files from the File menu: New, Open, Save, Save As and Exit.
''' </summary>
Public Class WorkspaceTests

    ' SpeedSetpoint (Float32), 1500.0 on the device
    Private Const Setpoint As UShort = 1003

    ''' <summary>
    ''' Changes the setpoint in the program's variables. Save writes it (1300.0 below), and New
    ''' replaces it with the device's 1500.0.
    ''' </summary>
    Private Shared Sub Edit(Value As String)
        ZalvoviaLib.ZALVOVIA_SetVarValue(Setpoint, ZalvoviaLib.ZALVOVIA_DATA_TYPE.T_FLOAT32, Value, 0)
    End Sub

    ' A workspace saved by the program, with Setpoint 1234.5 in the file.
    Private Shared Function SavedWorkspace() As String
        ' Saves the running program's workspace through Save As, then edits the file so Setpoint
        ' reads 1234.5 there while the device still holds 1500.0. A table showing 1234.5 then
        ' proves the value came from the file. The program from this start stays running for the
        ' caller.
        Dim f As Form1 = StartProgram()
        Dim ws As String = Path.Combine(Root, "saved.xml")
        Dialogs.ChooseFile(ws)
        f.SaveAsToolStripMenuItem.PerformClick()
        ' Replace changes every value="1500.0" in the file, not only the setpoint's.
        File.WriteAllText(ws, File.ReadAllText(ws).Replace("value=""1500.0""", "value=""1234.5"""))
        Return ws
    End Function

    <Fact>
    Public Sub SaveAsSaveAndOpenBringTheEditedValueBack()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   ' The file name and the string value carry &, ', ", < and >. Save and load must
                   ' escape and unescape them as XML for the name to come back unchanged at the
                   ' end.
                   Dim ws As String = Path.Combine(Root, "R&D's ws.xml"), name As String = "A&B <""1"">"
                   Edit("1200.0")
                   ZalvoviaLib.ZALVOVIA_SetVarValue(1010, ZalvoviaLib.ZALVOVIA_DATA_TYPE.T_STRING, name, 0)
                   ' The edits mark the workspace Modified, and a successful Save As clears it.
                   Pump(Function() f.ToolStripModStatus1.Text = "Modified", 2, "Modified")
                   Dialogs.ChooseFile(ws)
                   f.SaveAsToolStripMenuItem.PerformClick()
                   Assert.Equal(ws, mIniVar.ProjectFileName)
                   Assert.True(Dialogs.SeenText("Saved to " & ws))
                   Pump(Function() f.ToolStripModStatus1.Text = "", 2, "Modified cleared")
                   ' The header holds the device's id, version, name and data model file.
                   Assert.Contains("id=""1001"" version=""2.1"" name=""SampleDrive"" DataModelFile=""default-1.0.xml""", File.ReadAllText(ws))

                   Edit("1300.0")
                   f.SaveToolStripMenuItem.PerformClick()
                   ' Save with a file name already set shows no file dialog. 0x3EB is the
                   ' setpoint's address, 1003.
                   Assert.Equal(0, Dialogs.Pending())
                   Assert.Contains("internalId=""0x3EB"" type=""Float32"" value=""1300.0""", File.ReadAllText(ws))

                   ' Both values are changed to 1.0 and "x" before Open, so the checks below only
                   ' pass if Open reads them back from the file.
                   Edit("1.0")
                   ZalvoviaLib.ZALVOVIA_SetVarValue(1010, ZalvoviaLib.ZALVOVIA_DATA_TYPE.T_STRING, "x", 0)
                   Dialogs.ChooseFile(ws)
                   AnswerDataSetup(FromWorkspace:=True)
                   f.OpenToolStripMenuItem.PerformClick()
                   WaitAnswered(f)
                   Assert.Equal("1300.0", TableValue(Setpoint))
                   Assert.Equal(name, TableValue(1010))
                   ' None of the dialog texts seen may start with EXCEPTION or UNEXPECTED.
                   Assert.DoesNotContain(Dialogs.Seen, Function(s) s.StartsWith("EXCEPTION") OrElse s.StartsWith("UNEXPECTED"))
               End Sub)
    End Sub

    ''' <summary>
    ''' A workspace named on the command line supplies the connection, the device and the values,
    ''' even when the command line also names another connection.
    ''' </summary>
    <Fact>
    Public Sub CommandLineWorkspaceGivesDeviceConnectionAndParameters()
        Ui.Run(Sub()
                   Dim ws As String = SavedWorkspace()
                   Fresh(KnownDevice:=False)
                   Dialogs.Seen.Clear()
                   AnswerDataSetup(FromWorkspace:=True)
                   Dim f As Form1 = Launch({"ConnectionString=COM3:19200,E,8,1@5"}, ws)
                   WaitAnswered(f)
                   ' The only dialog is the data setup one. No connection question comes up
                   ' although the device is not known.
                   Assert.Equal(1, Dialogs.Seen.Count) ' data setup only
                   ' The command line's COM3 connection at address 5 is overridden by the
                   ' connection saved in the workspace.
                   Assert.Equal("COM1:9600,E,8,1@247", mIniVar.ConnectionString)
                   Assert.Equal("1234.5", TableValue(Setpoint))
                   Assert.Equal("Device Menu - SampleDrive 1.0", f.TreeView1.Nodes(0).Text)
               End Sub)
    End Sub

    ''' <summary>
    ''' When the connection fails and Off-line is chosen, the program stays Disconnected. The
    ''' toolbar's first button still opens a workspace and fills the table from it.
    ''' </summary>
    <Fact>
    Public Sub OffLineOpenLoadsTheFileWithoutDevice()
        Ui.Run(Sub()
                   Dim ws As String = SavedWorkspace()
                   ' the access level saved in the workspace (Service) is kept
                   File.WriteAllText(ws, File.ReadAllText(ws).Replace("""0x3F4"" type=""Enum"" value=""1""", """0x3F4"" type=""Enum"" value=""2"""))
                   Fresh()
                   Dialogs.Answer(Of ErrorDialogWithOffline)(Sub(d) d.OffLine_Button.PerformClick())
                   Dim f As Form1 = Launch({"ConnectionString=COM5:9600,E,8,1@247"})
                   WaitAnswered(f, "Disconnected")
                   Dialogs.ChooseFile(ws)
                   f.ButtonBar0.PerformClick()
                   Assert.Equal("1234.5", TableValue(Setpoint))
                   Assert.Equal("2", TableValue(1012))
                   Assert.Equal("Disconnected", f.LinkStatusLabel1.Text)
                   ' The last dialog seen is the file dialog, so no other dialog follows the
                   ' off-line open.
                   Assert.StartsWith("Open Device Workspace...", Dialogs.Seen.Last())
               End Sub)
    End Sub

    ''' <summary>
    ''' A missing command-line file leaves no project name. A file that is not a workspace reports
    ''' corruption but keeps the connected device and its menu usable.
    ''' </summary>
    <Fact>
    Public Sub OpenOfNoWorkspaceOrOfAMissingFile()
        Ui.Run(Sub()
                   ' A missing workspace on the command line: the start goes on.
                   Dim f As Form1 = StartProgram(AutoLoadFileName:=Path.Combine(Root, "none.xml"))
                   Assert.Equal("", mIniVar.ProjectFileName)

                   Dim bad As String = Path.Combine(Root, "bad.xml")
                   File.WriteAllText(bad, "not a workspace")
                   Dialogs.ChooseFile(bad)
                   AnswerDataSetup()
                   f.OpenToolStripMenuItem.PerformClick()
                   WaitAnswered(f)
                   Assert.True(Dialogs.SeenText("File Corrupted. Workspace might not have been correctly loaded"))
                   Assert.Equal("SampleDrive", mIniVar.DeviceName)
                   Assert.True(f.DeviceToolStripMenuItem.Enabled)
               End Sub)
    End Sub

    ''' <summary>
    ''' New asks for the connection again, retrying after a failed address, and reads the device
    ''' without offering workspace data.
    ''' </summary>
    <Fact>
    Public Sub NewAsksTheConnectionAndReadsTheDevice()
        Ui.Run(Sub()
                   ' Only the program this starts is used; the returned file name is not needed.
                   SavedWorkspace()
                   Dim f As Form1 = VbReel1.My.MyProject.Forms.Form1
                   Edit("1.0")
                   ' A wrong address keeps the dialog open for another try.
                   Dim afterFailure As DialogResult = DialogResult.OK
                   Dialogs.Answer(Of CommSettingsDialog)(Sub(d)
                                                             d.cboPort.SelectedItem = "COM1"
                                                             d.txtAddress.Text = "5"
                                                             Pump(Function() d.OK_Button.Enabled, 5, "OK enabled")
                                                             d.OK_Button.PerformClick()
                                                             ' After the failed try with address 5 the dialog
                                                             ' result is still None, so the dialog stays open for
                                                             ' the second OK with 247.
                                                             afterFailure = d.DialogResult
                                                             d.txtAddress.Text = "247"
                                                             d.OK_Button.PerformClick()
                                                         End Sub)
                   Dim offered As Boolean = True
                   Dialogs.Answer(Of DataDirectionDialog)(Sub(d)
                                                              ' New has no workspace, so the workspace choice must
                                                              ' be disabled.
                                                              offered = d.RadioWorkspace.Enabled
                                                              d.OK_Button.PerformClick()
                                                          End Sub)
                   ' Maybe:=True lets the test pass whether or not a transfer error dialog comes
                   ' up.
                   Dialogs.Answer(Of TransferErrorDialog)(Sub(d) d.Close_Button.PerformClick(), Maybe:=True)
                   f.NewToolStripMenuItem.PerformClick()
                   WaitAnswered(f)
                   Assert.Equal(DialogResult.None, afterFailure)
                   Assert.False(offered)
                   Assert.Equal("", mIniVar.ProjectFileName)
                   ' The table holds the device's 1500.0 again, not the edited 1.0, and no project
                   ' file is set.
                   Assert.Equal("1500.0", TableValue(Setpoint))
               End Sub)
    End Sub

    ''' <summary>
    ''' Exit closes the link and remembers the window bounds and the workspace, and the next start
    ''' restores them.
    ''' </summary>
    <Fact>
    Public Sub ExitSavesAndTheNextStartComesBack()
        Ui.Run(Sub()
                   Dim ws As String = SavedWorkspace()
                   Dim f As Form1 = VbReel1.My.MyProject.Forms.Form1
                   f.Location = New Point(40, 30)
                   f.Size = New Size(900, 640)
                   f.ExitToolStripMenuItem.PerformClick()
                   Assert.True(f.IsDisposed)
                   Dim link, tx, rx As Short
                   ZalvoviaLib.ZALVOVIA_GetCommStatus(link, tx, rx)
                   ' A link status of 0 after Exit shows the communication was closed.
                   Assert.Equal(0, link)

                   ' The next start, as a new process
                   mIniVar = New INI_VARS
                   AnswerDataSetup(FromWorkspace:=True)
                   ' Launch with no arguments reopens the last workspace, with its connection and
                   ' the file's 1234.5.
                   f = Launch()
                   WaitAnswered(f)
                   ' The location and size set before Exit come back.
                   Assert.Equal(New Rectangle(40, 30, 900, 640), f.Bounds)
                   Assert.Equal(ws, mIniVar.ProjectFileName)
                   Assert.Equal("COM1:9600,E,8,1@247", mIniVar.ConnectionString)
                   Assert.Equal("1234.5", TableValue(Setpoint))
               End Sub)
    End Sub

End Class
