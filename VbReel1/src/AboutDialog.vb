''' <summary>
''' Help > About: the logo, the product name and the version.
''' </summary>
Public Class AboutDialog

    Private Sub AboutDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "About " & ApplicationInfo.ProductName
        LabelProductName.Text = ApplicationInfo.ProductName
        ' The label's current text serves as the format string, so any {0} to {3} in it receive
        ' major, minor, build and revision, in that order.
        LabelVersion.Text = String.Format(LabelVersion.Text, ApplicationInfo.VersionMajor, ApplicationInfo.VersionMinor, ApplicationInfo.VersionBuild, ApplicationInfo.VersionRevision)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
