Option Strict Off
Option Explicit On



''' <summary>
''' Declares the device library's entry points and holds state shared with the rest of the program.
''' That state is mIniVar, whose directories and device name DeviceXml uses to build its paths, plus
''' the ID list and start index of the current supervision registration. The helpers below turn
''' native text buffers, type names and numbers into values.
''' </summary>
Public Module ZalvoviaLib
    
    ''' <summary>
    ''' Type codes passed to and from the native calls as nType. XlatType returns them from type
    ''' names, with 0 standing for an unknown name, and TypeNameArray is indexed by them.
    ''' </summary>
    Public Enum ZALVOVIA_DATA_TYPE
        T_BOOL = 1
        T_INT8 = 2
        T_UINT8 = 3
        T_INT16 = 4
        T_UINT16 = 5
        T_INT32 = 6
        T_UINT32 = 7
        T_FLOAT32 = 8
        T_FLOAT64 = 9
        T_ENUM = 10
        T_STRING = 11
        T_BINARY = 12
        T_FUNCTION = 13
    End Enum

    Private Class ZALVOVIA_DATA_OBJECT
        Public Name As String
        Public Addr As UInt16
        Public Type As ZALVOVIA_DATA_TYPE
    End Class
    ' OLD STYLE DECLARATION
    Declare Function ZALVOVIA_ReadValue Lib "rkplib.dll" (ByVal nAddr As UInt16, ByRef nType As UInt16, ByVal sValue As String) As Integer
    ''' <summary>
    ''' In a Declare, a ByVal String is marshalled so that the native side can write into it. This
    ''' is why callers such as ReadSynopticDefinitionFile pass a buffer filled with spaces and then
    ''' cut it with Trim0. The address is UInt16, so a value above 65535 fails in conversion before
    ''' the call is made.
    ''' </summary>
    Declare Function ZALVOVIA_WriteValue Lib "rkplib.dll" (ByVal nAddr As UInt16, ByVal nType As UInt16, ByVal sValue As String) As Integer
    Declare Function ZALVOVIA_ReadDeviceId Lib "rkplib.dll" (ByVal sDeviceId As String) As Integer

    ''' <summary>
    ''' The start index returned by the add call is what the delete call expects back, together with
    ''' the same list string. The two supervision wrappers further down keep that pair.
    ''' </summary>
    Declare Function ZALVOVIA_AddToSupervisionCommunication Lib "rkplib.dll" (ByVal vlist As String) As Integer
    Declare Function ZALVOVIA_DeleteFromSupervisionCommunication Lib "rkplib.dll" (ByVal vlist As String, ByVal startIndex As Integer) As Integer

    ''' <summary>
    ''' StringToDouble rounds what ConvertToDouble returns. DoubleToString gives FormatDouble a
    ''' 30-space buffer and trims the result.
    ''' </summary>
    Declare Function ConvertToDouble Lib "rkplib.dll" (ByVal sValue As String) As Double
    Declare Function FormatDouble Lib "rkplib.dll" (ByVal sDestValue As String, ByVal x As Double, ByVal nDecs As UInt32) As Integer

    Declare Function ZALVOVIA_GetVarValue Lib "rkplib.dll" (ByVal nAddr As UInt16, ByRef nType As UInt16, ByVal sValue As String) As Integer
    Declare Function ZALVOVIA_SetVarValue Lib "rkplib.dll" (ByVal nAddr As UInt16, ByVal nType As UInt16, ByVal sValue As String, ByVal nMaxSize As UInt32) As Integer

    Declare Function ZALVOVIA_EvalExpr Lib "rkplib.dll" (ByVal sExpr As String) As Integer

    ' The rest of the device library's calls, which the program (VbReel1) makes through this
    ' module.
    Declare Function GetCommPortList Lib "rkplib.dll" (ByVal sPortList As String) As Integer
    Declare Function ZALVOVIA_Open Lib "rkplib.dll" (ByVal sConnection As String) As Integer
    Declare Function ZALVOVIA_Close Lib "rkplib.dll" () As Integer
    Declare Function ZALVOVIA_Terminate Lib "rkplib.dll" () As Integer
    Declare Function ZALVOVIA_GetCommStatus Lib "rkplib.dll" (ByRef nLink As Int16, ByRef nTx As Int16, ByRef nRx As Int16) As Integer
    Declare Function ZALVOVIA_GetLogData Lib "rkplib.dll" (ByVal sLine As String) As Integer
    Declare Function ZALVOVIA_SetIniVar Lib "rkplib.dll" (ByVal sName As String, ByVal sValue As String) As Integer
    Declare Function ZALVOVIA_GetDirtyFlag Lib "rkplib.dll" () As Integer
    Declare Function ZALVOVIA_ResetDirtyFlag Lib "rkplib.dll" () As Integer
    Declare Function ZALVOVIA_EvalExprOnline Lib "rkplib.dll" (ByVal sExpr As String) As Integer
    Declare Function ZALVOVIA_GetVarsInExpr Lib "rkplib.dll" (ByVal sExpr As String, ByVal sVars As String) As Integer
    Declare Function ZALVOVIA_GetTransferStatus Lib "rkplib.dll" (ByRef nStatus As UInt16, ByRef nPercent As UInt16) As Integer
    Declare Function ZALVOVIA_ReadValues Lib "rkplib.dll" () As Integer
    Declare Function ZALVOVIA_WriteValues Lib "rkplib.dll" (ByVal sVarList As String) As Integer
    Declare Function ZALVOVIA_GetTransferErrorCount Lib "rkplib.dll" () As Integer
    Declare Function ZALVOVIA_GetTransferErrorList Lib "rkplib.dll" (ByVal sAddrList As String) As Integer
    Declare Function ZALVOVIA_DownloadFirmware Lib "rkplib.dll" (ByVal sFileName As String, ByVal nFileId As UInt16, ByVal sProtocol As String, ByVal sFilter As String, ByVal nSelect As UInt16) As Integer
    Declare Function ZALVOVIA_Delay Lib "rkplib.dll" (ByVal nMsec As Integer) As Integer
    Declare Function ZALVOVIA_AbortFileTransfer Lib "rkplib.dll" () As Integer
    Declare Function ZALVOVIA_ReadPendingAlarmList Lib "rkplib.dll" (ByVal sAlarmList As String) As Integer
    Declare Function ZALVOVIA_ReadHistoricalAlarmList Lib "rkplib.dll" (ByVal sAlarmList As String) As Integer
    Declare Function ZALVOVIA_AcknowledgePendingAlarm Lib "rkplib.dll" (ByVal nAlarmId As UInt16) As Integer
    Declare Function ZALVOVIA_DeleteAllHistoricalAlarms Lib "rkplib.dll" () As Integer
    Declare Function ZALVOVIA_GetLocalTime Lib "rkplib.dll" (ByVal sDateTime As String) As Integer
    Declare Function ZALVOVIA_ReadDateTime Lib "rkplib.dll" (ByVal sDateTime As String) As Integer
    Declare Function ZALVOVIA_WriteDateTime Lib "rkplib.dll" (ByVal sDateTime As String) As Integer
    Declare Function ZALVOVIA_ReadSupervisionData Lib "rkplib.dll" (ByVal vlist As String) As Integer
    Declare Function ZALVOVIA_StartSupervisionCommunication Lib "rkplib.dll" () As Integer
    Declare Function ZALVOVIA_SuspendSupervisionCommunication Lib "rkplib.dll" () As Integer
    Declare Function ZALVOVIA_ReadDataSet Lib "rkplib.dll" (ByVal sTrackList As String, ByVal nCycleStampId As UInt32) As Integer
    Declare Function ZALVOVIA_GetDataSet Lib "rkplib.dll" (ByRef nValues As Single) As Integer
    Declare Function ZALVOVIA_SetDataSource Lib "rkplib.dll" (ByVal nSource As Integer) As Integer
    Declare Function ZALVOVIA_SetDataFilePage Lib "rkplib.dll" (ByVal nStart As Integer, ByVal nSamples As Integer, ByVal nTracks As Integer) As Integer
    Declare Function ZALVOVIA_ReadDataFilePage Lib "rkplib.dll" (ByRef nValues As Single) As Integer
    Declare Function ZALVOVIA_CheckTrackFile Lib "rkplib.dll" (ByVal sTrackNames As String) As Integer
    Declare Function ZALVOVIA_DeleteTrackFile Lib "rkplib.dll" () As Integer
    Declare Function ZALVOVIA_ExportTrackFile Lib "rkplib.dll" (ByVal sFileName As String, ByVal sHeader As String) As Integer

    ''' <summary>
    ''' Fourteen names for codes 0 to 13 in enum order, so "(none)" sits at the unknown code 0. Any
    ''' code above 13 falls outside the array.
    ''' </summary>
    Private TypeNameArray() As String =
    {"(none)", "Bool", "Int8", "UInt8", "Int16", "UInt16", "Int32", _
     "UInt32", "Float32", "Float64", "Enum", "String", "Binary", "Function"}

    ''' <summary>
    ''' Created when the module is first used. DeviceXml reads ConfigDir, TempDir, DeviceName and
    ''' PackageVersion from it.
    ''' </summary>
    Public mIniVar As New DataObjectDialog.SWDATA
    ''' <summary>
    ''' Only one registration is remembered: each call to initializedSupervisionComunication
    ''' replaces both values. deInitializedSupervisionComunication removes whatever they hold at
    ''' that time.
    ''' </summary>
    Private DOString As String = ""
    Private DOStartIndex As Integer = 0
    ''' <summary>
    ''' Fixed en-US culture for the hex parses in MyTryParseUInt16 and MyTryParseUInt32. The decimal
    ''' parses use the current culture instead.
    ''' </summary>
    Private Provider As New System.Globalization.CultureInfo("en-US")

    ''' <summary>
    ''' Native calls write a null-terminated result into a space-filled buffer. This cuts at the
    ''' first Chr(0). If there is none, the string is returned unchanged, trailing spaces included.
    ''' </summary>
    Public Function Trim0(ByVal s As String) As String
        Dim i As Integer
        ' InStr is 1-based, so a null at position 6 keeps the first 5 characters, and a null at
        ' position 1 gives an empty string.
        i = InStr(s, Chr(0))
        If i > 0 Then
            Trim0 = Left(s, i - 1)
        Else
            Trim0 = s
        End If
    End Function

    ''' <summary>
    ''' Unknown names give 0, which matches "(none)" at index 0 of TypeNameArray. The array's
    ''' indexes follow the enum values.
    ''' </summary>
    Public Function XlatType(ByVal Item As String) As UInt16
        ' LCase makes the match ignore case, so "Int16Data" and "INT16" both give 4. Only Float32
        ' has a third alias, "float".
        Select Case LCase(Item)
            Case "booleandata", "bool" : XlatType = ZALVOVIA_DATA_TYPE.T_BOOL '01
            Case "int8data", "int8" : XlatType = ZALVOVIA_DATA_TYPE.T_INT8 '02
            Case "uint8data", "uint8" : XlatType = ZALVOVIA_DATA_TYPE.T_UINT8 '03
            Case "int16data", "int16" : XlatType = ZALVOVIA_DATA_TYPE.T_INT16 '04
            Case "uint16data", "uint16" : XlatType = ZALVOVIA_DATA_TYPE.T_UINT16 '05
            Case "int32data", "int32" : XlatType = ZALVOVIA_DATA_TYPE.T_INT32 '06
            Case "uint32data", "uint32" : XlatType = ZALVOVIA_DATA_TYPE.T_UINT32 '07
            Case "float32data", "float32", "float" : XlatType = ZALVOVIA_DATA_TYPE.T_FLOAT32 '08
            Case "float64data", "float64" : XlatType = ZALVOVIA_DATA_TYPE.T_FLOAT64 '09
            Case "enumdata", "enum" : XlatType = ZALVOVIA_DATA_TYPE.T_ENUM '10
            Case "stringdata", "string" : XlatType = ZALVOVIA_DATA_TYPE.T_STRING '11
            Case "binarydata", "binary" : XlatType = ZALVOVIA_DATA_TYPE.T_BINARY '12
            Case "functionobject", "function" : XlatType = ZALVOVIA_DATA_TYPE.T_FUNCTION '13
            Case Else : XlatType = 0 '00
        End Select
    End Function

    Public Function initializedSupervisionComunication(ByVal doTable As System.Data.DataTable) As Boolean
        Dim i As Integer = 0
        Dim doIndex As Integer = 0
        Dim idList As String = ""
        For i = 0 To doTable.Rows.Count - 1
            ' CInt throws on an ID cell that is not numeric, which ends the call before anything
            ' is registered. An empty table gives an empty list that is still passed to the native
            ' call.
            doIndex = CInt(doTable.Rows(i)("ID"))
            ' IDs are joined with a trailing pipe, for example "12|34|". Every ID cell must
            ' convert to an integer.
            idList &= CStr(doIndex) & "|"
        Next
        DOString = idList
        ' The returned start index is kept so that the same list and index can be passed back on
        ' removal.
        DOStartIndex = ZALVOVIA_AddToSupervisionCommunication(DOString)
        ' Always returns True, whatever the native call returns.
        initializedSupervisionComunication = True
    End Function
    ''' <summary>
    ''' Any native result is ignored, and True is returned.
    ''' </summary>
    Public Function deInitializedSupervisionComunication() As Boolean
        ' Removes the list and start index from the most recent registration.
        ZALVOVIA_DeleteFromSupervisionCommunication(DOString, DOStartIndex)
        deInitializedSupervisionComunication = True
    End Function

    ''' <summary>
    ''' The parsed value is rounded to n decimals, so 3.14159 with n = 2 becomes 3.14. v is only
    ''' read here.
    ''' </summary>
    Public Function StringToDouble(ByRef v As String, ByVal n As Integer) As Double
        ' Math.Round defaults to rounding half to even, so 2.5 with n = 0 gives 2.
        StringToDouble = Math.Round(ConvertToDouble(v), n)
    End Function

    Public Function DoubleToString(ByVal v As Double, ByVal n As Integer) As String
        ' The native formatter writes into a fixed 30-character buffer.
        Dim sRet As String = Space(30)
        ' The native return value is ignored. The result is whatever text comes before the first
        ' null in the buffer.
        FormatDouble(sRet, v, n)
        DoubleToString = Trim0(sRet)
    End Function

    ''' <summary>
    ''' Value is converted with CInt, so non-integer text throws. Any Base other than 2 gets the
    ''' 8-digit width. A negative value comes out in two's complement, so "-1" in base 16 gives
    ''' "FFFFFFFF".
    ''' </summary>
    Public Function IntToString(ByVal Value As String, ByVal Base As Integer) As String

        'Base = 2 -> returns a Base 2 Integer
        'Base = 16 -> returns a Base 16 Integer
        Dim LenBit As Integer = IIf(Base = 2, 8, 2)

        ' Base 2 pads to 32 digits and base 16 pads to 8. For example, "10" in base 16 gives
        ' "0000000A".
        IntToString = UCase(Convert.ToString(CInt(Value), Base).PadLeft(LenBit * 4, "0"))

    End Function
    ''' <summary>
    ''' x is set to 0 first, so it reads 0 whenever False is returned. Values above 65535 fail, for
    ''' example "0x10000".
    ''' </summary>
    Public Function MyTryParseUInt16(ByVal s As String, ByRef x As UInt16) As Boolean
        x = 0
        ' "0x1F" parses as hex to 31 using en-US. Other strings parse as decimal with the current
        ' culture.
        If LCase(Left(s, 2)) = "0x" Then
            ' "0x" alone leaves an empty string, which fails. HexNumber takes no sign, so "0x-1"
            ' fails too. Text with a leading space skips the hex branch and then fails the decimal
            ' parse.
            MyTryParseUInt16 = UInt16.TryParse(Mid(s, 3), Globalization.NumberStyles.HexNumber, Provider, x)
        Else
            MyTryParseUInt16 = UInt16.TryParse(s, x)
        End If
    End Function

    ''' <summary>
    ''' Same rules as MyTryParseUInt16 over the UInt32 range, so "0xFFFFFFFF" gives 4294967295.
    ''' </summary>
    Public Function MyTryParseUInt32(ByVal s As String, ByRef x As UInt32) As Boolean
        x = 0
        If LCase(Left(s, 2)) = "0x" Then
            MyTryParseUInt32 = UInt32.TryParse(Mid(s, 3), Globalization.NumberStyles.HexNumber, Provider, x)
        Else
            MyTryParseUInt32 = UInt32.TryParse(s, x)
        End If
    End Function
End Module
