''' <summary>
''' Starts written here (after Fresh, dialogs answered beforehand) and their dialogs' answers.
''' </summary>
Friend Module Starts
    ''' <summary>
    ''' The ini lines are appended before Form1's default instance is first fetched, so its startup
    ''' reads them; the tests below pass ConnectionString and DeviceID this way. mAutoLoadFileName
    ''' is set by reflection only after Show.
    ''' </summary>
    Function Launch(Optional IniLines() As String = Nothing, Optional AutoLoadFileName As String = "") As Form1
        If IniLines IsNot Nothing Then File.AppendAllLines(IniFileName(), IniLines)
        Dim f As Form1 = VbReel1.My.MyProject.Forms.Form1
        f.Show()
        SetField(f, "mAutoLoadFileName", AutoLoadFileName)
        Return f
    End Function

    ''' <summary>
    ''' OK becomes enabled only after the port choice has been processed, so the answer pumps
    ''' messages until then instead of clicking at once.
    ''' </summary>
    Sub AnswerSettings()
        Dialogs.Answer(Of CommSettingsDialog)(Sub(d)
                                                  d.cboPort.SelectedItem = "COM1"
                                                  Pump(Function() d.OK_Button.Enabled, 5, "OK enabled")
                                                  d.OK_Button.PerformClick()
                                              End Sub)
    End Sub

    ''' <summary>
    ''' With the device as source (FromWorkspace False), a transfer runs and may end in the
    ''' TransferErrorDialog. That answer is registered with Maybe:=True because the dialog need not
    ''' appear.
    ''' </summary>
    Sub AnswerDataSetup(Optional FromWorkspace As Boolean = False)
        Dialogs.Answer(Of DataDirectionDialog)(Sub(d)
                                                   d.RadioWorkspace.Checked = FromWorkspace
                                                   d.OK_Button.PerformClick()
                                               End Sub)
        If Not FromWorkspace Then Dialogs.Answer(Of TransferErrorDialog)(Sub(d) d.Close_Button.PerformClick(), Maybe:=True)
    End Sub

    Sub WaitAnswered(f As Form1, Optional Link As String = "Connected")
        ' The start counts as over only when every prepared answer has been used, the link label
        ' shows Link and the main form is the only one open. A leftover answer or an extra dialog
        ' makes the wait fail.
        Pump(Function() Dialogs.Pending() = 0 AndAlso f.LinkStatusLabel1.Text = Link AndAlso Application.OpenForms.Count = 1, 30, "the start to end")
        Wait(0.7) ' the menus follow every 5th tick
    End Sub

    ' Every row and column of a grid can be reached: it lies inside its tab page, scroll bars included.
    Sub AssertInsideItsPage(Grid As DataGridView)
        Assert.True(Grid.Parent.ClientRectangle.Contains(Grid.Bounds), Grid.Name & " " & Grid.Bounds.ToString() & " in " & Grid.Parent.ClientRectangle.ToString())
    End Sub

    Function TableValue(Addr As UShort) As String
        Dim t As UShort, s As String = Space(256)
        ' The library writes the value as text into the 256-space buffer and its type code into t,
        ' which is ignored; Trim0 cuts the text out.
        ZalvoviaLib.ZALVOVIA_GetVarValue(Addr, t, s)
        Return ZalvoviaLib.Trim0(s)
    End Function
End Module

''' <summary>
''' Connecting to the device: the Communication tab, the startup connection and the Device Info tab.
''' </summary>
Public Class ConnectionTests

    <Fact>
    Public Sub CommunicationTabDisconnectsConnectsAndSaves()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   f.ToolStripViewComm.PerformClick()
                   ' The port list is the device file's ports= entry, COM1|COM3, which the next
                   ' test edits.
                   Assert.Equal({"COM1", "COM3"}, f.cboPort.Items.Cast(Of String)())
                   Assert.Equal("COM1 9600 247", f.cboPort.Text & " " & f.cboBaud.Text & " " & f.txtAddress.Text)
                   ' The program starts connected, so the button first reads Disconnect.
                   Pump(Function() f.TestConnButton.Text = "Disconnect", 2, "Disconnect")

                   f.TestConnButton.PerformClick()
                   Assert.True(Dialogs.SeenText("Disconnected"))
                   Pump(Function() f.LinkStatusLabel1.Text = "Disconnected" AndAlso f.TestConnButton.Text = "Connect", 2, "disconnected")
                   Assert.False(f.DeviceToolStripMenuItem.Enabled)

                   ' An address of 300 disables both buttons, while 0xF7 (247, the address shown
                   ' at start) enables them, so the field accepts hex as well as decimal.
                   f.txtAddress.Text = "300"
                   Pump(Function() Not f.TestConnButton.Enabled AndAlso Not f.SaveConnButton.Enabled, 2, "buttons disabled")
                   f.txtAddress.Text = "0xF7"
                   Pump(Function() f.TestConnButton.Enabled AndAlso f.SaveConnButton.Enabled, 2, "buttons enabled")

                   f.TestConnButton.PerformClick()
                   Assert.True(Dialogs.SeenText("Connection Successful!"))
                   Pump(Function() f.LinkStatusLabel1.Text = "Connected" AndAlso f.TestConnButton.Text = "Disconnect", 2, "connected")
                   Assert.Equal(Color.Lime, f.LinkStatusLabel1.BackColor)
                   For Each m As ToolStripMenuItem In {f.DeviceToolStripMenuItem, f.ReadDataMenuItem3, f.ToolStripMenuItem6, f.ToolStripViewInfo, f.ToolStripViewComm}
                       Assert.True(m.Enabled, m.Text)
                   Next

                   Dialogs.ChooseFile(Path.Combine(Root, "conn.xml"))
                   f.SaveConnButton.PerformClick()
                   ' The address is saved as it was typed, 0xF7, and is not converted to 247.
                   Assert.Contains("port=""COM1"" baud=""9600"" address=""0xF7""", File.ReadAllText(mIniVar.ProjectFileName))
               End Sub)
    End Sub

    <Fact>
    Public Sub ConnectFailsOnAWrongAddressAndOnAPortGone()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   f.ToolStripViewComm.PerformClick()
                   f.TestConnButton.PerformClick()
                   Pump(Function() f.TestConnButton.Text = "Connect", 2, "disconnected")

                   ' No device answers at address 5, so connecting fails and the link label is
                   ' left empty rather than showing Disconnected.
                   f.txtAddress.Text = "5"
                   f.TestConnButton.PerformClick()
                   Assert.True(Dialogs.SeenText("Cannot connect to Device"))
                   Pump(Function() f.LinkStatusLabel1.Text = "" AndAlso Not f.DeviceToolStripMenuItem.Enabled, 2, "no answer")

                   f.txtAddress.Text = "247"
                   ' COM1 is dropped from the device's port list, with the write time moved ahead
                   ' as in EditDevice, so connecting on COM1 now fails when the port is opened.
                   File.WriteAllText(DeviceFile, File.ReadAllText(DeviceFile).Replace("ports=COM1|COM3", "ports=COM3"))
                   File.SetLastWriteTime(DeviceFile, Now.AddSeconds(1))
                   f.TestConnButton.PerformClick()
                   Assert.True(Dialogs.SeenText("Cannot open specified COM port"))
                   Pump(Function() f.LinkStatusLabel1.Text = "Disconnected", 2, "port closed")
               End Sub)
    End Sub

    <Fact>
    Public Sub StartRetriesThroughTheConnectionDialog()
        Ui.Run(Sub()
                   Fresh()
                   ' Answers are queued in the order the dialogs open. The identification error on
                   ' COM3 is retried, the settings dialog picks COM1, and then the data setup
                   ' follows; the saved connection string shows that COM1 replaced COM3.
                   Dialogs.Answer(Of ErrorDialogWithOffline)(Sub(d) d.Retry_Button.PerformClick())
                   AnswerSettings()
                   AnswerDataSetup()
                   Dim f As Form1 = Launch({"ConnectionString=COM3:9600,E,8,1@247"})
                   WaitAnswered(f)
                   Assert.Contains(Dialogs.Seen, Function(s) s.Contains("Cannot read Device Identification string COM3:9600,E,8,1@247"))
                   Assert.Equal("COM1:9600,E,8,1@247", mIniVar.ConnectionString)
                   Assert.True(f.ToolStripViewInfo.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub AnotherDeviceAsksToProceed()
        Ui.Run(Sub()
                   Fresh()
                   ' Declining the other device opens the settings dialog, after which the
                   ' question comes again and is accepted. The DeviceID 1002 from the ini is then
                   ' replaced by the connected device's 1001.
                   Dialogs.Click("Proceed anyway?", "No")
                   AnswerSettings()
                   Dialogs.Click("Proceed anyway?", "Yes")
                   AnswerDataSetup()
                   Dim f As Form1 = Launch({"DeviceID=1002"})
                   WaitAnswered(f)
                   Assert.Contains(Dialogs.Seen, Function(s) s.Contains("Expected Device: SampleDrive [ID 1002]"))
                   Assert.Equal("1001", mIniVar.DeviceID)
                   Assert.True(f.DeviceToolStripMenuItem.Enabled)

                   ' Cancel: connected, but no identity and no device menus
                   Fresh()
                   Dialogs.Click("Proceed anyway?", "Cancel")
                   f = Launch({"DeviceID=1002"})
                   WaitAnswered(f)
                   Assert.Equal("", mIniVar.DeviceName & mIniVar.DeviceID)
                   Assert.False(f.DeviceToolStripMenuItem.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub StartWorksOffLine()
        Ui.Run(Sub()
                   Fresh()
                   Dialogs.Answer(Of ErrorDialogWithOffline)(Sub(d) d.OffLine_Button.PerformClick())
                   Dim f As Form1 = Launch({"ConnectionString=COM5:9600,E,8,1@247"})
                   WaitAnswered(f, "Disconnected")
                   Assert.True(Dialogs.SeenText("Cannot open specified COM port COM5:9600,E,8,1@247"))
                   Assert.Equal("Off-Line", f.ToolStripOffLine.Text)
                   ' COM5 is not in the device's port list, so opening fails. Off-Line leaves the
                   ' link Disconnected, and of the menus checked only the device menu and the
                   ' communication view are disabled.
                   Assert.Equal({False, True, True, False}, {f.DeviceToolStripMenuItem.Enabled, f.ToolStripMenuItem6.Enabled, f.DeviceParamsToolStripMenuItem.Enabled, f.ToolStripViewComm.Enabled})
               End Sub)
    End Sub

    <Fact>
    Public Sub DeviceInfoListsTheIdentityAndExportsIt()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   f.ToolStripViewInfo.PerformClick()
                   AssertInsideItsPage(f.DataGridView1)
                   Dim csv As String = Path.Combine(Root, "info.csv")
                   Dialogs.ChooseFile(csv)
                   f.Button1.PerformClick()
                   Assert.True(Dialogs.SeenText("Saved to " & csv))
                   ' The export writes one Name;Value line per identity row, including the
                   ' connection string.
                   Assert.Equal({"Device ID;1001", "Device Name;SampleDrive", "Device Version;2.1", "Data Model File;default-1.0.xml",
                                "Data Model Version;2.1", "Package Version;1.0", "Connection;COM1:9600,E,8,1@247", "Protocol;Modbus RTU"},
                                File.ReadAllLines(csv))
               End Sub)
    End Sub

End Class
