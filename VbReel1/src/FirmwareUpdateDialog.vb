' Lets the user pick a firmware zip package for the connected device, lists the firmware files in
' it that apply to the device's modules, and extracts the ticked ones so a caller can fetch them
' one at a time. Loading the form scans the device folder for zips and preselects the newest one,
' and the combo box's change handler then loads that package. Loading extracts and parses
' deviceconfig.xml into tempFileArray, then copies the entries that match the modules the device
' reports into mFileArray, adding one grid row per entry in the same order. Because grid row i and
' mFileArray(i) stay paired, every tick change is written through to Checked. After OK, GetFile
' walks the checked entries and discards the list when it reaches the end.
Option Explicit On
Imports System.Xml
Imports System.IO
Imports System.IO.Compression

Public Class FirmwareUpdateDialog
    ''' <summary>
    ''' One File element from the package config, plus the device version and mapping id read from
    ''' the device for it; Checked marks it for extraction and for GetFile.
    ''' </summary>
    Private Class FIRMWARE_FILE_ENTRY
        Public ModuleType As String
        Public ModuleBitMask As UInt32
        Public FileName As String = Nothing
        Public FileType As String
        Public FileNumber As Integer
        Public Protocol As String
        Public FileVersion As String
        Public FileFilter As String
        Public DeviceVersion As String
        Public MappingId As String
        Public Checked As Boolean

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies only module type, mask, file type, number and version, and clears Checked; name,
        ''' protocol, filter, device version and mapping id keep their defaults.
        ''' </summary>
        Public Sub New(ffe As FIRMWARE_FILE_ENTRY)
            ModuleType = ffe.ModuleType
            ModuleBitMask = ffe.ModuleBitMask
            FileType = ffe.FileType
            FileNumber = ffe.FileNumber
            FileVersion = ffe.FileVersion
            Checked = False
        End Sub
    End Class

    Private Const FIRMWARE_CONFIG_FILE = "deviceconfig.xml"

    ''' <summary>
    ''' Every File element saved from the last parsed config, up to 64; tempFileNum counts the used
    ''' slots.
    ''' </summary>
    Private tempFileArray(63) As FIRMWARE_FILE_ENTRY
    Private tempFileNum As Integer

    ''' <summary>
    ''' The subset shown in the grid, where mFileArray(i) belongs to grid row i; Cancel and the end
    ''' of GetFile set it to Nothing and mFileNum to 0.
    ''' </summary>
    Private mFileArray(63) As FIRMWARE_FILE_ENTRY
    Private mFileNum As Integer

    ''' <summary>
    ''' Internal id of the FoundModules parameter, read from the device to get the bitmask of fitted
    ''' modules; it is reset to 0 before each package load.
    ''' </summary>
    Private foundModulesID As Integer

    ''' <summary>
    ''' GetFile's cursor over mFileArray; a call with i = 0 resets it.
    ''' </summary>
    Private mFileNdx As Integer
    ''' <summary>
    ''' Rows are added as module type, file type, file name, file version, device version and tick,
    ''' so column 2 holds the file name and column 5 the tick box.
    ''' </summary>
    Const fileNameColumn = 2
    Const checkColumn = 5

    Private Sub FirmwareUpdateDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DataGridView1.Rows.Clear()
        ScanFirmwarePackage()
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' Extract the files from the zip file
        Dim destinationPathName = ""

        Form1.setDownloadedZip(ComboBox1.Text)
        Try
            ' Built the same way as in LoadFirmwarePackage, so the archive reopened here is the
            ' one the grid was built from.
            Dim pathName As String = IniVar.mIniVar.ConfigDir + "\" + IniVar.mIniVar.DeviceName + "\" + ComboBox1.Text
            Me.Cursor = Cursors.WaitCursor
            Using archive As ZipArchive = ZipFile.OpenRead(pathName)
                Dim rowNumber As Integer = 0
                ' Loop through all the rows in the data grid view
                For Each row As DataGridViewRow In DataGridView1.Rows
                    If row.Cells(checkColumn).Value = True Then
                        Dim fileName = CType(row.Cells(fileNameColumn).Value, String)

                        For Each entry As ZipArchiveEntry In archive.Entries
                            ' Matches the bare entry name and ignores folders inside the zip; if
                            ' two entries share a name, each is extracted in turn over the last,
                            ' so the later one wins.
                            If fileName = entry.Name Then
                                destinationPathName = Path.Combine(IniVar.mIniVar.TempDir + "\Firmware", entry.Name)
                                ' ExtractToFile without the overwrite flag throws if the target
                                ' exists, so a copy left by an earlier run is deleted first.
                                If File.Exists(destinationPathName) Then File.Delete(destinationPathName)
                                entry.ExtractToFile(destinationPathName)
                                mFileArray(rowNumber).Checked = True
                            End If
                        Next
                    End If
                    ' rowNumber advances for every row, ticked or not, which keeps it in step with
                    ' mFileArray.
                    rowNumber += 1
                Next
            End Using

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' On any failure the dialog stays open with no result set; files already extracted
            ' remain in the temp folder.
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Unexpected Error")
            Exit Sub
        End Try
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        ' With mFileNum at 0, a later GetFile skips its loop and returns False straight away.
        mFileArray = Nothing
        mFileNum = 0
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Streams the config and fills tempFileArray. The current DeviceModule supplies module name
    ''' and mask to the File elements that follow, and each DeviceTableParameter or
    ''' DeviceContentMapEntry element updates the most recently saved file.
    ''' </summary>
    Private Sub ReadFirmwareConfigFile(FileName As String)
        Dim xmlreader As XmlTextReader = New XmlTextReader(FileName)
        ' Stops the reader from resolving external resources that the document references.
        xmlreader.XmlResolver = Nothing
        Dim mapEntryCount As Integer = 0
        Dim devVerID, devContentMapID As UInt16
        Dim devVer, mapId, devContent As String
        Dim moduleTypeName = "Unknown"
        Dim moduleMask As Integer
        tempFileNum = 0
        moduleMask = 0
        Try
            While xmlreader.Read
                Select Case xmlreader.NodeType
                    Case XmlNodeType.Element
                        Select Case xmlreader.Name
                            ' Defaults are "Unknown" and mask 0 until the first DeviceModule; a
                            ' mask of 0 later lists the file whatever modules the device reports.
                            Case "DeviceModule"
                                moduleTypeName = xmlreader.GetAttribute("typename")
                                MyTryParseUInt32(xmlreader.GetAttribute("moduleMask"), moduleMask)
                            Case "File"
                                ' File elements past the 64th are skipped, but their parameters
                                ' still update slot tempFileNum - 1.
                                If (tempFileNum < 64) Then
                                    tempFileArray(tempFileNum) = New FIRMWARE_FILE_ENTRY()
                                    With tempFileArray(tempFileNum)
                                        ' Reset for each file, so only the first matching map
                                        ' entry per file can rename it.
                                        mapEntryCount = 0
                                        .FileName = xmlreader.GetAttribute("name")
                                        .FileNumber = CInt(xmlreader.GetAttribute("fileNumber"))
                                        .Protocol = xmlreader.GetAttribute("protocol")
                                        .FileVersion = xmlreader.GetAttribute("version")
                                        .FileFilter = xmlreader.GetAttribute("fileFilter")
                                        ' A filter such as "*.bin" becomes ".bin"; a filter
                                        ' without "*" is kept whole.
                                        Dim j As Integer = InStr(.FileFilter, "*")
                                        If j > 0 Then
                                            .FileFilter = Mid(.FileFilter, j + 1)
                                        End If
                                        .FileType = xmlreader.GetAttribute("fileType")
                                        .ModuleType = moduleTypeName
                                        .ModuleBitMask = CType(moduleMask, UInt32)
                                        ' Without a file type the count does not advance, so the
                                        ' next File element overwrites this slot.
                                        If Len(.FileType) > 0 Then
                                            tempFileNum += 1 ' Save only files with a file type designated
                                        End If
                                    End With
                                End If
                            Case "DeviceTableParameter"
                                Select Case xmlreader.GetAttribute("type")
                                    Case "DeviceFileVersion"  'the mapped version
                                        With tempFileArray(tempFileNum - 1)
                                            MyTryParseUInt16(xmlreader.GetAttribute("internalId"), devVerID)
                                            .DeviceVersion = "---"
                                            ' A 256-character buffer is passed in; only a return
                                            ' of 1 replaces the "---" placeholder with the trimmed
                                            ' value.
                                            devVer = Space$(256)
                                            If ZalvoviaLib.ZALVOVIA_ReadValue(devVerID, 0, devVer) = 1 Then .DeviceVersion = ZalvoviaLib.Trim0(devVer)
                                        End With
                                    Case "DeviceFileMapping"
                                        With tempFileArray(tempFileNum - 1)
                                            MyTryParseUInt16(xmlreader.GetAttribute("internalId"), devContentMapID)
                                            Dim devContentType = DeviceXml.XlatType(xmlreader.GetAttribute("dataType"))
                                            .MappingId = "---"
                                            devContent = Space$(256)
                                            If ZalvoviaLib.ZALVOVIA_ReadValue(devContentMapID, 0, devContent) = 1 Then
                                                mapId = ZalvoviaLib.Trim0(devContent)
                                                ' The device value is formatted by its declared data
                                                ' type, UINT8 going through TrimDecimalPoint; any
                                                ' type not listed leaves "---".
                                                Select Case devContentType
                                                    Case XmlVars.STRING : .MappingId = mapId
                                                    Case XmlVars.UINT8 : .MappingId = ServiceFunctions.TrimDecimalPoint(mapId)
                                                    Case XmlVars.INT8, XmlVars.INT16 : .MappingId = mapId
                                                End Select
                                            End If
                                        End With
                                    Case "FoundModules"
                                        ' Kept for LoadFirmwarePackage, which reads the module
                                        ' bitmask from this id once parsing ends.
                                        MyTryParseUInt16(xmlreader.GetAttribute("internalId"), foundModulesID)
                                    Case Else
                                End Select
                            Case "DeviceContentMapEntry"
                                devContent = xmlreader.GetAttribute("DevContent")
                                ' String.Compare with True ignores case, so for MappingId "B" and
                                ' entries "a", "b", "B", the entry "b" supplies the file name and
                                ' the rest are ignored.
                                If mapEntryCount = 0 Then
                                    If String.Compare(devContent, tempFileArray(tempFileNum - 1).MappingId, True) = 0 Then
                                        tempFileArray(tempFileNum - 1).FileName = xmlreader.GetAttribute("FileName")
                                        mapEntryCount += 1
                                    End If
                                End If
                                Continue While
                            Case Else
                        End Select
                    Case Else
                End Select
            End While
        Finally
            xmlreader.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the grid and mFileArray for the selected zip. It extracts deviceconfig.xml, parses
    ''' it, asks the device which modules are fitted, and lists only the entries that apply to them.
    ''' </summary>
    Private Sub LoadFirmwarePackage()
        Dim foundModules As String
        Dim moduleBitMask As Integer
        Dim fileVersion As Integer
        Dim deviceVersion As Integer
        Dim i As Integer
        Dim configPath As String = Nothing

        If ComboBox1.SelectedIndex < 0 Then
            Return
        End If

        Me.Cursor = Cursors.WaitCursor
        Dim pathName As String = IniVar.mIniVar.ConfigDir + "\" + IniVar.mIniVar.DeviceName + "\" + ComboBox1.Text
        ' mFileNum, and the last package's config entries, are reset along with the grid so the
        ' lists rebuild together; a package without a config lists nothing.
        DataGridView1.Rows.Clear()
        mFileNum = 0
        tempFileNum = 0
        foundModulesID = 0
        Using archive As ZipArchive = ZipFile.OpenRead(pathName)
            For Each entry As ZipArchiveEntry In archive.Entries
                ' Only the first entry named deviceconfig.xml (case ignored, in any folder) is
                ' used.
                If String.Compare(entry.Name, FIRMWARE_CONFIG_FILE, True) = 0 Then
                    configPath = Path.Combine(IniVar.mIniVar.TempDir + "\Firmware", entry.Name)
                    If File.Exists(configPath) Then File.Delete(configPath)
                    entry.ExtractToFile(configPath)
                    ReadFirmwareConfigFile(configPath)
                    Exit For
                End If
            Next
            foundModules = Space$(256)
            ' i has not been assigned yet, so index 0 is read; foundModulesID stays 0 if the
            ' config had no FoundModules parameter.
            If ZalvoviaLib.ZALVOVIA_ReadValue(CType(foundModulesID, UInt16), CType(i, UInt16), foundModules) = 1 Then
                foundModules = ZalvoviaLib.Trim0(foundModules)
                ' The trimmed text must convert to an Integer; for example "5" gives mask 101 in
                ' binary.
                moduleBitMask = CType(foundModules, Integer)
                For i = 0 To tempFileNum - 1
                    With tempFileArray(i)
                        ' With device mask 5, an entry with mask 4 gives 5 And 4 = 4 and is
                        ' listed, mask 2 gives 0 and is left out, and mask 0 is always listed.
                        If (moduleBitMask And .ModuleBitMask) <> 0 Or .ModuleBitMask = 0 Then
                            Try
                                ' Unparseable versions count as 0, so file version "12" against
                                ' device version "---" compares 12 with 0 and the row starts
                                ' ticked; if both are unparseable, they compare equal and it
                                ' starts unticked.
                                fileVersion = Convert.ToInt32(.FileVersion)
                            Catch ex As Exception
                                fileVersion = 0
                            End Try
                            Try
                                deviceVersion = Convert.ToInt32(.DeviceVersion)
                            Catch ex As Exception
                                deviceVersion = 0
                            End Try

                            ' The tick column starts set only when the versions differ; Checked is
                            ' not set here and stays False until a tick change or OK sets it.
                            DataGridView1.Rows.Add(.ModuleType, .FileType, .FileName, .FileVersion, .DeviceVersion, fileVersion <> deviceVersion)

                            mFileArray(mFileNum) = tempFileArray(i)
                            mFileNum += 1
                        End If
                    End With
                Next
            Else
                ' When the module mask cannot be read, only entries for the uC1 and uC2 module
                ' types are offered.
                ServiceFunctions.ErrorBox("Unable to identify connected modules")
                For i = 0 To tempFileNum - 1
                    With tempFileArray(i)
                        If .ModuleType = "uC1" Or .ModuleType = "uC2" Then
                            Try
                                fileVersion = Convert.ToInt32(.FileVersion)
                            Catch ex As Exception
                                fileVersion = 0
                            End Try
                            Try
                                deviceVersion = Convert.ToInt32(.DeviceVersion)
                            Catch ex As Exception
                                deviceVersion = 0
                            End Try

                            DataGridView1.Rows.Add(.ModuleType, .FileType, .FileName, .FileVersion, .DeviceVersion, fileVersion <> deviceVersion)

                            mFileArray(mFileNum) = tempFileArray(i)
                            mFileNum += 1
                        End If
                    End With
                Next
            End If
            ' The extracted config is removed once parsed; configPath is still Nothing if the zip
            ' had no config.
            If configPath IsNot Nothing Then File.Delete(configPath)
        End Using
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Fills the combo box with the top-level .zip files in the device's config folder and selects
    ''' the newest by the text after the first dash.
    ''' </summary>
    Private Sub ScanFirmwarePackage()
        Dim zipName As String
        Dim fileVersion As String
        Dim highVersion = ""
        Dim highVersionNdx = -1
        Dim dashPos As Integer
        Dim itemNdx = 0

        Dim files() As String = Directory.GetFiles(IniVar.mIniVar.ConfigDir + "\" + IniVar.mIniVar.DeviceName, "*.zip", SearchOption.TopDirectoryOnly)
        ' For each file, add the filename to the combobox
        For Each file As String In files
            zipName = Path.GetFileName(file)
            ComboBox1.Items.Add(zipName)
            dashPos = InStr(zipName, "-")
            If dashPos > 0 Then
                fileVersion = Mid(zipName, dashPos + 1)
                ' The text after the first dash, including ".zip", is compared as a version, part
                ' by part as numbers, so 10 ranks above 9. Files without a dash are listed but never
                ' preselected.
                If IsNewerVersion(fileVersion, highVersion) Then
                    highVersion = fileVersion
                    highVersionNdx = itemNdx
                End If
            End If
            itemNdx += 1
        Next
        ' Setting the index raises SelectedIndexChanged, which loads the package; -1 leaves
        ' nothing selected and LoadFirmwarePackage returns early.
        ComboBox1.SelectedIndex = highVersionNdx
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        LoadFirmwarePackage()
    End Sub
    ''' <summary>
    ''' Polls whether OK may be used: a package must be selected, the device must report alive, and
    ''' at least one row must be ticked.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim ena As Boolean = False
        If ComboBox1.SelectedIndex >= 0 Then
            If IniVar.mIniVar.IsAlive Then
                For Each row As DataGridViewRow In DataGridView1.Rows
                    If row.Cells(checkColumn).Value = True Then
                        ena = True
                        Exit For
                    End If
                Next
            End If
        End If

        OK_Button.Enabled = ena
    End Sub
    ''' <summary>
    ''' Returns the checked entries one per call: call with i = 0 first, then any other i until it
    ''' returns False. For example, with rows 0 and 2 checked, the first call yields row 0, the
    ''' second yields row 2, and the third returns False and discards the list.
    ''' </summary>
    Public Function GetFile(ByVal i As Integer, ByRef FileName As String, ByRef Index As UInt16, ByRef Protocol As String, ByRef FileFilter As String, ByRef FileSelect As UInt16) As Boolean
        If i = 0 Then
            mFileNdx = 0
        End If
        Do While (mFileNdx < mFileNum)
            If mFileArray(mFileNdx).Checked Then
                ' Points to the copy OK extracted into TempDir\Firmware.
                FileName = IniVar.mIniVar.TempDir + "\Firmware\" & mFileArray(mFileNdx).FileName
                Index = CUShort(mFileArray(mFileNdx).FileNumber)
                Protocol = mFileArray(mFileNdx).Protocol
                FileFilter = mFileArray(mFileNdx).FileFilter
                ' FileSelect is always 255 for every returned file.
                FileSelect = &HFFUS
                mFileNdx += 1
                Return True
            Else
                mFileNdx += 1
            End If
        Loop
        ' Once exhausted, the list is gone, so another pass needs the package loaded again.
        mFileArray = Nothing
        mFileNum = 0
        Return False
    End Function
    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        If e.ColumnIndex = checkColumn Then   'only handle it for DataGridViewChckBoxColumn
            Dim cell As DataGridViewCell
            Dim rowIndex = e.RowIndex
            ' A row index below zero is a click on the column header, which inverts every tick in
            ' DataGridView1_ColumnHeaderMouseClick (Mono raises only that event for the header).
            If rowIndex < 0 Then
                Return
            Else
                ' The tick is flipped here by hand and mirrored into mFileArray, whose index
                ' matches the grid row.
                cell = DataGridView1.Rows(rowIndex).Cells(checkColumn)
                cell.Value = Not cell.Value
                mFileArray(rowIndex).Checked = CBool(cell.Value)
            End If
        End If
    End Sub
    Private Sub DataGridView1_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.ColumnHeaderMouseClick
        If e.ColumnIndex = checkColumn Then SelectItems(2)
    End Sub
    Private Sub ButtonSelectAll_Click(sender As Object, e As EventArgs) Handles ButtonSelectAll.Click
        SelectItems(1)
    End Sub
    Private Sub ButtonSelectNone_Click(sender As Object, e As EventArgs) Handles ButtonSelectNone.Click
        SelectItems(0)
    End Sub
    ''' <summary>
    ''' Sets every tick: 0 clears all, 1 sets all, 2 inverts each; any other value leaves the ticks
    ''' as they are but still writes them through.
    ''' </summary>
    Private Sub SelectItems(m As Integer)
        Dim cell As DataGridViewCell
        For rowIndex = 0 To DataGridView1.Rows.Count - 1
            cell = DataGridView1.Rows(rowIndex).Cells(checkColumn)
            Select Case m
                Case 0
                    cell.Value = False
                Case 1
                    cell.Value = True
                Case 2
                    cell.Value = Not cell.Value
            End Select
            ' Keeps Checked in step with the grid so GetFile returns exactly the ticked rows.
            mFileArray(rowIndex).Checked = CBool(cell.Value)
        Next
    End Sub
End Class
