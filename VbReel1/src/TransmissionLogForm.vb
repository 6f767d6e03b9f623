''' <summary>
''' Shows log text in a window, polling for it on a timer and keeping the text box to the newest
''' 1000 lines. While mEnaLog is on, each tick pulls every pending entry and scrolls to the end. The
''' export and copy buttons and the context menu are enabled only while logging is stopped. The
''' Start/Stop button flips that shared flag. The menu items call the matching button handlers.
''' </summary>
Public Class TransmissionLogForm
    ''' <summary>
    ''' Starts True, so polling runs from the first tick and export/copy stay disabled until the
    ''' user stops logging.
    ''' </summary>
    Private mEnaLog As Boolean = True
    ''' <summary>
    ''' Pins the box at (12,39) and fills the form minus margins, e.g. a 600x400 form gives a
    ''' 560x311 box.
    ''' </summary>
    Private Sub ResizeObjects()
        '*** Resize (Location) TextBox1
        TextBox1.Location = New Point(12, 39)

        '*** Resize (Size) TextBox1
        TextBox1.Size = New Size(Me.Width - 40, Me.Height - 89)
    End Sub

    Private Sub TransmissionLogForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = ApplicationInfo.ProductName
        Me.Icon = ResourcesInfo.Icon
        TextBox1.ContextMenu = Nothing ' Mono gives a text box its own menu, which would hide ContextMenuStrip1
        ResizeObjects()
    End Sub

    Private Sub TransmissionLogForm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ResizeObjects()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Remembers the enable state last applied, so the buttons and menu are touched only when
        ' the state changes.
        Static appliedEna As Boolean = False
        Dim okText As Boolean, okEna As Boolean
        Dim s As String


        okText = False
        okEna = appliedEna

        ' Each pass gets a fresh 800-space buffer and stops when the call returns 0, so a tick
        ' takes every entry that is waiting; nothing is read while paused.
        Do While mEnaLog
            s = Space(800)
            If ZALVOVIA_GetLogData(s) = 0 Then
                Exit Do
            End If
            okText = True
            ' The first entry goes in without a leading line break, so the box never starts with
            ' an empty line.
            If Len(TextBox1.Text) = 0 Then
                TextBox1.Text = Trim0(s)
            Else
                TextBox1.AppendText(Environment.NewLine & Trim0(s))
            End If
        Loop
        ' With 1003 lines of 10 characters and a two-character break, the first 3 lines give 3 ×
        ' 12 = 36 characters to select and delete.
        If TextBox1.Lines.Count > 1000 Then    'Max 1000 lines
            ' Drops the oldest lines and their line breaks in one edit, so the box keeps the newest 1000
            ' lines: setting the whole Text again makes Mono lay out every line.
            TextBox1.Select(0, TextBox1.Lines.Take(TextBox1.Lines.Count - 1000).Sum(Function(l) Len(l) + Len(Environment.NewLine)))
            TextBox1.SelectedText = ""
        End If

        If okText Then
            ' Puts the caret at the start of the last line so ScrollToCaret brings the newest
            ' entry into view.
            TextBox1.Select(TextBox1.Text.Length - TextBox1.Lines.Last.Length, 0)
            TextBox1.ScrollToCaret()
        End If

        ' Export, copy and the context menu are allowed only while logging is stopped.
        okEna = Not mEnaLog
        If okEna <> appliedEna Then
            ExportLog_Button.Enabled = okEna
            CopyLog_Button.Enabled = okEna
            If okEna Then
                TextBox1.ContextMenuStrip = ContextMenuStrip1
            Else
                TextBox1.ContextMenuStrip = Nothing
            End If
            appliedEna = okEna
        End If
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Close()
    End Sub

    Private Sub StartStop_Button_Click(sender As System.Object, e As System.EventArgs) Handles StartStop_Button.Click
        mEnaLog = Not mEnaLog
        StartStop_Button.Text = IIf(mEnaLog, "Stop", "Start")
    End Sub

    Private Sub ExportLog_Button_Click(sender As System.Object, e As System.EventArgs) Handles ExportLog_Button.Click
        Dim sfdExportLog As New SaveFileDialog

        '*** Set initial SaveFileDialog values
        '    ***********************************
        sfdExportLog.InitialDirectory = IniVar.mIniVar.DataDir
        sfdExportLog.Filter = "Text Files|*.txt|All Files|*.*"
        sfdExportLog.Title = "Save Log File As..."
        '    ***********************************

        If sfdExportLog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                Using sw As New System.IO.StreamWriter(sfdExportLog.FileName)
                    sw.WriteLine(TextBox1.Text)
                End Using
                MsgBoxEx("Saved to " & sfdExportLog.FileName, MsgBoxStyle.Information, "Log Data", 3)
            Catch ex As Exception
                ErrorBox2("Unexpected Exception", ex.Message)
            End Try
        End If
    End Sub

    Private Sub ExportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportToolStripMenuItem.Click
        ' The menu item reuses the button handler, so both run the same save logic.
        ExportLog_Button_Click(sender, e)
    End Sub

    Private Sub CopyLog_Button_Click(sender As System.Object, e As System.EventArgs) Handles CopyLog_Button.Click
        ' A non-zero length counts as True; with an empty selection the clipboard is left as it
        ' was.
        If Len(TextBox1.SelectedText) Then
            Clipboard.SetText(TextBox1.SelectedText)
        End If
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        CopyLog_Button_Click(sender, e)
    End Sub

    Private Sub ClearToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearToolStripMenuItem.Click
        ClearLog_Button_Click(sender, e)
    End Sub

    Private Sub ClearLog_Button_Click(sender As System.Object, e As System.EventArgs) Handles ClearLog_Button.Click
        TextBox1.Clear()
    End Sub

    Private Sub ContextMenuStrip1_Open(sender As Object, e As System.EventArgs) Handles ContextMenuStrip1.Opening
        ' Copy is offered only when text is selected, the same condition the copy handler checks.
        If Len(TextBox1.SelectedText) Then
            CopyToolStripMenuItem.Enabled = True
        Else
            CopyToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub

End Class
