' Drives the main window's status display, device connection, firmware transfer and CSV data
' import and export around the ZALVOVIA library calls. A timer tick polls the link status and
' character counters on every tick. On a slower count it refreshes strip labels, menu enables and
' supervision state, then hands per-tab work to the selected tab. Values cached in static locals
' mean controls are touched only when something changes. Connecting sets mIniVar.OffLine and the
' device identity, which later ticks turn into menu and supervision changes. Firmware updates
' suspend supervision, send each file through progress dialogs, then reread the device identity
' and definition.
Partial Public Class Form1

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        ' Static locals keep their values across ticks and hold the last state shown, so each
        ' section below updates controls only when the new value differs. The seeds decide the
        ' first tick: -1 counters force the first LED and menu updates, while LastCommStatus =
        ' True means the Alive block runs on the first slow pass only if the device is not alive.
        Static LastOnLineStatus As Boolean
        Static LastProtocolType As String = ""
        Static LastDeviceName As String = ""
        Static LastConnString As String
        ' Countdown for the slower block below; it starts at 2 and is reloaded with 5 each time
        ' that block runs, so the first refresh comes sooner than later ones.
        Static IDT_SEC As Integer = 2
        Static LastTestConnButStatus As Boolean = True
        Static LastCommStatus As Boolean = True
        Static LastDirtyFlag As Boolean = False
        Static VarNumber As Integer = -1
        Static LastTxCharNum As Int16 = -1
        Static LastRxCharNum As Int16 = -1
        ' Starts False, so if the first slow pass finds OffLine already False,
        ' InitilizedSupervisionCommunication is not called from here.
        Static LastOffLine As Boolean = False


        '**** timebase decrementer routines ****
        '************************************************************************
        'LINK Status monitoring
        Dim CommLinkStatus As Int16
        Dim TxCharNum As Int16
        Dim RxCharNum As Int16

        ' Fills the link status and the transmit and receive character numbers by reference; these
        ' are read on every tick, outside the slower countdown.
        ZALVOVIA_GetCommStatus(CommLinkStatus, TxCharNum, RxCharNum)

        ' mLinkStatus0 holds the last status displayed, so the label, LED and IsAlive change only
        ' on a status transition; CommLinkStatus indexes the name, colour and LED tables directly.
        If CommLinkStatus <> mLinkStatus0 Then
            With LinkStatusLabel1
                .Text = mLinkStatusName(CommLinkStatus)
                .BackColor = mLinkStatusBackColor(CommLinkStatus)
                .ForeColor = mLinkStatusForeColor(CommLinkStatus)
            End With
            LinkStatusLed1.Image = mLinkStatusLed(CommLinkStatus)
            mLinkStatus0 = CommLinkStatus

            ' IsAlive is written only here, on a transition; TestConnButton_Click reads it to
            ' choose between disconnecting and connecting.
            mIniVar.IsAlive = CommLinkStatus = LinkStatus.CONNECTED

        End If

        If TxCharNum <> LastTxCharNum Then
            ' LED 0 follows the transmit count and LED 1 the receive count; SetLed is called only
            ' when a count changes.
            SetLed(0, TxCharNum)
            LastTxCharNum = TxCharNum
        End If

        If RxCharNum <> LastRxCharNum Then
            SetLed(1, RxCharNum)
            LastRxCharNum = RxCharNum
        End If

        '************************************************************************
        '
        '************************************************************************

        If ServiceFunctions.DecZ(IDT_SEC) Then

            ' The local time is read only while the time/date tab is showing; the library fills
            ' the 256-space buffer and Trim0 trims it before display.
            If TabControl1.SelectedIndex() = eIdxTimeDateTab Then
                Dim mytextbuffer As String
                'update time in DateTime Tab
                mytextbuffer = Space(256)
                ZALVOVIA_GetLocalTime(mytextbuffer)
                DateTime1.Text = Trim0(mytextbuffer)
            End If

            IDT_SEC = 5

            If mIniVar.DeviceName <> LastDeviceName Then
                DeviceStrip1.Text = mIniVar.DeviceName
                LastDeviceName = mIniVar.DeviceName
            End If

            If mIniVar.ConnectionString <> LastConnString Then
                PortSettingsStrip1.Text = mIniVar.ConnectionString
                LastConnString = mIniVar.ConnectionString
            End If

            If mIniVar.ProtocolType <> LastProtocolType Then
                ProtocolTypeStrip1.Text = mIniVar.ProtocolType
                LastProtocolType = mIniVar.ProtocolType
            End If

            Dim DirtyFlag As Boolean
            ' The library's dirty flag counts as set when nonzero; the strip shows "Modified" or
            ' is blanked only when the flag flips.
            DirtyFlag = ZALVOVIA_GetDirtyFlag() <> 0
            If DirtyFlag <> LastDirtyFlag Then
                ToolStripModStatus1.Text = IIf(DirtyFlag, "Modified", "")
                LastDirtyFlag = DirtyFlag
            End If

            ' Save commands need at least one variable, so nv = 0 disables them. The language item
            ' follows the same rule only when ApplicationInfo.LanguageChange is set; otherwise it
            ' is left alone.
            Dim nv As Integer = GetVarCount()
            If nv <> VarNumber Then
                Dim Enable As Boolean
                Enable = nv > 0
                SaveToolStripMenuItem.Enabled = Enable
                SaveAsToolStripMenuItem.Enabled = Enable
                If ApplicationInfo.LanguageChange Then
                    LanguageToolStripMenuItem.Enabled = Enable
                End If
                VarNumber = nv
            End If

            ' Alive needs both a non-empty device name and a CONNECTED link, so a link that is up
            ' before the device id has been read still counts as not alive.
            mIniVar.Alive = (Len(mIniVar.DeviceName) > 0) And (CommLinkStatus = LinkStatus.CONNECTED)

            ' Exact match only; a device named "Unknown" keeps the top menus enabled but disables
            ' the data, view and button-bar commands below.
            mIniVar.UnknownDevice = mIniVar.DeviceName = "Unknown"

            ' Runs only when Alive changes. When Alive turns False, the inner If blocks are
            ' skipped, so the data and view items keep their previous Enabled values and only
            ' their parent menus are disabled.
            If mIniVar.Alive <> LastCommStatus Then

                DeviceToolStripMenuItem.Enabled = mIniVar.Alive
                ' Alive rather than the menu's Enabled, which reads False while a modal dialog
                ' (data setup at start) is open.
                If mIniVar.Alive Then
                    ReadDataMenuItem3.Enabled = Not mIniVar.UnknownDevice
                    WriteDataMenuItem8.Enabled = Not mIniVar.UnknownDevice
                    LoadDataToolStripMenuItem.Enabled = Not mIniVar.UnknownDevice
                    SaveDataAsMenuItem4.Enabled = Not mIniVar.UnknownDevice
                    SaveDataToolStripMenuItem.Enabled = Not mIniVar.UnknownDevice
                    CompareDataMenuItem7.Enabled = Not mIniVar.UnknownDevice
                End If

                ToolStripMenuItem6.Enabled = mIniVar.Alive
                If mIniVar.Alive Then
                    ToolStripViewInfo.Enabled = Not mIniVar.UnknownDevice
                    ToolStripViewComm.Enabled = Not mIniVar.UnknownDevice
                    ActiveAlarmsToolStripMenuItem.Enabled = Not mIniVar.UnknownDevice
                    AlarmHistoryToolStripMenuItem.Enabled = Not mIniVar.UnknownDevice
                    ToolStripViewDT.Enabled = Not mIniVar.UnknownDevice
                    TransmissionLogToolStripMenuItem.Enabled = Not mIniVar.UnknownDevice
                    DeviceParamsToolStripMenuItem.Enabled = Not mIniVar.UnknownDevice
                    GraphicalDataLogToolStripMenuItem.Enabled = Not mIniVar.UnknownDevice
                End If

                ButtonBar1.Enabled = mIniVar.Alive And Not mIniVar.UnknownDevice
                ButtonBar2.Enabled = mIniVar.Alive And Not mIniVar.UnknownDevice
                ButtonBar3.Enabled = mIniVar.Alive And Not mIniVar.UnknownDevice
                SupervisorToolStripMenuItem.Enabled = mIniVar.Alive And Not mIniVar.UnknownDevice

                ' File sending is offered only for device address 247, and firmware update also
                ' needs a known device. Because this sits inside the transition block, a changed
                ' address takes effect only at the next Alive change.
                If mIniVar.DeviceAddr = 247 Then
                    SendFileToolStripMenuItem.Enabled = True
                    UpdateFirmwareToolStripMenuItem.Enabled = Not mIniVar.UnknownDevice
                Else
                    SendFileToolStripMenuItem.Enabled = False
                    UpdateFirmwareToolStripMenuItem.Enabled = False
                End If

                'Connection Parameters Page
                cboPort.Enabled = Not mIniVar.Alive
                ' The port, baud and address inputs are editable only while the device is not
                ' alive.
                cboBaud.Enabled = Not mIniVar.Alive
                txtAddress.Enabled = Not mIniVar.Alive

                ' Becoming alive starts supervision with 1000 as its argument. Losing the link
                ' only suspends it; deinitialising happens solely on the OffLine change below.
                If mIniVar.Alive Then
                    StartSupervisionCommunication(1000)
                Else
                    SuspendSupervisionData()
                End If

                LastCommStatus = mIniVar.Alive

            End If

            Dim bOn As Boolean

            ' The button text follows the raw link status, not Alive, so it reads "Disconnect" as
            ' soon as the link is CONNECTED, even before a device name is known.
            bOn = (CommLinkStatus = LinkStatus.CONNECTED)

            If bOn <> LastOnLineStatus Then
                TestConnButton.Text = IIf(bOn, "Disconnect", "Connect")
                LastOnLineStatus = bOn
            End If

            ' On an OffLine transition supervision is initialised or torn down. Going off-line
            ' also forces a fixed menu layout in which only the top item, device parameters and
            ' graphical log stay enabled; the Alive block may overwrite these at its next
            ' transition.
            If mIniVar.OffLine <> LastOffLine Then
                ToolStripOffLine.Text = IIf(mIniVar.OffLine, "Off-Line", "")
                If Not mIniVar.OffLine Then
                    InitilizedSupervisionCommunication()
                Else
                    DeinitilizedSupervisionCommunication()
                    ToolStripMenuItem6.Enabled = True
                    ToolStripViewInfo.Enabled = False
                    ToolStripViewComm.Enabled = False
                    ActiveAlarmsToolStripMenuItem.Enabled = False
                    AlarmHistoryToolStripMenuItem.Enabled = False
                    ToolStripViewDT.Enabled = False
                    TransmissionLogToolStripMenuItem.Enabled = False
                    DeviceParamsToolStripMenuItem.Enabled = True
                    GraphicalDataLogToolStripMenuItem.Enabled = True
                End If

                LastOffLine = mIniVar.OffLine
            End If

        End If

        ' Tab-specific work runs on every tick, not just on the slower countdown.
        Select Case TabControl1.SelectedIndex()

            Case eIdxConnectionTab
                Dim bEnable As Boolean

                ' Connect and Save are enabled only when a port and a baud rate are selected and
                ' the address text passes MyTryParseUInt8.
                bEnable = (cboPort.SelectedIndex >= 0) And (cboBaud.SelectedIndex >= 0) And MyTryParseUInt8(txtAddress.Text, 0)

                If bEnable <> LastTestConnButStatus Then
                    TestConnButton.Enabled = bEnable
                    SaveConnButton.Enabled = bEnable
                    LastTestConnButStatus = bEnable
                End If

            Case eIdxMenusTab
                ' The menus tab has its own tick handler and is not refreshed in
                ' TabControl1_SelectedIndexChanged.
                OnMenuTimer_Tick()

            Case eIdxTimeDateTab
                ' IDT_RSTDT1 and IDT_RSTDT2 go through DecZ here only while this tab is selected;
                ' when DecZ reports on one, the first field's colour is restored or the second
                ' field is cleared.
                If (DecZ(IDT_RSTDT1)) Then
                    DateTime1.BackColor = mDT1BackColor
                End If
                If (DecZ(IDT_RSTDT2)) Then
                    DateTime2.Text = ""
                End If
        End Select

        '************************************************************************
        UpdateSupervisionData()
        '************************************************************************

    End Sub


    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged

        ' Any file transfer in progress is aborted on every tab change, before the newly selected
        ' tab is refreshed.
        ZalvoviaLib.ZALVOVIA_AbortFileTransfer()
        ' Each listed tab reloads its content when shown; other tabs, such as the menus tab, are
        ' left to the timer.
        Select Case TabControl1.SelectedIndex()

            Case eIdxInfoTab
                UpdateDeviceInfo()

            Case eIdxConnectionTab
                UpdateCommParams()

            Case eIdxActiveAlarmTab
                UpdateAlarmList(ALARM_TYPE.active)

            Case eIdxAlarmHistTab
                UpdateAlarmList(ALARM_TYPE.history)

            Case eIdxTimeDateTab
                UpdateDateTime()

        End Select
    End Sub


