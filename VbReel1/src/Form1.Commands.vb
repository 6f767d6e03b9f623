' Partial form code that wires the form's commands to device operations. It exports the grid to a
' text file, routes toolbar buttons to menu handlers, sends a file to the device, and compares
' device values with the XML defaults. Supervision polling is shared state: file sending and tab
' changes pause it through DeviceXml.SuspendSupervisionData. It is resumed through
' StartSupervisionCommunication, whose Timer3 retries every second until
' DeviceXml.StartSupervisionData succeeds. Download results and the downloaded zip name are kept
' in form fields and read by other code through the public accessors.
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Unit Data"

#Region "Device Object Variables"
#End Region

#End Region

#Region "Controls"

#End Region

#Region "Globally Defined Types"

    Private Enum LedColor
        GRAY = 0
        GREEN = 1
        RED = 2
    End Enum

    Private Enum LinkStatus
        DISCONNECTED = 0
        CONNECTED = 1
        UNKNOWN = 2
        INVALID = 4
    End Enum

    ''' <summary>
    ''' Pairs a file name with a result code; the constructor's -1 is the same value
    ''' getDownloadResult returns when no entry matches.
    ''' </summary>
    Private Class FW_DOWNLOAD_RESULT
        Sub New()
            FileName = Nothing
            Result = -1
        End Sub
        Public FileName As String
        Public Result As Integer
    End Class

#End Region

#Region "Global Variables"

#End Region

