''' <summary>
''' A message box that closes itself, with OK, after the given number of seconds.
''' </summary>
Public Module AutoCloseDialog

    Public Function MsgBoxEx(ByVal Prompt As String, ByVal Style As MsgBoxStyle, ByVal Title As String, ByVal Seconds As Integer) As MsgBoxResult
        Dim dlg As New Form
        Dim lbl As New Label
        Dim btn As New Button
        Dim tmr As New Timer
        Dim icon As Icon = Nothing

        ' Masking with &H70 keeps only the icon bits of Style, so button flags such as YesNo do
        ' not change the match. Any other value leaves the dialog without an icon.
        Select Case Style And &H70
            Case MsgBoxStyle.Critical : icon = SystemIcons.Error
            Case MsgBoxStyle.Exclamation : icon = SystemIcons.Warning
            Case MsgBoxStyle.Information : icon = SystemIcons.Information
            Case MsgBoxStyle.Question : icon = SystemIcons.Question
        End Select

        With dlg
            .Text = Title
            .FormBorderStyle = FormBorderStyle.FixedDialog
            .StartPosition = FormStartPosition.CenterScreen
            .MinimizeBox = False
            .MaximizeBox = False
            .ShowInTaskbar = False
            .ClientSize = New Size(360, 130)
            .AcceptButton = btn
        End With
        If icon IsNot Nothing Then
            dlg.Controls.Add(New PictureBox With {.Image = icon.ToBitmap(), .Location = New Point(16, 20), .Size = New Size(32, 32)})
        End If
        With lbl
            ' Each vbCr becomes vbCrLf, so prompts written with vbCr break lines in the label.
            .Text = Replace(Prompt, vbCr, vbCrLf)
            .Location = New Point(60, 16)
            .Size = New Size(290, 70)
        End With
        With btn
            .Text = "OK"
            .DialogResult = DialogResult.OK
            .Location = New Point(270, 92)
            .Size = New Size(80, 26)
        End With
        dlg.Controls.Add(lbl)
        dlg.Controls.Add(btn)

        ' Seconds below 1 count as one second, and 5 gives an interval of 5000 ms.
        tmr.Interval = Math.Max(Seconds, 1) * 1000
        ' Stopping the timer keeps the tick from firing twice. Setting DialogResult on the modal
        ' form closes it the same way pressing OK does.
        AddHandler tmr.Tick, Sub()
                                 tmr.Stop()
                                 dlg.DialogResult = DialogResult.OK
                             End Sub
        tmr.Start()
        dlg.ShowDialog()
        tmr.Dispose()
        dlg.Dispose()
        ' Ok is returned in every case: the button, the timeout or closing the window.
        Return MsgBoxResult.Ok
    End Function

End Module
