Imports System.IO

''' <summary>
''' The datalogger's dataset: the tracks that can be logged (DataDef: the numeric variables of the
''' loaded device definition) and the tracks chosen for logging (DataSet), kept in
''' UserConfigDir\&lt;device&gt;\current.dds as one "Name;0xADDR;Min;Max" line per track.
''' </summary>
Public Module DataloggerDataSet

    Public Structure TRACK_DESCR
        Dim Name As String
        Dim Addr As UInt16
        Dim MinVal As Single
        Dim MaxVal As Single
    End Structure

    Private mDataDef As New List(Of TRACK_DESCR)
    Private mDataSet As New List(Of TRACK_DESCR)

    Private Function DataSetFileName() As String
        Return mIniVar.UserConfigDir & "\" & mIniVar.DeviceName & "\current.dds"
    End Function

    ''' <summary>
    ''' Collects the loggable tracks from the loaded definition and reads the chosen ones from
    ''' current.dds, which is created empty on the device's first use. Returns the number of
    ''' loggable tracks; 0 means there is nothing to log.
    ''' </summary>
    Public Function DataSetLoadFromFile() As Integer
        Dim i As Integer = 0
        Dim Name As String = "", Number As String = "", Value As String = ""
        Dim Addr As UInt16, Type As UInt16
        Dim t As TRACK_DESCR

        mDataDef.Clear()
        Do While GetDataVar(i, Name, Addr, Type, Value)
            If (IsIntegerType(Type) And Type <> DataObjectType.T_BOOL) Or IsFloatType(Type) Then
                t = New TRACK_DESCR With {.Addr = Addr}
                Try
                    ' Limits come from the variable's menu parameter; a variable without numeric
                    ' limits there cannot be scaled on the chart and is left out.
                    If GetVarInfoByAddr(Addr, Number, Type, t.Name, t.MinVal, t.MaxVal) AndAlso Number <> "" AndAlso t.MaxVal > t.MinVal Then
                        mDataDef.Add(t)
                    End If
                Catch ex As InvalidCastException
                End Try
            End If
            i += 1
        Loop

        mDataSet.Clear()
        If mDataDef.Count = 0 Then Return 0
        If Not File.Exists(DataSetFileName()) Then
            Directory.CreateDirectory(Path.GetDirectoryName(DataSetFileName()))
            File.WriteAllText(DataSetFileName(), "")
        End If
        For Each line As String In File.ReadAllLines(DataSetFileName())
            Dim f() As String = Split(line, ";")
            If f.Length >= 4 AndAlso MyTryParseUInt16(f(1), Addr) Then
                mDataSet.Add(New TRACK_DESCR With {.Name = f(0), .Addr = Addr, .MinVal = ConvertToDouble(f(2)), .MaxVal = ConvertToDouble(f(3))})
            End If
        Next
        Return mDataDef.Count
    End Function

    Public Function DataDefGetTrack(ByVal i As Integer, ByRef Track As TRACK_DESCR) As Boolean
        If i < 0 OrElse i >= mDataDef.Count Then Return False
        Track = mDataDef(i)
        Return True
    End Function

    Public Function DataDefFindTrackByName(ByVal Name As String, ByRef Track As TRACK_DESCR) As Boolean
        For Each t As TRACK_DESCR In mDataDef
            If t.Name = Name Then
                Track = t
                Return True
            End If
        Next
        Return False
    End Function

    Public Function DataSetGetTrack(ByVal i As Integer, ByRef Track As TRACK_DESCR) As Boolean
        If i < 0 OrElse i >= mDataSet.Count Then Return False
        Track = mDataSet(i)
        Return True
    End Function

    Public Function DataSetGetTrackNum() As Integer
        Return mDataSet.Count
    End Function

    ''' <summary>
    ''' Adds a track by address, named as the loggable track at that address.
    ''' </summary>
    Public Sub DataSetNewTrack(ByVal Addr As UInt16, ByVal MinVal As Single, ByVal MaxVal As Single)
        Dim t As New TRACK_DESCR With {.Addr = Addr, .MinVal = MinVal, .MaxVal = MaxVal, .Name = "0x" & Hex(Addr)}
        For Each d As TRACK_DESCR In mDataDef
            If d.Addr = Addr Then t.Name = d.Name
        Next
        mDataSet.Add(t)
    End Sub

    Public Sub DataSetClearTracks()
        mDataSet.Clear()
    End Sub

    ''' <summary>
    ''' The tracks' addresses as ZALVOVIA_ReadDataSet takes them, e.g. "256|258|".
    ''' </summary>
    Public Function DatasetGetTrackList() As String
        Dim s As String = ""
        For Each t As TRACK_DESCR In mDataSet
            s &= CStr(t.Addr) & "|"
        Next
        Return s
    End Function

End Module
