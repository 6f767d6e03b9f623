Imports ClassServiceM

''' <summary>
''' The synoptic library's dialog on the sample device.
''' </summary>
Public Class SynopticTests

    ''' <summary>
    ''' Returns the trimmed text, so the checks compare exact strings such as "8" and "0".
    ''' </summary>
    Private Shared Function DeviceValue(Addr As UShort) As String
        Dim t As UShort, s As String = Space(256)
        Assert.Equal(1, ZalvoviaLib.ZALVOVIA_ReadValue(Addr, t, s))
        Return ZalvoviaLib.Trim0(s)
    End Function

    ''' <summary>
    ''' Opens the synoptic without the main program. Fresh resets the library, the port is opened
    ''' directly, and exchangeData is filled before Show.
    ''' </summary>
    Private Shared Function OpenSynoptic() As DataObjectDialog
        Fresh()
        Assert.Equal(1, ZalvoviaLib.ZALVOVIA_Open("COM1:9600,E,8,1@247"))
        Dim dlg As New DataObjectDialog
        With dlg.exchangeData
            .TempDir = Path.Combine(Root, "temp")
            .ConfigDir = Path.Combine(BinDir, "Devices")
            .PackageVersion = "1.0"
            .DeviceName = "SampleDrive"
            .LanguageID = "English"
        End With
        dlg.Show()
        Return dlg
    End Function

    Private Shared Sub PressKey(c As Control, k As Keys)
        ' OnKeyDown is protected, so it is invoked by reflection to deliver a key press without a
        ' real keyboard.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {New KeyEventArgs(k)})
    End Sub

    <Fact>
    Public Sub CommandsAndReferencesReachTheDeviceAndItsStateShows()
        Ui.Run(Sub()
                   Dim dlg As DataObjectDialog = OpenSynoptic()
                   Assert.True(dlg.running)
                   Dim cmd As Button = dlg.GroupBoxCommands.Controls("Command3")
                   cmd.PerformClick()
                   Pump(Function() DeviceValue(1120) = "8", 5, "the command bit on the device")

                   dlg.SpeedReferenceTxt.Text = "40"
                   PressKey(dlg.SpeedReferenceTxt, Keys.Enter)
                   ' Typing 40 and pressing Enter is expected to give 600 on address 1121.
                   Pump(Function() ZalvoviaLib.ConvertToDouble(DeviceValue(1121)) = 600, 5, "the speed reference on the device")
                   ' Text that is no number is refused with Enter: the box shows the bar's value again.
                   dlg.SpeedReferenceTxt.Text = "4O"
                   PressKey(dlg.SpeedReferenceTxt, Keys.Enter)
                   dlg.TorqueReferenceTxt.Text = "abc"
                   PressKey(dlg.TorqueReferenceTxt, Keys.Enter)
                   ' The speed box shows "40" again and the torque box shows the bar's value, so
                   ' neither refused text was kept.
                   Assert.Equal({"40", CStr(dlg.TorqueReferenceBar.Value)}, {dlg.SpeedReferenceTxt.Text, dlg.TorqueReferenceTxt.Text})

                   SetDeviceValue("1110", "1")
                   SetDeviceValue("1111", "3")
                   Dim st As Button = dlg.GroupBoxStatus.Controls("Status0")
                   ' Setting 1110 to 1 lights Status0, and setting 1111 to 3 is expected to list
                   ' two alarms.
                   Pump(Function() st.BackColor = Color.LightSkyBlue AndAlso dlg.ListBoxAlarm.Items.Count = 2, 5, "status bit and alarms")
                   ' While alarms are listed, the alarm list's background is red.
                   Assert.Equal(Color.Red, dlg.ListBoxAlarm.BackColor)

                   dlg.Close()
                   Assert.False(dlg.running)
                   ' Closing resets the command on the device to 0.
                   Assert.Equal("0", DeviceValue(1120))
               End Sub)
    End Sub

End Class
