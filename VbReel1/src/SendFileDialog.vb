Imports System.IO

''' <summary>
''' Device > Send File: picks a file and its type. After OK, GetFile hands back the file name, the
''' type and the size in bytes.
''' </summary>
Public Class SendFileDialog

    Private Sub SendFileDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OK_Button.Enabled = File.Exists(TextFileName.Text)
    End Sub

    Private Sub TextFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextFileName.TextChanged
        OK_Button.Enabled = File.Exists(TextFileName.Text)
    End Sub

    Private Sub Browse_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Browse_Button.Click
        OpenFileDialog1.FileName = TextFileName.Text
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            TextFileName.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Not File.Exists(TextFileName.Text) Then Return
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The chosen file, its type and its size in bytes; the size is capped at UShort.MaxValue and
    ''' is 0 when the file no longer exists.
    ''' </summary>
    Public Sub GetFile(ByRef FileName As String, ByRef FileType As UShort, ByRef FileSize As UShort)
        FileName = TextFileName.Text
        FileType = CUShort(NumericFileType.Value)
        If File.Exists(FileName) Then
            FileSize = CUShort(Math.Min(New FileInfo(FileName).Length, CLng(UShort.MaxValue)))
        Else
            FileSize = 0
        End If
    End Sub

End Class
