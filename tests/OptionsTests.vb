''' <summary>
''' Options > Preferences, Options > Language and Help > About in the running program.
''' </summary>
Public Class OptionsTests

    ''' <summary>
    ''' Reads the settings file again on each call and returns the text after "Key=" on the first
    ''' line that starts with it. For example, "InterFileDelay=5000" gives "5000". First throws if
    ''' no line has the key, so a key the program never wrote fails the test.
    ''' </summary>
    Private Shared Function Saved(Key As String) As String
        Return File.ReadAllLines(IniFileName()).First(Function(l) l.StartsWith(Key & "=")).Substring(Key.Length + 1)
    End Function

    <Fact>
    Public Sub PreferencesOkSavesFoldersAndDelayAndCancelChangesNothing()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   Dim data As String = Path.Combine(Root, "data2")
                   Dim shown As String = ""
                   ' The answer must be registered before the menu click. The click opens the
                   ' dialog modally and returns only once it closes, and the poll timer answers it
                   ' in the meantime. Shown captures what the dialog showed before any edit: the
                   ' two folders as Fresh wrote them, and a delay of 3000, which the fresh
                   ' settings file does not contain.
                   Dialogs.Answer(Of OptionsDialog)(Sub(d)
                                                        shown = d.TextTempDir.Text & "|" & d.TextDataDir.Text & "|" & d.NumericInterFileDelay.Value
                                                        d.TextDataDir.Text = data
                                                        d.NumericInterFileDelay.Value = 5000
                                                        d.OK_Button.PerformClick()
                                                    End Sub)
                   f.PreferencesToolStripMenuItem.PerformClick()
                   Assert.Equal(Path.Combine(Root, "temp") & "|" & Root & "|3000", shown)
                   Assert.Equal(data, mIniVar.DataDir)
                   Assert.Equal(5000, mIniVar.InterFileDelay)
                   Assert.Equal(data, Saved("DataDir"))
                   Assert.Equal("5000", Saved("InterFileDelay"))

                   ' Keeps a copy of the whole file so the test can prove that Cancel writes
                   ' nothing, not merely that it leaves the two edited keys alone.
                   Dim before As String = File.ReadAllText(IniFileName())
                   Dialogs.Answer(Of OptionsDialog)(Sub(d)
                                                        d.TextTempDir.Text = Path.Combine(Root, "other")
                                                        d.NumericInterFileDelay.Value = 100
                                                        d.Cancel_Button.PerformClick()
                                                    End Sub)
                   f.PreferencesToolStripMenuItem.PerformClick()
                   ' The edited TempDir and delay are dropped, so the values from the first OK
                   ' still hold.
                   Assert.Equal(Path.Combine(Root, "temp"), mIniVar.TempDir)
                   Assert.Equal(5000, mIniVar.InterFileDelay)
                   Assert.Equal(before, File.ReadAllText(IniFileName()))
                   ' Zero shows that both answers were used, which means the dialog really opened
                   ' twice.
                   Assert.Equal(0, Dialogs.Pending())
               End Sub)
    End Sub

    <Fact>
    Public Sub LanguageShowsTheMenusAndPanelInTheChosenLanguageAndSavesIt()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   ' A disabled menu item ignores PerformClick, so the test waits until it is
                   ' enabled. Otherwise no dialog would open and the answer below would stay
                   ' pending.
                   Pump(Function() f.LanguageToolStripMenuItem.Enabled, 5, "Options > Language to be enabled")
                   Dim listed As String = ""
                   Dialogs.Answer(Of LanguageDialog)(Sub(d)
                                                         ' Records the listed items and the preselected one,
                                                         ' separated by ">". "English|Italiano>English"
                                                         ' therefore means two languages with English
                                                         ' selected.
                                                         listed = String.Join("|", d.ListBox1.Items.Cast(Of String)()) & ">" & CStr(d.ListBox1.SelectedItem)
                                                         d.ListBox1.SelectedItem = "Italiano"
                                                         d.OK_Button.PerformClick()
                                                     End Sub)
                   f.LanguageToolStripMenuItem.PerformClick()
                   Assert.Equal("English|Italiano>English", listed)
                   Assert.Equal("Italiano", mIniVar.LanguageID)
                   ' Nodes("3") looks the node up by its key (Name), so its Text can be checked in
                   ' the new language.
                   Assert.Equal("3  Supervisione", f.TreeView1.Nodes(0).Nodes("3").Text)
                   Assert.Contains("1.2  Nome convertitore", f.TabPage3.Controls.Cast(Of Control)().Select(Function(c) c.Text))
                   Assert.Equal("Italiano", Saved("LanguageID"))
                   ' EXCEPTION entries come from the UI thread's exception handler, and UNEXPECTED
                   ' entries from dialogs cancelled after 10 s unanswered.
                   Assert.DoesNotContain(Dialogs.Seen, Function(s) s.StartsWith("EXCEPTION") OrElse s.StartsWith("UNEXPECTED"))
               End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsProductVersionAndLogoAndClosesWithOk()
        Ui.Run(Sub()
                   Dim f As Form1 = StartProgram()
                   Dim about As AboutDialog = Nothing
                   Dim shown As String = ""
                   ' The dialog is kept so its result and visibility can be checked after it
                   ' closes. Shown joins the product name, the version and whether a logo image is
                   ' set.
                   Dialogs.Answer(Of AboutDialog)(Sub(d)
                                                      about = d
                                                      shown = d.LabelProductName.Text & "|" & d.LabelVersion.Text & "|" & (d.LogoPictureBox.Image IsNot Nothing)
                                                      d.OK_Button.PerformClick()
                                                  End Sub)
                   f.AboutToolStripMenuItem.PerformClick()
                   Assert.Equal("Reel PRO|Version 1.0.0.0|True", shown)
                   ' OK both sets the result and hides the dialog.
                   Assert.Equal(DialogResult.OK, about.DialogResult)
                   Assert.False(about.Visible)
               End Sub)
    End Sub

End Class
