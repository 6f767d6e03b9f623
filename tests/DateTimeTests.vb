''' <summary>
''' The Date/Time tab (tab 5): this computer's clock and the simulated device's.
''' </summary>
Public Class DateTimeTests

    ''' <summary>
    ''' Parses with the invariant culture and one fixed layout, so a text in any other layout throws
    ''' and fails the test.
    ''' </summary>
    Private Shared Function Clock(s As String) As Date
        Return Date.ParseExact(s, "yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Sub AssertNow(s As String)
        ' A shown time passes when it lies within 5 s of this computer's clock; a text of 10:00:00
        ' read at 10:00:03 passes, and one read at 10:00:06 fails.
        Assert.InRange(Clock(s), Now.AddSeconds(-5), Now.AddSeconds(5))
    End Sub

    <Fact>
    Public Sub TabShowsTheCurrentAndTheDeviceClock()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   f.ToolStripViewDT.PerformClick()
                   Assert.Equal(eIdxTimeDateTab, f.TabControl1.SelectedIndex)
                   ' The device clock must be filled as soon as the tab is chosen, with no wait.
                   AssertNow(f.DateTime2.Text)
                   Pump(Function() f.DateTime1.Text <> "", 1, "the current time")
                   Dim first As String = f.DateTime1.Text
                   AssertNow(first)
                   ' The device clock is shown for 5 s (50 ticks of 100 ms), then cleared; the current
                   ' time moves on.
                   Wait(3.5)
                   ' At 3.5 s the 5 s display period is not over, so the device clock must still
                   ' show.
                   Assert.NotEqual("", f.DateTime2.Text)
                   Assert.NotEqual(first, f.DateTime1.Text)
                   ' Up to 5 more seconds are allowed, so clearing is accepted anywhere up to 8.5
                   ' s after the first check.
                   Pump(Function() f.DateTime2.Text = "", 5, "the device clock to be cleared")
                   f.ButtonReadFromDevice.PerformClick()
                   AssertNow(f.DateTime2.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub WriteSetsTheDeviceClockToTheCurrentTime()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   ' The device's clock runs wrong: it shows 2020.
                   Assert.Equal(1, ZalvoviaLib.ZALVOVIA_WriteDateTime("2020-01-02 03:04:05"))
                   f.ToolStripViewDT.PerformClick()
                   ' Only up to the minutes is compared, since the simulated clock may have moved
                   ' on a few seconds.
                   Assert.StartsWith("2020-01-02 03:04", f.DateTime2.Text)
                   ' Kept so the test can tell when the success colour is taken away.
                   Dim normal As Color = f.DateTime1.BackColor

                   f.ButtonWriteDateTime.PerformClick()
                   Assert.Equal(Color.Lime, f.DateTime1.BackColor)
                   AssertNow(f.DateTime1.Text)
                   f.ButtonReadFromDevice.PerformClick()
                   AssertNow(f.DateTime2.Text)
                   ' The colour shows for 2 s (20 ticks).
                   Wait(1.5)
                   Assert.Equal(Color.Lime, f.DateTime1.BackColor)
                   Pump(Function() f.DateTime1.BackColor = normal, 4, "the colour to be restored")

                   ' Without a connection the write is refused.
                   f.TabControl1.SelectedIndex = eIdxConnectionTab
                   ' This click drops the link, so the next write has no connection.
                   f.TestConnButton.PerformClick()
                   f.TabControl1.SelectedIndex = eIdxTimeDateTab
                   f.ButtonWriteDateTime.PerformClick()
                   Assert.Equal(Color.Red, f.DateTime1.BackColor)
                   Assert.Equal("", f.DateTime2.Text)
               End Sub)
    End Sub

End Class
