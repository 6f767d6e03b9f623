' Loads and saves the device workspace XML, runs the startup connection sequence, and handles the
' alarm, compare and menu commands of the main form. Timer2_Tick opens the port and checks the
' device identity against mIniVar. It then either runs InitialDataSetup or drops to offline mode,
' where LoadDeviceWorkspaceFile in mode 1 replays saved params through ZALVOVIA_SetVarValue.
' SaveDeviceWorkspaceFile writes the same project and param attributes that the loader reads back.
' mIniVar holds the connection settings and device identity that these methods read and change.
Imports System.IO
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Mode 0 reads only the project element into mIniVar, and mode 1 reads only param elements
    ''' into the device library. Any other mode reads no elements, but the offline step at the end
    ''' still runs. The function returns False only when the file does not exist. A parse error
    ''' shows a message and still returns True, keeping whatever was applied before the error.
    ''' </summary>
    Private Function LoadDeviceWorkspaceFile(FileName As String, mode As Integer) As Boolean
        Dim ret As Boolean = False
        Dim ElementName As String
        Dim ParamCount As Integer = 0

        Dim rd As XmlTextReader = Nothing

        If File.Exists(FileName) Then
            Try
                rd = New XmlTextReader(FileName)
                ' With the resolver cleared, the reader does not fetch external resources named in
                ' the file.
                rd.XmlResolver = Nothing
                Do While rd.Read
                    If rd.NodeType = XmlNodeType.Element Then
                        ' Element names are lowercased before matching, so "Project" and "PARAM"
                        ' also match.
                        ElementName = LCase(rd.Name)
                        If (mode = 0) AndAlso (ElementName = "project") Then
                            With mIniVar
                                .ProtocolType = rd.GetAttribute("lib")
                                .DeviceID = rd.GetAttribute("id")
                                .DeviceName = rd.GetAttribute("name")
                                .DeviceFileName = rd.GetAttribute("DataModelFile")
                                .DeviceFileVersion = rd.GetAttribute("version")
                                ' A version with no dot gets ".0" appended, so version="3" is
                                ' stored as "3.0". This matches the form in which the identity
                                ' checks in Timer2_Tick compare versions.
                                If InStr(.DeviceFileVersion, ".") = 0 Then .DeviceFileVersion &= ".0"
                                ' The port, baud and address attributes are passed on as raw text.
                                ' The saver writes them as "COM" plus the port number and "0x"
                                ' plus the hex address.
                                SetConnectionParams(rd.GetAttribute("port"), rd.GetAttribute("baud"), rd.GetAttribute("address"))
                            End With
                        ElseIf (mode = 1) AndAlso (ElementName = "param") Then
                            Dim Vvalue As String
                            Dim KeyVar As UShort
                            Dim VarType As UShort
                            ' The key-0 call runs once, just before the first param element. A
                            ' file with no param elements makes no ZALVOVIA_SetVarValue call here.
                            If ParamCount = 0 Then
                                ZALVOVIA_SetVarValue(0, 0, "", 0)
                            End If
                            ' The key stays 0 if the internalId text does not parse.
                            MyTryParseUInt16(rd.GetAttribute("internalId"), KeyVar)
                            VarType = XlatType(rd.GetAttribute("type"))
                            Vvalue = rd.GetAttribute("value")
                            ZALVOVIA_SetVarValue(KeyVar, VarType, Vvalue, 0)
                            ParamCount += 1
                        End If
                    End If
                Loop
                rd.Close()
                ret = True
            Catch ex As Exception
                If rd IsNot Nothing Then rd.Close()
                ' The reader is closed before the message box so the file is not held open while
                ' the dialog waits.
                ErrorBox2("File Corrupted. Workspace might not have been correctly loaded", ex.Message)
                ret = True
            End Try
        End If

        ' After loaded params...
        If mIniVar.OffLine Then
            Dim v As UInteger = 0
            Dim s As String
            Dim t As UInteger = 0
            Dim lFlag As Boolean
            ' The login key travels as text: s starts as "0", and CUInt parses whatever s holds
            ' after ReadLoginParameterFromXml returns.
            s = v
            lFlag = ReadLoginParameterFromXml(s, Nothing, Nothing)
            v = CUInt(s)
            If lFlag Then
                ' The 256-space buffer is filled by the library call. Val of the trimmed text
                ' gives 0 for empty or non-numeric content, and that case is also set to "1".
                s = Space(256)
                ZALVOVIA_GetVarValue(CUShort(v), XlatType("enum"), s)
                t = Val(Trim0(s))
                If t = 0 Then
                    ZALVOVIA_SetVarValue(CUShort(v), XlatType("enum"), "1", 0)
                End If
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' The file is always overwritten. The dirty flag is cleared and the confirmation shown only
    ''' after the Using block has closed the file without error. A failed write leaves the flag set.
    ''' </summary>
    Private Sub SaveDeviceWorkspaceFile(FileName As String)
        Try
            Using sw As New StreamWriter(FileName)
                ' Only the workspace name, device name, param names and param values pass through
                ' SecurityElement.Escape. The other attributes are written as they are.
                sw.WriteLine("<workspace name=""" & System.Security.SecurityElement.Escape(Path.GetFileName(FileName)) & """>")
                sw.Write("   <project")
                sw.Write(" lib=""" & mIniVar.ProtocolType & """ id=""" & mIniVar.DeviceID & """")
                sw.Write(" version=""" & mIniVar.DeviceFileVersion & """ name=""" & System.Security.SecurityElement.Escape(mIniVar.DeviceName) & """")
                sw.Write(" DataModelFile=""" & mIniVar.DeviceFileName & """")
                ' DeviceAddr is written in hex, so address 26 becomes address="0x1A".
                sw.WriteLine(" port=""COM" & mIniVar.CommPort & """ baud=""" & mIniVar.BaudRate & """ address=""0x" & Hex(mIniVar.DeviceAddr) & """ />")
                Dim ix As Integer = 0
                Dim Vname As String = ""
                Dim KeyVar As UShort = 0
                Dim VarType As UShort = 0
                Dim Vvalue As String = ""
                ' GetDataVar is called with ix = 0, 1, 2 and so on until it returns False. Each
                ' call fills the name, key, type and value for that index.
                Do While GetDataVar(ix, Vname, KeyVar, VarType, Vvalue)
                    ' The key is written as hex with a 0x prefix, so 26 becomes internalId="0x1A". The
                    ' loader passes this text to MyTryParseUInt16. Name and value are escaped as XML text.
                    sw.WriteLine("    <param name=""" & System.Security.SecurityElement.Escape(Vname) & """ internalId=""0x" & Hex(KeyVar) & """ type=""" & TypeName(VarType) & """ value=""" & System.Security.SecurityElement.Escape(Vvalue) & """ />")
                    ix += 1
                Loop
                sw.WriteLine("</workspace>")
            End Using
            ZALVOVIA_ResetDirtyFlag()
            MsgBoxEx("Saved to " & FileName, MsgBoxStyle.Information, "Save Device Workspace", 3)
        Catch ex As Exception
            ErrorBox2("Unexpected Exception", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When i is 0 the TX label changes, and any other value changes the RX label. A colour outside
    ''' the three cases leaves the image as it is.
    ''' </summary>
    Private Sub SetLed(i As Integer, c As Integer)
        Dim t As ToolStripStatusLabel
        If i = 0 Then : t = TXLedStrip1 : Else : t = RXLedStrip1 : End If
        Select Case c
            Case LedColor.GRAY
                t.Image = My.Resources.led_drk_80
            Case LedColor.GREEN
                t.Image = My.Resources.led_grn_80
            Case LedColor.RED
                t.Image = My.Resources.led_red_80
        End Select
    End Sub

    ''' <summary>
    ''' The menu texts and ini file are updated only when the dialog returns OK, with a wait cursor
    ''' shown while that work runs.
    ''' </summary>
    Private Sub LanguageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LanguageToolStripMenuItem.Click
        Dim Dlg As New LanguageDialog
        Dlg.ShowDialog()
        If Dlg.DialogResult = DialogResult.OK Then
            Cursor = Cursors.WaitCursor
            mIniVar.LanguageID = Dlg.LanguageName
            UpdateMenuTreeTexts()
            IniSave()
            Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Any type other than active reads the historical list. The 65000-space buffer is filled by
    ''' the library call. A zero result gives an empty list, and the raw result is returned either
    ''' way.
    ''' </summary>
    Private Function ReadAlarmList(nTypeID As UShort, ByRef AlarmList As String) As UInteger

        Dim AlarmList2 As String = Space(65000)
        Dim Result As UInteger

        If nTypeID = ALARM_TYPE.active Then
            Result = ZALVOVIA_ReadPendingAlarmList(AlarmList2)
        Else
            Result = ZALVOVIA_ReadHistoricalAlarmList(AlarmList2)
        End If

        If Result <> 0 Then
            AlarmList = Trim0(AlarmList2)
        Else
            AlarmList = ""
        End If
        Return Result
    End Function

    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Only nodes drawn in the normal window text colour respond. Nodes in any other colour are
        ' ignored.
        If TreeView1.SelectedNode.ForeColor = SystemColors.WindowText Then
            If TabControl1.SelectedIndex <> eIdxMenusTab Then TabControl1.SelectedIndex = eIdxMenusTab
            CreateEditablePanel(CInt(e.Node.Tag))
            ' Supervision runs only while the selected node's tag passes checkSupervisionRequest.
            ' Selecting any other node suspends it.
            If checkSupervisionRequest(e.Node.Tag) Then
                StartSupervisionCommunication(1000)
            Else
                SuspendSupervisionData()
            End If
        End If
    End Sub

    Private Sub ExportAlarms0_Click(sender As Object, e As EventArgs) Handles ExportAlarms0.Click
        SaveAlarms(DataGridViewA0)
    End Sub

    Private Sub ExportAlarms1_Click(sender As Object, e As EventArgs) Handles ExportAlarms1.Click
        SaveAlarms(DataGridViewA1)
    End Sub

    ''' <summary>
    ''' An empty grid opens no dialog. Each row becomes one line with cells joined by ";", even
    ''' though the filter offers .csv. A Nothing cell adds nothing between its separators.
    ''' </summary>
    Private Sub SaveAlarms(dgv As DataGridView)
        If dgv.Rows.Count > 0 Then
            Dim SFD As New SaveFileDialog
            Dim i As Integer, j As Integer, s As String
            SFD.Filter = "Comma Separated Values|*.csv|All Files|*.*"
            SFD.Title = "Save Alarm List As..."
            If SFD.ShowDialog = DialogResult.OK Then
                Try
                    Using SW As New StreamWriter(SFD.FileName)
                        j = dgv.ColumnCount
                        For Each Row As DataGridViewRow In dgv.Rows
                            s = ""
                            For i = 0 To j - 1
                                s &= IIf(i > 0, ";", "") & Row.Cells(i).Value
                            Next
                            SW.WriteLine(s)
                        Next
                    End Using
                Catch ex As Exception
                    ' The error names the target file and does not show the exception text.
                    ErrorBox2("Cannot write Alarms file", SFD.FileName)
                End Try
            End If
        End If
    End Sub

    Private Sub AckAlarm0_Click(sender As Object, e As EventArgs) Handles AckAlarm0.Click

        Dim nAlmId As UShort

        Dim lRefreshFlag As Boolean = False

        With DataGridViewA0
            If .SelectedRows.Count > 0 Then
                ' The alarm id is the first cell of the first selected row. A value that
                ' Convert.ToUInt16 cannot handle, such as text or a number above 65535, throws
                ' here.
                nAlmId = Convert.ToUInt16(.SelectedRows(0).Cells(0).Value)
                ' A zero return counts as failure. The list is refreshed only after a nonzero
                ' return.
                If ZALVOVIA_AcknowledgePendingAlarm(nAlmId) = 0 Then
                    ErrorBox("Cannot acknowledge Alarm " & nAlmId)
                Else
                    lRefreshFlag = True
                End If
            End If
        End With

        If lRefreshFlag Then
            UpdateAlarmList(ALARM_TYPE.active)
        End If
    End Sub

    Private Sub AckAllAlarms0_Click(sender As Object, e As EventArgs) Handles AckAllAlarms0.Click
        Dim lRefreshFlag As Boolean = False
        If DataGridViewA0.Rows.Count > 0 Then
            ' This makes the same acknowledge call as a single alarm, passing &HFFFF in place of a
            ' selected id. It runs only when the pending grid has rows.
            If ZALVOVIA_AcknowledgePendingAlarm(&HFFFF) = 0 Then
                ErrorBox("Cannot acknowledge Alarms")
            Else
                lRefreshFlag = True
            End If
        End If
        If lRefreshFlag Then
            UpdateAlarmList(ALARM_TYPE.active)
        End If
    End Sub

    Private Sub ClearAllAlarms1_Click(sender As Object, e As EventArgs) Handles ClearAllAlarms1.Click

        Dim lRefreshFlag As Boolean = False

        Dim lFlag As Boolean
        Dim ProtPwId As UInteger = 0
        Dim s As String

        ' The password id goes through the second slot of ReadLoginParameterFromXml as text, in
        ' the same way as the login key in LoadDeviceWorkspaceFile.
        s = ProtPwId
        lFlag = ReadLoginParameterFromXml(Nothing, s, Nothing)
        ProtPwId = CUInt(s)
        ' The gates run in order: a login parameter is found, the password is accepted, the
        ' history grid has rows, and the user confirms. The history list is refreshed only if the
        ' delete call returns nonzero.
        If lFlag Then
            Dim Pwd As New RequestPassword(ProtPwId, "Enter service password:", "Cancel")
            Pwd.ShowDialog()
            If (Pwd.DialogResult = DialogResult.OK) Then
                If (DataGridViewA1.Rows.Count > 0) Then
                    If (MsgBox("Do you really want to Delete all Alarms?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes) Then
                        If (ZALVOVIA_DeleteAllHistoricalAlarms() = 0) Then
                            ErrorBox("Cannot Delete Alarms")
                        Else
                            lRefreshFlag = True
                        End If
                    End If
                End If
            End If
        End If

        If lRefreshFlag Then
            UpdateAlarmList(ALARM_TYPE.history)
        End If

    End Sub

    Private Sub WriteDataMenuItem8_Click(sender As Object, e As EventArgs) Handles WriteDataMenuItem8.Click
        ' Supervision is paused before the prompt and restarted afterwards, whether the user
        ' declines, the transfer fails or it succeeds.
        If mIniVar.IsAlive Then
            SuspendSupervisionData()
            If (MsgBox("Do you want to write current Parameter Set to device?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes) Then
                Dim Dlg As New DataTransferDialog
                Dlg.SetWriteVars(BuildWriteVarList())
                Dlg.ShowDialog()
                If (Dlg.DialogResult <> DialogResult.OK) Then
                    ErrorBox("Error writing parameters to Device")
                End If
            End If
            StartSupervisionCommunication(1000)
        End If
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The window rectangle is saved before the library is shut down.
        IniSaveWindowRect(Me.WindowState, Me.Location, Me.Size)
        ZALVOVIA_Terminate()
    End Sub

    Private Sub WithCurrentDataSetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WithCurrentDataSetToolStripMenuItem.Click
        Dim VarName As String = ""
        Dim VarGroup As String = ""
        Dim s As String = ""
        Dim tmp As String = ""
        Dim ReadVal As String
        Dim ReadOnnly As Boolean
        Dim n As Integer = 0
        Dim nDiffers As Integer = 0
        Dim nErrors As Integer = 0
        Dim VarList As String = ""
        Dim VarKey As UInt16 = 0
        Dim VarType, Vread As UInt16
        ' "Save Read Vars" is set to "0" during the reads and back to "1" afterwards. The loop
        ' leaves only by its condition or Exit Do, so the reset always runs.
        ZALVOVIA_SetIniVar("Save Read Vars", "0")
        Cursor = Cursors.WaitCursor
        Do While GetVar(n, VarGroup, VarName, tmp, VarKey, VarType, s, ReadOnnly)
            ' Read-only variables and function entries are skipped and never read.
            If (Not ReadOnnly) And (VarType <> DataObjectType.T_FUNCTION) Then
                Dim s3 As String = Space(256)
                If ZALVOVIA_ReadValue(VarKey, Vread, s3) = 1 Then
                    ReadVal = Trim0(s3)
                    ' Values are compared using the type reported by the device read (Vread). The
                    ' type name shown in the list comes from the memory entry (VarType).
                    If (Not CompareDataValue(s, ReadVal, Vread)) Then
                        ' Records are joined by "|", and each record holds
                        ' group;name;0xKEY;type;memory value;device value. Key 26 appears as 0x1A.
                        VarList &= IIf(nDiffers = 0, "", "|") & VarGroup & ";" & VarName & ";0x" & Hex(VarKey) & ";" & TypeName(VarType) & ";" & s & ";" & ReadVal
                        nDiffers += 1
                    End If
                Else
                    nErrors += 1
                    ' The first failed read stops the scan, and any differences already collected
                    ' are not shown.
                    Exit Do
                End If
            End If
            n += 1
        Loop
        Cursor = Cursors.Default
        ZALVOVIA_SetIniVar("Save Read Vars", "1")
        If nErrors > 0 Then
            ErrorBox2("Cannot complete read operation", "from Device")
        Else
            If nDiffers = 0 Then
                MsgBoxEx("No difference found", MsgBoxStyle.Information, "Compare Data", 3)
            Else
                Dim Dlg As New DataCompareDialog
                Dlg.ValueList = VarList
                Dlg.DataSource = DataCompareDialog.CompareDataSource.FROM_MEM
                Dlg.ShowDialog()
            End If
        End If
    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick

        Dim ConnFlag As Boolean
        Dim t As String = ""
        Dim s As String = ""
        Dim DevName As String = ""
        Dim DevID As String = ""
        Dim DevVersion As String = ""

        ' Timer2 disables itself first, so this startup sequence runs once per enable.
        Timer2.Enabled = False

        ' A pending auto-load file takes priority over connecting.
        If Len(mAutoLoadFileName) > 0 Then
            OpenToolStripMenuItem_Click(Nothing, Nothing)
            Return
        End If

        If mIniVar.OffLine Then GoTo OffLineSkip

ConnStart:
        ' Any earlier connection is closed before a new open is tried.
        ZALVOVIA_Close()
        ConnFlag = True

        If ZALVOVIA_Open(mIniVar.ConnectionString) = 0 Then
            Dim ErrDlg As New ErrorDialogWithOffline
            ErrDlg.Line1 = "Cannot open specified COM port"
            ErrDlg.Line2 = mIniVar.ConnectionString
            ErrDlg.ShowDialog()
            ' Going offline loads only the params from the project file, not the project element.
            ' The offline block at the end of the loader then runs because OffLine is already set.
            If ErrDlg.WorkOffLine Then
                mIniVar.OffLine = True
                If mIniVar.ProjectFileName <> "" Then
                    LoadDeviceWorkspaceFile(mIniVar.ProjectFileName, 1)
                End If
                ZALVOVIA_Close()
                GoTo OffLineSkip
            Else
                ConnFlag = False
            End If
        Else
            ' The device id string is read into a 512-space buffer. It is parsed later in the loop
            ' when ConnFlag is still True.
            t = Space(512)
            If ZALVOVIA_ReadDeviceId(t) = 0 Then
                Dim ErrDlg As New ErrorDialogWithOffline
                ErrDlg.Line1 = "Cannot read Device Identification string"
                ErrDlg.Line2 = mIniVar.ConnectionString
                ErrDlg.ShowDialog()
                If ErrDlg.WorkOffLine Then
                    mIniVar.OffLine = True
                    If mIniVar.ProjectFileName <> "" Then
                        LoadDeviceWorkspaceFile(mIniVar.ProjectFileName, 1)
                    End If
                    ZALVOVIA_Close()
                    GoTo OffLineSkip
                Else
                    ConnFlag = False
                End If
            End If
        End If

        ' ConnFlag chooses the branch. False shows the settings dialog, and True checks the id
        ' read above. Choosing No in either mismatch prompt sets it to False, so the next pass
        ' shows the dialog.
        Do
            If Not ConnFlag Then
                Dim Dlg As New CommSettingsDialog
                Dlg.ShowDialog()
                If Dlg.DialogResult = DialogResult.Cancel Then
                    Return
                End If
                If Dlg.WorkOffLine Then
                    mIniVar.OffLine = True
                    ZALVOVIA_Close()
                    GoTo OffLineSkip
                End If
                ' The new settings are stored, but this loop does not reopen the port itself.
                SetConnectionParams(Dlg.ConnectionString)
                ' If DeviceType is specified (because of Offline) compare it
                If Dlg.DeviceID <> "" Then
                    s = ""
                    If (Dlg.DeviceID <> mIniVar.DeviceID) Or (Dlg.DeviceVersion <> mIniVar.DeviceFileVersion) Then
                        s = "Expected Device: " & FormatDeviceName(mIniVar.DeviceID, mIniVar.DeviceName, mIniVar.DeviceFileVersion) & vbCr & vbCr _
                                & "Found Device: " & FormatDeviceName(Dlg.DeviceID, "", Dlg.DeviceVersion)
                    End If
                    If Len(s) > 0 Then
                        ' Yes adopts the found identity and runs data setup, No reopens the
                        ' settings dialog, and Cancel clears the identity.
                        Select Case MsgBox(s & vbCr & vbCr & "Proceed anyway?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Device Mismatch Error")
                            Case MsgBoxResult.Yes
                                mIniVar.DeviceID = Dlg.DeviceID
                                mIniVar.DeviceName = Dlg.DeviceName
                                mIniVar.DeviceVersion = Dlg.DeviceVersion
                                InitialDataSetup()
                                Return
                            Case MsgBoxResult.No
                                ConnFlag = False
                            Case MsgBoxResult.Cancel
                                GoTo ConnFailure
                            Case Else
                                Return
                        End Select
                    Else
                        InitialDataSetup()
                        Return
                    End If
                End If
            Else
                DevName = ""
                DevID = ""
                DevVersion = ""
                ' check device
                ExtractDeviceVars(Trim0(t), DevID, DevVersion, DevName)
                s = ""
                If (mIniVar.DeviceID <> DevID) Or (mIniVar.DeviceFileVersion <> DevVersion) Then
                    s = "Expected Device: " & FormatDeviceName(mIniVar.DeviceID, mIniVar.DeviceName, mIniVar.DeviceFileVersion) & vbCr & vbCr _
                            & "Found Device: " & FormatDeviceName(DevID, "", DevVersion)
                End If
                If Len(s) > 0 Then
                    ' The choices are handled as in the settings branch: Yes adopts the found
                    ' identity, No returns to the dialog, and Cancel goes to ConnFailure.
                    Select Case MsgBox(s & vbCr & vbCr & "Proceed anyway?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Device Mismatch Error")
                        Case MsgBoxResult.Cancel
                            GoTo ConnFailure
                        Case MsgBoxResult.Yes
                            mIniVar.DeviceID = DevID
                            mIniVar.DeviceVersion = DevVersion
                            mIniVar.DeviceName = DevName
                            InitialDataSetup()
                            Return
                        Case MsgBoxResult.No
                            ConnFlag = False
                        Case Else
                            Return
                    End Select
                Else
                    InitialDataSetup()
                    Return
                End If
            End If
        Loop

' The stored identity and data file name are cleared, so a later save or transmission log sees no
' device.
ConnFailure:
        mIniVar.DeviceName = ""
        mIniVar.DeviceID = ""
        mIniVar.DeviceVersion = ""
        mIniVar.DataFileName = ""
        Return

OffLineSkip:
        ' The dirty flag is reset so values loaded offline do not count as user edits.
        ZALVOVIA_ResetDirtyFlag()
        RedrawEditablePanel()
        UpdateMenuTreeVisibility()

    End Sub

    ''' <summary>
    ''' ix is both a counter and a status. -1 means the first line's first field differs from
    ''' DeviceName, -2 means a device read failed, and any other value counts the values read. An
    ''' empty file, or one that has vanished, reports no difference.
    ''' </summary>
    Private Sub FromFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FromFileToolStripMenuItem.Click

        Dim FileName As String
        Dim ReadVal As String
        Dim ReadBuf As String
        Dim OpenDlg As New OpenFileDialog
        Dim vlist As String = ""
        Dim nDiffers As Integer = 0
        Dim ix As Integer = 0

        OpenDlg.Filter = "CSV Files|*.csv|All Files|*.*"
        OpenDlg.Title = "Compare Device Data with File..."
        If OpenDlg.ShowDialog = DialogResult.OK Then
            FileName = OpenDlg.FileName
            ZALVOVIA_SetIniVar("Save Read Vars", "0")
            If File.Exists(FileName) Then
                Dim sr As StreamReader
                sr = New StreamReader(FileName)
                Dim s() As String
                Dim r As Integer = 0
                Dim MyKey As UInt16
                Dim VarType As UInt16
                Cursor = Cursors.WaitCursor
                Do While sr.Peek() <> -1
                    s = Split(sr.ReadLine(), ";")
                    If Not (s Is Nothing) Then
                        ' Only the first line is checked for the device name. That line is still
                        ' compared as data if it has six fields and a key that parses.
                        If (r = 0) Then
                            If s(0) <> mIniVar.DeviceName Then
                                ix = -1
                                Exit Do
                            End If
                        End If
                        ' Lines need at least six fields, with the key in field 3, the type name
                        ' in 4 and the file value in 5. Lines with fewer fields or an unparsable
                        ' key are skipped silently.
                        If UBound(s) >= 5 AndAlso MyTryParseUInt16(s(3), MyKey) Then
                            If Not IsVarReadOnly(MyKey) And s(4) <> "Function" Then
                                ReadBuf = Space(256)
                                If ZALVOVIA_ReadValue(MyKey, VarType, ReadBuf) = 1 Then
                                    ReadVal = Trim0(ReadBuf)
                                    If Not CompareDataValue(s(5), ReadVal, VarType) Then
                                        ' Here the order is device value then file value, the
                                        ' reverse of the memory compare, and the type name comes
                                        ' from the device read.
                                        vlist &= IIf(nDiffers = 0, "", "|") & s(1) & ";" & s(2) & ";0x" & Hex(MyKey) & ";" & TypeName(VarType) & ";" & ReadVal & ";" & s(5)
                                        nDiffers += 1
                                    End If
                                    ix += 1
                                Else
                                    ix = -2
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                    r += 1
                Loop
                ' The reader is closed after the loop, also when it exits early on a mismatch or a
                ' read error.
                sr.Close()
                Cursor = Cursors.Default
            End If
            ZALVOVIA_SetIniVar("Save Read Vars", "1")
            If ix = -1 Then
                ErrorBox2("Device Name mismatch", FileName)
            ElseIf ix = -2 Then
                ErrorBox2("Cannot complete read operation", "from Device")
            Else
                If nDiffers = 0 Then
                    MsgBoxEx("No difference found", MsgBoxStyle.Information, "Compare Data", 3)
                Else
                    Dim DDlg As New DataCompareDialog
                    DDlg.ValueList = vlist
                    DDlg.DataSource = DataCompareDialog.CompareDataSource.FROM_FILE
                    DDlg.ShowDialog()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The definition is loaded and the dirty flag cleared before the user chooses where the
    ''' initial values come from. A choice other than the two cases loads no values.
    ''' </summary>
    Private Sub InitialDataSetup()
        LoadDeviceDefinition()
        ZALVOVIA_ResetDirtyFlag()

        Dim Dlg As New DataDirectionDialog
        Dlg.ShowDialog()
        Select Case Dlg.DataSetupType
            Case DataDirectionDialog.InitialDataSetup.FROM_DEVICE_READ
                UpdateDeviceData()
            Case DataDirectionDialog.InitialDataSetup.FROM_WORKSPACE_FILE
                If Len(mIniVar.ProjectFileName) > 0 Then
                    LoadDeviceWorkspaceFile(mIniVar.ProjectFileName, 1)
                End If
                ' The flag is cleared again so params replayed from the workspace do not count as
                ' edits.
                ZALVOVIA_ResetDirtyFlag()
        End Select

        RedrawEditablePanel()
        UpdateMenuTreeVisibility()
        InitilizedSupervisionCommunication()
    End Sub

    Private Sub SaveConnButton_Click(sender As Object, e As EventArgs) Handles SaveConnButton.Click
        ' With no project file name yet, the Save As flow runs instead of saving directly.
        If Len(mIniVar.ProjectFileName) = 0 Then
            SaveAsToolStripMenuItem_Click(sender, e)
        Else
            SaveDeviceWorkspaceFile(mIniVar.ProjectFileName)
        End If
    End Sub

    Private Sub TransmissionLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TransmissionLogToolStripMenuItem.Click
        ' The log opens only once a device id is set, and it is not shown again while already
        ' visible.
        If (mIniVar.DeviceID <> "") And (Not TransmissionLogForm.Visible) Then
            TransmissionLogForm.Show()
        End If
    End Sub
End Class
