''' <summary>
''' Helpers shared by the program's forms: tick counters, message boxes, number parsing and
''' formatting, device identity strings and the connection parameters.
''' </summary>
Public Module ServiceFunctions

    ' Tab indexes of Form1.TabControl1, in designer order.
    Public Const eIdxInfoTab As Integer = 0
    Public Const eIdxConnectionTab As Integer = 1
    Public Const eIdxMenusTab As Integer = 2
    Public Const eIdxActiveAlarmTab As Integer = 3
    Public Const eIdxAlarmHistTab As Integer = 4
    Public Const eIdxTimeDateTab As Integer = 5

    Public Enum ALARM_TYPE
        active = 0
        history = 1
    End Enum

    ' Download results shown by FirmwareUpdateResult: 0 a cross, 1 a check.
    Public Const INIT_RESULT As Integer = 0
    Public Const DOWNLOAD_SUCCESS As Integer = 1

    ''' <summary>
    ''' Data types of the device configuration's table parameters, with the codes XlatType gives.
    ''' </summary>
    Public Enum XmlVars
        INT8 = DataObjectType.T_INT8
        UINT8 = DataObjectType.T_UINT8
        INT16 = DataObjectType.T_INT16
        [STRING] = DataObjectType.T_STRING
    End Enum

    ''' <summary>
    ''' Counts a tick down; True on the tick that takes it from 1 to 0. A counter at 0 stays idle.
    ''' </summary>
    Public Function DecZ(ByRef n As Integer) As Boolean
        If n <= 0 Then Return False
        n -= 1
        Return n = 0
    End Function

    Public Sub ErrorBox(ByVal Msg As String)
        MsgBox(Msg, MsgBoxStyle.Critical, "Error")
    End Sub

    Public Sub ErrorBox2(ByVal Line1 As String, ByVal Line2 As String)
        MsgBox(Line1 & vbCr & vbCr & Line2, MsgBoxStyle.Critical, "Error")
    End Sub

    Public Sub InfoBox2(ByVal Line1 As String, ByVal Line2 As String)
        MsgBox(Line1 & vbCr & vbCr & Line2, MsgBoxStyle.Information, ApplicationInfo.ProductName)
    End Sub

    ''' <summary>
    ''' "0x" followed by hex digits, or a decimal number.
    ''' </summary>
    Public Function MyTryParseUInt8(ByVal s As String, ByRef x As Byte) As Boolean
        Dim v As UInt16
        x = 0
        If Not MyTryParseUInt16(s, v) OrElse v > Byte.MaxValue Then Return False
        x = CByte(v)
        Return True
    End Function

    Public Function FormatDoubleS(ByVal x As Double, ByVal Decimals As Integer) As String
        Return DoubleToString(x, Decimals)
    End Function

    ''' <summary>
    ''' An integer in base 2 or 16, padded with zeros to the width of its type (Bytes), e.g. 5 of a
    ''' one-byte type in base 2 gives "00000101".
    ''' </summary>
    Public Function FormatInt(ByVal Value As String, ByVal Bytes As UInt16, ByVal Base As Integer) As String
        Dim v As Long = CLng(ConvertToDouble(Value))
        Dim digits As Integer = IIf(Base = 2, 8, 2) * Math.Max(CInt(Bytes), 1)
        If Bytes < 8 Then v = v And ((1L << (8 * Bytes)) - 1)
        Return UCase(Convert.ToString(v, Base).PadLeft(digits, "0"c))
    End Function

    Public Function FormatDeviceName(ByVal ID As String, ByVal Name As String, ByVal Version As String) As String
        Dim s As String = Trim(Name & " [ID " & ID & "]")
        If Len(Version) > 0 Then s &= " Version " & Version
        Return s
    End Function

    ''' <summary>
    ''' Splits the identity string "ID;Version;Name" that ZALVOVIA_ReadDeviceId returns.
    ''' </summary>
    Public Sub ExtractDeviceVars(ByVal s As String, ByRef ID As String, ByRef Version As String, ByRef Name As String)
        Dim f() As String = Split(s, ";")
        ID = Trim(f(0))
        Version = IIf(f.Length > 1, Trim(f(1)), "")
        Name = IIf(f.Length > 2, Trim(f(2)), "")
    End Sub

    ''' <summary>
    ''' Cuts the decimal part of a number's text, e.g. "3.00" gives "3".
    ''' </summary>
    Public Function TrimDecimalPoint(ByVal s As String) As String
        Dim i As Integer = InStr(s, ".")
        If i = 0 Then i = InStr(s, ",")
        If i > 0 Then Return Left(s, i - 1)
        Return s
    End Function

    ''' <summary>
    ''' Rounds down (roundLower) or up (roundHigher) at the given decimals; the value is first
    ''' rounded at 6 more decimals so that 211.99999999999997 counts as 212.
    ''' </summary>
    Public Function roundLower(ByVal x As Double, ByVal Decimals As Integer) As Double
        Dim k As Double = 10 ^ Decimals
        Return Math.Floor(Math.Round(x * k, 6)) / k
    End Function

    Public Function roundHigher(ByVal x As Double, ByVal Decimals As Integer) As Double
        Dim k As Double = 10 ^ Decimals
        Return Math.Ceiling(Math.Round(x * k, 6)) / k
    End Function

    ''' <summary>
    ''' Column widths from "60|100|..."; with FillLastColumn the last column takes the rest of the
    ''' grid's width.
    ''' </summary>
    Public Sub InitGridView(ByVal dgv As DataGridView, ByVal ColumnWidths As String, Optional ByVal FillLastColumn As Boolean = False)
        Dim w() As String = Split(ColumnWidths, "|")
        For i As Integer = 0 To Math.Min(w.Length, dgv.Columns.Count) - 1
            dgv.Columns(i).Width = CInt(w(i))
        Next
        If FillLastColumn AndAlso dgv.Columns.Count > 0 Then
            dgv.Columns(dgv.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If
    End Sub

    ''' <summary>
    ''' Port ("COM3" or "3"), baud rate and address (decimal or 0x..) into the settings, and the
    ''' connection string built from them, e.g. "COM3:9600,E,8,1@247".
    ''' </summary>
    Public Sub SetConnectionParams(ByVal Port As String, ByVal Baud As String, ByVal Address As String)
        Dim v As UInt16
        With mIniVar
            If UCase(Left(Port, 3)) = "COM" Then Port = Mid(Port, 4)
            If MyTryParseUInt16(Port, v) Then .CommPort = v
            If MyTryParseUInt32(Baud, .BaudRate) = False Then .BaudRate = 0
            If MyTryParseUInt16(Address, v) Then .DeviceAddr = v
            .ConnectionString = "COM" & .CommPort & ":" & .BaudRate & ",E,8,1@" & .DeviceAddr
        End With
    End Sub

    Public Sub SetConnectionParams(ByVal ConnectionString As String)
        Dim port As String = "", rest As String = "", baud As String = "", addr As String = ""
        SplitLine(ConnectionString, port, rest, ":"c)
        SplitLine(rest, baud, addr, "@"c)
        SplitLine(baud, baud, rest, ","c)
        SetConnectionParams(port, baud, addr)
    End Sub

End Module