#Region "Form Buttons"

    ''' <summary>
    ''' The view commands only change the selected tab; the refresh itself happens in
    ''' TabControl1_SelectedIndexChanged.
    ''' </summary>
    Private Sub ToolStripViewInfo_Click(sender As Object, e As EventArgs) Handles ToolStripViewInfo.Click
        TabControl1.SelectedIndex = eIdxInfoTab
    End Sub

    Private Sub ToolStripViewComm_Click(sender As Object, e As EventArgs) Handles ToolStripViewComm.Click
        TabControl1.SelectedIndex = eIdxConnectionTab
    End Sub

    Private Sub DeviceParamsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeviceParamsToolStripMenuItem.Click
        TabControl1.SelectedIndex = eIdxMenusTab
    End Sub

    Private Sub ActiveAlarmsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ActiveAlarmsToolStripMenuItem.Click
        TabControl1.SelectedIndex = eIdxActiveAlarmTab
    End Sub

    Private Sub AlarmHistoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AlarmHistoryToolStripMenuItem.Click
        TabControl1.SelectedIndex = eIdxAlarmHistTab
    End Sub

    Private Sub ToolStripViewDT_Click(sender As Object, e As EventArgs) Handles ToolStripViewDT.Click
        TabControl1.SelectedIndex = eIdxTimeDateTab
    End Sub

    ''' <summary>
    ''' Acts as Disconnect or Connect. The port is closed and OffLine set in both cases; when
    ''' IsAlive is set this is a disconnect and ends here, otherwise it reconnects with the values
    ''' on the connection page.
    ''' </summary>
    Private Sub TestConnButton_Click(sender As Object, e As EventArgs) Handles TestConnButton.Click

        ZALVOVIA_Close()
        mIniVar.OffLine = True
        If mIniVar.IsAlive Then
            AutoCloseDialog.MsgBoxEx("Disconnected", MsgBoxStyle.Information, "Disconnect", 3)
            Exit Sub
        End If

        '' When we do read the device id and name we need to save the Connection
        'Parameters
        SetConnectionParams(cboPort.Text, cboBaud.Text, txtAddress.Text)
        ' The identity is cleared before opening, so the timer sees an empty name, and so Alive
        ' False, until ExtractDeviceVars fills it.
        mIniVar.DeviceName = ""
        mIniVar.DeviceID = ""
        mIniVar.DeviceVersion = ""

        ' ZALVOVIA_Open and ZALVOVIA_ReadDeviceId return 0 on failure; both error paths leave
        ' OffLine True.
        If (ZALVOVIA_Open(mIniVar.ConnectionString) = 0) Then
            ErrorBox("Cannot open specified COM port")
            Exit Sub
        End If

        ' The library writes the id string into this 512-space buffer; Trim0 trims it before
        ' ExtractDeviceVars splits out ID, version and name.
        Dim tmp As String = Space(512)
        If (ZALVOVIA_ReadDeviceId(tmp) = 0) Then
            ErrorBox("Cannot connect to Device")
            Exit Sub
        End If

        ExtractDeviceVars(Trim0(tmp), mIniVar.DeviceID, mIniVar.DeviceVersion, mIniVar.DeviceName)
        LoadDeviceDefinition()

        AutoCloseDialog.MsgBoxEx("Connection Successful!", MsgBoxStyle.Information, "Connect", 3)

        ' Cleared only after a successful read; the timer's OffLine transition then calls
        ' InitilizedSupervisionCommunication.
        mIniVar.OffLine = False
    End Sub

#End Region

    ' Show preferences
    Private Sub PreferencesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PreferencesToolStripMenuItem.Click
        ' On OK the menu tree texts are rebuilt and settings saved under a wait cursor; Cancel
        ' changes nothing here.
        Dim myOptions As OptionsDialog = New OptionsDialog
        If myOptions.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            UpdateMenuTreeTexts()
            IniSave()
            Me.Cursor = Cursors.Default
        End If
    End Sub

#Region "File Transfer Stuff"

    'Display the file transfer progress
    Private Function ShowFileTransferDelayDialog() As Boolean
        ' Pause between files of a multi-file transfer, using mIniVar.InterFileDelay; returns True
        ' only if the dialog closes with OK, so a cancel stops the caller's loop.
        Dim myProgress As New DataTransferDialog
        myProgress.SetDelay(mIniVar.InterFileDelay)
        myProgress.ShowDialog()
        Return myProgress.DialogResult = Windows.Forms.DialogResult.OK
    End Function

    'Display the file transfer progress
    Private Function ShowFileTransferDialog(ByVal FileName As String, ByVal FileIndex As UInt16, ByVal Protocol As String, ByVal FileFilter As String, ByVal FileSelect As UInt16) As Boolean
        ' Sends one file with its id, protocol, filter and selection through the progress dialog;
        ' True means the dialog closed with OK.
        Dim myProgress As New DataTransferDialog
        myProgress.SendFile(FileName, FileIndex, Protocol, FileFilter, FileSelect)
        myProgress.ShowDialog()
        Return myProgress.DialogResult = Windows.Forms.DialogResult.OK
    End Function

#End Region

    'Download the Bin file to the interface board
    Private Sub UpdateFirmwareToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpdateFirmwareToolStripMenuItem.Click
        Dim FWFile As String
        Dim FWProtocol As String
        Dim FWFilter As String
        Dim FWFileSelect As UInt16
        Dim FileIndex As Integer
        Dim FWFileId As UInt16
        'Make sure we do not get any responses
        SuspendSupervisionData()
        ' Supervision was suspended just before this dialog and is restarted at the end of the
        ' handler.
        Dim FWUpdate As New FirmwareUpdateDialog
        FWUpdate.ShowDialog()
        If FWUpdate.DialogResult = Windows.Forms.DialogResult.OK Then
            FWFile = ""
            FWProtocol = ""
            FWFilter = ""
            FileIndex = 0
            FWFileSelect = 0
            ' nOfDownload counts the entries in downloadResult and is reset for each update run.
            nOfDownload = 0
            ' GetFile returns the file at FileIndex until none is left. Files after the first are
            ' preceded by a delay dialog; with two files the order is send 0, delay, send 1.
            Do While FWUpdate.GetFile(FileIndex, FWFile, FWFileId, FWProtocol, FWFilter, FWFileSelect)
                If FileIndex > 0 Then
                    If Not ShowFileTransferDelayDialog() Then
                        ErrorBox("File Transfer procedure aborted")
                        Exit Do
                    End If
                End If
                ' Both outcomes append a downloadResult entry. A failure records INIT_RESULT and
                ' stops, leaving later files unsent, and its Exit Do skips the Delete, so only
                ' sent files are deleted.
                If Not ShowFileTransferDialog(FWFile, FWFileId, FWProtocol, FWFilter, FWFileSelect) Then
                    downloadResult(nOfDownload) = New FW_DOWNLOAD_RESULT
                    downloadResult(nOfDownload).FileName = FWFile
                    downloadResult(nOfDownload).Result = INIT_RESULT
                    nOfDownload += 1
                    ErrorBox2("Error uploading File", FWFile)
                    Exit Do
                Else
                    downloadResult(nOfDownload) = New FW_DOWNLOAD_RESULT
                    downloadResult(nOfDownload).FileName = FWFile
                    downloadResult(nOfDownload).Result = DOWNLOAD_SUCCESS
                    nOfDownload += 1
                End If
                System.IO.File.Delete(FWFile)
                FileIndex += 1
            Loop

            ' The 10000 delay dialog is shown only when the last recorded transfer succeeded, and
            ' it comes before the results dialog.
            If downloadResult(nOfDownload - 1).Result = DOWNLOAD_SUCCESS Then
                Dim myProgress As New DataTransferDialog
                myProgress.SetDelay(10000)
                myProgress.ShowDialog()
            End If

            Dim myResult As New FirmwareUpdateResult
            myResult.ShowDialog()

            ' The device id is read again after the update; a read failure only shows a message
            ' and falls through to restart supervision.
            Me.Cursor = Cursors.WaitCursor
            Dim tmp As String = Space(512)
            If (ZALVOVIA_ReadDeviceId(tmp) = 0) Then
                MsgBox("Cannot read Device Identification", MsgBoxStyle.Critical, "Error")
            Else
                ExtractDeviceVars(Trim0(tmp), mIniVar.DeviceID, mIniVar.DeviceVersion, mIniVar.DeviceName)
                RescanDeviceFiles()
                ' GetCompatibleDeviceFileName picks a definition file and its version for the
                ' device version. When none is found, supervision restarts without the definition
                ' being reloaded.
                If Not GetCompatibleDeviceFileName(mIniVar.DeviceFileName, mIniVar.DeviceFileVersion, mIniVar.DeviceVersion, mIniVar.PackageVersion) Then
                    ErrorBox2("Cannot find  Device Data Definition file", "for Device " & FormatDeviceName(mIniVar.DeviceID, mIniVar.DeviceName, mIniVar.DeviceVersion))
                    Me.Cursor = Cursors.Default
                    StartSupervisionCommunication(1000)
                    Exit Sub
                End If
                ' A different file version means a compatible but not exact definition was chosen,
                ' and the user is told which version is used.
                If mIniVar.DeviceVersion <> mIniVar.DeviceFileVersion Then
                    Me.Cursor = Cursors.Default
                    AutoCloseDialog.MsgBoxEx(FormatDeviceName(mIniVar.DeviceID, mIniVar.DeviceName, mIniVar.DeviceVersion) & vbCr & vbCr + "Using Version " + mIniVar.DeviceFileVersion + " instead", MsgBoxStyle.Information, "New Device Workspace", 5)
                End If
                ' If the definition file cannot be read, the device identity and data file name
                ' are cleared, so the timer's Alive check sees no device name.
                If Not ReadDeviceDefinitionFile() Then
                    ErrorBox2("Cannot open Device Data Definition file (default.xml)", "for this Device: " & FormatDeviceName(mIniVar.DeviceID, mIniVar.DeviceName, ""))
                    mIniVar.DeviceName = ""
                    mIniVar.DeviceID = ""
                    mIniVar.DeviceVersion = ""
                    mIniVar.DataFileName = ""
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                ' The menu tree and editable panel are rebuilt from the newly read definition.
                BuildMenuTree()
                RedrawEditablePanel()
            End If
            Me.Cursor = Cursors.Default
        End If
        StartSupervisionCommunication(1000)
    End Sub

#Region "CSV Load/Save"

    ''' <summary>
    ''' nVars reports the outcome of LoadDeviceDataFromFile: above 0 is the number of variables set,
    ''' -1 a device name mismatch, 0 any other failure.
    ''' </summary>
    Private Sub LoadDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoadDataToolStripMenuItem.Click
        Dim nVars As Integer = 0
        Dim MyOpenFileDialog As OpenFileDialog = New OpenFileDialog()
        MyOpenFileDialog.Filter = "CSV Files|*.csv|All Files|*.*"
        MyOpenFileDialog.Title = "Open Device Data File..."
        If MyOpenFileDialog.ShowDialog() = DialogResult.OK Then
            Dim FileName As String = MyOpenFileDialog.FileName
            If LoadDeviceDataFromFile(FileName, nVars) Then
                AutoCloseDialog.MsgBoxEx(nVars & " Variables loaded from file" & vbCr & FileName, MsgBoxStyle.Information, "Load Device Data", 3)
                RedrawEditablePanel()
                UpdateMenuTreeVisibility()
            ElseIf nVars < 0 Then
                ErrorBox2("Device Name mismatch in file", FileName)
            Else
                ErrorBox2("Cannot load Device Data file", FileName)
            End If
        End If
    End Sub


    Private Sub SaveDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveDataToolStripMenuItem.Click
        ' With no current data file name this falls back to Save As, which records the chosen
        ' name.
        If Len(mIniVar.DataFileName) = 0 Then
            SaveDataAsMenuItem4_Click(sender, e)
        Else
            SaveDeviceDataToFile(mIniVar.DataFileName)
        End If
    End Sub

    Private Sub SaveDataAsMenuItem4_Click(sender As Object, e As EventArgs) Handles SaveDataAsMenuItem4.Click
        Dim MySaveFileDialog As New SaveFileDialog()
        MySaveFileDialog.Filter = "CSV Files|*.csv|All Files|*.*"
        MySaveFileDialog.Title = "Save Device Data File As..."
        If MySaveFileDialog.ShowDialog() = DialogResult.OK Then
            If SaveDeviceDataToFile(MySaveFileDialog.FileName) Then
                ' The name is kept only after a successful write, so a failed save leaves Save
                ' pointing at the previous file.
                mIniVar.DataFileName = MySaveFileDialog.FileName
            End If
        End If
    End Sub


    ''' <summary>
    ''' nv is reset to 0 first, so a missing file returns False with nv 0.
    ''' </summary>
    Private Function LoadDeviceDataFromFile(FileName As String, ByRef nv As Integer) As Boolean
        nv = 0
        If System.IO.File.Exists(FileName) Then
            Using FileReader As New System.IO.StreamReader(FileName)
                Dim count As Integer = 0
                Dim myString As String()
                Dim vId As UInt16
                ' Each line is split on ';'. Field 3 is the variable id, field 4 its type name and
                ' field 5 the value passed to ZALVOVIA_SetVarValue; the layout matches
                ' SaveDeviceDataToFile.
                While (FileReader.Peek() <> -1)
                    myString = Split(FileReader.ReadLine(), ";")
                    If (myString IsNot Nothing) Then
                        ' Only the first line's device name is checked; a mismatch sets nv to -1
                        ' and stops before any variable is written.
                        If count = 0 Then
                            'test device name
                            If myString(0) <> mIniVar.DeviceName Then
                                nv = -1
                                Exit While
                            End If
                        End If
                        ' Lines with fewer than six fields or an unparsable id are skipped, as are
                        ' read-only variables, so values saved from R/O entries are never written
                        ' back.
                        If UBound(myString) >= 5 AndAlso MyTryParseUInt16(myString(3), vId) Then
                            If Not IsVarReadOnly(vId) Then
                                ' Only a return of 1 counts as a set variable; for example, 10
                                ' data lines with 2 read-only and 1 rejected give nv = 7.
                                If ZALVOVIA_SetVarValue(vId, XlatType(myString(4)), myString(5), 0) = 1 Then
                                    nv += 1
                                End If
                            End If
                        End If
                    End If
                    count += 1
                End While
            End Using

        End If
        ' True only when at least one variable was set; a name mismatch (-1) or no accepted values
        ' both return False.
        Return (nv > 0)
    End Function

    ''' <summary>
    ''' Returns True only if the whole file was written and closed; any exception, such as failing
    ''' to open the path, is shown and gives False.
    ''' </summary>
    Private Function SaveDeviceDataToFile(FileName As String) As Boolean
        Dim bSaved As Boolean = False
        Try
            Using FileWriter As New System.IO.StreamWriter(FileName)

                Dim mName As String = ""
                Dim mValue As String = ""
                Dim mSsc As String = ""
                Dim mVi As String = ""
                Dim mId As UInt16
                Dim mTp As UInt16
                Dim mRO As Boolean

                Dim index As Integer = 0
                ' GetVar supplies variables by index until it reports none left, filling the ByRef
                ' values for each line.
                While GetVar(index, mSsc, mVi, mName, mId, mTp, mValue, mRO)
                    ' One line per variable: device name;mSsc;mVi;0x id;type;mValue;R/O or R/W. For
                    ' example, id 26 is written as "0x1A".
                    FileWriter.WriteLine(mIniVar.DeviceName & ";" & mSsc & ";" & mVi & ";0x" & Hex(mId) & ";" & DeviceXml.TypeName(mTp) & ";" & mValue & ";" & IIf(mRO, "R/O", "R/W"))
                    index += 1
                End While
            End Using
            ' Set after the Using block, so the writer has been flushed and closed before success
            ' is reported.
            bSaved = True
            AutoCloseDialog.MsgBoxEx("Saved to " & FileName, MsgBoxStyle.Information, "Save Device Data", 3)
        Catch ex As Exception
            ErrorBox2("Unexpected Exception", ex.Message)
        End Try
        Return bSaved
    End Function


#End Region

End Class
