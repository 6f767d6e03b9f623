''' <summary>
''' Options > Language: picks one of the languages of the loaded device definition. After OK,
''' LanguageName holds the chosen name.
''' </summary>
Public Class LanguageDialog

    Private mLanguageName As String = ""

    Public ReadOnly Property LanguageName As String
        Get
            Return mLanguageName
        End Get
    End Property

    Private Sub LanguageDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListBox1.Items.Clear()
        For Each s As String In Split(DeviceXml.BuildLanguageList(), "|")
            If Len(s) > 0 Then ListBox1.Items.Add(s)
        Next
        ' IndexOf gives -1 when the current language is not listed, leaving nothing selected.
        ListBox1.SelectedIndex = ListBox1.Items.IndexOf(mIniVar.LanguageID)
        OK_Button.Enabled = ListBox1.SelectedIndex >= 0
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        OK_Button.Enabled = ListBox1.SelectedIndex >= 0
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If ListBox1.SelectedIndex < 0 Then Return
        mLanguageName = CStr(ListBox1.SelectedItem)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