#Region "MainForm"

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' With an empty grid no dialog is shown and nothing is written.
        If (DataGridView1.Rows.Count > 0) Then
            Dim fileDlg As New SaveFileDialog()
            fileDlg.Filter = "CSV Files|*.csv|All Files|*.*"
            fileDlg.Title = "Save Device Info File As..."

            If (fileDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                Try
                    Using objWr As New System.IO.StreamWriter(fileDlg.FileName)
                        For Each row As DataGridViewRow In DataGridView1.Rows
                            ' Each row becomes one line with two fields joined by a semicolon,
                            ' despite the .csv filter; the & operator turns a Nothing cell value
                            ' into an empty string.
                            objWr.WriteLine(row.Cells(0).Value & ";" & row.Cells(1).Value)
                        Next
                    End Using
                    AutoCloseDialog.MsgBoxEx("Saved to " + fileDlg.FileName, MsgBoxStyle.Information, "Device Info", 3)
                Catch ex As Exception
                    ' Any failure while opening or writing the file lands here; the success
                    ' message is skipped.
                    ServiceFunctions.ErrorBox2("Unexpected Exception", ex.Message)
                End Try
            End If
        End If
    End Sub

#End Region

#Region "Menu Strip Events"

    'Help Menu
    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        Dim abdlg As New AboutDialog
        abdlg.ShowDialog()
    End Sub

    'Data Menu
    Private Sub ButtonBar0_Click(sender As System.Object, e As System.EventArgs) Handles ButtonBar0.Click
        ' The toolbar buttons forward their own sender and arguments, so the target menu handlers
        ' must not depend on sender being a menu item.
        OpenToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub ButtonBar1_Click(sender As System.Object, e As System.EventArgs) Handles ButtonBar1.Click
        ReadDataMenuItem3_Click(sender, e)
    End Sub

    Private Sub ButtonBar2_Click(sender As System.Object, e As System.EventArgs) Handles ButtonBar2.Click
        WriteDataMenuItem8_Click(sender, e)
    End Sub

    Private Sub ButtonBar3_Click(sender As System.Object, e As System.EventArgs) Handles ButtonBar3.Click
        SupervisorToolStripMenuItem_Click(sender, e)
    End Sub

#Region "Send File Menu Sub"
    Private Sub SendFileToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SendFileToolStripMenuItem.Click
        ' Polling is paused for the whole send sequence and resumed at the end on both branches,
        ' including when a dialog is cancelled.
        DeviceXml.SuspendSupervisionData()

        Dim fileName As String = Nothing
        Dim fileType = CStr(0)
        Dim nodeName As String = Nothing
        ' When login parameters are found in the XML, a service password is required before the
        ' send dialog; otherwise the same send steps run without it.
        If (DeviceXml.ReadLoginParameterFromXml(fileName, fileType, nodeName)) Then
            ' The file type text is normalized through an integer, e.g. "03" becomes "3";
            ' non-numeric text makes CInt throw.
            Dim pwdReq As New RequestPassword(CStr(CInt(fileType)), "Enter service password:", "Cancel")
            pwdReq.ShowDialog()
            If (pwdReq.DialogResult = Windows.Forms.DialogResult.OK) Then
                Dim text2Send = New SendFileDialog()
                text2Send.ShowDialog()
                If (text2Send.DialogResult = Windows.Forms.DialogResult.OK) Then
                    Dim fileToUpload As String = ""
                    Dim protocol As String = ""
                    Dim fileFilter As String = ""
                    Dim request As New DataTransferDialog()
                    Dim fileType_ As UShort
                    Dim fileSize_ As UShort
                    ' GetFile supplies path, type and size; protocol and filter stay empty strings
                    ' when passed to SendFile.
                    text2Send.GetFile(fileToUpload, fileType_, fileSize_)
                    request.SendFile(fileToUpload, fileType_, protocol, fileFilter, fileSize_)
                    request.ShowDialog()
                    ' Any result other than OK, cancel included, is reported as an upload error
                    ' naming the file.
                    If (request.DialogResult <> Windows.Forms.DialogResult.OK) Then
                        ServiceFunctions.ErrorBox2("Error uploading File", fileToUpload)
                    End If
                End If
            End If
        Else
            Dim text2Send = New SendFileDialog()
            text2Send.ShowDialog()
            If (text2Send.DialogResult = Windows.Forms.DialogResult.OK) Then
                Dim fileToUpload As String = ""
                Dim protocol As String = ""
                Dim fileFilter As String = ""
                Dim request As New DataTransferDialog()
                Dim fileType_ As UShort
                Dim fileSize_ As UShort
                text2Send.GetFile(fileToUpload, fileType_, fileSize_)
                request.SendFile(fileToUpload, fileType_, protocol, fileFilter, fileSize_)
                request.ShowDialog()
                If (request.DialogResult <> Windows.Forms.DialogResult.OK) Then
                    ServiceFunctions.ErrorBox2("Error uploading File", fileToUpload)
                End If
            End If
        End If

        StartSupervisionCommunication()
    End Sub
#End Region

#Region "DataLogging"

    Private Sub GraphicalDataLogToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GraphicalDataLogToolStripMenuItem.Click
        ' The viewer opens only when a device ID is set and it is not already visible; And
        ' evaluates both conditions.
        If ((IniVar.mIniVar.DeviceID <> "") And (Not GraphicDataViewer.Visible)) Then
            GraphicDataViewer.Show()
        End If
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Scans the first nOfDownload entries and returns the result of the first whose stored name
    ''' contains fileName, ignoring case. For example, a stored "C:\dl\FW.BIN" matches "fw.bin". It
    ''' returns -1 when nothing matches.
    ''' </summary>
    Public Function getDownloadResult(ByVal fileName As String) As Integer
        For i As Integer = 0 To nOfDownload - 1 Step 1
            If (InStr(downloadResult(i).FileName, fileName, CompareMethod.Text)) Then
                Return downloadResult(i).Result
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' One-shot read: the name is cleared, so a second call returns Nothing until setDownloadedZip
    ''' stores a new one.
    ''' </summary>
    Public Function getDownloadedZip() As String
        Dim ret As String = downloadedZipFile
        downloadedZipFile = Nothing
        Return ret
    End Function

    Public Sub setDownloadedZip(ByVal zipName As String)
        downloadedZipFile = zipName
    End Sub
#Region "Write/Read Data to/from Device"

    Private Sub WithXMLDefaultsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles WithXMLDefaultsToolStripMenuItem.Click
        Dim varId As UShort
        Dim readType As UShort
        Dim varType As UShort
        Dim defVal As String = ""
        Dim readVal As String
        Dim comment As String = ""
        Dim varName As String = ""
        Dim group As String = ""
        Dim isReadOnly As Boolean
        Dim index As Integer = 0
        Dim diffCount As Integer = 0
        Dim errCount As Integer = 0
        Dim valueList As String = ""
        ' Saving of read variables is turned off during the comparison and turned back on at 225,
        ' which the error exit also reaches.
        ZalvoviaLib.ZALVOVIA_SetIniVar("Save Read Vars", "0")
        Cursor = Cursors.WaitCursor
        ' The loop continues while GetVarDefault reports an entry for index, filling the group,
        ' name, id, type, default and read-only flag.
        While (DeviceXml.GetVarDefault(index, group, varName, comment, varId, varType, defVal, isReadOnly))
            ' Only writable entries that are not functions (T_FUNCTION) are read and compared.
            ' The index still advances for skipped entries.
            If ((Not isReadOnly) And (varType <> DataObjectType.T_FUNCTION)) Then
                Dim readResult As Integer
                ' This is a 256-character buffer that ZALVOVIA_ReadValue fills. Trim0 cuts the text
                ' taken from it.
                Dim readBuf As String = Space(256)
                ' readType is reported by the read itself and drives the comparison, not varType
                ' from the XML.
                readResult = ZalvoviaLib.ZALVOVIA_ReadValue(varId, readType, readBuf)
                If (readResult = 1) Then
                    readVal = ZalvoviaLib.Trim0(readBuf)
                    ' For an enum (T_ENUM) the default is converted with GetOrdValue so it is compared
                    ' in the same form as the read value.
                    If (readType = DataObjectType.T_ENUM) Then
                        defVal = DeviceXml.GetOrdValue(defVal)
                    End If
                    If (Not DeviceXml.CompareDataValue(defVal, readVal, readType)) Then
                        ' Records are joined with "|" and fields with ";"; the id is written in
                        ' hex, e.g. varId 26 becomes "0x1A". The type name comes from the XML
                        ' type.
                        valueList = valueList & IIf(diffCount = 0, "", "|") & group & ";" & varName & ";0x" & Hex(varId) & ";" & DeviceXml.TypeName(varType) & ";" & defVal & ";" & readVal
                        diffCount = diffCount + 1
                    End If
                Else
                    ' The first failed read ends the whole comparison; differences gathered so far
                    ' are not shown, only the error box.
                    errCount = errCount + 1
                    Exit While
                End If
            End If
            index = index + 1
        End While
        Cursor = Cursors.Default
        ZalvoviaLib.ZALVOVIA_SetIniVar("Save Read Vars", "1")
        If (errCount > 0) Then
            ServiceFunctions.ErrorBox2("Cannot complete read operation", "from Device")
        Else
            If (diffCount = 0) Then
                AutoCloseDialog.MsgBoxEx("No difference found", MsgBoxStyle.Information, "Compare Data", 3)
            Else
                Dim dlg As New DataCompareDialog
                dlg.ValueList = valueList
                dlg.DataSource = DataCompareDialog.CompareDataSource.FROM_XML_DEFAULTS
                dlg.ShowDialog()
            End If
        End If
    End Sub
#End Region

#Region "OtherDevice AutoDetection"

    ''' <summary>
    ''' Timer3 fires once after delay milliseconds, 1000 by default; the tick handler decides
    ''' whether it runs again.
    ''' </summary>
    Public Sub StartSupervisionCommunication(Optional ByVal delay As Integer = 1000)
        Timer3.Interval = delay
        Timer3.Enabled = True
    End Sub

    Private Sub Timer3_Tick(sender As System.Object, e As System.EventArgs) Handles Timer3.Tick
        ' The tick disables the timer and resets the interval to 1000, so retries after a custom
        ' first delay run every second. The timer is re-enabled only while StartSupervisionData
        ' fails.
        Timer3.Interval = 1000
        Timer3.Enabled = False

        If (Not DeviceXml.StartSupervisionData()) Then Timer3.Enabled = True
    End Sub
#End Region

    Private Sub TabControl1_ChangePage(sender As System.Object, e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Supervision runs only while the menus tab is selected; switching to any other tab pauses
        ' it.
        If TabControl1.SelectedIndex = eIdxMenusTab Then
            StartSupervisionCommunication()
        Else
            DeviceXml.SuspendSupervisionData()
        End If
    End Sub

    Private Sub TabPage3_MouseScroll(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TabPage3.MouseWheel
        If Me.TabControl1.Bounds.Contains(e.Location) Then
            With TabPage3
                ' Each wheel event moves 20 pixels whatever its size, against the sign of Delta.
                ' For example, Value 100 with Delta +120 gives 80. The result is then clamped to
                ' 0..Maximum.
                Dim newNumber As Integer = .VerticalScroll.Value - (System.Math.Sign(e.Delta) * 20)
                newNumber = Math.Max(0, newNumber)
                newNumber = Math.Min(newNumber, .VerticalScroll.Maximum)
                .AutoScrollPosition = New Point(.AutoScrollPosition.X, newNumber)
                .Invalidate()
            End With
        End If
    End Sub

    Private Sub TabPage_MouseClick(sender As Object, e As MouseEventArgs) Handles TabPage3.Click
        ' Clicking gives the page focus so that later wheel events are delivered to it.
        TabPage3.Focus()
    End Sub

    Private Sub SplitContainer1_Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer1.Paint

    End Sub

    Private Sub FileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileToolStripMenuItem.Click

    End Sub
End Class
