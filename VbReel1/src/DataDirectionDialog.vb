Imports System.IO

''' <summary>
''' Asked after connecting: read the parameters from the device, or load them from the workspace
''' file (offered only when mIniVar.ProjectFileName names an existing file). There is no cancel;
''' closing the window keeps the default, FROM_DEVICE_READ.
''' </summary>
Public Class DataDirectionDialog

    Public Enum InitialDataSetup
        FROM_DEVICE_READ
        FROM_WORKSPACE_FILE
    End Enum

    Private mDataSetupType As InitialDataSetup = InitialDataSetup.FROM_DEVICE_READ

    Public ReadOnly Property DataSetupType As InitialDataSetup
        Get
            Return mDataSetupType
        End Get
    End Property

    Private Sub DataDirectionDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fileFound As Boolean = Len(mIniVar.ProjectFileName) > 0 AndAlso File.Exists(mIniVar.ProjectFileName)
        RadioWorkspace.Enabled = fileFound
        LabelFileName.Text = IIf(fileFound, Path.GetFileName(mIniVar.ProjectFileName), "")
        RadioDevice.Checked = True
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If RadioWorkspace.Checked Then
            mDataSetupType = InitialDataSetup.FROM_WORKSPACE_FILE
        Else
            mDataSetupType = InitialDataSetup.FROM_DEVICE_READ
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
