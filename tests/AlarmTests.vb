''' <summary>
''' Pending and historical alarms of the sample device (View menu, tabs 3 and 4).
''' </summary>
Public Class AlarmTests

    ''' <summary>
    ''' Replace changes every occurrence of Old, so callers pass text that appears once in the
    ''' device file; the write time is then set two seconds ahead so that it differs from the time
    ''' the file had before the edit.
    ''' </summary>
    Private Shared Sub EditDevice(Old As String, [New] As String)
        File.WriteAllText(DeviceFile, File.ReadAllText(DeviceFile).Replace(Old, [New]))
        File.SetLastWriteTime(DeviceFile, Now.AddSeconds(2))
    End Sub

    ''' <summary>
    ''' The return value is compared with grid row counts below, so it serves as the number of
    ''' historical alarms the device holds; the text written into the buffer is not used.
    ''' </summary>
    Private Shared Function DeviceHistoryCount() As Integer
        Return ZalvoviaLib.ZALVOVIA_ReadHistoricalAlarmList(Space(65000))
    End Function

    <Fact>
    Public Sub PendingAlarmsShowAndAcknowledge()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   f.ActiveAlarmsToolStripMenuItem.PerformClick()
                   Assert.Equal(eIdxActiveAlarmTab, f.TabControl1.SelectedIndex)
                   Dim g As DataGridView = f.DataGridViewA0
                   AssertInsideItsPage(g)
                   ' DataTests.Rows joins each row's cells with ';'. The device's own lines carry
                   ' no alarm text (compare the 105 line removed below), so the fourth field is
                   ' not read from them.
                   Assert.Equal({"105;Active;Alarm;F05 Fieldbus timeout;2024-05-14 09:12:40;;",
                                 "201;Active;Warning;W01 Heatsink temperature high;2024-05-14 10:03:05;2024-05-14 10:05:00;"}, DataTests.Rows(g))
                   Assert.Equal({60, 100, 60, 220, 140, 140, 140}, g.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.Width).ToArray())

                   g.Rows(0).Selected = True
                   f.AckAlarm0.PerformClick()
                   ' After the acknowledge, the state reads Acknowledged and the sixth field,
                   ' which was empty before, is filled.
                   Dim r() As String = DataTests.Rows(g)(0).Split(";"c)
                   Assert.Equal({"105", "Acknowledged"}, r.Take(2).ToArray())
                   Assert.NotEqual("", r(5))

                   ' An alarm added to the device shows on the next read.
                   EditDevice("201;Active;Warning", "102;Active;Alarm;2024-05-15 08:00:00;;" & vbLf & "201;Active;Warning")
                   f.AckAllAlarms0.PerformClick()
                   Assert.Equal({"105", "102", "201"}, DataTests.Rows(g).Select(Function(s) s.Split(";"c)(0)).ToArray())
                   Assert.All(DataTests.Rows(g), Sub(s) Assert.Equal("Acknowledged", s.Split(";"c)(1)))

                   ' The device no longer holds 105: the acknowledge is refused.
                   EditDevice("105;Active;Alarm;2024-05-14 09:12:40;;", "")
                   g.Rows(0).Selected = True
                   f.AckAlarm0.PerformClick()
                   Assert.True(Dialogs.SeenText("Cannot acknowledge Alarm 105"))

                   ' With no row selected Acknowledge does nothing.
                   g.ClearSelection()
                   f.AckAlarm0.PerformClick()
                   ' The count stays 3 although the device now holds two alarms, so neither the
                   ' refused acknowledge nor the empty selection reloads the grid.
                   Assert.Equal(3, g.Rows.Count)
                   Assert.DoesNotContain(Dialogs.Seen, Function(s) s.StartsWith("EXCEPTION"))
               End Sub)
    End Sub

    <Fact>
    Public Sub ClearAllHistoryAsksTheServicePassword()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   f.AlarmHistoryToolStripMenuItem.PerformClick()
                   Assert.Equal(eIdxAlarmHistTab, f.TabControl1.SelectedIndex)
                   AssertInsideItsPage(f.DataGridViewA1)
                   Assert.Equal("101;Cleared;Alarm;F01 Overcurrent;2024-05-10 14:22:10;2024-05-10 14:25:31;2024-05-10 14:25:31", DataTests.Rows(f.DataGridViewA1)(0))
                   Assert.Equal(3, f.DataGridViewA1.Rows.Count)

                   Dim shown As String = "", afterWrong As DialogResult
                   ' The clicks for the wrong password are queued with BeginInvoke, so they run
                   ' from the dialog's own message loop after this handler returns. afterWrong
                   ' records the result right after OK, which must not be OK, and Cancel then
                   ' closes the dialog.
                   Dialogs.Answer(Of RequestPassword)(Sub(d)
                                                          shown = d.LabelPrompt.Text & "|" & d.Cancel_Button.Text & "|" & d.TextPassword.PasswordChar
                                                          d.TextPassword.Text = "1111"
                                                          d.BeginInvoke(New MethodInvoker(Sub()
                                                                                              d.OK_Button.PerformClick()
                                                                                              afterWrong = d.DialogResult
                                                                                              d.Cancel_Button.PerformClick()
                                                                                          End Sub))
                                                      End Sub)
                   f.ClearAllAlarms1.PerformClick()
                   Assert.Equal("Enter service password:|Cancel|*", shown)
                   Assert.True(Dialogs.SeenText("Wrong password"))
                   Assert.NotEqual(DialogResult.OK, afterWrong)
                   Assert.Equal(3, f.DataGridViewA1.Rows.Count)
                   Assert.Equal(3, DeviceHistoryCount())

                   Dialogs.Answer(Of RequestPassword)(Sub(d)
                                                          d.TextPassword.Text = "1234"
                                                          d.OK_Button.PerformClick()
                                                      End Sub)
                   ' Even with 1234 accepted, the Delete all Alarms question must still be
                   ' answered Yes before both the grid and the device history are emptied.
                   Dialogs.Click("Delete all Alarms", "Yes")
                   f.ClearAllAlarms1.PerformClick()
                   Assert.Equal(0, f.DataGridViewA1.Rows.Count)
                   Assert.Equal(0, DeviceHistoryCount())
               End Sub)
    End Sub

    <Fact>
    Public Sub ExportSavesTheGridAndAnEmptyGridOpensNoDialog()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   f.ActiveAlarmsToolStripMenuItem.PerformClick()
                   Dim csv As String = Path.Combine(Root, "alarms.csv")
                   Dialogs.ChooseFile(csv)
                   f.ExportAlarms0.PerformClick()
                   Assert.Equal(DataTests.Rows(f.DataGridViewA0), File.ReadAllLines(csv))

                   Dim text As String = File.ReadAllText(DeviceFile)
                   ' Everything from the [history] header to the end of the file is replaced by
                   ' the bare header, which leaves the device with no historical alarms.
                   EditDevice(text.Substring(text.IndexOf("[history]")), "[history]" & vbLf)
                   f.AlarmHistoryToolStripMenuItem.PerformClick()
                   Assert.Equal(0, f.DataGridViewA1.Rows.Count)
                   Dim n As Integer = Dialogs.Seen.Count
                   ' Exporting an empty grid adds nothing to Dialogs.Seen, so neither a file
                   ' dialog nor a message appears.
                   f.ExportAlarms1.PerformClick()
                   Assert.Equal(n, Dialogs.Seen.Count)
               End Sub)
    End Sub

End Class
