Imports System.IO

''' <summary>
''' The program's settings and state (mIniVar), read from the settings file at start and written
''' back by IniSave, plus facts about the application itself.
''' </summary>
Public Module IniVar

    Public Class INI_VARS
        ' Folders
        Public TempDir As String = ""
        Public ConfigDir As String = ""
        Public UserConfigDir As String = ""
        Public DataDir As String = ""
        ' Device identity and its definition
        Public DeviceName As String = ""
        Public DeviceID As String = ""
        Public DeviceVersion As String = ""
        Public DeviceFileName As String = ""
        Public DeviceFileVersion As String = ""
        Public PackageVersion As String = ""
        Public XmlFileName As String = ""
        Public LanguageID As String = "English"
        ' Connection
        Public ProtocolType As String = "Modbus RTU"
        Public ConnectionString As String = ""
        Public CommPort As UInt16 = 1
        Public BaudRate As UInt32 = 9600
        Public DeviceAddr As UInt16 = 247
        ' Link state
        Public IsAlive As Boolean = False
        Public Alive As Boolean = False
        Public UnknownDevice As Boolean = False
        Public OffLine As Boolean = False
        ' Files
        Public ProjectFileName As String = ""
        Public DataFileName As String = ""
        ' Delay between firmware files, in ms
        Public InterFileDelay As Integer = 3000
        ' Main window placement
        Public WindowState As FormWindowState = FormWindowState.Normal
        Public WindowLocation As Point = Point.Empty
        Public WindowSize As Size = Size.Empty
    End Class

    Public mIniVar As New INI_VARS

    ' This program's assembly, also when another one (a test runner) started the process.
    Private ReadOnly Info As New ApplicationServices.AssemblyInfo(GetType(IniVar).Assembly)

    Public Class ApplicationInfo
        Public Shared ReadOnly Property ProductName As String
            Get
                Return Info.ProductName
            End Get
        End Property
        Public Shared ReadOnly Property VersionMajor As Integer
            Get
                Return Info.Version.Major
            End Get
        End Property
        Public Shared ReadOnly Property VersionMinor As Integer
            Get
                Return Info.Version.Minor
            End Get
        End Property
        Public Shared ReadOnly Property VersionBuild As Integer
            Get
                Return Info.Version.Build
            End Get
        End Property
        Public Shared ReadOnly Property VersionRevision As Integer
            Get
                Return Info.Version.Revision
            End Get
        End Property
        ''' <summary>
        ''' The user may switch the language of the device texts.
        ''' </summary>
        Public Shared LanguageChange As Boolean = True
    End Class

    Public Class ResourcesInfo
        Public Shared ReadOnly Property Icon As Icon
            Get
                Return My.Resources.icon_REEL
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Splits s at the first Sep: s1 gets what is before it, s2 the rest ("" without a Sep).
    ''' </summary>
    Public Sub SplitLine(ByVal s As String, ByRef s1 As String, ByRef s2 As String, ByVal Sep As Char)
        Dim i As Integer = InStr(s, Sep)
        If i = 0 Then
            s1 = s
            s2 = ""
        Else
            s1 = Left(s, i - 1)
            s2 = Mid(s, i + 1)
        End If
    End Sub

    ''' <summary>
    ''' The settings file: VbReel1.ini in the user's application data folder, one Key=Value a line.
    ''' </summary>
    Public Function IniFileName() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Info.AssemblyName, Info.AssemblyName & ".ini")
    End Function

    ''' <summary>
    ''' Reads the settings file; what it lacks keeps its default. Folders left empty get the
    ''' defaults: ConfigDir the Devices folder beside the program, TempDir and UserConfigDir under
    ''' the system's temporary and application data folders, DataDir the documents folder.
    ''' </summary>
    Public Sub IniLoad()
        Dim key As String = "", value As String = ""
        If File.Exists(IniFileName()) Then
            For Each line As String In File.ReadAllLines(IniFileName())
                SplitLine(line, key, value, "="c)
                With mIniVar
                    Select Case Trim(key)
                        Case "TempDir" : .TempDir = value
                        Case "ConfigDir" : .ConfigDir = value
                        Case "UserConfigDir" : .UserConfigDir = value
                        Case "DataDir" : .DataDir = value
                        Case "DeviceName" : .DeviceName = value
                        Case "DeviceID" : .DeviceID = value
                        Case "DeviceVersion" : .DeviceVersion = value
                        Case "DeviceFileName" : .DeviceFileName = value
                        Case "DeviceFileVersion" : .DeviceFileVersion = value
                        Case "PackageVersion" : .PackageVersion = value
                        Case "LanguageID" : .LanguageID = value
                        Case "ProtocolType" : .ProtocolType = value
                        Case "ConnectionString" : .ConnectionString = value
                        Case "ProjectFileName" : .ProjectFileName = value
                        Case "DataFileName" : .DataFileName = value
                        Case "InterFileDelay" : Integer.TryParse(value, .InterFileDelay)
                        Case "WindowState" : .WindowState = CType(Val(value), FormWindowState)
                        Case "WindowRect"
                            Dim r() As String = Split(value, ",")
                            If r.Length = 4 Then
                                .WindowLocation = New Point(Val(r(0)), Val(r(1)))
                                .WindowSize = New Size(Val(r(2)), Val(r(3)))
                            End If
                    End Select
                End With
            Next
        End If
        With mIniVar
            If .ConfigDir = "" Then .ConfigDir = Path.Combine(Info.DirectoryPath, "Devices")
            If .TempDir = "" Then .TempDir = Path.Combine(Path.GetTempPath(), Info.AssemblyName)
            If .UserConfigDir = "" Then .UserConfigDir = Path.GetDirectoryName(IniFileName())
            If .DataDir = "" Then .DataDir = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            If .ConnectionString = "" Then
                SetConnectionParams(CStr(.CommPort), CStr(.BaudRate), CStr(.DeviceAddr))
            Else
                SetConnectionParams(.ConnectionString)
            End If
        End With
    End Sub

    Public Sub IniSave()
        Directory.CreateDirectory(Path.GetDirectoryName(IniFileName()))
        With mIniVar
            File.WriteAllLines(IniFileName(), New String() {
                "TempDir=" & .TempDir, "ConfigDir=" & .ConfigDir, "UserConfigDir=" & .UserConfigDir, "DataDir=" & .DataDir,
                "DeviceName=" & .DeviceName, "DeviceID=" & .DeviceID, "DeviceVersion=" & .DeviceVersion,
                "DeviceFileName=" & .DeviceFileName, "DeviceFileVersion=" & .DeviceFileVersion, "PackageVersion=" & .PackageVersion,
                "LanguageID=" & .LanguageID, "ProtocolType=" & .ProtocolType, "ConnectionString=" & .ConnectionString,
                "ProjectFileName=" & .ProjectFileName, "DataFileName=" & .DataFileName, "InterFileDelay=" & .InterFileDelay,
                "WindowState=" & CInt(.WindowState),
                "WindowRect=" & .WindowLocation.X & "," & .WindowLocation.Y & "," & .WindowSize.Width & "," & .WindowSize.Height})
        End With
    End Sub

    ''' <summary>
    ''' Keeps the main window's placement (the normal one when it is minimised or maximised) and
    ''' saves the settings.
    ''' </summary>
    Public Sub IniSaveWindowRect(ByVal State As FormWindowState, ByVal Location As Point, ByVal Size As Size)
        With mIniVar
            .WindowState = IIf(State = FormWindowState.Minimized, FormWindowState.Normal, State)
            If State = FormWindowState.Normal Then
                .WindowLocation = Location
                .WindowSize = Size
            End If
        End With
        IniSave()
    End Sub

End Module
