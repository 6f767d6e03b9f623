''' <summary>
''' Asks for a password: returns OK only when the expected one is typed; a wrong one is reported
''' and the dialog stays open. The cancel button, or Escape, returns Cancel.
''' </summary>
Public Class RequestPassword

    Private mExpectedPassword As String

    Public Sub New(ByVal ExpectedPassword As String, ByVal Prompt As String, ByVal CancelText As String)
        InitializeComponent()
        mExpectedPassword = ExpectedPassword
        LabelPrompt.Text = Prompt
        Cancel_Button.Text = CancelText
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If TextPassword.Text = mExpectedPassword Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            ErrorBox("Wrong password")
            TextPassword.Clear()
            TextPassword.Focus()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
