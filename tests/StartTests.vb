''' <summary>
''' The program's start on the sample device.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartEndsConnectedWithThePackageMenus()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   Pump(Function() f.DeviceStrip1.Text = "SampleDrive", 5, "the device name in the status bar")
                   Assert.Equal("Connected", f.LinkStatusLabel1.Text)
                   Assert.Equal("COM1:9600,E,8,1@247", f.PortSettingsStrip1.Text)
                   Assert.Equal("Modbus RTU", f.ProtocolTypeStrip1.Text)
                   Dim root As TreeNode = f.TreeView1.Nodes(0)
                   Assert.Equal("Device Menu - SampleDrive 1.0", root.Text)
                   Assert.Equal({"1", "2", "3", "4"}, root.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Name).ToArray())
                   Assert.True(f.DeviceToolStripMenuItem.Enabled)
                   Assert.True(f.TabPage3.Controls.ContainsKey("EBox2"), "the first menu's parameters are drawn")
               End Sub)
    End Sub

End Class
