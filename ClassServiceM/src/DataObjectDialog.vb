' Runs a supervision dialog that shows six device objects, each a row of a table read from a
' definition file, on form controls. It also pushes the operator's command bits and speed and
' torque references back to the device. Load unpacks the device files, fills the table and reads
' each object once to set up its controls. It then starts either Timer2, which retries the
' supervision link until it comes up, or Timer3, which rereads and rewrites every object on each
' tick. Slider, textbox and button handlers only change form state; the Timer3 tick turns that
' state into device writes. Closing stops both timers, tears the link down, clears the command
' word and sets both references to their minimum.
Imports ClassServiceM.ZalvoviaLib
Imports System.Runtime.InteropServices

Public Class DataObjectDialog

    ''' <summary>
    ''' Plain holder of directory, version, device and language strings. Load hands the exchangeData
    ''' instance itself, not a copy, to mIniVar, so whoever fills it must do so before the form
    ''' loads.
    ''' </summary>
    Public Class SWDATA
        Public TempDir As String
        Public ConfigDir As String
        Public PackageVersion As String
        Public DeviceName As String
        Public LanguageID As String
    End Class


    ''' <summary>
    ''' Set only at the end of a successful Load. Closing checks it, so a form closed from inside
    ''' Load, before any group box was read, sends no reset writes.
    ''' </summary>
    Dim formInizialized As Boolean = False

    Public exchangeData As New SWDATA
    ''' <summary>
    ''' Set at the start of Load and cleared at the end of Closing, including when Load closes the
    ''' form on an error.
    ''' </summary>
    Public running As Boolean
    Public mXmlFileName As String
    Public mDOList As UShort
    ''' <summary>
    ''' Click toggle flags for Command0..Command15. The refresh tick builds the command word from
    ''' the buttons' BackColor, not from these flags.
    ''' </summary>
    Dim commands(15) As Boolean
    ''' <summary>
    ''' A command button's BackColor holding this colour is its pressed state.
    ''' UpdateGroupBoxCommands compares against the same constant, so changing it keeps display and
    ''' decoding in step.
    ''' </summary>
    Const buttonPressedColor As String = "LightSkyBlue"
    Const statusHighlightedColor As String = "LightSkyBlue"

    ''' <summary>
    ''' The operator's committed speed reference, as a percent of the MinValue..MaxValue span. It is
    ''' set by Init, by bar key or mouse release and by Enter in the textbox. Each Timer3 tick
    ''' writes it to the device when the device value maps to a different percent.
    ''' </summary>
    Dim SpeedReferenceBarValue As Integer = 0
    ''' <summary>
    ''' Committed torque reference percent, handled exactly like the speed one.
    ''' </summary>
    Dim TorqueReferenceBarValue As Integer = 0
    ''' <summary>
    ''' Holds one row per object with Type, ID, MinValue, MaxValue and Value columns. Value is
    ''' overwritten on every device read.
    ''' </summary>
    Dim SynopticDataObjectTable As New DataTable

    ''' <summary>
    ''' Fixed row positions. The definition file must yield the six objects in this order, since
    ''' every handler picks its row by index.
    ''' </summary>
    Const StatusID As Integer = 0
    Const AlarmID As Integer = 1
    Const WarningID As Integer = 2
    Const CommandID As Integer = 3
    Const SpeedReferenceID As Integer = 4
    Const TorqueReferenceID As Integer = 5

    ''' <summary>
    ''' Receives the form's controls at the end of Load and is asked to rescale them on every
    ''' Resize.
    ''' </summary>
    Dim formResizer As New Resizer


    Private Sub DataObjectDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        mIniVar = exchangeData

        running = True

        ' Unzip files structure
        If unZipDeviceFiles() = 0 Then
            ' A zero result stops loading. The form closes before formInizialized is set, so
            ' Closing skips the device resets.
            MsgBox("Unexpected Exception" & ControlChars.Cr & ControlChars.Cr & "Unable to find data definition file", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Error")
            Me.Close()
            Exit Sub
        End If

        ' Initialize the datatable with synoptic object data
        If ReadSynopticDefinitionFile(Me, SynopticDataObjectTable) = False Then
            MsgBox("Unexpected Exception" & ControlChars.Cr & ControlChars.Cr & "Cannot update device data, please check connection", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Error")
            Me.Close()
            Exit Sub
        End If

        ' Initialize and update data from device
        InitGroupBoxStatus(SynopticDataObjectTable.Rows(StatusID))
        InitGroupBoxAlarm(SynopticDataObjectTable.Rows(AlarmID))
        InitGroupBoxWarning(SynopticDataObjectTable.Rows(WarningID))
        InitGroupBoxCommands(SynopticDataObjectTable.Rows(CommandID))
        InitGroupBoxSpeedReference(SynopticDataObjectTable.Rows(SpeedReferenceID))
        InitGroupBoxTorqueReference(SynopticDataObjectTable.Rows(TorqueReferenceID))

        ' Start timers
        If initializedSupervisionComunication(SynopticDataObjectTable) = False Then
            Timer2.Enabled = True
        Else
            Timer3.Enabled = True
        End If

        formResizer.FindAllControls(Me)

        ' Update initialization status
        formInizialized = True
    End Sub

    Private Sub DataObjectDialog_Closing(sender As Object, e As EventArgs) Handles MyBase.Closing
        ' Skipped when Load stopped early, so the closing writes only follow a complete
        ' initialization.
        If formInizialized Then

            ' Both stopped first so that no retry or refresh tick can write the operator's values
            ' after the resets below.
            Timer2.Enabled = False
            Timer3.Enabled = False

            ' Finalize form
            Me.DialogResult = DialogResult.OK


            ' Remove synoptic templates
            deInitializedSupervisionComunication()

            ' Reset writes on close: the command word becomes 0, and speed and torque become their
            ' MinValue.
            DeInitGroupBoxCommands(SynopticDataObjectTable.Rows(CommandID))
            DeInitGroupBoxSpeedReference(SynopticDataObjectTable.Rows(SpeedReferenceID))
            DeInitGroupBoxTorqueReference(SynopticDataObjectTable.Rows(TorqueReferenceID))

        End If

        running = False
    End Sub

    ' Timer 2 Event
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        ' Stopped before the attempt and re-enabled only on failure. On success the retry timer
        ' stays off and Timer3 takes over, so at most one of the two runs afterwards.
        Timer2.Enabled = False

        If initializedSupervisionComunication(SynopticDataObjectTable) = False Then
            Timer2.Enabled = True
        Else
            Timer3.Enabled = True
        End If
    End Sub

    ' Data refreshing timer
    Private Sub Timer3_Tick(sender As Object, e As EventArgs) Handles Timer3.Tick

        ' Each Update rereads its object with ZALVOVIA_GetVarValue into the row's Value. Commands,
        ' speed and torque then write back when the form's state differs from what was read.
        UpdateGroupBoxStatus(SynopticDataObjectTable.Rows(StatusID))
        UpdateGroupBoxAlarm(SynopticDataObjectTable.Rows(AlarmID))
        UpdateGroupBoxWarning(SynopticDataObjectTable.Rows(WarningID))
        UpdateGroupBoxCommands(SynopticDataObjectTable.Rows(CommandID))
        UpdateGroupBoxSpeedReference(SynopticDataObjectTable.Rows(SpeedReferenceID))
        UpdateGroupBoxTorqueReference(SynopticDataObjectTable.Rows(TorqueReferenceID))

    End Sub

    ' Speed Reference Bar Value change Event from pgf panel
    Private Sub SpeedReferenceBar_Scroll(sender As Object, e As EventArgs) Handles SpeedReferenceBar.Scroll
        ' Dragging only echoes the position in the textbox. The value to send is committed on
        ' KeyUp or MouseUp, so the refresh tick never writes intermediate positions.
        SpeedReferenceTxt.Text = SpeedReferenceBar.Value
    End Sub

    ' Speed Reference Bar changed by KeyUp from keyboard Event
    Private Sub SpeedReferenceBar_KeyUp(sender As Object, e As KeyEventArgs) Handles SpeedReferenceBar.KeyUp
        SpeedReferenceBarValue = SpeedReferenceBar.Value
    End Sub

    ' Speed Reference Bar changed by MouseUp Event
    Private Sub SpeedReferenceBar_MouseUp(sender As Object, e As MouseEventArgs) Handles SpeedReferenceBar.MouseUp
        SpeedReferenceBarValue = SpeedReferenceBar.Value
    End Sub

    ' Speed Reference Textbox change Event
    Private Sub speedReferenceTxt_TextChanged(sender As Object, e As EventArgs) Handles SpeedReferenceTxt.TextChanged
        ' Focus separates a typed edit from the text set by the bar and by code. Yellow marks text
        ' not yet committed with Enter.
        If SpeedReferenceTxt.Focused Then
            SpeedReferenceTxt.BackColor = Color.Yellow
        End If
    End Sub

    ' Speed Reference Textbox change Event
    Private Sub speedReferenceTxt_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SpeedReferenceTxt.KeyDown
        Dim Newvalue As Double = 0

        ' Enter commits: empty text gives 0, and a number is clamped to the bar's
        ' Minimum..Maximum. With a 0..100 bar, 150 becomes 100 and -5 becomes 0. An in-range
        ' fraction such as 42.7 is rounded to 43 when converted to the Integer Value.
        If e.KeyCode = Keys.Enter Then
            If (SpeedReferenceTxt.Text <> "") Then
                ' Non-numeric text is refused: the box shows the bar's value again, which is
                ' committed. Numbers outside the bar range are clamped to Minimum or Maximum below.
                If Not IsNumeric(SpeedReferenceTxt.Text) Then SpeedReferenceTxt.Text = SpeedReferenceBar.Value
                Newvalue = SpeedReferenceTxt.Text
                If (Newvalue > SpeedReferenceBar.Maximum) Then
                    SpeedReferenceBar.Value = SpeedReferenceBar.Maximum
                    SpeedReferenceTxt.Text = SpeedReferenceBar.Maximum
                ElseIf (Newvalue < SpeedReferenceBar.Minimum) Then
                    SpeedReferenceBar.Value = SpeedReferenceBar.Minimum
                    SpeedReferenceTxt.Text = SpeedReferenceBar.Minimum
                Else
                    SpeedReferenceBar.Value = Newvalue
                End If
            Else
                SpeedReferenceTxt.Text = 0
                SpeedReferenceBar.Value = 0
            End If
            ' Committing here lets the next Timer3 tick send the new percent without waiting for a
            ' bar event.
            SpeedReferenceBarValue = SpeedReferenceBar.Value
            SpeedReferenceTxt.BackColor = Color.White
        ElseIf e.KeyCode = Keys.Escape Then
            ' Escape discards the typed text and shows the bar's value again.
            SpeedReferenceTxt.Text = SpeedReferenceBar.Value
            SpeedReferenceTxt.BackColor = Color.White
        End If
    End Sub

    ' Update Speed Reference Groupbox data
    Private Sub InitGroupBoxSpeedReference(ByVal row As DataRow)
        ' Space(256) gives the read call a preset 256-character buffer; only the Trim0 result is
        ' kept.
        Dim sData As String = Space(256)
        Dim sStatus As Integer

        Dim type As UShort = XlatType(row("Type"))
        Dim id As UShort = CUInt(row("ID"))

        Dim Value As Single = 0
        Dim MinValue As Single
        Dim MaxValue As Single

        MinValue = StringToDouble(row("MinValue"), 1)
        MaxValue = StringToDouble(row("MaxValue"), 1)

        ' Both limits at zero mark an unused reference: its controls are disabled, Value is stored
        ' as 0.0 and the device is not read here. The refresh tick still reads it but never
        ' writes, because it checks Enabled.
        If MaxValue = 0 And MinValue = 0 Then
            SpeedReferenceBarValue = 0
            SpeedReferenceBar.Enabled = False
            SpeedReferenceBar.Value = SpeedReferenceBarValue
            SpeedReferenceTxt.Enabled = False
            SpeedReferenceTxt.Text = SpeedReferenceBar.Value
            row("Value") = "0.0"
            Exit Sub
        End If

        sStatus = ZALVOVIA_ReadValue(id, type, sData)

        row("Value") = Trim0(sData)

        Value = StringToDouble(row("Value"), 1)

        Try
            ' Maps the device value to a percent of the span. With MinValue 0 and MaxValue 1500, a
            ' read of 750 gives 50; with -100..100, a read of 0 gives 50. When MaxValue equals
            ' MinValue the division yields infinity or NaN, whose Integer conversion throws, and
            ' the catch falls back to 0.
            SpeedReferenceBarValue = Math.Round((Value - MinValue) * 100.0 / (MaxValue - MinValue))
        Catch ex As Exception
            SpeedReferenceBarValue = 0
        End Try

        ' Setting Value outside the bar's Minimum..Maximum throws, so the bar range must cover
        ' every percent the device can report.
        SpeedReferenceBar.Value = SpeedReferenceBarValue
        SpeedReferenceTxt.Text = SpeedReferenceBar.Value

    End Sub

    ' Update Speed Reference object
    Private Sub UpdateGroupBoxSpeedReference(ByVal row As DataRow)
        Dim sData As String = Space(256)
        Dim Value As Single = 0
        Dim type As UShort = XlatType(row("Type"))
        Dim id As UShort = CUInt(row("ID"))
        Dim MinValue As Single
        Dim MaxValue As Single
        Dim newSpeedReferenceBarValue As Integer = 0
        Dim newSpeedReferenceValue As Single = 0

        MinValue = StringToDouble(row("MinValue"), 1)
        MaxValue = StringToDouble(row("MaxValue"), 1)

        newSpeedReferenceBarValue = 0
        newSpeedReferenceValue = 0

        ' ******************* Read Speed Reference from device *******************
        ZALVOVIA_GetVarValue(id, type, sData)
        row("Value") = Trim0(sData)
        Value = StringToDouble(row("Value"), 1)
        ' When the controls are disabled the reference is unused, so it is read but never written.
        If SpeedReferenceBar.Enabled AndAlso SpeedReferenceTxt.Enabled Then
            Try
                newSpeedReferenceBarValue = Math.Round((Value - MinValue) * 100 / (MaxValue - MinValue))
            Catch ex As Exception
                newSpeedReferenceBarValue = 0
            End Try

            ' The operator's committed percent wins, and a different device value is rewritten on
            ' every tick. With 0..1500 and a committed 60, a device value of 750 (50%) makes the
            ' tick write 900; the next tick reads 900, maps it to 60 and writes nothing. A value
            ' off the percent grid, such as 757, maps to 50.47, rounds to 50 and counts as equal
            ' to 50.
            If SpeedReferenceBarValue <> newSpeedReferenceBarValue Then
                newSpeedReferenceValue = SpeedReferenceBarValue * (MaxValue - MinValue) / 100.0 + MinValue
                ZALVOVIA_WriteValue(id, type, DoubleToString(newSpeedReferenceValue, 1))
            End If
        End If
    End Sub

    Private Sub DeInitGroupBoxSpeedReference(ByVal row As DataRow)
        Dim type As UShort = XlatType(row("Type"))
        Dim id As UShort = CUInt(row("ID"))
        Dim MinValue As Single
        Dim MaxValue As Single
        Dim Value As Single

        MinValue = StringToDouble(row("MinValue"), 1)
        MaxValue = StringToDouble(row("MaxValue"), 1)

        ' With a percent of 0 this reduces to MinValue, which is what is written on close. For a
        ' -100..100 span it writes -100.
        Value = (0.0 * (MaxValue - MinValue) / 100) + MinValue

        ZALVOVIA_WriteValue(id, type, DoubleToString(Value, 1))

    End Sub

    ' Torque Reference Bar Value change Event from pgf panel
    Private Sub TorqueReferenceBar_Scroll(sender As Object, e As EventArgs) Handles TorqueReferenceBar.Scroll
        TorqueReferenceTxt.Text = TorqueReferenceBar.Value
    End Sub

    ' Torque Reference Bar changed by KeyUp from keyboard Event
    Private Sub TorqueReferenceBar_KeyUp(sender As Object, e As KeyEventArgs) Handles TorqueReferenceBar.KeyUp
        TorqueReferenceBarValue = TorqueReferenceBar.Value
    End Sub

    ' Torque Reference Bar changed by MouseUp Event
    Private Sub TorqueReferenceBar_MouseUp(sender As Object, e As MouseEventArgs) Handles TorqueReferenceBar.MouseUp
        TorqueReferenceBarValue = TorqueReferenceBar.Value
    End Sub

    ' Torque Reference Textbox change Event
    Private Sub TorqueReferenceTxt_TextChanged(sender As Object, e As EventArgs) Handles TorqueReferenceTxt.TextChanged
        If TorqueReferenceTxt.Focused Then
            TorqueReferenceTxt.BackColor = Color.Yellow
        End If
    End Sub

    ' Torque Reference Textbox change Event
    Private Sub TorqueReferenceTxt_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TorqueReferenceTxt.KeyDown
        Dim Newvalue As Double = 0

        If e.KeyCode = Keys.Enter Then
            If (TorqueReferenceTxt.Text <> "") Then
                ' Same commit rules as the speed textbox: non-numeric text reverts to the bar
                ' value, and numbers are clamped to the bar range.
                If Not IsNumeric(TorqueReferenceTxt.Text) Then TorqueReferenceTxt.Text = TorqueReferenceBar.Value
                Newvalue = TorqueReferenceTxt.Text
                If (Newvalue > TorqueReferenceBar.Maximum) Then
                    TorqueReferenceBar.Value = TorqueReferenceBar.Maximum
                    TorqueReferenceTxt.Text = TorqueReferenceBar.Maximum
                ElseIf (Newvalue < TorqueReferenceBar.Minimum) Then
                    TorqueReferenceBar.Value = TorqueReferenceBar.Minimum
                    TorqueReferenceTxt.Text = TorqueReferenceBar.Minimum
                Else
                    TorqueReferenceBar.Value = Newvalue
                End If
            Else
                TorqueReferenceTxt.Text = 0
                TorqueReferenceBar.Value = 0
            End If

            TorqueReferenceBarValue = TorqueReferenceBar.Value
            TorqueReferenceTxt.BackColor = Color.White
        ElseIf e.KeyCode = Keys.Escape Then
            TorqueReferenceTxt.Text = TorqueReferenceBar.Value
            TorqueReferenceTxt.BackColor = Color.White
        End If
    End Sub

    ' Update Torque Reference Groupbox data
    Private Sub InitGroupBoxTorqueReference(ByVal row As DataRow)
        Dim sData As String = Space(256)
        Dim sStatus As Integer

        Dim type As UShort = XlatType(row("Type"))
        Dim id As UShort = CUInt(row("ID"))

        Dim Value As Single = 0
        Dim MinValue As Single
        Dim MaxValue As Single

        ' Same scheme as the speed reference, except that every conversion passes 2 instead of 1
        ' to StringToDouble and DoubleToString.
        MinValue = StringToDouble(row("MinValue"), 2)
        MaxValue = StringToDouble(row("MaxValue"), 2)

        If MaxValue = 0 And MinValue = 0 Then
            TorqueReferenceBarValue = 0
            TorqueReferenceBar.Enabled = False
            TorqueReferenceBar.Value = TorqueReferenceBarValue
            TorqueReferenceTxt.Enabled = False
            TorqueReferenceTxt.Text = TorqueReferenceBar.Value
            row("Value") = "0.0"
            Exit Sub
        End If

        sStatus = ZALVOVIA_ReadValue(id, type, sData)

        row("Value") = Trim0(sData)

        Value = StringToDouble(row("Value"), 2)

        Try
            ' With MinValue -50 and MaxValue 150, a device value of 50 maps to (50+50)*100/200 =
            ' 50.
            TorqueReferenceBarValue = Math.Round((Value - MinValue) * 100.0 / (MaxValue - MinValue))
        Catch ex As Exception
            TorqueReferenceBarValue = 0
        End Try

        TorqueReferenceBar.Value = TorqueReferenceBarValue
        TorqueReferenceTxt.Text = TorqueReferenceBar.Value

    End Sub

    ' Update Torque Reference object
    Private Sub UpdateGroupBoxTorqueReference(ByVal row As DataRow)
        Dim sData As String = Space(256)
        Dim Value As Single = 0
        Dim type As UShort = XlatType(row("Type"))
        Dim id As UShort = CUInt(row("ID"))
        Dim MinValue As Single
        Dim MaxValue As Single
        Dim newTorqueReferenceBarValue As Integer = 0
        Dim newTorqueReferenceValue As Single = 0

        MinValue = StringToDouble(row("MinValue"), 2)
        MaxValue = StringToDouble(row("MaxValue"), 2)

        newTorqueReferenceBarValue = 0
        newTorqueReferenceValue = 0

        ' ******************* Read Torque Reference from device *******************
        ZALVOVIA_GetVarValue(id, type, sData)
        row("Value") = Trim0(sData)
        Value = StringToDouble(row("Value"), 2)
        If TorqueReferenceBar.Enabled AndAlso TorqueReferenceTxt.Enabled Then
            Try
                newTorqueReferenceBarValue = Math.Round((Value - MinValue) * 100.0 / (MaxValue - MinValue))
            Catch ex As Exception
                newTorqueReferenceBarValue = 0
            End Try

            ' With -50..150, a committed 25 against a device value at 50% writes 25*200/100-50 =
            ' 0. The next tick reads 0, maps it to 25 and writes nothing.
            If TorqueReferenceBarValue <> newTorqueReferenceBarValue Then
                newTorqueReferenceValue = TorqueReferenceBarValue * (MaxValue - MinValue) / 100.0 + MinValue
                ZALVOVIA_WriteValue(id, type, DoubleToString(newTorqueReferenceValue, 2))
            End If
        End If
    End Sub

    Private Sub DeInitGroupBoxTorqueReference(ByVal row As DataRow)
        Dim type As UShort = XlatType(row("Type"))
        Dim id As UShort = CUInt(row("ID"))
        Dim MinValue As Single
        Dim MaxValue As Single
        Dim Value As Single

        MinValue = StringToDouble(row("MinValue"), 2)
        MaxValue = StringToDouble(row("MaxValue"), 2)

        ' Reduces to MinValue, written on close.
        Value = (0.0 * (MaxValue - MinValue) / 100) + MinValue

        ZALVOVIA_WriteValue(id, type, DoubleToString(Value, 2))
    End Sub


    ' Command Buttons toggle
    Private Sub Command0_Click(sender As Object, e As EventArgs) Handles Command0.Click
        ' Only toggles the flag and the colour. The device sees the change on the next Timer3
        ' tick, which reads the colour.
        commands(0) = Not commands(0)
        If commands(0) Then
            Command0.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command0.BackColor = Color.Transparent
        End If
    End Sub
    Private Sub Command1_Click(sender As Object, e As EventArgs) Handles Command1.Click
        commands(1) = Not commands(1)
        If commands(1) Then
            Command1.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command1.BackColor = Color.Transparent
        End If
    End Sub
    Private Sub Command2_Click(sender As Object, e As EventArgs) Handles Command2.Click
        commands(2) = Not commands(2)
        If commands(2) Then
            Command2.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command2.BackColor = Color.Transparent
        End If
    End Sub
    Private Sub Command3_Click(sender As Object, e As EventArgs) Handles Command3.Click
        commands(3) = Not commands(3)
        If commands(3) Then
            Command3.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command3.BackColor = Color.Transparent
        End If
    End Sub
    Private Sub Command4_Click(sender As Object, e As EventArgs) Handles Command4.Click
        commands(4) = Not commands(4)
        If commands(4) Then
            Command4.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command4.BackColor = Color.Transparent
        End If
    End Sub
    Private Sub Command5_Click(sender As Object, e As EventArgs) Handles Command5.Click
        commands(5) = Not commands(5)
        If commands(5) Then
            Command5.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command5.BackColor = Color.Transparent
        End If
    End Sub
    Private Sub Command6_Click(sender As Object, e As EventArgs) Handles Command6.Click
        commands(6) = Not commands(6)
        If commands(6) Then
            Command6.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command6.BackColor = Color.Transparent
        End If
    End Sub
    Private Sub Command7_Click(sender As Object, e As EventArgs) Handles Command7.Click
        commands(7) = Not commands(7)
        If commands(7) Then
            Command7.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command7.BackColor = Color.Transparent
        End If
    End Sub
    Private Sub Command8_Click(sender As Object, e As EventArgs) Handles Command8.Click
        commands(8) = Not commands(8)
        If commands(8) Then
            Command8.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command8.BackColor = Color.Transparent
        End If
    End Sub
    Private Sub Command9_Click(sender As Object, e As EventArgs) Handles Command9.Click
        commands(9) = Not commands(9)
        If commands(9) Then
            Command9.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command9.BackColor = Color.Transparent
        End If
    End Sub
    Private Sub Command10_Click(sender As Object, e As EventArgs) Handles Command10.Click
        commands(10) = Not commands(10)
        If commands(10) Then
            Command10.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command10.BackColor = Color.Transparent
        End If
    End Sub
    Private Sub Command11_Click(sender As Object, e As EventArgs) Handles Command11.Click
        commands(11) = Not commands(11)
        If commands(11) Then
            Command11.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command11.BackColor = Color.Transparent
        End If
    End Sub
    Private Sub Command12_Click(sender As Object, e As EventArgs) Handles Command12.Click
        commands(12) = Not commands(12)
        If commands(12) Then
            Command12.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command12.BackColor = Color.Transparent
        End If
    End Sub
    Private Sub Command13_Click(sender As Object, e As EventArgs) Handles Command13.Click
        commands(13) = Not commands(13)
        If commands(13) Then
            Command13.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command13.BackColor = Color.Transparent
        End If
    End Sub
    Private Sub Command14_Click(sender As Object, e As EventArgs) Handles Command14.Click
        commands(14) = Not commands(14)
        If commands(14) Then
            Command14.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command14.BackColor = Color.Transparent
        End If
    End Sub
    Private Sub Command15_Click(sender As Object, e As EventArgs) Handles Command15.Click
        commands(15) = Not commands(15)
        If commands(15) Then
            Command15.BackColor = Color.FromName(buttonPressedColor)
        Else
            Command15.BackColor = Color.Transparent
        End If
    End Sub

    'Command object Groupbox update component
    Private Sub InitGroupBoxCommands(ByVal row As DataRow)
        Dim value As UInteger = 0

        ' Number of command bits is log2(MaxValue + 1), and the conversion to Integer rounds away
        ' floating error. MaxValue 65535 gives 16, covering Command0..Command15; 255 gives 8. A
        ' MaxValue of 0 gives 0, and then no button is touched.
        Dim max As Integer = Math.Log(CUInt(row("MaxValue")) + 1, 2)


        Dim sData As String = Space(256)
        Dim sStatus As Integer
        Dim type As UShort = XlatType(row("Type"))
        Dim id As UShort = CUInt(row("ID"))

        Dim sBtnList() As Control

        ' Read command value from device
        sStatus = ZALVOVIA_ReadValue(id, type, sData)
        row("Value") = Trim0(sData)

        ' Update commands objects
        value = CUInt(row("Value"))

        For i As Integer = 0 To max - 1
            ' Find searches only the direct children of GroupBoxCommands. Every bit below max
            ' needs a control named Command plus its index there, or indexing the empty result
            ' throws.
            sBtnList = GroupBoxCommands.Controls.Find("Command" & CStr(i), False)

            ' Bit i of the device word lights button i; a value of 5 lights Command0 and Command2.
            If ((value And (1 << i)) <> 0) Then
                sBtnList(0).BackColor = Color.FromName(buttonPressedColor)
            Else
                sBtnList(0).BackColor = Color.Transparent
            End If
        Next

    End Sub

    ' Update commands in Object palette 
    Private Sub UpdateGroupBoxCommands(ByVal row As DataRow)
        Dim sData As String = Space(256)
        Dim sStatus As Integer
        Dim type As UShort = XlatType(row("Type"))
        Dim id As UShort = CUInt(row("ID"))
        Dim max As Integer = Math.Log(CUInt(row("MaxValue")) + 1, 2)

        Dim value As UInteger = 0
        Dim newCmd As UInteger = 0

        sStatus = ZALVOVIA_GetVarValue(id, type, sData)
        row("Value") = Trim0(sData)

        ' Update commands
        value = CUInt(row("Value"))

        For i As Integer = 0 To max - 1
            ' Rebuilds the command word from the button colours. If Command1 and Command3 are lit
            ' the word is 10, and a device reading of 8 makes the tick write 10.
            If (GroupBoxCommands.Controls.Find("Command" + CStr(i), False)(0).BackColor = Color.FromName(buttonPressedColor)) Then
                newCmd = newCmd Or (1 << i)
            End If
        Next

        ' The words are compared as whole numbers, so device bits at or above max also count as a
        ' difference. The device word is then overwritten with only the button bits.
        If (newCmd <> value) Then

            sStatus = ZALVOVIA_WriteValue(id, type, CStr(newCmd))
        End If
    End Sub

    Private Sub DeInitGroupBoxCommands(ByVal row As DataRow)
        Dim value As UInteger = 0

        Dim type As UShort = XlatType(row("Type"))
        Dim id As UShort = CUInt(row("ID"))

        ' Clears every command bit on close.
        ZALVOVIA_WriteValue(id, type, CStr(value))
    End Sub

    ' Status Buttons toggle
    Private Sub InitGroupBoxStatus(ByVal row As DataRow)
        Dim value As UInteger = 0

        Dim max As Integer = Math.Log(CUInt(row("MaxValue")) + 1, 2)


        Dim sData As String = Space(256)
        Dim sStatus As Integer
        Dim type As UShort = XlatType(row("Type"))
        Dim id As UShort = CUInt(row("ID"))

        Dim sBtnList() As Control

        ' Read status value from device
        sStatus = ZALVOVIA_ReadValue(id, type, sData)
        row("Value") = Trim0(sData)

        ' Update status objects
        value = CUInt(row("Value"))

        ' Status bits only set colours here and in the refresh; nothing is written back. Each bit
        ' needs a control named Status plus its index directly inside GroupBoxStatus.
        For i As Integer = 0 To max - 1
            sBtnList = GroupBoxStatus.Controls.Find("Status" & CStr(i), False)

            If ((value And (1 << i)) <> 0) Then
                sBtnList(0).BackColor = Color.FromName(statusHighlightedColor)
            Else
                sBtnList(0).BackColor = Color.Transparent
            End If
        Next

    End Sub

    ' Update status in Object palette 
    Private Sub UpdateGroupBoxStatus(ByVal row As DataRow)
        Dim sData As String = Space(256)
        Dim sStatus As Integer
        Dim type As UShort = XlatType(row("Type"))
        Dim id As UShort = CUInt(row("ID"))
        Dim max As Integer = Math.Log(CUInt(row("MaxValue")) + 1, 2)
        Dim value As UInteger = 0

        sStatus = ZALVOVIA_GetVarValue(id, type, sData)
        row("Value") = Trim0(sData)

        ' Update status
        value = CUInt(row("Value"))

        ' Each bit is looked up and recoloured on every tick, so lit and unlit buttons both follow
        ' the device.
        For i As Integer = 0 To max - 1
            If ((value And (1 << i)) <> 0) Then
                GroupBoxStatus.Controls.Find("Status" + CStr(i), False)(0).BackColor = Color.FromName(statusHighlightedColor)
            Else
                GroupBoxStatus.Controls.Find("Status" + CStr(i), False)(0).BackColor = Color.Transparent
            End If
        Next

    End Sub

    ' Update Alarm Listbox
    Private Sub InitGroupBoxAlarm(ByVal row As DataRow)
        Dim alarms As UInteger = 0

        Dim max As Integer = Math.Log(CUInt(row("MaxValue")) + 1, 2)

        Dim sData As String = Space(256)
        Dim sStatus As Integer
        Dim type As UShort = XlatType(row("Type"))
        Dim id As UShort = CUInt(row("ID"))

        ' Get current alarm data
        sStatus = ZALVOVIA_ReadValue(id, type, sData)
        row("Value") = Trim0(sData)

        alarms = CUInt(row("Value"))

        ' Update Listbox content
        ListBoxAlarm.BeginUpdate()

        ' BeginUpdate and EndUpdate hold redrawing while the list is cleared and refilled with one
        ' getAlarmText entry per set bit.
        ListBoxAlarm.Items.Clear()

        For i As Integer = 0 To max - 1
            If ((alarms And (1 << i)) <> 0) Then
                ListBoxAlarm.Items.Add(getAlarmText(i))
            End If
        Next

        ' Red while any alarm bit below max is set, white when none is.
        If ListBoxAlarm.Items.Count <> 0 Then
            ListBoxAlarm.BackColor = Color.Red
        Else
            ListBoxAlarm.BackColor = Color.White
        End If

        ListBoxAlarm.EndUpdate()

    End Sub

    ' Update Alarm Listbox
    Private Sub UpdateGroupBoxAlarm(ByVal row As DataRow)
        Dim alarms As UInteger = 0

        Dim sData As String = Space(256)
        Dim sStatus As Integer
        Dim type As UShort = XlatType(row("Type"))
        Dim id As UShort = CUInt(row("ID"))
        Dim max As Integer = Math.Log(CUInt(row("MaxValue")) + 1, 2)

        ' Get current alarm data
        sStatus = ZALVOVIA_GetVarValue(id, type, sData)
        row("Value") = Trim0(sData)

        alarms = CUInt(row("Value"))

        ' Update Listbox content
        ListBoxAlarm.BeginUpdate()

        ' Rebuilt from scratch on every tick, so a cleared bit drops its text at once, and any
        ' selection in the list is lost each tick.
        ListBoxAlarm.Items.Clear()

        For i As Integer = 0 To max - 1
            If ((alarms And (1 << i)) <> 0) Then
                ListBoxAlarm.Items.Add(getAlarmText(i))
            End If
        Next

        If ListBoxAlarm.Items.Count <> 0 Then
            ListBoxAlarm.BackColor = Color.Red
        Else
            ListBoxAlarm.BackColor = Color.White
        End If

        ListBoxAlarm.EndUpdate()
    End Sub

    ' Update Warning Listbox
    Private Sub InitGroupBoxWarning(ByVal row As DataRow)
        Dim warnings As UInteger = 0

        Dim max As Integer = Math.Log(CUInt(row("MaxValue")) + 1, 2)

        Dim sData As String = Space(256)
        Dim sStatus As Integer
        Dim type As UShort = XlatType(row("Type"))
        Dim id As UShort = CUInt(row("ID"))

        ' Get current warning data
        sStatus = ZALVOVIA_ReadValue(id, type, sData)
        row("Value") = Trim0(sData)

        warnings = CUInt(row("Value"))

        ' Update Listbox content
        ListBoxWarning.BeginUpdate()

        ListBoxWarning.Items.Clear()

        ' One getWarningText entry per set bit; a warning value of 6 lists the texts for bits 1
        ' and 2.
        For i As Integer = 0 To max - 1
            If ((warnings And (1 << i)) <> 0) Then
                ListBoxWarning.Items.Add(getWarningText(i))
            End If
        Next

        ' Yellow while any warning bit below max is set, white when none is.
        If ListBoxWarning.Items.Count <> 0 Then
            ListBoxWarning.BackColor = Color.Yellow
        Else
            ListBoxWarning.BackColor = Color.White
        End If

        ListBoxWarning.EndUpdate()
    End Sub

    ' Update Warning Listbox
    Private Sub UpdateGroupBoxWarning(ByVal row As DataRow)
        Dim warnings As UInteger = CUInt(row("Value"))
        Dim sData As String = Space(256)
        Dim sStatus As Integer
        Dim type As UShort = XlatType(row("Type"))
        Dim id As UShort = CUInt(row("ID"))
        Dim max As Integer = Math.Log(CUInt(row("MaxValue")) + 1, 2)

        ' Get current warning data
        sStatus = ZALVOVIA_GetVarValue(id, type, sData)
        row("Value") = Trim0(sData)

        warnings = CUInt(row("Value"))

        ' Update Listbox content
        ListBoxWarning.BeginUpdate()

        ' Rebuilt on every tick like the alarm list, so it always shows only the bits in the
        ' latest reading.
        ListBoxWarning.Items.Clear()

        For i As Integer = 0 To max - 1
            If ((warnings And (1 << i)) <> 0) Then
                ListBoxWarning.Items.Add(getWarningText(i))
            End If
        Next

        If ListBoxWarning.Items.Count <> 0 Then
            ListBoxWarning.BackColor = Color.Yellow
        Else
            ListBoxWarning.BackColor = Color.White
        End If

        ListBoxWarning.EndUpdate()

    End Sub

    Private Sub Form_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Rescales through formResizer, which was given the form's controls at the end of Load.
        formResizer.ResizeAllControls(Me)
    End Sub


End Class
