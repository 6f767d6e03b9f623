''' <summary>
''' The Device Menu tree and its parameter panel (tab 2) on the sample device and package.
''' </summary>
Public Class DeviceMenuTests

    ''' <summary>
    ''' Reads one value straight from the simulated device into a 256-space buffer, and Trim0 cuts
    ''' the returned text out of it. The type output is ignored. Any return other than 1 fails the
    ''' test.
    ''' </summary>
    Private Shared Function DeviceValue(Addr As UShort) As String
        Dim t As UShort, s As String = Space(256)
        Assert.Equal(1, ZalvoviaLib.ZALVOVIA_ReadValue(Addr, t, s))
        Return ZalvoviaLib.Trim0(s)
    End Function

    Friend Shared Sub ShowMenu(f As Form1, Number As String)
        ' Find searches the whole tree by node key, so Number must be a node key such as "2" or
        ' "2-1". The first match is selected, and an unknown key throws here.
        f.TreeView1.SelectedNode = f.TreeView1.Nodes.Find(Number, True)(0)
    End Sub

    ' The panel's control (EBox, or BBox for a button) of the parameter with that menu number, found
    ' through its label; Nothing when the parameter is not drawn.
    Friend Shared Function Box(f As Form1, Number As String, Optional Kind As String = "EBox") As Control
        ' Matching on the number followed by a space keeps "2.1" from matching the label of
        ' "2.12". The label's Tag is the suffix shared by the parameter's other controls, so
        ' "EBox" or "UBox" followed by the Tag names its box or unit.
        Dim l As Label = f.TabPage3.Controls.OfType(Of Label)().FirstOrDefault(Function(c) c.Name.StartsWith("LBox") AndAlso c.Text.StartsWith(Number & " "))
        Return If(l Is Nothing, Nothing, f.TabPage3.Controls(Kind & l.Tag))
    End Function

    Private Shared Sub Press(c As Control, ch As Char)
        ' OnKeyPress is protected, so it is called through reflection. This raises the control's
        ' KeyPress handlers as a keystroke would, which setting Text alone does not do.
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {New KeyPressEventArgs(ch)})
    End Sub

    ' Types Text into a panel box as a user does and ends it with Key (Enter or Escape).
    Private Shared Sub Type(box As Control, Text As String, Optional Key As Keys = Keys.Enter)
        box.Text = Text
        ' Pressing the last character makes the box take the entry as an edit; yellow is checked
        ' before ending it. Text must not be empty, or the index is out of range.
        Press(box, Text(Text.Length - 1))
        Assert.Equal(Color.Yellow, box.BackColor)
        Press(box, ChrW(Key))
    End Sub

    ' Runs the steps on a timer, in order, while a modal dialog is open: each returns True once it
    ' has done its part.
    Private Shared Sub Script(ParamArray Steps() As Func(Of Boolean))
        ' i is the index of the step still to be done. busy stops a tick from entering while a
        ' step is still running, because a step that opens a message box keeps the timer ticking
        ' inside that box's own message loop.
        Dim i As Integer = 0, busy As Boolean = False
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               If busy Then Return
                               busy = True
                               ' A step that returns False is tried again on the next 100 ms tick;
                               ' only True moves on.
                               If i < Steps.Length AndAlso Steps(i)() Then i += 1
                               ' The timer is disposed once the last step is done, so it does not
                               ' keep ticking into later dialogs.
                               If i = Steps.Length Then t.Dispose()
                               busy = False
                           End Sub
        t.Start()
    End Sub

    Private Shared Sub Saw(Part As String)
        ' On failure the message lists every text seen so far, joined with " / ".
        Assert.True(Dialogs.SeenText(Part), String.Join(" / ", Dialogs.Seen))
    End Sub

    ''' <summary>
    ''' Returns True so that a click can end an AndAlso chain that is used as a Script step.
    ''' </summary>
    Private Shared Function Click(b As Button) As Boolean
        b.PerformClick()
        Return True
    End Function

    <Fact>
    Public Sub TreeShowsTheSectionsAndTheChosenMenuIsDrawnInTheSettingsLanguage()
        Ui.Run(Sub()
                   Fresh()
                   ' The language is set before the program starts, so the tree and the panel must
                   ' come up in Italian.
                   File.AppendAllText(IniFileName(), "LanguageID=Italiano" & vbLf)
                   Dialogs.Answer(Of DataDirectionDialog)(Sub(d) d.OK_Button.PerformClick())
                   Dialogs.Answer(Of TransferErrorDialog)(Sub(d) d.Close_Button.PerformClick(), Maybe:=True)
                   Dim f As Form1 = VbReel1.My.MyProject.Forms.Form1
                   f.Show()
                   SetField(f, "mAutoLoadFileName", "")
                   ' Connecting is not enough: no answered dialog may still be pending, and the
                   ' main form must be the only open form.
                   Pump(Function() Dialogs.Pending() = 0 AndAlso f.LinkStatusLabel1.Text = "Connected" AndAlso Application.OpenForms.Count = 1, 30, "the program to connect")

                   Dim root As TreeNode = f.TreeView1.Nodes(0)
                   Assert.Equal({"1  Dispositivo", "2  Controllo motore", "3  Supervisione", "4  Assistenza"}, root.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
                   Assert.Equal("1-1  Unita di misura", root.Nodes(0).Nodes(0).Text)
                   ' Advanced tuning needs control mode "closed loop" (ordinal 2); the device is in 1.
                   Dim advanced As TreeNode = root.Nodes(1).Nodes(0)
                   ' The gray colour marks a node whose dependency is not met.
                   Assert.Equal(Color.Gray, advanced.ForeColor)

                   ShowMenu(f, "2")
                   Assert.Equal(eIdxMenusTab, f.TabControl1.SelectedIndex)
                   Assert.Equal("2.2  Velocita minima", f.TabPage3.Controls("LBox" & Box(f, "2.2").Tag).Text)
                   Assert.Equal("rpm", f.TabPage3.Controls("UBox" & Box(f, "2.2").Tag).Text)
                   Dim mode As ComboBox = Box(f, "2.1")
                   Assert.Equal("Vettoriale senza sensore", mode.Text)
                   ' Only the chosen menu's parameters are drawn, so a menu 1 parameter has no box
                   ' while menu 2 is shown.
                   Assert.Null(Box(f, "1.2"))

                   ShowMenu(f, "4")
                   Assert.Equal("Execute", Box(f, "4.4", "BBox").Text)
                   ShowMenu(f, "2-1")
                   ' Choosing the gray node 2-1 leaves the panel as it was, so menu 4's button is
                   ' still there and 2-1.1 is not drawn.
                   Assert.NotNull(Box(f, "4.4", "BBox"))
                   Assert.Null(Box(f, "2-1.1"))
               End Sub)
    End Sub

    <Fact>
    Public Sub EnteredNumberIsCheckedConvertedToDeviceUnitsAndWritten()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   ' Fahrenheit for the temperatures: the unit selection's list writes ordinal 1.
                   ShowMenu(f, "1-1")
                   ' Choosing the second list entry writes ordinal 1 to address 1030 at once, with
                   ' no Enter needed.
                   CType(Box(f, "1-1.1"), ComboBox).SelectedIndex = 1
                   Assert.Equal("1", DeviceValue(1030))
                   Dim over As Control = f.TabPage3.Controls("OverBox")
                   ' OverBox covers the list in lime after a successful write and must be hidden
                   ' again within 5 s.
                   Assert.True(over.Visible)
                   Assert.Equal(Color.Lime, over.BackColor)
                   Pump(Function() Not over.Visible, 5, "the list to come back")

                   ShowMenu(f, "2")
                   Dim temp As TextBox = Box(f, "2.9")
                   ' The device holds 110 °C, and the panel shows it converted: 110 × 9/5 + 32 =
                   ' 230.0 °F.
                   Assert.Equal("230.0", temp.Text)
                   Assert.Equal("°F", f.TabPage3.Controls("UBox" & temp.Tag).Text)

                   Type(temp, "400")
                   ' The upper limit is converted too: 302 °F is 150 °C, so 400 is refused and
                   ' address 1006 keeps 110.0.
                   Saw("Value must be less or equal to 302")
                   Assert.Equal("110.0", DeviceValue(1006))

                   Type(temp, "212")
                   Assert.Equal(Color.Lime, temp.BackColor)
                   ' The entry is converted back before it is written: (212 − 32) × 5/9 = 100 °C.
                   Assert.Equal(100.0, ZalvoviaLib.ConvertToDouble(DeviceValue(1006)), 3)
                   ' After a write the panel is drawn again with new controls, so the old
                   ' reference is dropped and the box is looked up again.
                   Pump(Function() Box(f, "2.9") IsNot temp, 5, "the panel to be drawn again")
                   temp = Box(f, "2.9")
                   Assert.Equal("212.0", temp.Text)

                   Type(temp, "150", Keys.Escape)
                   ' Escape throws away the typed 150, restores the last value and clears the edit
                   ' colour.
                   Assert.Equal("212.0", temp.Text)
                   Assert.Equal(SystemColors.Window, temp.BackColor)

                   ' The device refuses writes to the deceleration time.
                   SetDeviceLine("1009", "1009;8;5.0;r")
                   Dim decel As TextBox = Box(f, "2.6")
                   Type(decel, "10")
                   ' 0x3F1 is 1009 written in hex, the address of the refused deceleration time.
                   Saw("Cannot write value" & vbCr & vbCr & "at address 0x3F1")
                   Assert.Equal("5.0", decel.Text)
                   Assert.Equal(Color.Red, decel.BackColor)
                   Assert.Equal("5.0", DeviceValue(1009))
               End Sub)
    End Sub

    <Fact>
    Public Sub EntriesBreakingTheirRulesAreNotWritten()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   Dim n0 As Integer = Dialogs.Seen.Count
                   Dim name As TextBox = Box(f, "1.2")
                   ' "Conveyor number 17" has 18 characters, over the limit of 16, so it is
                   ' refused; "Pump 7" fits and is written.
                   Type(name, "Conveyor number 17")
                   Type(name, "Pump 7")
                   Assert.Equal("Pump 7", DeviceValue(1010))
                   Pump(Function() Box(f, "1.2") IsNot name, 5, "the panel to be drawn again")

                   ' After an entry is refused, Escape restores the box before moving on.
                   ShowMenu(f, "2")
                   Type(Box(f, "2.4"), "1900")
                   ' Escape after the refused 1900 restores the box, so moving to menu 4 leaves no
                   ' edit open.
                   Press(Box(f, "2.4"), ChrW(Keys.Escape))
                   ShowMenu(f, "4")
                   Dim delay As TextBox = Box(f, "4.2")
                   ' These three entries are refused for three different rules: 12.5 is not an
                   ' integer, -5 is negative and abc is not a number.
                   For Each entry In {"12.5", "-5", "abc"}
                       Type(delay, entry)
                   Next
                   Press(delay, ChrW(Keys.Escape))
                   Assert.Equal({"String length must be less or equal to 16", "Value must be less or equal to 1800", "Integer value expected",
                                 "Non-negative value expected", "Numeric value expected"},
                                Dialogs.Seen.Skip(n0).Select(Function(s) s.Substring(s.IndexOf(": ") + 2)).ToArray())
                   ' None of the refused entries reached the device: addresses 1003 and 1061 keep
                   ' their earlier values.
                   Assert.Equal("1500.0", DeviceValue(1003))
                   Assert.Equal("250", DeviceValue(1061))
               End Sub)
    End Sub

    <Fact>
    Public Sub ListsWriteTheirOrdinalAndTheDependenciesFollow()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   ShowMenu(f, "2")
                   ' Rated current is writable with parameters unlocked or service access.
                   Assert.False(Box(f, "2.8").Enabled)
                   ' Ordinal 1 on 2.7 unlocks the parameters; the test then waits up to 5 s for
                   ' the redrawn 2.8 box to be enabled.
                   CType(Box(f, "2.7"), ComboBox).SelectedIndex = 1
                   Assert.Equal("1", DeviceValue(1021))
                   Pump(Function() Box(f, "2.8") IsNot Nothing AndAlso Box(f, "2.8").Enabled, 5, "rated current to become writable")

                   ' Field weakening is shown in closed loop mode only; choosing it reloads the data.
                   Assert.Null(Box(f, "2.12"))
                   ' The device value is changed before the mode is chosen, so 2.5 later showing
                   ' 7.5 proves that choosing the mode reloaded the data.
                   SetDeviceValue("1004", "7.5")
                   Dialogs.Answer(Of TransferErrorDialog)(Sub(d) d.Close_Button.PerformClick(), Maybe:=True)
                   CType(Box(f, "2.1"), ComboBox).SelectedIndex = 2
                   Assert.Equal("2", DeviceValue(1020))
                   Pump(Function() Box(f, "2.12") IsNot Nothing, 5, "field weakening to be drawn")
                   Assert.Equal("7.5", Box(f, "2.5").Text)
                   ' The 2-1 node is no longer gray once the mode reaches closed loop.
                   Assert.Equal(SystemColors.WindowText, f.TreeView1.Nodes.Find("2-1", True)(0).ForeColor)

                   ' On the device the maximum speed drops to 1400: field weakening no longer applies.
                   SetDeviceValue("1002", "1400")
                   Dialogs.Answer(Of TransferErrorDialog)(Sub(d) d.Close_Button.PerformClick(), Maybe:=True)
                   ' The device changed under the panel, so the write to 2.12 is refused. The
                   ' panel is then drawn from the device's values: 2.12 is gone, 2.3 shows 1400,
                   ' and 1014 keeps 1600.0.
                   Type(Box(f, "2.12"), "2000")
                   Saw("Cannot modify parameter value")
                   Assert.Null(Box(f, "2.12"))
                   Assert.Equal("1400", Box(f, "2.3").Text)
                   Assert.Equal("1600.0", DeviceValue(1014))
               End Sub)
    End Sub

    ' The sample package with its default.xml changed by Edit, in the test's own Devices folder.
    Private Shared Sub OwnPackage(Edit As Func(Of String, String))
        ' The copy goes under the test's Root, so changing it leaves the package in the output
        ' folder untouched.
        Dim zip As String = Path.Combine(Root, "Devices", "SampleDrive", "SampleDrive-1.0.zip")
        Directory.CreateDirectory(Path.GetDirectoryName(zip))
        File.Copy(Path.Combine(BinDir, "Devices", "SampleDrive", "SampleDrive-1.0.zip"), zip)
        Using a As Compression.ZipArchive = Compression.ZipFile.Open(zip, Compression.ZipArchiveMode.Update)
            Dim xml As String
            ' The entry is read in full before it is deleted, and a new entry of the same name
            ' takes the edited text.
            Using r As New StreamReader(a.GetEntry("default.xml").Open())
                xml = r.ReadToEnd()
            End Using
            a.GetEntry("default.xml").Delete()
            Using w As New StreamWriter(a.CreateEntry("default.xml").Open())
                w.Write(Edit(xml))
            End Using
        End Using
        ' The ini line points the program at the test's Devices folder, so it is written before
        ' the program is launched.
        File.AppendAllLines(IniFileName(), {"ConfigDir=" & Path.Combine(Root, "Devices")})
    End Sub

    <Fact>
    Public Sub HiddenListEntriesAndConversionRangesFromOtherParameters()
        Ui.Run(Sub()
                   ' V/f control is listed with service access only; the speed reference (2.13) is a
                   ' percentage of the range from minimum speed to maximum speed.
                   Fresh()
                   ' Three edits: Basic mode gets a service-access visibility dependency; a
                   ' conversion for the Standard mode maps 0–100 onto the range from 1001 (minimum
                   ' speed) to 1002 (maximum speed); and parameter 2.13 is added at 1121 using
                   ' that conversion.
                   OwnPackage(Function(x) x.Replace("TextIDRef=""T.Item.Mode.Basic""/>", "TextIDRef=""T.Item.Mode.Basic"">" & vbLf &
                                 "<VisibilityDependencies DependencyLogic=""And""><DependencyRef>Dep.ServiceAccess</DependencyRef>" & vbLf & "</VisibilityDependencies></EnumerationElementNode>").
                       Replace("</Dimensions>", "</Dimensions><DODependendDimensionConversion ID=""Conv.SpeedRange"" EnumDORef=""DO.EnumData.1020"">" &
                               "<OrdinalDoDepDimConvItem ID=""Conv.Std"" EnumOrdinalRef=""Item.Mode.Standard"" DimensionRef=""Dim.Speed"" MinParameterRef=""DO.Float32Data.1001"" MaxParameterRef=""DO.Float32Data.1002""/></DODependendDimensionConversion>").
                       Replace("<Section ID=""Sec.2-1.Advanced""", "<NumeralParameter ID=""Par.SpeedRef"" Name=""SpeedReference"" ParameterIDRef=""DO.Float32Data.1121"" TextIDRef=""T.Par.SpeedSetpoint"" MenuNumber=""2.13"" MinValue=""0"" MaxValue=""100"" ConversionRef=""Conv.SpeedRange""/><Section ID=""Sec.2-1.Advanced"""))
                   SetDeviceValue("1001", "200")
                   SetDeviceValue("1121", "25")
                   AnswerDataSetup()
                   Dim f As Form1 = Launch()
                   WaitAnswered(f)
                   ShowMenu(f, "2")
                   Dim speedRef As TextBox = Box(f, "2.13")
                   ' With 25 % stored, the minimum 200 and a maximum of 1800, the box shows 200 +
                   ' 0.25 × (1800 − 200) = 600.
                   Assert.Equal("600", speedRef.Text)
                   Type(speedRef, "2000")
                   ' 100 % is the maximum speed, so any entry above 1800 is refused.
                   Saw("Value must be less or equal to 1800")
                   Type(speedRef, "1000")
                   ' 1000 is stored as (1000 − 200) / 1600 = 50 %.
                   Assert.Equal(50.0, ZalvoviaLib.ConvertToDouble(DeviceValue(1121)), 3)
                   Pump(Function() Box(f, "2.13") IsNot speedRef, 5, "the panel to be drawn again")
                   Type(Box(f, "2.2"), "600")
                   ' The stored 50 % now spans from the new minimum 600: 600 + 0.5 × (1800 − 600)
                   ' = 1200.
                   Pump(Function() Box(f, "2.13").Text = "1200", 5, "the speed reference to follow the minimum speed")

                   ' The device refuses the control mode: the box shows the mode it has again.
                   Dim mode As ComboBox = Box(f, "2.1")
                   ' Basic mode is hidden without service access, so the list holds only two
                   ' entries.
                   Assert.Equal({"Sensorless vector", "Closed loop vector"}, mode.Items.Cast(Of String)())
                   SetDeviceLine("1020", "1020;10;1;r")
                   mode.SelectedIndex = 1
                   Saw("Cannot write value")
                   ' After the refused write the list shows the device's mode again, and address
                   ' 1020 keeps ordinal 1.
                   Assert.Equal("Sensorless vector", mode.Text)
                   Assert.Equal("1", DeviceValue(1020))
               End Sub)
    End Sub

    <Fact>
    Public Sub SupervisionValuesFollowTheDeviceWhileTheirMenuIsShown()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   ShowMenu(f, "3")
                   Dim bus As TextBox = Box(f, "3.3")
                   Assert.Equal("565", bus.Text)
                   SetDeviceValue("1102", "600")
                   ' While menu 3 is shown, a change on the device reaches the box within 5 s.
                   Pump(Function() bus.Text = "600", 5, "the DC bus voltage to follow the device")

                   f.TabControl1.SelectedIndex = eIdxInfoTab
                   SetDeviceValue("1102", "610")
                   Wait(2)
                   ' On another tab the value is not refreshed: 2 s later the box still shows 600,
                   ' not 610.
                   Assert.Equal("600", bus.Text)
                   f.TabControl1.SelectedIndex = eIdxMenusTab
                   Pump(Function() bus.Text = "610", 5, "supervision to resume")

                   ShowMenu(f, "1")
                   SetDeviceValue("1102", "620")
                   Wait(2)
                   Dim t As UShort, s As String = Space(256)
                   ZalvoviaLib.ZALVOVIA_GetVarValue(1102, t, s)
                   ' With menu 1 shown, the value GetVarValue returns stays at 610 although the
                   ' device now has 620.
                   Assert.Equal("610", ZalvoviaLib.Trim0(s))
               End Sub)
    End Sub

    ''' <summary>
    ''' Set by the dialog answer each time a FunctionDialog opens, then read by Step and Boxes; a
    ''' test resets it to Nothing before each run.
    ''' </summary>
    Private Shared Fd As FunctionDialog

    Private Shared Function Boxes() As Control()
        Return Fd.GroupBox1.Controls.OfType(Of Control)().Where(Function(c) c.Name.StartsWith("EBox")).ToArray()
    End Function

    ''' <summary>
    ''' Collects one entry per completed Step: the function name, then the box texts joined by "|".
    ''' It is cleared once per test, so later runs add to it.
    ''' </summary>
    Private Shared Shown As New List(Of String)

    ' A step in the function dialog: once it waits for OK and shows what Ready expects, note what it
    ' shows, Act, then OK.
    Private Shared Function [Step](Ready As Func(Of Boolean), Optional Act As Action = Nothing) As Func(Of Boolean)
        Return Function()
                   ' Returns False, so Script retries, until the dialog exists, OK is enabled and
                   ' the stage shows what Ready expects.
                   If Fd Is Nothing OrElse Not Fd.OK_Button.Enabled OrElse Not Ready() Then Return False
                   ' The texts are noted before Act runs, so the log shows what the dialog
                   ' offered, not what was typed.
                   Shown.Add(Fd.FunctionName.Text & " " & String.Join("|", Boxes().Select(Function(b) b.Text)))
                   Act?.Invoke()
                   Fd.OK_Button.PerformClick()
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub ExecuteRunsTheFunctionStageByStage()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   ShowMenu(f, "4")
                   Fd = Nothing
                   Shown.Clear()
                   Dialogs.Answer(Of FunctionDialog)(Sub(d) Fd = d)
                   Script([Step](Function() Boxes().Length = 2, Sub() Boxes()(0).Text = "80"),
                          [Step](Function() Boxes().Length = 1 AndAlso TypeOf Boxes()(0) Is TextBox),
                          [Step](Function() Boxes().Length = 1 AndAlso TypeOf Boxes()(0) Is ComboBox, Sub() CType(Boxes()(0), ComboBox).SelectedIndex = 1),
                          [Step](Function() Fd.OK_Button.Text = "Close"))
                   CType(Box(f, "4.4", "BBox"), Button).PerformClick()
                   ' The first stage offered 50.0 and Static; the test typed 80. After that
                   ' stage's result 0.412, the second stage offered No, and the test chose entry 1
                   ' before seeing 3.85.
                   Assert.Equal({"F1200  Motor autotune: 1/2 50.0|Static", "F1200  Motor autotune: 1/2 0.412",
                                 "F1200  Motor autotune: 2/2 No", "F1200  Motor autotune: 2/2 3.85"}, Shown)
                   Assert.Equal({"80", "1"}, {DeviceValue(1201), DeviceValue(1205)})
                   Assert.Equal(DialogResult.OK, Fd.DialogResult)

                   ' The device refuses the test current: the function stops before the stage runs.
                   File.WriteAllLines(DeviceFile, File.ReadAllLines(DeviceFile).Select(Function(l) If(l.StartsWith("1201;"), "1201;8;50.0;r", l)))
                   ' The file's write time is set 2 s ahead so that it differs from the last one
                   ' after the rewrite.
                   File.SetLastWriteTime(DeviceFile, Now.AddSeconds(2))
                   Fd = Nothing
                   Dialogs.Answer(Of FunctionDialog)(Sub(d) Fd = d)
                   Script([Step](Function() Boxes().Length = 2),
                          Function() Dialogs.SeenText("Cannot write value" & vbCr & vbCr & "at address 0x4B1") AndAlso Fd.Cancel_Button.Enabled AndAlso Click(Fd.Cancel_Button))
                   CType(Box(f, "4.4", "BBox"), Button).PerformClick()
                   Saw("Cannot write value")
                   ' The refused write stops the function before the stage, so 1200 keeps 2.
                   Assert.Equal("2", DeviceValue(1200))
                   Assert.Equal(DialogResult.Cancel, Fd.DialogResult)

                   ' The device refuses the stage: the dialog shows why, and its Close button closes it.
                   SetDeviceLine("1201", "1201;8;50.0")
                   SetDeviceLine("1200", "1200;13;2;r")
                   Fd = Nothing
                   Dialogs.Answer(Of FunctionDialog)(Sub(d) Fd = d)
                   Script([Step](Function() Boxes().Length = 2),
                          Function() Dialogs.Text(Fd).Contains("Cannot Write Function Stage") AndAlso Fd.OK_Button.Enabled AndAlso Fd.OK_Button.Text = "Close" AndAlso Click(Fd.OK_Button))
                   CType(Box(f, "4.4", "BBox"), Button).PerformClick()
                   Assert.Equal(DialogResult.Cancel, Fd.DialogResult)

                   ' Without a connection nothing opens.
                   f.TabControl1.SelectedIndex = eIdxConnectionTab
                   f.TestConnButton.PerformClick()
                   ' Up to 5 s are allowed for the link to go down before the button is tried.
                   Pump(Function() Not mIniVar.IsAlive, 5, "the link to go down")
                   f.TabControl1.SelectedIndex = eIdxMenusTab
                   CType(Box(f, "4.4", "BBox"), Button).PerformClick()
                   Saw("No communication")
                   ' Without a link, the button only shows "No communication" and nothing
                   ' unexpected is reported.
                   Assert.False(Dialogs.SeenText("UNEXPECTED"), String.Join(" / ", Dialogs.Seen))
               End Sub)
    End Sub

    <Fact>
    Public Sub ViewNodeShowsTheDateTimeTab()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   ShowMenu(f, "1")
                   Dim view As Button = Box(f, "1.1", "BBox")
                   Assert.Equal("View", view.Text)
                   view.PerformClick()
                   Assert.Equal(eIdxTimeDateTab, f.TabControl1.SelectedIndex)
                   ' The View button switches tabs, and the device clock is filled at once.
                   Assert.NotEqual("", f.DateTime2.Text)
               End Sub)
    End Sub

End Class
