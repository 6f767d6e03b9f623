Imports ClassServiceM

''' <summary>
''' View > Synoptic (and the toolbar's Synoptic button) in the running program.
''' </summary>
Public Class SynopticProgramTests

    ''' <summary>
    ''' Reads the address straight from the device and asserts that the call returns 1. The
    ''' 256-space buffer is filled by the call, trimmed with Trim0 and converted to a number.
    ''' </summary>
    Private Shared Function DeviceValue(Addr As UShort) As Double
        Dim t As UShort, s As String = Space(256)
        Assert.Equal(1, ZalvoviaLib.ZALVOVIA_ReadValue(Addr, t, s))
        Return ZalvoviaLib.ConvertToDouble(ZalvoviaLib.Trim0(s))
    End Function

    ''' <summary>
    ''' The value of Addr in the device library's variable table, which follows the device only
    ''' while the address is supervised.
    ''' </summary>
    Private Shared Function TableValue(Addr As UShort) As Double
        ' Unlike DeviceValue, this reads the library's variable table and does not assert the
        ' call's return value.
        Dim t As UShort, s As String = Space(256)
        ZalvoviaLib.ZALVOVIA_GetVarValue(Addr, t, s)
        Return ZalvoviaLib.ConvertToDouble(ZalvoviaLib.Trim0(s))
    End Function

    Private Shared Sub SelectMenu(f As Form1, Name As String)
        ' Selects a top-level menu by its node key, which redraws the panel on TabPage3.
        f.TreeView1.SelectedNode = f.TreeView1.Nodes(0).Nodes(Name)
    End Sub

    ''' <summary>
    ''' The edit box of the panel's parameter whose label holds Label.
    ''' </summary>
    Private Shared Function ParamBox(f As Form1, Label As String) As Control
        ' A label named LBoxN pairs with the edit box EBoxN; for example, LBox7 gives EBox7. First
        ' throws if no label holds the text.
        Dim l As Control = f.TabPage3.Controls.Cast(Of Control)().First(Function(c) c.Name.StartsWith("LBox") AndAlso c.Text.Contains(Label))
        Return f.TabPage3.Controls("EBox" & l.Name.Substring(4))
    End Function

    Private Shared Function Synoptics() As Integer
        ' Counts the open synoptic dialogs, so the test can prove that a second click does not
        ' open another.
        Return Application.OpenForms.OfType(Of DataObjectDialog)().Count()
    End Function

    <Fact>
    Public Sub ViewSynopticOpensOneForTheDeviceAndClosingResetsCommandsAndReferences()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   Pump(Function() f.SupervisorToolStripMenuItem.Enabled, 5, "View > Synoptic to be enabled")
                   Assert.True(f.SupervisorToolStripMenuItem.Available AndAlso f.ButtonBar3.Visible AndAlso f.ButtonBar3.Enabled)
                   f.SupervisorToolStripMenuItem.PerformClick()
                   Pump(Function() f.synopticObj IsNot Nothing AndAlso f.synopticObj.Visible, 5, "the synoptic")
                   Dim dlg As DataObjectDialog = f.synopticObj
                   Assert.True(dlg.running)
                   Assert.Equal({"SampleDrive", "1.0", "English"}, {dlg.exchangeData.DeviceName, dlg.exchangeData.PackageVersion, dlg.exchangeData.LanguageID})
                   ' The sample device: status word 1195 (bit 0 Ready), alarm word bit 4, warning word bit 0.
                   Dim st As Button = dlg.GroupBoxStatus.Controls("Status0")
                   ' The status button turns LightSkyBlue when its bit is set, and each list shows
                   ' the one active alarm or warning.
                   Pump(Function() st.BackColor = Color.LightSkyBlue AndAlso dlg.ListBoxAlarm.Items.Count = 1 AndAlso dlg.ListBoxWarning.Items.Count = 1, 5, "status, alarms and warnings")

                   ' The toolbar's button brings the same synoptic forward.
                   f.ButtonBar3.PerformClick()
                   ' The menu is clicked again after the toolbar button. DoEvents lets both clicks
                   ' be handled before the check that the same dialog is still the only one.
                   f.SupervisorToolStripMenuItem.PerformClick()
                   Application.DoEvents()
                   Assert.Same(dlg, f.synopticObj)
                   Assert.Equal(1, Synoptics())

                   ' The value 8 on address 1120 is bit 3 alone.
                   CType(dlg.GroupBoxCommands.Controls("Command3"), Button).PerformClick()
                   Pump(Function() DeviceValue(1120) = 8, 5, "the command bit on the device")
                   ' Close takes effect at once: running is false and the command and both
                   ' references are already reset on the device, without waiting.
                   dlg.Close()
                   Assert.False(dlg.running)
                   Assert.Equal(0, DeviceValue(1120))
                   Assert.Equal(0, DeviceValue(1121))
                   Assert.Equal(-150, DeviceValue(1122))

                   ' Closed, the synoptic opens anew.
                   f.ButtonBar3.PerformClick()
                   ' A closed dialog is not reused, so the test waits for a different object that
                   ' is running.
                   Pump(Function() f.synopticObj IsNot dlg AndAlso f.synopticObj.running, 5, "a new synoptic")
                   Assert.Equal(1, Synoptics())
                   f.synopticObj.Close()
                   Assert.DoesNotContain(Dialogs.Seen, Function(s) s.StartsWith("EXCEPTION") OrElse s.StartsWith("UNEXPECTED"))
               End Sub)
    End Sub

    <Fact>
    Public Sub SupervisionKeepsRunningWhileTheSynopticIsOpen()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   SelectMenu(f, "3")
                   ' Menu 3 must be selected first, so that the panel holds the DC bus voltage
                   ' box.
                   Dim bus As Control = ParamBox(f, "DC bus voltage")
                   Pump(Function() f.SupervisorToolStripMenuItem.Enabled, 5, "View > Synoptic to be enabled")
                   f.SupervisorToolStripMenuItem.PerformClick()
                   Pump(Function() f.synopticObj IsNot Nothing AndAlso f.synopticObj.running, 5, "the synoptic")

                   ' The main window goes on showing the device's live values.
                   SetDeviceValue("1102", "600.0")
                   Pump(Function() bus.Text.StartsWith("600"), 5, "the DC bus voltage in the main window")

                   ' Another menu keeps supervision running while the synoptic is open...
                   SelectMenu(f, "2")
                   ' Waits for the menu switch to settle, so that the later 610 in the table can
                   ' only come from supervision that is still running.
                   Wait(1.5)
                   SetDeviceValue("1102", "610.0")
                   Pump(Function() TableValue(1102) = 610, 5, "the supervised value to follow the device")

                   ' ...and, closed, supervision stops there.
                   f.synopticObj.Close()
                   ' After the close, 620 is written to the device but the table keeps 610, which
                   ' shows that supervision stopped.
                   Wait(1.5)
                   SetDeviceValue("1102", "620.0")
                   Wait(1)
                   Assert.Equal(610, TableValue(1102))
                   Assert.DoesNotContain(Dialogs.Seen, Function(s) s.StartsWith("EXCEPTION") OrElse s.StartsWith("UNEXPECTED"))
               End Sub)
    End Sub

End Class
