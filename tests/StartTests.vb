''' <summary>
''' The program's start on the sample device.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartEndsConnectedWithThePackageMenus()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   ' The device name can reach the status bar after "Connected" does, so the test
                   ' waits up to 5 s for it.
                   Pump(Function() f.DeviceStrip1.Text = "SampleDrive", 5, "the device name in the status bar")
                   Assert.Equal("Connected", f.LinkStatusLabel1.Text)
                   Assert.Equal("COM1:9600,E,8,1@247", f.PortSettingsStrip1.Text)
                   Assert.Equal("Modbus RTU", f.ProtocolTypeStrip1.Text)
                   Dim root As TreeNode = f.TreeView1.Nodes(0)
                   Assert.Equal("Device Menu - SampleDrive 1.0", root.Text)
                   ' The names of the menu tree's top-level nodes, in order.
                   Assert.Equal({"1", "2", "3", "4"}, root.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Name).ToArray())
                   Assert.True(f.DeviceToolStripMenuItem.Enabled)
                   Assert.True(f.TabPage3.Controls.ContainsKey("EBox2"), "the first menu's parameters are drawn")
               End Sub)
    End Sub

    ' Packages 10.0 and 9.0 of the sample device beside each other in the test's own Devices folder.
    Private Shared Sub TwoPackages()
        ' Both files are copies of the same 1.0 package, so only the version in the file name
        ' differs. The appended ConfigDir line points the program at this folder.
        Dim dir As String = Path.Combine(Root, "Devices", "SampleDrive")
        Directory.CreateDirectory(dir)
        ' A text comparison would rank "9.0" above "10.0", because "9" sorts after "1". Expecting
        ' 10.0 therefore checks that versions are compared as numbers.
        For Each v As String In {"10.0", "9.0"}
            File.Copy(Path.Combine(BinDir, "Devices", "SampleDrive", "SampleDrive-1.0.zip"), Path.Combine(dir, "SampleDrive-" & v & ".zip"))
        Next
        File.AppendAllLines(IniFileName(), {"ConfigDir=" & Path.Combine(Root, "Devices")})
    End Sub

    <Fact>
    Public Sub TheNewestPackageIsUsed()
        Ui.Run(Sub()
                   ' Fresh must come before TwoPackages: it makes a new Root and settings file,
                   ' which would otherwise replace the appended ConfigDir line.
                   Fresh()
                   TwoPackages()
                   AnswerDataSetup()
                   Dim f As Form1 = Launch()
                   WaitAnswered(f)
                   Assert.Equal("Device Menu - SampleDrive 10.0", f.TreeView1.Nodes(0).Text)

                   ' A device version that no package has: the nearest definition, of the newest package.
                   Fresh()
                   TwoPackages()
                   ' Changes the identity's version so that no package matches it. The answer for
                   ' the question this raises is registered before the program starts.
                   File.WriteAllText(DeviceFile, File.ReadAllText(DeviceFile).Replace("identity=1001;2.1;", "identity=1001;2.2;"))
                   Dialogs.Click("Proceed anyway?", "Yes")
                   AnswerDataSetup()
                   f = Launch()
                   WaitAnswered(f)
                   Assert.Equal("Device Menu - SampleDrive 10.0", f.TreeView1.Nodes(0).Text)
               End Sub)
    End Sub

End Class
