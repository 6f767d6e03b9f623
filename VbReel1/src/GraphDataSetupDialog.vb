Public Class GraphDataSetupDialog
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        ' CheckForTraceFile runs before anything is written, so it compares the grid against the
        ' previous temp current.dds rather than the one written below; when it returns False the
        ' dialog stays open and nothing changes.
        If (CheckForTraceFile()) Then
            DataSetClearTracks()
            Dim CHx As UInt16
            For Each row As DataGridViewRow In DataGridView1.Rows
                ' CHx is declared outside the loop and reused for every row, and the hex text
                ' shown in column 2 is what gets handed to MyTryParseUInt16.
                MyTryParseUInt16(row.Cells(2).Value, CHx)
                DataSetNewTrack(CHx, CSng(ConvertToDouble(CStr(row.Cells(3).Value))), CSng(ConvertToDouble(CStr(row.Cells(4).Value))))
            Next
            ' The same text goes to the per-device copy and to the temp copy; only the temp copy
            ' is what CheckForTraceFile compares against on the next OK.
            Dim FileContent As String = CreateCurrentDataSetString()
            System.IO.File.WriteAllText(mIniVar.UserConfigDir + "\" + mIniVar.DeviceName + "\current.dds", FileContent)
            System.IO.File.WriteAllText(mIniVar.TempDir + "\current.dds", FileContent)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub GraphDataSetupDialog_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The five widths match the five values each row gets: running number, name, hex address,
        ' minimum and maximum.
        InitGridView(Me.DataGridView1, "30|214|60|64|64", True)
        Me.ComboVarName.Items.Clear()
        ' The variable list and grid are filled only when DataSetLoadFromFile returns a positive
        ' count; otherwise the combo stays empty and Add stays disabled.
        If DataSetLoadFromFile() > 0 Then
            Dim TrackDef As TRACK_DESCR
            Dim i As Integer = 0
            ' The combo lists every defined variable, while the loop below lists only the tracks
            ' of the current data set.
            While DataDefGetTrack(i, TrackDef)
                Me.ComboVarName.Items.Add(TrackDef.Name)
                i += 1
            End While
            i = 0
            While DataSetGetTrack(i, TrackDef)
                ' Addresses are shown as hex text, for example Addr 255 becomes "0xFF".
                Me.DataGridView1.Rows.Add(New Object() {i + 1, TrackDef.Name, "0x" + Hex(TrackDef.Addr), TrackDef.MinVal, TrackDef.MaxVal})
                i += 1
            End While
        End If
    End Sub

    Private Sub ButtonAdd_Click(sender As System.Object, e As System.EventArgs) Handles ButtonAdd.Click
        Dim CurrTagName As String = ComboVarName.Text
        For Each row As DataGridViewRow In DataGridView1.Rows
            If CurrTagName = row.Cells(1).Value Then Exit Sub 'Same row exists already->skip
        Next
        Dim TrackDef As TRACK_DESCR
        DataDefFindTrackByName(CurrTagName, TrackDef)
        ' The running number is the count plus one, so with three rows the new one is numbered 4.
        DataGridView1.Rows.Add(New Object() {DataGridView1.Rows.Count + 1, CurrTagName, "0x" + Hex(TrackDef.Addr), TrackDef.MinVal, TrackDef.MaxVal})
    End Sub

    Private Sub ButtonRemove_Click(sender As System.Object, e As System.EventArgs) Handles ButtonRemove.Click
        Dim SelRow As Integer = DataGridView1.SelectedRows(0).Index
        DataGridView1.Rows.RemoveAt(SelRow)
    End Sub

    ''' <summary>
    ''' Polled every 300 ms instead of handling selection events. Buttons that read SelectedRows(0)
    ''' are enabled only while a row is selected, OK while the grid has rows, and Add only below
    ''' eight rows.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Dim numRows As Integer = DataGridView1.Rows.Count      'data rows
        Dim SelRow As Integer = -1                        'init indicates that there is no selected row
        Dim fAnyRowSelected = (DataGridView1.SelectedRows.Count > 0)
        If fAnyRowSelected Then SelRow = DataGridView1.SelectedRows(0).Index
        Me.ButtonAdd.Enabled = (Me.ComboVarName.SelectedIndex >= 0) AndAlso numRows < 8
        Me.ButtonRemove.Enabled = fAnyRowSelected
        Me.OK_Button.Enabled = (numRows > 0)
        ' With three rows, index 0 disables Up and index 2 disables Down, because 2 < 3 - 1 is
        ' false.
        Me.ButtonMoveUp.Enabled = fAnyRowSelected And (SelRow > 0)
        Me.ButtonMoveDown.Enabled = fAnyRowSelected And (SelRow < numRows - 1)
        Me.ButtonLimits.Enabled = fAnyRowSelected
    End Sub

    ''' <summary>
    ''' Builds one "name;address;min;max" line per row in grid order, so moving a row changes the
    ''' text and makes CheckForTraceFile see a different data set.
    ''' </summary>
    Private Function CreateCurrentDataSetString() As String
        Dim Result As String = ""
        Dim MinVal As String
        Dim MaxVal As String
        For Each row As DataGridViewRow In DataGridView1.Rows
            MinVal = row.Cells(3).Value
            MaxVal = row.Cells(4).Value
            Result &= row.Cells(1).Value & ";" & row.Cells(2).Value & ";" & MinVal & ";" & MaxVal & vbCrLf
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Returns True without touching files when reeldm.dat is absent or the stored data set matches
    ''' the grid; deletes silently when reeldm.dat exists without current.dds; asks when they
    ''' differ, returning False on No and deleting on Yes.
    ''' </summary>
    Private Function CheckForTraceFile() As Boolean
        Dim CheckFilePath As String = mIniVar.TempDir + "\reeldm.dat"
        Dim DataSetFilePath As String = mIniVar.TempDir + "\current.dds"
        Dim fOK As Boolean = True
        Dim fDeleteFiles As Boolean = False
        If System.IO.File.Exists(CheckFilePath) Then
            If System.IO.File.Exists(DataSetFilePath) Then
                Dim FileContent1 As String = System.IO.File.ReadAllText(DataSetFilePath)
                Dim FileContent2 As String = CreateCurrentDataSetString()
                If FileContent1 <> FileContent2 Then
                    If MessageBox.Show("A Trace File for a different DataSet was found on disk." + vbCr _
                                       + "If you click Yes, the Trace File will be overwritten." + vbCr _
                                       + "Do you want To proceed?", "New DataSet", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
                        fOK = False
                    Else
                        'User agrees->delete old-dataset file and current-file
                        fDeleteFiles = True
                    End If
                End If
            Else
                fDeleteFiles = True
            End If
        End If
        If fDeleteFiles Then
            ' ZALVOVIA_AbortFileTransfer is called before either file is removed.
            ZALVOVIA_AbortFileTransfer()
            If System.IO.File.Exists(DataSetFilePath) Then System.IO.File.Delete(DataSetFilePath)
            If System.IO.File.Exists(CheckFilePath) Then System.IO.File.Delete(CheckFilePath)
        End If
        Return fOK
    End Function

    ''' <summary>
    ''' GetNumTracks and GetTrack read the grid directly, so a caller can use them after the dialog
    ''' closes with OK.
    ''' </summary>
    Public Function GetNumTracks() As Integer
        Return DataGridView1.Rows.Count
    End Function

    Public Sub GetTrack(ByVal i As Integer, ByRef Name As String, ByRef Addr As UInt16)
        Name = DataGridView1.Rows(i).Cells(1).Value
        MyTryParseUInt16(DataGridView1.Rows(i).Cells(2).Value, Addr)
    End Sub

    ''' <summary>
    ''' Swaps only columns 1 to 4 with the row above through SaveRow, leaving column 0 in place so
    ''' running numbers stay tied to positions; SaveRow(0) is never used and the timer keeps this
    ''' button disabled for the first row.
    ''' </summary>
    Private Sub ButtonMoveUp_Click(sender As System.Object, e As System.EventArgs) Handles ButtonMoveUp.Click
        Dim SaveRow(4) As String
        Dim Column As Integer
        Dim SelRow As Integer = DataGridView1.SelectedRows(0).Index
        For Column = 1 To 4
            SaveRow(Column) = DataGridView1.Rows(SelRow).Cells(Column).Value
        Next
        For Column = 1 To 4
            DataGridView1.Rows(SelRow).Cells(Column).Value = DataGridView1.Rows(SelRow - 1).Cells(Column).Value
        Next
        For Column = 1 To 4
            DataGridView1.Rows(SelRow - 1).Cells(Column).Value = SaveRow(Column)
        Next
        ' Selection follows the moved data, so repeated clicks keep moving the same entry (Mono keeps
        ' the old row selected too unless it is cleared).
        DataGridView1.ClearSelection()
        DataGridView1.Rows(SelRow - 1).Selected = True
    End Sub

    ''' <summary>
    ''' Mirror of ButtonMoveUp_Click: swaps columns 1 to 4 with the row below, which the timer
    ''' allows only when the selection is not the last row.
    ''' </summary>
    Private Sub ButtonMoveDown_Click(sender As System.Object, e As System.EventArgs) Handles ButtonMoveDown.Click
        Dim SaveRow(4) As String
        Dim Column As Integer
        Dim SelRow As Integer = DataGridView1.SelectedRows(0).Index
        For Column = 1 To 4
            SaveRow(Column) = DataGridView1.Rows(SelRow).Cells(Column).Value
        Next
        For Column = 1 To 4
            DataGridView1.Rows(SelRow).Cells(Column).Value = DataGridView1.Rows(SelRow + 1).Cells(Column).Value
        Next
        For Column = 1 To 4
            DataGridView1.Rows(SelRow + 1).Cells(Column).Value = SaveRow(Column)
        Next
        DataGridView1.ClearSelection()
        DataGridView1.Rows(SelRow + 1).Selected = True
    End Sub

    ''' <summary>
    ''' The limits dialog starts from the row's current values converted to Single, and the grid is
    ''' updated only when it returns OK.
    ''' </summary>
    Private Sub ButtonLimits_Click(sender As System.Object, e As System.EventArgs) Handles ButtonLimits.Click
        Dim SelRow As Integer = DataGridView1.SelectedRows(0).Index
        Dim GridRow As DataGridViewRow = DataGridView1.Rows(SelRow)
        Dim Dialog = New LimitsDialog
        Dialog.VarName = GridRow.Cells(1).Value
        Dialog.MinValue = CSng(ConvertToDouble(CStr(GridRow.Cells(3).Value)))
        Dialog.MaxValue = CSng(ConvertToDouble(CStr(GridRow.Cells(4).Value)))
        Dialog.ShowDialog()
        If (Dialog.DialogResult = System.Windows.Forms.DialogResult.OK) Then
            ' The new limits are stored back as text with one decimal, the same form
            ' CreateCurrentDataSetString writes out.
            GridRow.Cells(3).Value = FormatDoubleS(Dialog.MinValue, 1)
            GridRow.Cells(4).Value = FormatDoubleS(Dialog.MaxValue, 1)
        End If
        Dialog = Nothing
    End Sub
End Class
