''' <summary>
''' Lists the variables the last transfer could not read, one row per address with the variable's
''' name from the device definition.
''' </summary>
Public Class TransferErrorDialog

    Private Sub TransferErrorDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim buf As String
        Dim addr As UInt16

        ' The library fills the buffer with decimal addresses joined by "|"; Trim0 cuts it.
        buf = Space(4096)
        Call ZALVOVIA_GetTransferErrorList(buf)

        DataGridView1.Rows.Clear()
        For Each s As String In Split(Trim0(buf), "|")
            If MyTryParseUInt16(Trim(s), addr) Then
                DataGridView1.Rows.Add("0x" & Hex(addr), DeviceXml.GetVarName(addr))
            End If
        Next

        LabelCount.Text = DataGridView1.Rows.Count & IIf(DataGridView1.Rows.Count = 1, " variable", " variables") & " could not be read"
    End Sub

    Private Sub Close_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Close_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
