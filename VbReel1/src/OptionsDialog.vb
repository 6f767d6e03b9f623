''' <summary>
''' Options > Preferences: the program's folders and the delay between firmware files. OK copies
''' the values into mIniVar (the caller saves them); Cancel leaves mIniVar untouched.
''' </summary>
Public Class OptionsDialog

    ''' <summary>
    ''' Fills the fields from mIniVar. Nothing is written back to it until OK, so edits live only in
    ''' the controls until then.
    ''' </summary>
    Private Sub OptionsDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With mIniVar
            TextTempDir.Text = .TempDir
            TextConfigDir.Text = .ConfigDir
            TextUserConfigDir.Text = .UserConfigDir
            TextDataDir.Text = .DataDir
            ' A saved delay outside the control's range is clamped to it.
            NumericInterFileDelay.Value = Math.Min(Math.Max(.InterFileDelay, CInt(NumericInterFileDelay.Minimum)), CInt(NumericInterFileDelay.Maximum))
        End With
    End Sub

    ''' <summary>
    ''' One handler serves all four browse buttons, and the sender picks the text box. Any sender
    ''' other than the first three buttons falls through to TextDataDir.
    ''' </summary>
    Private Sub Browse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTempDir.Click, ButtonConfigDir.Click, ButtonUserConfigDir.Click, ButtonDataDir.Click
        Dim txt As TextBox
        If sender Is ButtonTempDir Then
            txt = TextTempDir
        ElseIf sender Is ButtonConfigDir Then
            txt = TextConfigDir
        ElseIf sender Is ButtonUserConfigDir Then
            txt = TextUserConfigDir
        Else
            txt = TextDataDir
        End If
        ' The browser opens at the folder already typed. If the user cancels it, the text box
        ' keeps its text.
        FolderBrowserDialog1.SelectedPath = txt.Text
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            txt.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        With mIniVar
            ' Fields are trimmed before storing. A field left empty is stored as "", and IniLoad
            ' replaces an empty folder with its default on the next load.
            .TempDir = Trim(TextTempDir.Text)
            .ConfigDir = Trim(TextConfigDir.Text)
            .UserConfigDir = Trim(TextUserConfigDir.Text)
            .DataDir = Trim(TextDataDir.Text)
            ' CInt rounds the control's Decimal value to fit the Integer field.
            .InterFileDelay = CInt(NumericInterFileDelay.Value)
        End With
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
