''' <summary>
''' Collects a serial port, baud rate and device address, builds a connection string from them and,
''' on OK, either accepts offline mode or opens the link and reads the device identification. Load
''' fills the choices and preselects the values from mIniVar. TimerCS1 enables OK only when the
''' settings are usable. After OK the caller reads ConnectionString and the device ID, version and
''' name properties, which this dialog does not fill in offline mode.
''' </summary>
Public Class CommSettingsDialog

    Private mConnectionString As String = ""
    Private mDeviceId As String = ""
    Private mDeviceVersion As String = ""
    Private mDeviceName As String = ""
    Public ReadOnly Property WorkOffLine
        Get
            Return CheckOffLine.Checked
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim mDeviceIdBuffer As String
        ' For example, COM3, 9600 and address 5 give "COM3:9600,E,8,1@5". The string is built
        ' before the offline check, so ConnectionString is set in offline mode too.
        mConnectionString = cboPort.Text & ":" & cboBaud.Text & ",E,8,1" & "@" & txtAddress.Text
        ' The close runs before the offline branch, so it happens on both paths.
        Call ZALVOVIA_Close()
        If CheckOffLine.Checked Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub
        End If
        ' A zero result means failure, and the dialog stays open so the settings can be changed
        ' and OK pressed again.
        If ZALVOVIA_Open(mConnectionString) = 0 Then
            Call ErrorBox2("Cannot open specified COM port", mConnectionString)
            Exit Sub
        End If
        ' A 512-character buffer is passed for ZALVOVIA_ReadDeviceId to fill; Trim0 shortens it
        ' afterwards.
        mDeviceIdBuffer = Space(512)
        If ZALVOVIA_ReadDeviceId(mDeviceIdBuffer) = 0 Then
            Call MsgBoxEx("Cannot read Device Identification" & vbCr & vbCr & mConnectionString, MsgBoxStyle.Critical, "Error", 3)
            Exit Sub
        End If
        Call ExtractDeviceVars(Trim0(mDeviceIdBuffer), mDeviceId, mDeviceVersion, mDeviceName)

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CommSettingsDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim buf As String
        Dim arr As String()

        'serial ports
        buf = Space(256)
        Call GetCommPortList(buf)
        arr = Split(Trim0(buf), "|")
        With cboPort
            .Items.Clear()
            .Items.AddRange(arr)
            ' If the saved port is not listed, IndexOf returns -1 and nothing is selected, which
            ' keeps OK disabled.
            .SelectedIndex = .Items.IndexOf("COM" & mIniVar.CommPort)
        End With

        'baud rate
        arr = Split("115200|57600|38400|19200|9600", "|")
        With cboBaud
            .Items.Clear()
            .Items.AddRange(arr)
            .SelectedIndex = .Items.IndexOf(CStr(mIniVar.BaudRate))
        End With

        txtAddress.Text = mIniVar.DeviceAddr
        txtProtocol.Text = mIniVar.ProtocolType

        ' TimerCS1 enables OK once the inputs are valid.
        OK_Button.Enabled = False
    End Sub

    Private Sub TimerCS1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerCS1.Tick
        Dim m As Byte
        ' Or and And do not short-circuit, so MyTryParseUInt8 runs on every tick, and its parsed
        ' value m is discarded.
        OK_Button.Enabled = CheckOffLine.Checked Or ((cboPort.SelectedIndex >= 0 And cboBaud.SelectedIndex >= 0) And MyTryParseUInt8(txtAddress.Text, m))
    End Sub

    Public ReadOnly Property ConnectionString() As String
        Get
            Return mConnectionString
        End Get
    End Property
    Public ReadOnly Property DeviceName As String
        Get
            Return mDeviceName
        End Get
    End Property
    Public ReadOnly Property DeviceVersion As String
        Get
            Return mDeviceVersion
        End Get
    End Property
    Public ReadOnly Property DeviceID As String
        Get
            Return mDeviceId
        End Get
    End Property

End Class
