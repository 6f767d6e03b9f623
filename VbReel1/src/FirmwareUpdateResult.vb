' Shows one grid row for each firmware file in the chosen package that belongs to a module found
' on the device. Each row holds the version read from the device and an icon for that file's
' download outcome. Choosing a package runs LoadFirmwarePackage, which extracts the package's
' device config XML to the temp folder and calls ReadFirmwareConfigFile to fill tempFileArray,
' tempFileNum and foundModulesID. It then keeps only the entries whose module mask matches the
' mask read through foundModulesID. Because those fields are shared form state, the config must be
' read before the entries are filtered.
Imports System
Imports System.Windows.Forms

Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports VbReel1.ServiceFunctions

Public Class FirmwareUpdateResult

    ''' <summary>
    ''' Entry name matched case-insensitively inside the zip archive; only the first match is
    ''' extracted.
    ''' </summary>
    Private Const FIRMWARE_CONFIG_FILE As String = "deviceconfig.xml"

    Private Const fileNameColumn As Integer = 2
    Private Const checkColumn As Integer = 5


    ''' <summary>
    ''' One firmware file from the config XML, tagged with the DeviceModule element that encloses
    ''' it; DeviceVersion and MappingId come from device reads, and a DeviceContentMapEntry may
    ''' replace FileName.
    ''' </summary>
    Private Class FIRMWARE_FILE_ENTRY
        Public ModuleType As String
        Public ModuleBitMask As UInt32
        Public FileName As String = Nothing
        Public FileType As String
        Public FileNumber As Integer
        Public FileVersion As String
        Public DeviceVersion As String
        Public MappingId As String
        Public Checked As Boolean
    End Class

    ''' <summary>
    ''' Holds up to 64 entries (indexes 0 to 63); only the first tempFileNum slots are valid for the
    ''' current package.
    ''' </summary>
    Private tempFileArray(63) As FIRMWARE_FILE_ENTRY

    Private tempFileNum As Integer
    ''' <summary>
    ''' Internal id taken from the FoundModules parameter and later passed to ZALVOVIA_ReadValue to
    ''' fetch the mask of connected modules.
    ''' </summary>
    Private foundModulesID As Integer

    Private Sub FirmwareUpdateResult_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim zipName As String

        DataGridView1.Rows.Clear()
        ' The combo box lists only the last downloaded zip; setting SelectedIndex to 0 raises
        ' SelectedIndexChanged, which fills the grid.
        zipName = Form1.getDownloadedZip()
        ComboBox1.Items.Add(zipName)
        ComboBox1.SelectedIndex = 0

    End Sub

    Private Sub Ok_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ok_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads the XML in document order, so each File, DeviceTableParameter and
    ''' DeviceContentMapEntry applies to the latest DeviceModule and the latest counted File.
    ''' </summary>
    Private Sub ReadFirmwareConfigFile(ByVal FileName As String)
        Dim myReader As XmlTextReader
        Dim s As String
        Dim buffer As String
        Dim tempStr As String
        Dim tempXlType As UInt16
        Dim PType As String = "Unknown"
        Dim moduleMask As Integer = 0
        Dim devIdValue As UInt16
        Dim devIdType As UInt16
        Dim mapEntryCount As Integer

        myReader = New XmlTextReader(FileName)
        myReader.XmlResolver = Nothing
        mapEntryCount = 0


        ' Resetting the count makes a newly read package replace the entries of the previous one.
        Me.tempFileNum = 0

        While myReader.Read()
            If (myReader.NodeType = XmlNodeType.Element) Then
                Select Case myReader.Name
                    Case "DeviceModule"
                        PType = myReader.GetAttribute("typename")
                        ' The type name and mask stay in effect for every File that follows, until
                        ' the next DeviceModule.
                        MyTryParseUInt32(myReader.GetAttribute("moduleMask"), moduleMask)
                    Case "File"
                        If (Me.tempFileNum < 64) Then
                            tempFileArray(Me.tempFileNum) = New FIRMWARE_FILE_ENTRY

                            ' Reset so that only the first matching map entry after this File can
                            ' change its name.
                            mapEntryCount = 0

                            With tempFileArray(Me.tempFileNum)
                                .FileName = myReader.GetAttribute("name")
                                .FileNumber = myReader.GetAttribute("fileNumber")
                                .FileVersion = myReader.GetAttribute("version")
                                .FileType = myReader.GetAttribute("fileType")
                                .ModuleType = PType
                                .ModuleBitMask = moduleMask
                                ' A File without a fileType stays in its slot but is not counted,
                                ' so the next File overwrites it and later parameters attach to
                                ' the previous counted entry.
                                If Len(.FileType) > 0 Then Me.tempFileNum += 1
                            End With

                        End If
                    Case "DeviceTableParameter"
                        s = myReader.GetAttribute("type")
                        If s = "DeviceFileVersion" Then
                            ' Applies to the last counted file; DeviceVersion stays "---" unless
                            ' the device read returns 1.
                            With tempFileArray(Me.tempFileNum - 1)

                                MyTryParseUInt16(myReader.GetAttribute("internalId"), devIdValue)
                                tempXlType = XlatType(myReader.GetAttribute("dataType"))

                                .DeviceVersion = "---"

                                ' Fresh 256-space buffer for the read; the filled text is passed
                                ' through Trim0 before use.
                                buffer = Space(256)
                                If ZALVOVIA_ReadValue(devIdValue, devIdType, buffer) = 1 Then

                                    tempStr = Trim0(buffer)

                                    .DeviceVersion = tempStr

                                End If
                            End With
                        ElseIf s = "DeviceFileMapping" Then
                            With tempFileArray(Me.tempFileNum - 1)

                                MyTryParseUInt16(myReader.GetAttribute("internalId"), devIdValue)
                                tempXlType = XlatType(myReader.GetAttribute("dataType"))

                                .MappingId = "---"

                                buffer = Space(256)
                                If ZALVOVIA_ReadValue(devIdValue, devIdType, buffer) = 1 Then

                                    tempStr = Trim0(buffer)

                                    ' The translated data type picks the formatting: type 8 goes
                                    ' through TrimDecimalPoint, types 7, 10 and 11 are kept as
                                    ' read, and any other type leaves "---".
                                    Select Case tempXlType
                                        Case 11
                                            .MappingId = tempStr
                                        Case 8
                                            .MappingId = TrimDecimalPoint(tempStr)
                                        Case 7, 10
                                            .MappingId = tempStr
                                        Case Else
                                    End Select

                                End If
                            End With

                        ElseIf s = "FoundModules" Then
                            MyTryParseUInt16(myReader.GetAttribute("internalId"), foundModulesID)
                        End If


                    Case "DeviceContentMapEntry"
                        s = myReader.GetAttribute("DevContent")
                        ' The comparison ignores case. For example, with MappingId "A2", an entry
                        ' with DevContent "a2" sets FileName; later matches are ignored because
                        ' mapEntryCount is then 1.
                        If (mapEntryCount = 0) AndAlso (String.Compare(s, tempFileArray(Me.tempFileNum - 1).MappingId, True) = 0) Then

                            tempFileArray(Me.tempFileNum - 1).FileName = myReader.GetAttribute("FileName")

                            mapEntryCount += 1
                        End If

                End Select
            End If
        End While
        myReader.Close()


    End Sub

    Private Sub LoadFirmwarePackage()
        Dim configPath As String = ""
        Dim i As Integer
        Dim ModuleBitMask As Integer
        Dim WorkString As String
        Dim j As Integer
        Dim result As Integer
        Dim image_res As Bitmap

        ' With nothing selected there is no package to load.
        If ComboBox1.SelectedIndex >= 0 Then
            configPath = "\0"
        Else
            Exit Sub
        End If

        DataGridView1.Rows.Clear()

        Me.Cursor = Cursors.WaitCursor

        ' The package path is ConfigDir\DeviceName\selected zip name; the Using block disposes the
        ' archive when the block is left.
        Using archive As ZipArchive = ZipFile.OpenRead(mIniVar.ConfigDir & "\" & mIniVar.DeviceName & "\" & ComboBox1.Text)

            For Each entry As ZipArchiveEntry In archive.Entries
                If String.Compare(entry.Name, FIRMWARE_CONFIG_FILE, True) = 0 Then
                    configPath = Path.Combine(mIniVar.TempDir & "\Firmware", entry.Name)
                    ' ExtractToFile without overwrite throws if the target already exists, so any
                    ' leftover copy is deleted first.
                    If File.Exists(configPath) Then
                        File.Delete(configPath)
                    End If

                    entry.ExtractToFile(configPath)
                    ReadFirmwareConfigFile(configPath)

                    Exit For
                End If
            Next
            WorkString = Space(256)
            ' Reads the connected-module mask; the trimmed text is converted with CInt, so it must
            ' hold an integer.
            If ZALVOVIA_ReadValue(foundModulesID, j, WorkString) = 1 Then
                WorkString = Trim0(WorkString)
                ModuleBitMask = CInt(WorkString)
                For i = 0 To tempFileNum - 1


                    With tempFileArray(i)

                        ' A file is shown when its module mask shares a bit with the connected
                        ' mask. For example, connected 5 (binary 101) with module mask 4 gives 4,
                        ' which is nonzero, so the row is added; module mask 2 gives 0 and is
                        ' skipped.
                        If (ModuleBitMask And .ModuleBitMask) Then
                            ' Form1 reports the outcome for this file name: -1 selects the vuoto
                            ' image, INIT_RESULT the x image and DOWNLOAD_SUCCESS the check image.
                            result = Form1.getDownloadResult(.FileName)
                            If (result = -1) Then
                                image_res = My.Resources.vuoto
                            ElseIf result = INIT_RESULT Then
                                image_res = My.Resources.x_ridimensionato_no_sfondo
                            ElseIf result = DOWNLOAD_SUCCESS Then
                                image_res = My.Resources.check_ridimensionato_no_sfondo
                            End If
                            DataGridView1.Rows.Add(.ModuleType, .FileType, .DeviceVersion, image_res)
                        End If
                    End With
                Next

            Else
                ErrorBox("Unable to identify connected modules")


                ' Fallback when the mask cannot be read: only entries with module type uC1 or uC2
                ' are listed.
                For i = 0 To tempFileNum - 1


                    With tempFileArray(i)

                        If (.ModuleType = "uC1") Or (.ModuleType = "uC2") Then
                            result = Form1.getDownloadResult(.FileName)
                            If (result = -1) Then
                                image_res = My.Resources.vuoto
                            ElseIf result = INIT_RESULT Then
                                image_res = My.Resources.x_ridimensionato_no_sfondo
                            ElseIf result = DOWNLOAD_SUCCESS Then
                                image_res = My.Resources.check_ridimensionato_no_sfondo
                            End If
                            DataGridView1.Rows.Add(.ModuleType, .FileType, .DeviceVersion, image_res)

                        End If

                    End With
                Next
            End If


            ' The extracted config file is removed once the grid has been filled.
            File.Delete(configPath)

        End Using
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Rebuilds the grid each time the selected package changes.
        LoadFirmwarePackage()

    End Sub
End Class
