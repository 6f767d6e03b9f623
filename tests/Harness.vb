Imports System.Collections.Concurrent
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's forms on one UI thread (Mono's WinForms keeps each thread's messages apart),
''' answers the dialogs they open, and gives each test its own settings and simulated device.
''' </summary>
Public Module Ui
    Private ReadOnly Work As New BlockingCollection(Of Action)
    Private UiThread As Thread

    ''' <summary>
    ''' Runs Body on the UI thread and rethrows what it threw.
    ''' </summary>
    Public Sub Run(Body As Action)
        If UiThread Is Nothing Then
            UiThread = New Thread(Sub()
                                      AddHandler Application.ThreadException, Sub(sender, e) Dialogs.Seen.Add("EXCEPTION " & e.Exception.ToString())
                                      For Each a As Action In Work.GetConsumingEnumerable()
                                          a()
                                      Next
                                  End Sub)
            UiThread.IsBackground = True
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.Start()
        End If
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim
        Work.Add(Sub()
                     Try
                         Body()
                     Catch ex As Exception
                         failure = ex
                     Finally
                         Dialogs.Reset()
                         done.Set()
                     End Try
                 End Sub)
        If Not done.Wait(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("UI work did not end")
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>
    ''' Lets the forms and timers run until Condition holds; fails after Seconds.
    ''' </summary>
    Public Sub Pump(Condition As Func(Of Boolean), Optional Seconds As Double = 15, Optional What As String = "condition")
        Dim limit As Date = Now.AddSeconds(Seconds)
        Do Until Condition()
            If Now > limit Then Throw New TimeoutException("Timed out waiting for " & What & "; dialogs seen: " & String.Join(" / ", Dialogs.Seen))
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    Public Sub Wait(Seconds As Double)
        Dim limit As Date = Now.AddSeconds(Seconds)
        Pump(Function() Now > limit, Seconds + 5)
    End Sub
End Module

''' <summary>
''' Answers modal dialogs while a test runs: each handler takes the first open dialog it accepts,
''' once. Message boxes with only OK that no handler takes are closed and their text is kept in
''' Seen; any other dialog left unanswered for 10 s is cancelled and recorded as unexpected.
''' </summary>
Public Class Dialogs
    Public Shared ReadOnly Seen As New List(Of String)
    Private Shared ReadOnly Handlers As New List(Of Func(Of Form, Boolean))
    Private Shared ReadOnly MaybeHandlers As New HashSet(Of Func(Of Form, Boolean))
    Private Shared ReadOnly FirstSeen As New Dictionary(Of Form, Date)
    Private Shared Poll As Windows.Forms.Timer

    Public Shared Sub Reset()
        Handlers.Clear()
        MaybeHandlers.Clear()
        Seen.Clear()
        FirstSeen.Clear()
    End Sub

    ''' <summary>
    ''' Answers the next dialog of type T with Act; a Maybe answer is for a dialog that may not come, and
    ''' Pending does not count it.
    ''' </summary>
    Public Shared Sub Answer(Of T As Form)(Act As Action(Of T), Optional Maybe As Boolean = False)
        Start()
        Dim h As Func(Of Form, Boolean) = Function(f)
                                              If Not TypeOf f Is T Then Return False
                                              Act(CType(f, T))
                                              Return True
                                          End Function
        Handlers.Add(h)
        If Maybe Then MaybeHandlers.Add(h)
    End Sub

    ''' <summary>
    ''' Answers the next message box whose text holds Part by clicking the button with that caption.
    ''' </summary>
    Public Shared Sub Click(Part As String, Button As String)
        Start()
        Handlers.Add(Function(f)
                         If Not Text(f).Contains(Part) Then Return False
                         For Each b As Button In AllControls(f).OfType(Of Button)()
                             If b.Text.Replace("&", "") = Button Then
                                 b.PerformClick()
                                 Return True
                             End If
                         Next
                         Return False
                     End Function)
    End Sub

    ''' <summary>
    ''' Answers the next file dialog (Open or Save As) with FileName, as typed and confirmed by a user.
    ''' </summary>
    Public Shared Sub ChooseFile(FileName As String)
        Start()
        Handlers.Add(Function(f)
                         If f.GetType().Name <> "DialogForm" Then Return False
                         Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                         Dim owner As Object = f.GetType().GetField("owner", flags).GetValue(f)
                         CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(owner), Control).Text = FileName
                         CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(owner), Button).PerformClick()
                         Return True
                     End Function)
    End Sub

    Public Shared Function Pending() As Integer
        Return Handlers.Where(Function(h) Not MaybeHandlers.Contains(h)).Count()
    End Function

    ''' <summary>
    ''' A dialog's title and message: a message box's text, or the labels of any other form.
    ''' </summary>
    Public Shared Function Text(f As Form) As String
        Dim fi = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If fi IsNot Nothing Then Return f.Text & ": " & CStr(fi.GetValue(f))
        Return f.Text & ": " & String.Join(" ", AllControls(f).OfType(Of Label)().Select(Function(l) l.Text))
    End Function

    Public Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        Dim list As New List(Of Control)
        For Each child As Control In c.Controls
            list.Add(child)
            list.AddRange(AllControls(child))
        Next
        Return list
    End Function

    Public Shared Function SeenText(Part As String) As Boolean
        Return Seen.Any(Function(s) s.Contains(Part))
    End Function

    Private Shared Sub Start()
        If Poll IsNot Nothing Then Return
        Poll = New Windows.Forms.Timer With {.Interval = 50}
        AddHandler Poll.Tick, AddressOf OnPoll
        Poll.Start()
    End Sub

    Private Shared Busy As Boolean

    Private Shared Sub OnPoll(sender As Object, e As EventArgs)
        If Busy Then Return
        Busy = True
        Try
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                ' Left to the finalizer, Mono's Form detaches from an owner that may be disposed by
                ' then (a former main window), which fails and ends the process.
                GC.SuppressFinalize(f)
                If Not f.Visible OrElse Not f.Modal OrElse f.IsDisposed Then Continue For
                Dim handled As Boolean = False
                For Each h In Handlers.ToList()
                    Dim txt As String = Text(f)
                    If h(f) Then
                        Seen.Add(txt)
                        Handlers.Remove(h)
                        handled = True
                        Exit For
                    End If
                Next
                If handled Then Continue For
                Dim buttons = AllControls(f).OfType(Of Button)().ToList()
                If buttons.Count = 1 AndAlso buttons(0).Text.Replace("&", "") = "OK" AndAlso f.GetType().Name = "MessageBoxForm" Then
                    Seen.Add(Text(f))
                    buttons(0).PerformClick()
                ElseIf f.GetType().Name = "Form" AndAlso buttons.Count = 1 Then
                    ' AutoCloseDialog.MsgBoxEx: closed at once instead of after its seconds
                    Seen.Add(Text(f))
                    f.DialogResult = DialogResult.OK
                Else
                    If Not FirstSeen.ContainsKey(f) Then FirstSeen(f) = Now
                    If Now - FirstSeen(f) > TimeSpan.FromSeconds(10) Then
                        Seen.Add("UNEXPECTED " & Text(f))
                        f.DialogResult = DialogResult.Cancel
                    End If
                End If
            Next
        Finally
            Busy = False
        End Try
    End Sub
End Class

''' <summary>
''' Each test's own settings folder, temporary folder and copy of the simulated device's file.
''' </summary>
Public Module Sandbox
    Public Root As String
    Public DeviceFile As String
    Public ReadOnly BinDir As String = Path.GetDirectoryName(GetType(Sandbox).Assembly.Location)

    ''' <summary>
    ''' Closes the program's window, terminates the device library and starts from new settings:
    ''' KnownDevice writes the sample device's identity as the last one used.
    ''' </summary>
    Public Sub Fresh(Optional KnownDevice As Boolean = True)
        ' the last opened first and the main window last (a window's Closed handler may use it)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            f.Close()
        Next
        ' Mono's finalizer thread deletes fonts through libgdiplus and fontconfig, which can fail beside
        ' the UI thread's own font calls: the closed windows' fonts are finalized here, while it waits.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        ZalvoviaLib.ZALVOVIA_Terminate()
        Root = Path.Combine(Path.GetTempPath(), "vbreel-tests", Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(Root)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Root, "config"))
        DeviceFile = Path.Combine(Root, "device.txt")
        File.Copy(Path.Combine(BinDir, "device.txt"), DeviceFile)
        Environment.SetEnvironmentVariable("RKPLIB_DEVICE", DeviceFile)
        Dim ini As String = IniFileName()
        Directory.CreateDirectory(Path.GetDirectoryName(ini))
        Dim lines As New List(Of String) From {"TempDir=" & Path.Combine(Root, "temp"), "DataDir=" & Root}
        If KnownDevice Then lines.AddRange({"DeviceName=SampleDrive", "DeviceID=1001", "DeviceVersion=2.1"})
        File.WriteAllLines(ini, lines)
        mIniVar = New INI_VARS
        ' A new start of the program: DeviceXml's panel state begins as it does in a new process.
        For Each field In {("mOverCombo", Nothing), ("mEditCtrl", Nothing), ("mEditCtrl2", Nothing), ("mFocusCtrl", Nothing),
                        ("mMenuIndex0", CObj(0)), ("mEditAddr", CObj(0US)), ("IDT_RSTCLR", CObj(0)), ("IDT_SETFOCUS", CObj(0)),
                        ("isSupervisionInitilized", CObj(False)), ("isSupervisionRunning", CObj(False))}
            GetType(DeviceXml).GetField(field.Item1, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, field.Item2)
        Next
    End Sub

    ''' <summary>
    ''' Replaces the simulated device's line of Addr in the [values] section, or removes it (Line
    ''' Nothing); the stand-in re-reads the file. A removed line keeps its value in a running device.
    ''' </summary>
    Public Sub SetDeviceLine(Addr As String, Line As String)
        Dim lines = File.ReadAllLines(DeviceFile).ToList()
        Dim i = lines.FindIndex(Function(l) l.StartsWith(Addr & ";"))
        If Line Is Nothing Then lines.RemoveAt(i) Else lines(i) = Line
        File.WriteAllLines(DeviceFile, lines)
        File.SetLastWriteTime(DeviceFile, Now.AddSeconds(2))
    End Sub

    ''' <summary>
    ''' Changes the simulated device's value at Addr (its line in the [values] section).
    ''' </summary>
    Public Sub SetDeviceValue(Addr As String, Value As String)
        Dim lines = File.ReadAllLines(DeviceFile).ToList()
        Dim i = lines.FindIndex(Function(l) l.StartsWith(Addr & ";"))
        Dim f() As String = lines(i).Split(";"c)
        f(2) = Value
        lines(i) = String.Join(";", f)
        File.WriteAllLines(DeviceFile, lines)
        File.SetLastWriteTime(DeviceFile, Now.AddSeconds(1))
    End Sub

    ''' <summary>
    ''' Sets a private field of a form, e.g. the workspace that the command line names (the test
    ''' runner's own command line must not count as the program's).
    ''' </summary>
    Public Sub SetField(Target As Object, Name As String, Value As Object)
        Target.GetType().GetField(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Target, Value)
    End Sub

    ''' <summary>
    ''' The program's start: Form1 comes up, connects to the simulated device as the settings say
    ''' and, with data setup answered (read from the device), ends connected with the package's
    ''' menus loaded. Lacking: addresses the device does not have (the read then lists them).
    ''' </summary>
    Public Function StartProgram(Optional KnownDevice As Boolean = True, Optional AutoLoadFileName As String = "", Optional Lacking() As String = Nothing) As Form1
        Fresh(KnownDevice)
        For Each a As String In If(Lacking, {})
            SetDeviceLine(a, Nothing)
        Next
        Dialogs.Answer(Of DataDirectionDialog)(Sub(d) d.OK_Button.PerformClick())
        Dialogs.Answer(Of TransferErrorDialog)(Sub(d) d.Close_Button.PerformClick(), Maybe:=True)
        Dim f As Form1 = VbReel1.My.MyProject.Forms.Form1
        f.Show()
        SetField(f, "mAutoLoadFileName", AutoLoadFileName)
        Pump(Function() Dialogs.Pending() = 0 AndAlso f.LinkStatusLabel1.Text = "Connected" AndAlso Application.OpenForms.Count = 1, 30, "the program to connect")
        Return f
    End Function
End Module
