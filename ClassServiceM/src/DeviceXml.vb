' Extracts a device's synoptic.xml from its versioned package archive into a temporary folder,
' then parses it to label and enable controls on a DataObjectDialog and to fill a DataTable with
' each parameter's ID, type and value range. unZipDeviceFiles must run before
' ReadSynopticDefinitionFile, which looks for the file in the same TempDir\Xml\DeviceName folder.
' The parser also fills module-level alarm and warning text lists by bit position, which
' getAlarmText and getWarningText read afterwards; the lists keep their contents between reads and
' are only overwritten slot by slot.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml
Imports System.IO.Compression
Imports System.Data

Module DeviceXml

#Region "DEVICE SUPPORT"
  ''' <summary>
  ''' Alarm texts by bit index, filled from ListRow elements under an alarm bit mask; the
  ''' initializer fixes the size, and slots are not cleared between reads.
  ''' </summary>
  Private alarmTextList() As String = {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
  ''' <summary>
  ''' Warning texts by bit index, filled the same way under a warning bit mask.
  ''' </summary>
  Private warningTextList() As String = {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}


  ''' <summary>
  ''' Clears the rows but builds columns from the semicolon-separated Headers only when the table
  ''' has none, so a reused table keeps its existing columns and ignores Headers.
  ''' </summary>
  Private Sub InitTable(ByRef Table As DataTable, ByVal Headers As String)
    Dim hdr As String()
    Dim Col As String

    Table.Rows.Clear()
    If Table.Columns.Count = 0 Then
      hdr = Headers.Split(";")
      Table.Columns.Clear()
      For Each Col In hdr
        Table.Columns.Add(Col)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Returns 0 or 1, because the loop stops at the first synoptic.xml entry; errors are shown in a
  ''' message box instead of being raised.
  ''' </summary>
  Public Function unZipDeviceFiles() As Integer
    Dim deviceArchive As String
    Dim xmlDir As String
    Dim entryName As String
    Dim unZipFileName As String
    Dim Count As Integer

    Count = 0
    deviceArchive = mIniVar.ConfigDir & "\" & mIniVar.DeviceName
    xmlDir = mIniVar.TempDir & "\Xml\" & mIniVar.DeviceName
    entryName = ""
    unZipFileName = ""
    If Not System.IO.Directory.Exists(xmlDir) Then
      System.IO.Directory.CreateDirectory(xmlDir)
    End If
    Try
      ' The archive is expected at ConfigDir\DeviceName\DeviceName-PackageVersion.zip.
      Using zipArchive As ZipArchive = ZipFile.OpenRead(deviceArchive & "\" & mIniVar.DeviceName & "-" & mIniVar.PackageVersion & ".zip")
        For Each entry As ZipArchiveEntry In zipArchive.Entries
          entryName = entry.Name
          ' Only the entry's file name is compared, ignoring case and any folder path inside the
          ' archive.
          If String.Compare(entryName, "synoptic.xml", True) = 0 Then
            Count += 1
            unZipFileName = xmlDir & "\" & entryName
            ' ExtractToFile without overwrite fails when the target exists, so a previous
            ' extraction is removed first.
            If File.Exists(unZipFileName) Then File.Delete(unZipFileName)
            entry.ExtractToFile(unZipFileName)
          End If
          If Count = 1 Then Exit For
        Next
      End Using
    Catch ex As Exception
      MsgBox("Unexpected Exception" & vbCr & vbCr & ex.Message, MsgBoxStyle.Critical, "Error")
    End Try
    unZipDeviceFiles = Count
  End Function

  ''' <summary>
  ''' Returns False when the file is missing or parsing throws, and otherwise True only if at least
  ''' one row was added. Flags track the nesting, so parameters count only inside a GroupBox, and
  ''' Bit or ListRow elements count only inside a BitMaskParameter with bits left.
  ''' </summary>
  Public Function ReadSynopticDefinitionFile(ByRef myForm As DataObjectDialog, ByRef doTable As System.Data.DataTable) As Boolean
    'Descrizione : legge le informazioni da file synoptic.xml
    Dim xmlPathFile As String
    Dim reader As XmlTextReader
    Dim LText As String = ""
    Dim LString As String = ""
    Dim LEnable As Boolean = False
    Dim bitIndex As Integer = 0
    Dim groupBoxFound As Boolean = False
    Dim bitMaskFound As Boolean = False
    Dim alarmBitMaskFound As Boolean = False
    Dim warningBitMaskFound As Boolean = False
    Dim parameterIDRef As String = ""
    Dim dataTypeCode As UInt16 = 0
    Dim dataType As String = ""
    Dim addressString As String = ""
    Dim ret As String = Space(256)
    Dim nBit As Integer

    xmlPathFile = mIniVar.TempDir & "\Xml\" & mIniVar.DeviceName & "\synoptic.xml"
    'VERIFICO L'ESISTENZA DEL FILE XML 
    If Not File.Exists(xmlPathFile) Then
      'ho eseguito la procedura di creazione dei punti per allarmi normali, allarmi estesi o protezioni
      'devo verificare l'esistenza del file syinoptic.xml
      ReadSynopticDefinitionFile = False
      Exit Function
    End If

    InitTable(doTable, "ID;Name;Type;MinValue;MaxValue;Address;Value")
    Try
      reader = New XmlTextReader(xmlPathFile)
      ' With no resolver, the reader fetches no external resources such as DTDs.
      reader.XmlResolver = Nothing
      While reader.Read()
        'PRENDO IN CONSIDERAZIONE SOLO GLI ELEMENTI DI TIPO ELEMENT (ESCLUDO CIOE' I CARATTERI DI RIGA E SPAZIO
        If (reader.NodeType = XmlNodeType.Element) Then
          Select Case reader.Name
            Case "GroupBox"
              'cerco il groupBox da popolare
              groupBoxFound = True
              ' Searches only the form's direct controls; if no control has that name, Find
              ' returns an empty array and (0) throws into the Catch.
              myForm.Controls.Find(reader.GetAttribute("Name"), False)(0).Text = reader.GetAttribute("Text")
            Case "NumeralParameter"
              If Not groupBoxFound Then Continue While
              'parametro cercato
              Dim row As System.Data.DataRow = doTable.NewRow
              row("Name") = reader.GetAttribute("Name")
              parameterIDRef = reader.GetAttribute("ParameterIDRef")
              'PER VARIABILI CHE ESPRIMONO GL'INDIRIZZI
              addressString = Right(parameterIDRef, Len(parameterIDRef) - InStrRev(parameterIDRef, "."))
              row("ID") = addressString
              'PER GL'ID DATI
              dataType = Mid(Left(parameterIDRef, InStrRev(parameterIDRef, ".") - 1), InStr(parameterIDRef, ".") + 1)
              row("Type") = dataType
              parameterIDRef = reader.GetAttribute("MinParameterRef")
              ' A missing attribute comes back as Nothing, which VB compares equal to "", so it
              ' falls through to the literal MinValue attribute.
              If parameterIDRef <> "" Then
                ' The buffer is reset to 256 spaces before each read because the result is taken
                ' from it through Trim0; the value is stored only when the read returns 1.
                ret = Space(256)
                dataTypeCode = XlatType(Mid(Left(parameterIDRef, InStrRev(parameterIDRef, ".") - 1), InStr(parameterIDRef, ".") + 1))
                If ZALVOVIA_ReadValue(CInt(Right(parameterIDRef, Len(parameterIDRef) - InStrRev(parameterIDRef, "."))), dataTypeCode, ret) = 1 Then
                  row("MinValue") = Trim0(ret)
                End If
              Else
                ret = reader.GetAttribute("MinValue")
                If ret <> "" Then row("MinValue") = ret
              End If
              'SE LA REFERENCE AL VALORE MINIMO E' 0 LASCIO IL MINVALUE CON IL VALORE DELLO SCHEMA XML
              parameterIDRef = reader.GetAttribute("MaxParameterRef")
              ' Same rule as for the minimum: a reference is read through the device call,
              ' otherwise the literal MaxValue attribute is used.
              If parameterIDRef <> "" Then
                ret = Space(256)
                dataTypeCode = XlatType(Mid(Left(parameterIDRef, InStrRev(parameterIDRef, ".") - 1), InStr(parameterIDRef, ".") + 1))
                If ZALVOVIA_ReadValue(CInt(Right(parameterIDRef, Len(parameterIDRef) - InStrRev(parameterIDRef, "."))), dataTypeCode, ret) = 1 Then
                  row("MaxValue") = Trim0(ret)
                End If
              Else
                ret = reader.GetAttribute("MaxValue")
                If ret <> "" Then row("MaxValue") = ret
              End If
              'SE LA REFERENCE AL VALORE MASSIMO E' 0 LASCIO IL MAXVALUE CON IL VALORE DELLO SCHEMA XML

              doTable.Rows.Add(row)
            Case "BitMaskParameter"
              If Not groupBoxFound Then Continue While
              'il bit con la variabile o (tag variabile) see definisce se il contesto e' un'allarme o una protezione
              bitMaskFound = True
              Dim row As System.Data.DataRow = doTable.NewRow
              row("Name") = reader.GetAttribute("Name")
              parameterIDRef = reader.GetAttribute("ParameterIDRef")
              'PER VARIABILI CHE ESPRIMONO GL'INDIRIZZI
              addressString = Right(parameterIDRef, Len(parameterIDRef) - InStrRev(parameterIDRef, "."))
              row("ID") = addressString
              'PER GL'ID DATI
              dataType = Mid(Left(parameterIDRef, InStrRev(parameterIDRef, ".") - 1), InStr(parameterIDRef, ".") + 1)
              row("Type") = dataType
              row("MinValue") = "0"
              ' nBit counts the Bit or ListRow children still to be accepted under this mask.
              nBit = CInt(reader.GetAttribute("nBit"))
              'PONGO LA BITINDEX CON 0 ALL'INIZIO DI UNA NUOVA SERIE DI PARAMETRI DI TIPO BIT
              bitIndex = 0
              ' The range covers every combination of nBit bits; for example, nBit 8 gives 2^8-1 =
              ' 255.
              row("MaxValue") = CStr(2 ^ nBit - 1)
              doTable.Rows.Add(row)
              ' InStr searches for the Name inside the literal, so the test passes when the Name
              ' equals part or all of "alarmBitMask" (an empty Name also matches). A mask that
              ' matches neither literal leaves both flags False, so its ListRow texts are dropped.
              If InStr("alarmBitMask", row("Name")) Then
                alarmBitMaskFound = True
                warningBitMaskFound = False
              ElseIf InStr("warningBitMask", row("Name")) Then
                alarmBitMaskFound = False
                warningBitMaskFound = True
              End If

            Case "Bit"
              ' Each accepted Bit uses up one of the mask's nBit slots but does not advance
              ' bitIndex.
              If Not groupBoxFound OrElse Not bitMaskFound OrElse nBit = 0 Then Continue While
              'metto i parametri ritrovati nel doTable 
              LString = reader.GetAttribute("Name")
              If LString = "" Then Continue While
              LText = reader.GetAttribute("Text")
              LEnable = CBool(reader.GetAttribute("Enabled"))
              'assegno il valore del campo TEXT al groupBox che lo contiene
              Dim ctrl As Control() = myForm.Controls.Find(LString, True)
              ctrl(0).Text = LText
              ctrl(0).Enabled = LEnable
              nBit = nBit - 1
            Case "ListRow"

              If Not groupBoxFound Then Continue While
              If Not bitMaskFound Then Continue While
              If nBit = 0 Then Continue While
              'METTO LE DIFFRENTI STRINGHE NELLE LISTE 
              'LE ALARM PRIMA E POI LE WARNING
              If alarmBitMaskFound Then
                alarmTextList(bitIndex) = reader.GetAttribute("Text")
              ElseIf warningBitMaskFound Then
                warningTextList(bitIndex) = reader.GetAttribute("Text")
              End If
              bitIndex = bitIndex + 1
              nBit = nBit - 1
          End Select
        ElseIf (reader.NodeType = XmlNodeType.EndElement) Then
          Select Case reader.Name
            ' Closing tags reset the flags so that later elements are not attributed to a GroupBox
            ' or mask that has already ended.
            Case "GroupBox"
              groupBoxFound = False
            Case "BitMaskParameter"
              bitMaskFound = False
              alarmBitMaskFound = False
              warningBitMaskFound = False
          End Select
        End If
      End While
      reader.Close()
    Catch ex As Exception
      ' reader is still Nothing if the constructor itself threw.
      If reader IsNot Nothing Then reader.Close()
      MsgBox("Unexpected Exception" & vbCr & vbCr & ex.Message, MsgBoxStyle.Critical, "Error")
      ReadSynopticDefinitionFile = False
      Exit Function
    End Try
    ' A file with only GroupBoxes and Bits labels the form but still returns False.
    ReadSynopticDefinitionFile = doTable.Rows.Count > 0
  End Function

  ''' <summary>
  ''' Returns the text stored at this index by the last alarm-mask read, or "" if none was stored;
  ''' the index must fall inside the array.
  ''' </summary>
  Public Function getAlarmText(ByVal index As Integer) As String
    getAlarmText = alarmTextList(index)
  End Function
  ''' <summary>
  ''' Same as getAlarmText, for warning-mask texts.
  ''' </summary>
  Public Function getWarningText(ByVal index As Integer) As String
    getWarningText = warningTextList(index)
  End Function
#End Region

End Module
