''' <summary>
''' Runs one device operation (reading values, writing values, sending a file, or a timed delay)
''' behind a progress dialog, then closes itself with a result. A caller first picks the operation
''' with SetReadVars, SetWriteVars, SendFile or SetDelay, and then shows the form; Load reads that
''' choice, so a form shown without a setter falls back to READ_VARS, the enum's zero value. Load
''' starts the ZALVOVIA call and a 250 ms timer, and Timer1_Tick polls the transfer status, updates
''' the label and bar, and ends the dialog. The IDT_ fields are tick counters that each tick hands
''' to DecZ.
''' </summary>
Public Class DataTransferDialog
    Const TIMER1_INTERVAL As Integer = 250
    Dim mXferResult As Integer = 0
    Dim IDT_AUTOCLOSE As Integer = 0
    Dim IDT_TIMEOUT As Integer = 0
    Dim IDT_HALF_SEC As Integer = 0
    Dim mArg1 As String
    Dim mProtocol As String
    Dim mFileFilter As String
    Dim mArg2 As Integer

    Private Enum DataTransferMode
        READ_VARS
        WRITE_VARS
        WRITE_FILE
        DELAY
    End Enum

    Dim mDialogMode As DataTransferMode
    Dim mXferStatus0 As UShort
    Dim mXferPerc0 As UShort
    Dim mFileId As UShort
    Dim mFileSelect As UShort
    Dim mDelayMsec As Integer

    Private Sub DataTransferDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim res As Integer = 0
        Label1.Text = ""
        Label2.Text = ""

        IDT_AUTOCLOSE = 0 ' disable autoclose
        IDT_HALF_SEC = 2
        ' Starting both at &HFFFF makes the first status the timer reads count as a change, so the
        ' label and bar are drawn on the first tick.
        mXferStatus0 = &HFFFF
        mXferPerc0 = &HFFFF
        mXferResult = 0

        Select Case mDialogMode
            Case DataTransferMode.READ_VARS
                IDT_TIMEOUT = 480
                Text = "Reading Data from Device..."
                res = ZALVOVIA_ReadValues()
            Case DataTransferMode.WRITE_VARS
                IDT_TIMEOUT = 480
                Text = "Writing Data to Device..."
                res = ZALVOVIA_WriteValues(mArg1)
            Case DataTransferMode.WRITE_FILE
                IDT_TIMEOUT = 2400
                Text = "Sending File to Device..."
                Label2.Text = mArg1
                res = ZALVOVIA_DownloadFirmware(mArg1, mFileId, mProtocol, mFileFilter, mFileSelect)
            Case DataTransferMode.DELAY
                IDT_TIMEOUT = 0      ' disable autoclose
                IDT_AUTOCLOSE = 0    ' disable autoclose
                Text = "File Transfer Delay"
                Label2.Text = "Please Wait..."
                mXferResult = 1
                res = ZALVOVIA_Delay(mDelayMsec)
        End Select
        ' A zero return from the start call sets the timeout to a single tick, so the next tick
        ' closes the dialog with Cancel.
        If (res = 0) Then
            IDT_TIMEOUT = 1
        End If

        Timer1.Interval = TIMER1_INTERVAL
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim XferStatus As UInt16
        Dim XferPerc As UInt16

        ' Two 250 ms ticks match the 500 ms taken off mDelayMsec, so the delay countdown shown as
        ' "sec" runs at about real time.
        If DecZ(IDT_HALF_SEC) Then
            mDelayMsec -= 500
            If mDelayMsec < 0 Then
                mDelayMsec = 0
            End If
            IDT_HALF_SEC = 2
        End If

        ZALVOVIA_GetTransferStatus(XferStatus, XferPerc)

        If (XferStatus <> mXferStatus0) Or (XferPerc <> mXferPerc0) Then
            mXferStatus0 = XferStatus
            mXferPerc0 = XferPerc

            ProgressBar1.Value = XferPerc
            ' A zero percent in WRITE_FILE mode shows "Erasing Flash..." rather than "0%". Any
            ' other mode at zero still shows a percentage, or seconds left when in DELAY.
            If (XferPerc = 0) And (mDialogMode = DataTransferMode.WRITE_FILE) Then
                Label1.Text = "Erasing Flash..."
            ElseIf (mDialogMode = DataTransferMode.DELAY) Then
                Label1.Text = CStr(mDelayMsec \ 1000) & " sec"
            Else
                Label1.Text = CStr(XferPerc) & "%"
            End If

            ' Status codes 1, 2 and 3 replace the progress text, store the result and arm a
            ' three-tick autoclose. Other codes leave only the progress shown.
            Select Case XferStatus
                Case 1
                    Label1.Text = "COMPLETE"
                    mXferResult = XferStatus
                    IDT_AUTOCLOSE = 3
                Case 2
                    Label1.Text = "ERROR"
                    mXferResult = XferStatus
                    IDT_AUTOCLOSE = 3
                Case 3
                    Label1.Text = "ABORTED"
                    mXferResult = XferStatus
                    IDT_AUTOCLOSE = 3
            End Select
        End If

        ' The timeout is checked before the autoclose, so when both fire on the same tick the
        ' result is Cancel.
        If DecZ(IDT_TIMEOUT) Then
            Timer1.Enabled = False
            DialogResult = DialogResult.Cancel
            Close()
        End If

        If DecZ(IDT_AUTOCLOSE) Then
            Timer1.Enabled = False
            ' Only a stored result of 1 (COMPLETE) gives OK; ERROR and ABORTED both give Cancel.
            DialogResult = IIf(mXferResult = 1, DialogResult.OK, DialogResult.Cancel)
            Close()
        End If
    End Sub

    Sub SetDelay(ByVal t As Integer)
        mDelayMsec = t
        mDialogMode = DataTransferMode.DELAY
    End Sub

    Sub SetReadVars()
        mDialogMode = DataTransferMode.READ_VARS
    End Sub

    Sub SetWriteVars(ByVal VarList As String)
        mArg1 = VarList
        mDialogMode = DataTransferMode.WRITE_VARS
    End Sub

    Sub SendFile(ByVal FileName As String, ByVal FileId As UInt16, ByVal Protocol As String, ByVal FileFilter As String, ByVal FileSelect As UInt16)
        mDialogMode = DataTransferMode.WRITE_FILE
        mArg1 = FileName
        mFileId = FileId
        mProtocol = Protocol
        mFileFilter = FileFilter
        mFileSelect = FileSelect
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' The form is not closed here; it closes once the timer reads status 3 and the autoclose
        ' runs, or when the timeout expires.
        ZALVOVIA_AbortFileTransfer()
    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub

End Class
