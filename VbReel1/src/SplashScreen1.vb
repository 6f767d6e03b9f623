''' <summary>
''' The splash screen My.Application shows while Form1 loads: the splash image, the product name
''' and the version.
''' </summary>
Public NotInheritable Class SplashScreen1

    Private Sub SplashScreen1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ApplicationTitle.Text = ApplicationInfo.ProductName
        Version.Text = String.Format(Version.Text, ApplicationInfo.VersionMajor, ApplicationInfo.VersionMinor, ApplicationInfo.VersionBuild, ApplicationInfo.VersionRevision)
    End Sub

End Class
