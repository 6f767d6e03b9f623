''' <summary>
''' Device menu data jobs on the sample device: data setup, Read/Write, data files and Compare.
''' </summary>
Public Class DataTests

    ''' <summary>
    ''' Reads one address straight from the device into a 256-character buffer that the library
    ''' fills and Trim0 then cuts. "Save Read Vars" is set to 0 only around this read and back to 1
    ''' after it. That lets a test read the device next to the program's table, as where the table
    ''' holds 7.5 for address 1004 while the device still gives 5.0. The type filled into t is not
    ''' used.
    ''' </summary>
    Friend Shared Function DeviceValue(Addr As UShort) As String
        Dim t As UShort, s As String = Space(256)
        ZalvoviaLib.ZALVOVIA_SetIniVar("Save Read Vars", "0")
        ZalvoviaLib.ZALVOVIA_ReadValue(Addr, t, s)
        ZalvoviaLib.ZALVOVIA_SetIniVar("Save Read Vars", "1")
        Return ZalvoviaLib.Trim0(s)
    End Function

    ''' <summary>
    ''' Reads the program's own table, not the device. A return code other than 1 from the library
    ''' gives Nothing instead of the buffer's text.
    ''' </summary>
    Friend Shared Function TableValue(Addr As UShort) As String
        Dim t As UShort, s As String = Space(256)
        Return If(ZalvoviaLib.ZALVOVIA_GetVarValue(Addr, t, s) = 1, ZalvoviaLib.Trim0(s), Nothing)
    End Function

    ''' <summary>
    ''' A grid's rows, cells joined by ";".
    ''' </summary>
    Friend Shared Function Rows(g As DataGridView) As String()
        ' Rows are taken in grid order and each cell's Value is joined as it stands. A row with
        ' cells "0x3F0" and "Speed loop integral time" becomes "0x3F0;Speed loop integral time",
        ' and tests compare these strings whole.
        Return g.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join(";", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value))).ToArray()
    End Function

    ''' <summary>
    ''' The panel's value box of the parameter with that menu number.
    ''' </summary>
    Private Shared Function PanelText(f As Form1, Number As String) As String
        ' The trailing space keeps "2.5" from matching a label such as "2.51 ...". First throws
        ' when no label matches, which fails the test at once. The label's Tag names its paired
        ' EBox control.
        Dim lbl = f.TabPage3.Controls.OfType(Of Label)().First(Function(l) l.Name.StartsWith("LBox") AndAlso l.Text.StartsWith(Number & " "))
        Return f.TabPage3.Controls("EBox" & lbl.Tag).Text
    End Function

    ''' <summary>
    ''' Answers the next DataCompareDialog; the list then holds "heading1/heading2" and its rows.
    ''' </summary>
    Private Shared Function AnswerCompare() As List(Of String)
        ' The answer must be registered before the caller clicks the menu item, and the list stays
        ' empty until the dialog appears. The callback reads both column headings and then every
        ' row before closing, so the returned list holds the headings first and the rows after.
        Dim seen As New List(Of String)
        Dialogs.Answer(Of DataCompareDialog)(Sub(d)
                                                 seen.Add(d.ColumnValue1.HeaderText & "/" & d.ColumnValue2.HeaderText)
                                                 seen.AddRange(Rows(d.DataGridView1))
                                                 d.Close_Button.PerformClick()
                                             End Sub)
        Return seen
    End Function

    ''' <summary>
    ''' Starting with two addresses (1008 and 1062) missing on the device gives two read errors, and
    ''' the table then holds device values. The second start loads a saved workspace instead, so the
    ''' table follows the file while the device keeps its own value.
    ''' </summary>
    <Fact>
    Public Sub DataSetupReadsTheDeviceOrLoadsTheWorkspaceFile()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram(Lacking:={"1008", "1062"})
                   Assert.True(Dialogs.SeenText("Transfer Errors: 2 variables could not be read"))
                   Assert.Equal("1800.0", TableValue(1002))

                   Dim ws As String = Path.Combine(Root, "ws.xml")
                   Dialogs.ChooseFile(ws)
                   f.SaveAsToolStripMenuItem.PerformClick()
                   ' 0x3EC is 1004 in hex. Only that variable's saved value changes from 5.0 to
                   ' 7.5, so the workspace and the device now differ.
                   File.WriteAllText(ws, File.ReadAllText(ws).Replace("""0x3EC"" type=""Float32"" value=""5.0""", """0x3EC"" type=""Float32"" value=""7.5"""))
                   Fresh()
                   Dialogs.Reset()
                   ' The ini file names the workspace as the project file, and the answer picks
                   ' the workspace option in the dialog that asks where the data comes from on
                   ' start.
                   File.AppendAllLines(IniFileName(), {"ProjectFileName=" & ws})
                   Dialogs.Answer(Of DataDirectionDialog)(Sub(d)
                                                              d.RadioWorkspace.Checked = True
                                                              d.OK_Button.PerformClick()
                                                          End Sub)
                   f = VbReel1.My.MyProject.Forms.Form1
                   f.Show()
                   SetField(f, "mAutoLoadFileName", "")
                   ' Waits up to 30 seconds until no answer is still pending, the link shows
                   ' Connected and only the main form is open.
                   Pump(Function() Dialogs.Pending() = 0 AndAlso f.LinkStatusLabel1.Text = "Connected" AndAlso Application.OpenForms.Count = 1, 30, "the program to connect")
                   Wait(1)
                   ' 7.5 in the table against 5.0 on the device shows the workspace was loaded and
                   ' the device was not read into the table. The absence of read errors and the
                   ' empty modified mark follow from that.
                   Assert.Equal("7.5", TableValue(1004))
                   Assert.Equal("5.0", DeviceValue(1004))
                   Assert.False(Dialogs.SeenText("could not be read"))
                   Assert.Equal("", f.ToolStripModStatus1.Text)
               End Sub)
    End Sub

    ''' <summary>
    ''' Reads the device again after two device values change. The panel and tree must follow the
    ''' new data, the addresses the device lacks must be listed, and a changed connection setting
    ''' must turn the read into an error.
    ''' </summary>
    <Fact>
    Public Sub ReadFromDeviceRedrawsPanelAndTreeAndListsWhatFailed()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram(Lacking:={"1008", "1062"})
                   f.TreeView1.SelectedNode = f.TreeView1.Nodes.Find("2", True)(0)
                   Assert.Equal("5.0", PanelText(f, "2.5"))
                   ' Node "2-1" starts gray, and after the read it must show the normal window
                   ' text color.
                   Dim advanced As TreeNode = f.TreeView1.Nodes.Find("2-1", True)(0)
                   Assert.Equal(Color.Gray, advanced.ForeColor)
                   SetDeviceValue("1004", "8.5")
                   SetDeviceValue("1020", "2")
                   Dim errors() As String = Nothing
                   Dialogs.Answer(Of TransferErrorDialog)(Sub(d)
                                                              errors = Rows(d.DataGridView1)
                                                              d.Close_Button.PerformClick()
                                                          End Sub)
                   f.ReadDataMenuItem3.PerformClick()
                   Pump(Function() Dialogs.Pending() = 0 AndAlso Application.OpenForms.Count = 1, 10, "the read")
                   ' Each row is address;name. 0x3F0 is 1008 and 0x426 is 1062 in hex, the two
                   ' addresses the device lacks.
                   Assert.Equal({"0x3F0;Speed loop integral time", "0x426;Brake engage delay"}, errors)
                   Assert.Equal("8.5", PanelText(f, "2.5"))
                   Assert.Equal(SystemColors.WindowText, advanced.ForeColor)
                   Assert.False(Dialogs.SeenText("Cannot read"))

                   ' The device file now points at another port and is dated 3 seconds ahead, so
                   ' its write time differs from before. After that, the toolbar read must fail
                   ' with an error.
                   File.WriteAllText(DeviceFile, File.ReadAllText(DeviceFile).Replace("port=COM1", "port=COM3"))
                   File.SetLastWriteTime(DeviceFile, Now.AddSeconds(3))
                   f.ButtonBar1.PerformClick()
                   Assert.True(Dialogs.SeenText("Cannot read Device Data"))
               End Sub)
    End Sub

    <Fact>
    Public Sub WriteToDeviceWritesEveryWritableParameterOrReportsTheRefusal()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   ' The extra "r" field on the 1009 line makes the write fail. The confirmation
                   ' is answered Yes first, so the error message comes from the write itself.
                   SetDeviceLine("1009", "1009;8;5.0;r")
                   Dialogs.Click("write current Parameter Set", "Yes")
                   f.WriteDataMenuItem8.PerformClick()
                   Assert.True(Dialogs.SeenText("Error writing parameters to Device"))

                   ' Restoring the line lets the later writes succeed.
                   SetDeviceLine("1009", "1009;8;5.0")
                   ' After the function ran, its address is in the write list too; the write runs no stage.
                   Assert.Equal(1, ZalvoviaLib.ZALVOVIA_WriteValue(1200, ZalvoviaLib.ZALVOVIA_DATA_TYPE.T_FUNCTION, "1"))
                   ' The function write returns 1, and its result must reach address 1203 within 5
                   ' seconds before the write list is checked for the entry "1200;13;1".
                   Pump(Function() DeviceValue(1203) = "0.412", 5, "the function stage")
                   Assert.Contains("1200;13;1", DeviceXml.BuildWriteVarList())
                   ' Two device values are changed so the toolbar write has something to
                   ' overwrite. Afterwards the device must hold the table's 5.0 and "Conveyor 1"
                   ' again, and 1062 must hold 100.
                   SetDeviceValue("1004", "9.0")
                   SetDeviceValue("1010", "Other")
                   Dialogs.Reset()
                   Dialogs.Click("write current Parameter Set", "Yes")
                   f.ButtonBar2.PerformClick()
                   ' Any dialog text besides the confirmation would mean an error during the
                   ' write.
                   Assert.Empty(Dialogs.Seen.Where(Function(s) Not s.Contains("write current Parameter Set")))
                   Assert.Equal("5.0", DeviceValue(1004))
                   Assert.Equal("Conveyor 1", DeviceValue(1010))
                   Assert.Equal("100", DeviceValue(1062))
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveAndLoadDataFile()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   ' Each saved line is device name;menu number;name;address;type;value;access, as
                   ' in "...;0x3EC;Float32;5.0;R/W".
                   Dim csv As String = Path.Combine(Root, "data.csv")
                   Dialogs.ChooseFile(csv)
                   f.SaveDataToolStripMenuItem.PerformClick()
                   Dim lines = File.ReadAllLines(csv)
                   Assert.Contains("SampleDrive;2.5;Acceleration time;0x3EC;Float32;5.0;R/W", lines)
                   Assert.Contains("SampleDrive;1.3;Serial number;0x3F3;UInt32;240117;R/O", lines)
                   ' The saved path is kept in mIniVar.DataFileName. The final save below relies
                   ' on it, because no file is chosen for that save.
                   Assert.Equal(csv, mIniVar.DataFileName)

                   ' The file edits both the writable 0x3EC (1004) and the read-only serial number
                   ' 0x3F3 (1011). The load must take the first change and keep 240117 for the
                   ' second.
                   File.WriteAllLines(csv, lines.Select(Function(l) l.Replace(";5.0;R/W", ";7.5;R/W").Replace("240117", "999")))
                   DeviceMenuTests.ShowMenu(f, "2")
                   Dialogs.ChooseFile(csv)
                   Assert.True(f.LoadDataToolStripMenuItem.Available)
                   f.LoadDataToolStripMenuItem.PerformClick()
                   ' The count in the message is the number of R/W lines in the saved file, so
                   ' read-only lines are not counted as loaded.
                   Assert.True(Dialogs.SeenText(lines.Count(Function(l) l.EndsWith("R/W")) & " Variables loaded from file"))
                   Assert.Equal("7.5", TableValue(1004))
                   Assert.Equal("7.5", DeviceMenuTests.Box(f, "2.5").Text)
                   Assert.Equal("240117", TableValue(1011))
                   Pump(Function() f.ToolStripModStatus1.Text = "Modified", 3, "the Modified mark")

                   ' A different device name on every line makes the whole file be refused.
                   File.WriteAllLines(csv, lines.Select(Function(l) l.Replace("SampleDrive;", "OtherDrive;")))
                   Dialogs.ChooseFile(csv)
                   f.LoadDataToolStripMenuItem.PerformClick()
                   Assert.True(Dialogs.SeenText("Device Name mismatch in file"))

                   ' With the file deleted and no file chosen, the save writes to the remembered
                   ' path again, and the line now carries the loaded 7.5.
                   File.Delete(csv)
                   f.SaveDataToolStripMenuItem.PerformClick()
                   Assert.Contains("SampleDrive;2.5;Acceleration time;0x3EC;Float32;7.5;R/W", File.ReadAllLines(csv))
               End Sub)
    End Sub

    <Fact>
    Public Sub CompareWithCurrentDataKeepsTheTable()
        Ui.Run(Sub()
                   ' With address 1008 missing, the device cannot be fully read, so the first
                   ' compare fails.
                   Dim f As Form1 = StartProgram(Lacking:={"1008"})
                   f.WithCurrentDataSetToolStripMenuItem.PerformClick()
                   Assert.True(Dialogs.SeenText("Cannot complete read operation"))
                   Dim lines = File.ReadAllLines(DeviceFile).ToList()
                   ' A 1008 line is put back right after the 1007 line, and the file is dated 2
                   ' seconds ahead so its write time changes. The device and table then agree, so
                   ' no difference is found.
                   lines.Insert(lines.FindIndex(Function(l) l.StartsWith("1007;")) + 1, "1008;8;50")
                   File.WriteAllLines(DeviceFile, lines)
                   File.SetLastWriteTime(DeviceFile, Now.AddSeconds(2))
                   f.WithCurrentDataSetToolStripMenuItem.PerformClick()
                   Assert.True(Dialogs.SeenText("No difference found"))
                   SetDeviceValue("1004", "7.5")
                   ' Once the device's 1004 is 7.5, the dialog shows one row with the program's
                   ' 5.0 and the device's 7.5. The table keeps 5.0, so the compare does not load
                   ' device values into the table.
                   Dim seen = AnswerCompare()
                   f.WithCurrentDataSetToolStripMenuItem.PerformClick()
                   Assert.Equal({"Program/Device", "2.5;Acceleration time;0x3EC;Float32;5.0;7.5"}, seen)
                   Assert.Equal("5.0", TableValue(1004))
               End Sub)
    End Sub

    <Fact>
    Public Sub CompareWithFileData()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   Dim csv As String = Path.Combine(Root, "data.csv")
                   Dialogs.ChooseFile(csv)
                   f.SaveDataAsMenuItem4.PerformClick()
                   File.AppendAllLines(csv, {"", "SampleDrive;1.1"}) ' a blank and a short line are passed over
                   ' The device holds 7.5 and the file 5.0. With the headings Device/File, the
                   ' device value comes first in the row, and the table stays at 5.0.
                   SetDeviceValue("1004", "7.5")
                   Dim seen = AnswerCompare()
                   Dialogs.ChooseFile(csv)
                   f.FromFileToolStripMenuItem.PerformClick()
                   Assert.Equal({"Device/File", "2.5;Acceleration time;0x3EC;Float32;7.5;5.0"}, seen)
                   Assert.Equal("5.0", TableValue(1004))
               End Sub)
    End Sub

    <Fact>
    Public Sub CompareWithXmlDefaults()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   ' The default column comes first. Maximum speed defaults to 1500 while the
                   ' device holds 1800.0, and the drive name default differs from the device's
                   ' "Conveyor 1". The serial number is absent from every row, and the table keeps
                   ' 1800.0.
                   Dim seen = AnswerCompare()
                   f.WithXMLDefaultsToolStripMenuItem.PerformClick()
                   Assert.Equal("Default/Device", seen(0))
                   Assert.Contains("2.3;Maximum speed;0x3EA;Float32;1500;1800.0", seen)
                   Assert.Contains("1.2;Drive name;0x3F2;String;SampleDrive;Conveyor 1", seen)
                   Assert.DoesNotContain(seen, Function(s) s.Contains("Serial number"))
                   Assert.Equal("1800.0", TableValue(1002))
               End Sub)
    End Sub

End Class
