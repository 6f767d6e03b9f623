' Reads the device definition XML, extracted from zip packages by RescanDeviceFiles and chosen by
' GetCompatibleDeviceFileName, in one streaming pass into module-level DataTables, pushing each
' data object's default into the variable store. BuildMenuTree turns the Menu rows into the
' TreeView, and CreateEditablePanel draws one menu's parameters on TabPage3, with FormatParam
' converting live values into display units and limits. The edit handlers check the write and
' visibility expressions, convert back to native units and write, then arm IDT_RSTCLR so
' OnMenuTimer_Tick restores colors and redraws. Tree nodes and panel controls carry their
' MenuTreeTable row position in Tag, which every handler uses to find its row.
Imports System.Xml, System.Collections, System.Text, System.IO, System.IO.Compression ' *** .net 4.5.2 or higher
Imports System.ComponentModel
''' <summary>
''' Loads the device definition package into in-memory tables, builds the menu tree and the editing
''' panel from them, and writes edited values to the device through the ZALVOVIA_ calls.
''' </summary>
Module DeviceXml

    ''' <summary>
    ''' Every table gets its columns from the header string passed to InitTable in
    ''' ReadDeviceDefinitionFile. Columns.Add with only a name makes String columns, so numbers and
    ''' Booleans are stored as text. VB conversions turn them back wherever a row value is assigned
    ''' to a typed variable.
    ''' </summary>
    Private LanguageTable As New DataTable
    Private EnumTypeTable As New DataTable
    Private TextTable As New DataTable
    Private DataObjectTable As New DataTable
    Private DimensionTable As New DataTable
    Private DependenciesTable As New DataTable
    Private RelationTable As New DataTable
    Private MenuTreeTable As New DataTable
    Private AlertObjectTable As New DataTable

    ''' <summary>
    ''' TypeName indexes this array directly with a type code, so its order has to follow the
    ''' DataObjectType numbering that XlatType returns. Code 0, which XlatType gives for an unknown
    ''' name, shows "(none)", and a code past the last entry throws.
    ''' </summary>
    Private TypeNameArray() As String = {"(none)", "Bool", "Int8", "UInt8", "Int16", "UInt16", "Int32", "UInt32", "Float32", "Float64", _
                                             "Enum", "String", "Binary", "Function"}

    ''' <summary>
    ''' Byte width for each type code, indexed the same way as TypeNameArray. FormatParam passes it
    ''' as the width for binary or hexadecimal display, e.g. 2 for a UInt16 value. String, Binary
    ''' and (none) have width 0.
    ''' </summary>
    Private TypeSizeArray() As UInt16 = {0, 1, 1, 1, 2, 2, 4, 4, 4, 8, _
                                             2, 0, 0, 1}

    ''' <summary>
    ''' Tick countdowns read by OnMenuTimer_Tick. The write handlers set IDT_RSTCLR to 800 \
    ''' Timer1.Interval ticks, e.g. 8 ticks for a 100 ms timer. CreateEditablePanel sets
    ''' IDT_SETFOCUS to 1 when it stores a focus target.
    ''' </summary>
    Private IDT_RSTCLR As Integer = 0
    Private IDT_SETFOCUS As Integer = 0
    ''' <summary>
    ''' Address of the last successful write. A nonzero value makes UpdatePageControls redraw the
    ''' panel once and then clear it, so a write to address 0 does not trigger that redraw.
    ''' </summary>
    Private mEditAddr As UInt16 = 0

    ''' <summary>
    ''' Rows are cleared on every call, but columns are added only while the table has none. Once a
    ''' table is set up, a different header string is ignored.
    ''' </summary>
    Public Sub InitTable(ByRef Table As DataTable, Headers As String)
        Dim s() As String

        Table.Rows.Clear()
        If Table.Columns.Count = 0 Then
            s = Headers.Split(";")
            Table.Columns.Clear()
            For Each Item In s
                Table.Columns.Add(Item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the part between the first and second dot of a language reference, e.g. "Lang.en"
    ''' gives "en" and "A.b.c" gives "b". A reference without a dot leaves s with one element, and
    ''' s(1) then throws.
    ''' </summary>
    Public Function XlatLang(Lang As String) As String
        Dim s() As String
        s = Split(Lang, ".")
        Return s(1)
    End Function

    ''' <summary>
    ''' The match is case-insensitive and accepts two spellings. One is the data object element
    ''' names, e.g. "Float32Data"; the other is short type names, such as the dataType attribute
    ''' read in ReadLoginParameterFromXml. Any other text gives 0.
    ''' </summary>
    Public Function XlatType(Item As String) As UInt16
        Select Case LCase(Item)
            Case "booleandata", "bool" : Return DataObjectType.T_BOOL
            Case "int8data", "int8" : Return DataObjectType.T_INT8
            Case "uint8data", "uint8" : Return DataObjectType.T_UINT8
            Case "int16data", "int16" : Return DataObjectType.T_INT16
            Case "uint16data", "uint16" : Return DataObjectType.T_UINT16
            Case "int32data", "int32" : Return DataObjectType.T_INT32
            Case "uint32data", "uint32" : Return DataObjectType.T_UINT32
            Case "float32data", "float32", "float" : Return DataObjectType.T_FLOAT32
            Case "float64data", "float64" : Return DataObjectType.T_FLOAT64
            Case "enumdata", "enum" : Return DataObjectType.T_ENUM
            Case "stringdata", "string" : Return DataObjectType.T_STRING
            Case "binarydata", "binary" : Return DataObjectType.T_BINARY
            Case "functionobject", "function" : Return DataObjectType.T_FUNCTION
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' Relies on Bool through UInt32 having consecutive codes, so Bool counts as an integer type
    ''' here. IsValidEntry's numeric range, by contrast, starts at Int8.
    ''' </summary>
    Public Function IsIntegerType(Type As UInt16) As Boolean
        Return (Type >= DataObjectType.T_BOOL) And (Type <= DataObjectType.T_UINT32)
    End Function

    Public Function IsFloatType(Type As UInt16) As Boolean
        Return (Type = DataObjectType.T_FLOAT32) Or (Type = DataObjectType.T_FLOAT64)
    End Function

    ''' <summary>
    ''' v starts at 0 and is returned as MyTryParseUInt16 leaves it. ReadDeviceDefinitionFile stores
    ''' the result as the data object's Address.
    ''' </summary>
    Public Function XlatAddr(Addr As String) As UInt16
        Dim v As UInt16
        MyTryParseUInt16(Addr, v)
        Return v
    End Function

    Public Function TypeName(t As UInt16) As String
        Return TypeNameArray(t)
    End Function

    ''' <summary>
    ''' Enumerates menu rows across calls. The Static cursor k restarts when i is 0, and each call
    ''' returns the next row that has an Address and whose value ZALVOVIA_GetVarValue reads with
    ''' result 1; rows whose read fails are skipped. All callers share k, so two enumerations cannot
    ''' be interleaved. False marks the end of the table.
    ''' </summary>
    Public Function GetVar(i As Integer, ByRef MenuID As String, ByRef MenuText As String, ByRef Name As String, ByRef Addr As UInt16, ByRef Type As UInt16, ByRef Value As String, ByRef ReadOnlyFlag As Boolean) As Boolean
        Static k As Integer
        Dim row As DataRow
        Dim v As UInt16
        Dim s As String

        If i = 0 Then
            k = 0
        End If
        Do While k < MenuTreeTable.Rows.Count
            row = MenuTreeTable.Rows(k)
            If Not IsDBNull(row!Address) Then
                MenuID = row!Number
                MenuText = XlatText(row!TextID)
                Name = row!Name
                MyTryParseUInt16(row!Address, Addr)
                Type = row!DataType
                ReadOnlyFlag = row!ReadOnly
                ' The 256-character buffer is handed to ZALVOVIA_GetVarValue to fill, and Trim0
                ' turns it into the value text. v receives the type code and is not used here.
                s = Space(256)
                If ZALVOVIA_GetVarValue(Addr, v, s) = 1 Then
                    Value = Trim0(s)
                    ' k moves past the returned row before returning, so the next call with
                    ' nonzero i resumes at the following row.
                    k += 1
                    Return True
                End If
            End If
            k += 1
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Indexed directly by position in DataObjectTable rather than by a cursor. Any i inside the
    ''' table returns True. Value keeps what the caller passed in when the read does not return 1.
    ''' </summary>
    Public Function GetDataVar(i As Integer, ByRef Name As String, ByRef Addr As UInt16, ByRef Type As UInt16, ByRef Value As String) As Boolean
        Dim row As DataRow
        Dim v As UInt16
        Dim s As String

        If i >= DataObjectTable.Rows.Count Then Return False
        row = DataObjectTable.Rows(i)
        Name = row!Name
        MyTryParseUInt16(row!Address, Addr)
        Type = row!Type
        s = Space(256)
        If ZALVOVIA_GetVarValue(Addr, v, s) = 1 Then
            Value = Trim0(s)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Uses the same cursor pattern as GetVar, with its own Static l. Only rows that have both
    ''' Address and DataIndex are returned: parameter and Function rows have them, View and Menu
    ''' rows do not. Value is the data object's DefaultValue from the file, not a device read.
    ''' </summary>
    Public Function GetVarDefault(i As Integer, ByRef MenuID As String, ByRef MenuText As String, ByRef Name As String, ByRef Addr As UInt16, ByRef Type As UInt16, ByRef Value As String, ByRef ReadOnlyFlag As Boolean) As Boolean
        Static l As Integer
        Dim row As DataRow, row0 As DataRow

        If i = 0 Then
            l = 0
        End If
        Do While l < MenuTreeTable.Rows.Count
            row = MenuTreeTable.Rows(l)
            If Not IsDBNull(row!Address) And Not IsDBNull(row!DataIndex) Then
                MenuID = row!Number
                MenuText = XlatText(row!TextID)
                Name = row!Name
                MyTryParseUInt16(row!Address, Addr)
                Type = row!DataType
                ReadOnlyFlag = row!ReadOnly
                ' DataIndex is the row position GetVarInfo returned while parsing, so
                ' DataObjectTable must not be reordered between the parse and this lookup.
                row0 = DataObjectTable.Rows(row!DataIndex)
                Value = row0!DefaultValue
                l += 1
                Return True
            End If
            l += 1
        Loop
        Return False
    End Function

    ''' <summary>
    ''' The first menu row with the address decides. With no matching row the result stays True.
    ''' Addr is a UInt32 compared against the 16-bit parsed address.
    ''' </summary>
    Public Function IsVarReadOnly(Addr As UInt32) As Boolean
        Dim v As UInt16, m As Boolean = True

        For Each row As DataRow In MenuTreeTable.Rows
            If Not IsDBNull(row!Address) Then
                MyTryParseUInt16(row!Address, v)
                If Addr = v Then
                    m = row!ReadOnly
                    Exit For
                End If
            End If
        Next
        Return m
    End Function

    ''' <summary>
    ''' Builds "address;type;value" entries joined by "|", e.g. "12;8;1.5|40;10;2", for each
    ''' non-menu row that is writable now. A row is left out when it is flagged ReadOnly, when its
    ''' WriteExpr evaluates to 0, or when reading its current value fails.
    ''' </summary>
    Public Function BuildWriteVarList() As String
        Dim s As String = ""
        Dim i As Integer = 0, j As UInt16, v As UInt16
        Dim ReadOnlyFlag As Boolean
        Dim t As String

        For Each p As Object In MenuTreeTable.Rows
            If p("Type") = "Menu" Then Continue For
            MyTryParseUInt16(p("Address"), j)
            ' ReadOnly is stored as text in a String column and converted back here. Every
            ' non-Menu row added by the parser sets it.
            ReadOnlyFlag = p("ReadOnly")
            If Not ReadOnlyFlag Then
                t = p("WriteExpr") & ""
                If Len(t) > 0 Then
                    If ZALVOVIA_EvalExpr(t) = 0 Then
                        ReadOnlyFlag = True
                    End If
                End If
            End If
            If Not ReadOnlyFlag Then
                t = Space(256)
                If ZALVOVIA_GetVarValue(j, v, t) = 1 Then
                    s &= IIf(i > 0, "|", "") & p("Address") & ";" & p("DataType") & ";" & Trim0(t)
                    i += 1
                End If
            End If
        Next
        Return s
    End Function

    ''' <summary>
    ''' Language names in file order, joined by "|" with no separator before the first; an empty
    ''' table gives "".
    ''' </summary>
    Public Function BuildLanguageList() As String
        Dim s As String = ""
        Dim i As Integer = 0

        For Each Row As DataRow In LanguageTable.Rows
            s &= IIf(i > 0, "|", "") & Row("Name")
            i += 1
        Next
        Return s
    End Function

    ''' <summary>
    ''' ID must use the numeric suffix form the parser stores, e.g. the reference "X.Y.7" is kept as
    ''' "7". Code is the ErrorCode attribute text and Descr the translated text; both stay unchanged
    ''' when no alert matches.
    ''' </summary>
    Public Function XlatAlarmText(ID As String, ByRef Code As String, ByRef Descr As String) As Boolean
        Dim row As DataRow

        For Each row In AlertObjectTable.Rows
            If row("ID") = ID Then
                Code = row("Code")
                Descr = XlatText(row("TextID"))
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' TextTable holds only the current LanguageID, so the LangID test matters only if that setting
    ''' changed without reloading the texts. A missing translation returns the text ID itself, so
    ''' the UI shows the raw ID rather than nothing.
    ''' </summary>
    Public Function XlatText(ID As String) As String
        For Each Row As DataRow In TextTable.Rows
            If Row("LangID") = IniVar.mIniVar.LanguageID AndAlso Row("ID") = ID Then
                Return Row("Text")
            End If
        Next
        Return ID
    End Function

    ''' <summary>
    ''' Same lookup as XlatText, but it returns the HelpText attribute used for tooltips, with the
    ''' same fallback to the ID.
    ''' </summary>
    Private Function XlatHelpText(ID As String) As String
        For Each Row As DataRow In TextTable.Rows
            If Row("LangID") = IniVar.mIniVar.LanguageID AndAlso Row("ID") = ID Then
                Return Row("HelpText")
            End If
        Next
        Return ID
    End Function

    ''' <summary>
    ''' Returns the segment between the first and second dot: "Menu.2.1" becomes "2.1" after the
    ''' first cut, then "2". An ID with fewer than two dots makes n 0, and Left then throws.
    ''' checkSupervisionRequest compares these segments.
    ''' </summary>
    Private Function XlatMenuIndex(ID As String) As String
        Dim s As String = ID, n As Integer

        n = InStr(s, ".")
        s = Right(s, s.Length - n)
        n = InStr(s, ".")
        Return Left(s, n - 1)
    End Function

    Public Function GetVarCount() As Integer
        Return DataObjectTable.Rows.Count
    End Function

    ''' <summary>
    ''' Looks the variable up by its XML ID, not by its address. Index is its row position, which
    ''' the parser stores as DataIndex for later lookups. On no match every output is reset to 0 or
    ''' "", and those values then land in the menu row.
    ''' </summary>
    Public Function GetVarInfo(VarName As String, ByRef Addr As UInt16, ByRef Type As UInt16, ByRef Index As UInt16, ByRef DimID As String) As Boolean 'translate name to address
        Dim i As UInt16 = 0

        For Each Row As DataRow In DataObjectTable.Rows
            If Row("ID") = VarName Then
                MyTryParseUInt16(Row("Address"), Addr)
                MyTryParseUInt16(Row("Type"), Type)
                Index = i
                ' & "" turns a DBNull DimensionRef into "".
                DimID = Row("DimID") & ""
                Return True
            End If
            i += 1
        Next
        Addr = 0
        Type = 0
        Index = 0
        DimID = ""
        Return False
    End Function

    ''' <summary>
    ''' Finds the data object by address. If a menu row has the same address, Name is replaced by
    ''' that row's translated text, and Number and the limits are taken from it. MinVal and MaxVal
    ''' keep the values passed in when no menu row matches. Returns True whenever the data object
    ''' exists.
    ''' </summary>
    Public Function GetVarInfoByAddr(Addr As UInt16, ByRef Number As String, ByRef Type As UInt16, ByRef Name As String, ByRef MinVal As Single, ByRef MaxVal As Single) As Boolean 'Translate address to data description
        Dim AddrV As UInt16

        For Each row As DataRow In DataObjectTable.Rows
            MyTryParseUInt16(row("Address"), AddrV)
            If Addr = AddrV Then
                Type = row("Type")
                Name = row("Name")
                Number = ""
                For Each row0 As DataRow In MenuTreeTable.Rows
                    If Not IsDBNull(row0("Address")) Then
                        MyTryParseUInt16(row0("Address"), AddrV)
                        If Addr = AddrV Then
                            Name = XlatText(row0("TextID"))
                            Number = row0("Number")
                            MinVal = row0("MinValue")
                            MaxVal = row0("MaxValue")
                            Exit For
                        End If
                    End If
                Next
                Return True
            End If
        Next
        Type = 0
        Name = ""
        Number = ""
        Return False
    End Function

    ''' <summary>
    ''' Matches the menu number text exactly, e.g. "2-1-3". Menu rows carry numbers too, so the
    ''' first row in file order with that number wins.
    ''' </summary>
    Public Function GetVarInfoByNumber(Number As String, ByRef Addr As UInt16, ByRef Type As UInt16, ByRef Name As String) As Boolean ' translate menu number to address
        For Each row As DataRow In MenuTreeTable.Rows
            If row("Number") = Number Then
                MyTryParseUInt16(row("Address"), Addr)
                Name = XlatText(row("TextID"))
                Number = row("Number")
                Type = row("DataType")
                Return True
            End If
        Next
        Addr = 0
        Type = 0
        Name = ""
        Return False
    End Function

    ''' <summary>
    ''' Returns 0 when no data object has the address, the same code XlatType gives for an unknown
    ''' name.
    ''' </summary>
    Public Function GetVarType(Addr As UInt16) As UInt16
        Dim v As UInt16

        For Each row As DataRow In DataObjectTable.Rows
            MyTryParseUInt16(row("Address"), v)
            If v = Addr Then
                Return row("Type")
            End If
        Next
        Return 0 'error
    End Function

    ''' <summary>
    ''' Returns the text after the last dot of a reference, e.g. "Params.DO.123" gives "123". With
    ''' no dot, including a Nothing reference, it returns "0". The parser and FormatParam treat that
    ''' suffix as the variable address.
    ''' </summary>
    Private Function GetVarAddr(VarName As String) As String
        Dim i As Integer = 0
        Dim value As String

        i = InStrRev(VarName, ".")
        If i > 0 Then
            value = Mid(VarName, i + 1)
        Else
            value = "0"
        End If
        Return value
    End Function

    ''' <summary>
    ''' The text Address column is compared with the numeric argument through VB's mixed comparison.
    ''' Returns Description, not Name, or "(Undefined)" when nothing matches.
    ''' </summary>
    Public Function GetVarName(VarAddr As UInt16) As String
        For Each Row As DataRow In DataObjectTable.Rows
            If Row("Address") = VarAddr Then
                Return Row("Description") & ""
            End If
        Next
        Return "(Undefined)"
    End Function

    'special numeric value taken from a RAM var
    Private Function ConvertToDoubleEx(e As String) As Double
        ' A "V<address>" operand, as FormatParam builds for parameter-referenced limits, is read
        ' live from the variable store: "V120" reads address 120 and yields 0 if the read fails.
        ' Any other text is parsed as a number. An empty string throws at e(0), so callers check
        ' the length first.
        Dim i As UInt16, t As UInt16, s As String
        If e(0) = "V" Then
            i = e.Substring(1)
            t = 0
            s = Space(256)
            If ZALVOVIA_GetVarValue(i, t, s) = 1 Then
                Return ConvertToDouble(Trim0(s))
            Else
                Return 0
            End If
        Else
            Return ConvertToDouble(e)
        End If
    End Function

    ''' <summary>
    ''' Translates the XML comparison and logic names into the operators used in the expression
    ''' strings evaluated by ZALVOVIA_EvalExpr. An unknown name gives "", so nothing is inserted
    ''' between the operands.
    ''' </summary>
    Public Function XlatCompType(c As String) As String
        Select Case LCase(c)
            Case "equalto" : Return "=="
            Case "notequalto" : Return "!="
            Case "greaterthan" : Return ">"
            Case "greaterorequalthan" : Return ">="
            Case "lessthan" : Return "<"
            Case "lessorequalthan" : Return "<="
            Case "bwand" : Return "&"
            Case "bwor" : Return "|"
            Case "bwxor" : Return "^"
            Case "bwnot" : Return "!"
            Case "and" : Return "&&"
            Case "or" : Return "||"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' Returns the stored expression of a Dependency by its ID. When none was stored it returns "",
    ''' which the DependencyRef case then wraps as "()".
    ''' </summary>
    Public Function GetDependencyExpr(ID As String) As String
        For Each Row As DataRow In DependenciesTable.Rows
            If Row("DepID") = ID Then
                Return Row("Expr")
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Matches the item ID across all enumerations without checking EnumID, so the first item with
    ''' that ID wins. Item IDs need to be unique for the ordinal to be right. A missing ID gives
    ''' "0".
    ''' </summary>
    Public Function GetOrdValue(EnumName As String) As String
        For Each Row As DataRow In EnumTypeTable.Rows
            If Row("ID") = EnumName Then
                Return Row("Ordinal")
            End If
        Next
        Return "0"
    End Function

    ''' <summary>
    ''' Numeric limit texts are constants, not references, so they never match. A reference matches
    ''' when its suffix after the last dot equals the address, e.g. "A.B.57" matches 57.
    ''' </summary>
    Private Function CompareVarAddr(a As UInt16, name As String) As Boolean
        If Len(name) = 0 Then Return False
        If IsNumericString(name) Then Return False
        Return CType(GetVarAddr(name), UInt16) = a
    End Function

    ''' <summary>
    ''' Fills every table in one forward pass, with local flags and buffers carrying context from
    ''' start elements to their children and end elements. s1 is reused as the ID of the enclosing
    ''' Text, Enumeration, Dimension, Dependency or conversion block. Lookups made during the pass
    ''' need earlier sections: enumerations before data objects and dimensions, data objects before
    ''' menu parameters, Dependency blocks before DependencyRef. Returns True when at least one data
    ''' object was read, even after an exception.
    ''' </summary>
    Public Function ReadDeviceDefinitionFile() As Boolean
        Dim newrow As DataRow
        Dim supervisionBlock As Integer = 0
        Dim supervisionBlockStart As Boolean = False

        ' The file is in the per-device temp folder where RescanDeviceFiles extracts packages. The
        ' full path is stored back so ReadDeviceDefinitionTexts can reopen it.
        IniVar.mIniVar.XmlFileName = IniVar.mIniVar.TempDir & "\Xml\" & IniVar.mIniVar.DeviceName & "\" & IniVar.mIniVar.DeviceFileName
        If Not System.IO.File.Exists(IniVar.mIniVar.XmlFileName) Then Return False
        InitTable(LanguageTable, "ID;Name")
        InitTable(TextTable, "LangID;ID;Text;HelpText")
        InitTable(EnumTypeTable, "EnumID;ID;Ordinal")
        InitTable(DataObjectTable, "ID;Name;Type;MaxLength;EnumID;DimID;MinValue;MaxValue;DefaultValue;Address;Description;Reboot;Value")
        InitTable(DimensionTable, "DimID;ID;Factor;Offset;Decimals;TextID;ParamID;Ordinal")
        InitTable(DependenciesTable, "DepID;Expr")
        InitTable(RelationTable, "RelID;ID;ParamID;Address;EnumID;DimID;MinParamID;MinParamID2;MaxParamID;MaxParamID2")
        InitTable(MenuTreeTable, "MenuID;Type;Level;Number;Index;VisExpr;WriteExpr;ParamID;Name;Address;DataType;DataIndex;DimID0;DimID1;ConvID;MinValue;MaxValue;ReadOnly;ReloadAfterChange;TextID;ListData;LabelText;EditText;UmText;Value;MinV;MaxV;MaxL;Factor;Offset;Decimals;Decimals2;DisplayAs;MinVConv;MaxVConv")
        InitTable(AlertObjectTable, "ID;Code;TextID")
        ' Both supervision values are rebuilt during the pass, from the Section named
        ' "Supervision".
        SupervisionDOString = ""
        SupervisionMenuIndex = ""


        ' Declared outside the Try so the Catch can close a reader that an exception left open.
        Dim reader As XmlTextReader = Nothing
        Dim blockValueForCurrentParam As String = ""
        Dim currMenuID As String = ""
        Dim condParamID As String = ""
        Dim blockParamID As String = ""
        Dim dimParamID As String = ""
        Dim dDimID As String = ""
        Dim s1 As String = ""
        Dim ddatatype As UInt16 = 0
        Dim daddr As UInt16 = 0
        Dim dindex As UInt16 = 0
        Dim objEnumElementAttributes As String = ""
        Dim readOnly_d As Boolean = False
        Dim isMenuEnable As Boolean = False
        Dim inWriteDependencies As Boolean = False
        Dim inVisibilityDependencies As Boolean = False
        Dim isParamVisible As Boolean = False
        Dim isFunctionParam As Boolean = False
        Dim currOperator As String = ""
        Dim currCompType As String = ""
        Dim s As String
        Dim s2 As String
        Dim i As Integer
        Dim v As UInt32

        ZALVOVIA_SetVarValue(0, 0, "", 0)
        Try
            reader = New XmlTextReader(IniVar.mIniVar.XmlFileName)
            ' With no resolver, the reader fetches no external DTD or entity that the file
            ' references.
            reader.XmlResolver = Nothing
            While reader.Read
                If reader.NodeType = XmlNodeType.Element Then
                    s = reader.Name

                    Select Case s
                        ' Exit While ends the whole pass at the first App element, so everything
                        ' the tables need must come before it in the file.
                        Case "App" 'è l'unico oggetto che ha all'interno XML degli element fratelli di se stesso
                            'bug presente nel file XML generato dal parser usato
                            Exit While
                        ' Parameter, view and function nodes become rows only while inside Menu;
                        ' the flag is cleared again at </Menu>.
                        Case "Menu"
                            isMenuEnable = True
                        ' Parameters nested in a function's parameter list are not shown as menu
                        ' rows. readOnly_d also stops a later SelectionParameter from storing its
                        ' ListData until </Function> clears it.
                        Case "FunctionParameter"
                            readOnly_d = True
                            isFunctionParam = True
                        ' Starts a new expression. Each DependencyRef inside is appended in
                        ' parentheses and joined with the block's DependencyLogic operator.
                        ' </WriteDependencies> stores the result on the last menu row.
                        Case "WriteDependencies"
                            currOperator = XlatCompType(reader.GetAttribute("DependencyLogic"))
                            blockValueForCurrentParam = ""
                            inWriteDependencies = True
                        Case "VisibilityDependencies"
                            currOperator = XlatCompType(reader.GetAttribute("DependencyLogic"))
                            blockValueForCurrentParam = ""
                            inVisibilityDependencies = True
                        Case "Language"
                            newrow = LanguageTable.NewRow
                            newrow("ID") = reader.GetAttribute("ID")
                            newrow("Name") = reader.GetAttribute("Name")
                            LanguageTable.Rows.Add(newrow)

                        ' s1 holds the TextId for the LanguageText children that follow.
                        Case "Text"
                            s1 = reader.GetAttribute("TextId")
                        Case "LanguageText"
                            s2 = XlatLang(reader.GetAttribute("LanguageIDRef"))
                            ' Only texts in the current LanguageID are stored, so a language
                            ' change needs ReadDeviceDefinitionTexts to reload them.
                            If s2 = IniVar.mIniVar.LanguageID Then
                                newrow = TextTable.NewRow
                                newrow("LangID") = s2
                                newrow("ID") = s1
                                newrow("Text") = reader.GetAttribute("Text")
                                newrow("HelpText") = reader.GetAttribute("HelpText")
                                TextTable.Rows.Add(newrow)
                            End If


                        ' The stored ID is the suffix after the last dot of AlertObjectRef, passed
                        ' through UInt16: "Obj.007" becomes 7 and is kept as "7". A non-numeric
                        ' suffix throws and ends the pass in the Catch.
                        Case "Alert"
                            newrow = AlertObjectTable.NewRow
                            s1 = reader.GetAttribute("AlertObjectRef")
                            i = InStrRev(s1, ".")
                            newrow("ID") = CType(Mid(s1, i + 1), UInt16)
                            newrow("Code") = reader.GetAttribute("ErrorCode")
                            newrow("TextID") = reader.GetAttribute("TextIDRef")
                            AlertObjectTable.Rows.Add(newrow)

                        ' s1 is the enumeration ID for the Item rows that follow.
                        Case "Enumeration"
                            s1 = reader.GetAttribute("ID") 'ID
                        Case "Item"
                            newrow = EnumTypeTable.NewRow
                            newrow("EnumID") = s1
                            newrow("Ordinal") = reader.GetAttribute("Ordinal")
                            newrow("ID") = reader.GetAttribute("ID")
                            EnumTypeTable.Rows.Add(newrow)

                        ' Only these four element names create data objects. XML attribute names
                        ' are case-sensitive, so "name" and "internalId" must match the file
                        ' exactly.
                        Case "Float32Data", "UInt32Data", "EnumData", "StringData"
                            newrow = DataObjectTable.NewRow
                            newrow("ID") = reader.GetAttribute("ID")
                            newrow("Name") = reader.GetAttribute("name")
                            newrow("Type") = XlatType(reader.Name)
                            newrow("MaxLength") = reader.GetAttribute("MaxLength")
                            newrow("EnumID") = reader.GetAttribute("EnumerationRefID")
                            newrow("DimID") = reader.GetAttribute("DimensionRef")
                            newrow("MinValue") = reader.GetAttribute("MinValue")
                            newrow("MaxValue") = reader.GetAttribute("MaxValue")
                            newrow("DefaultValue") = reader.GetAttribute("DefaultValue")
                            ' internalId becomes the numeric address, stored as text.
                            newrow("Address") = XlatAddr(reader.GetAttribute("internalId"))  'internalId
                            newrow("Description") = reader.GetAttribute("Description")
                            newrow("Reboot") = reader.GetAttribute("rebootRequiredAfterChange")


                            ' Before the row is added, the default is written into the variable
                            ' store together with the address, type and MaxLength. Enumeration
                            ' defaults are item IDs, so they are first turned into ordinals. That
                            ' works only because Enumeration items come earlier in the file.
                            s = newrow("DefaultValue")
                            If newrow("Type") = DataObjectType.T_ENUM Then s = GetOrdValue(s)
                            MyTryParseUInt32(newrow("MaxLength") & "", v)
                            ZALVOVIA_SetVarValue(newrow("Address"), newrow("Type"), s, v)

                            DataObjectTable.Rows.Add(newrow)

                        ' s1 is the dimension ID for the Unit rows that follow. dimParamID is the
                        ' address suffix of the selector variable, or "0" when EnumDORef is
                        ' absent; FormatParam treats "0" as a dimension with no selector.
                        Case "Dimension"
                            s1 = reader.GetAttribute("ID") 'DimID
                            dimParamID = GetVarAddr(reader.GetAttribute("EnumDORef"))

                        ' Each unit keeps the selector address and the ordinal of its
                        ' OrdinalItemRef ("0" if unknown). FormatParam picks the unit whose
                        ' ordinal equals the selector's live value and applies its Factor, Offset
                        ' and Decimals.
                        Case "Unit"
                            newrow = DimensionTable.NewRow
                            newrow("DimID") = s1
                            newrow("ParamID") = dimParamID
                            newrow("ID") = reader.GetAttribute("ID")
                            newrow("Ordinal") = GetOrdValue(reader.GetAttribute("OrdinalItemRef"))
                            newrow("Factor") = reader.GetAttribute("Factor")
                            newrow("Offset") = reader.GetAttribute("Offset")
                            newrow("Decimals") = reader.GetAttribute("Decimals")
                            newrow("TextID") = reader.GetAttribute("TextIDRef")
                            DimensionTable.Rows.Add(newrow)

                        ' Starts collecting one dependency's expression from its Condition
                        ' children; </Dependency> stores it under this DepID.
                        Case "Dependency"
                            s1 = reader.GetAttribute("ID") 'DepID
                            currOperator = XlatCompType(reader.GetAttribute("Logic"))
                            blockValueForCurrentParam = ""

                        ' The Condition's parameter and comparison are kept for the
                        ' CompOrdinalRef, CompValue or CompBitMask child that follows. The ID
                        ' attribute is read and discarded.
                        Case "Condition"
                            reader.GetAttribute("ID") ' CondId
                            condParamID = reader.GetAttribute("ParameterDORef")
                            currCompType = XlatCompType(reader.GetAttribute("CompType"))

                        ' Appends one comparison "V<address><operator><value>", joined to the
                        ' previous one with the block operator. Example: a condition on "P.12"
                        ' equal to an item with ordinal 3, then one on "P.15" greater than 10
                        ' under logic "and", give "V12==3&&V15>10".
                        Case "CompOrdinalRef", "CompValue", "CompBitMask"
                            If Len(blockValueForCurrentParam) > 0 Then
                                blockValueForCurrentParam &= currOperator
                            End If
                            blockValueForCurrentParam &= "V" & GetVarAddr(condParamID) & currCompType
                            ' The element name is captured before ReadElementContentAsString. That
                            ' call moves the reader past the element's end, and reader.Name then
                            ' describes the next node.
                            Dim isOrdinalRef As Boolean = (reader.Name = "CompOrdinalRef")
                            s = reader.ReadElementContentAsString
                            If isOrdinalRef Then
                                blockValueForCurrentParam &= GetOrdValue(s)
                            Else
                                blockValueForCurrentParam &= s
                            End If

                        ' s1 is the conversion ID and dimParamID the full reference of the
                        ' selector variable for the items that follow. Unlike the Dimension case,
                        ' the address suffix is taken per item.
                        Case "DODependendDimensionConversion"
                            s1 = reader.GetAttribute("ID") 'ConvID
                            dimParamID = reader.GetAttribute("EnumDORef")

                        ' One row per selector ordinal. The item's DimensionRef and its min and
                        ' max parameter references apply when the selector's live value equals the
                        ' ordinal of EnumOrdinalRef. The references are stored raw; FormatParam
                        ' turns them into "V" operands.
                        Case "OrdinalDoDepDimConvItem"
                            newrow = RelationTable.NewRow
                            newrow("RelID") = s1
                            newrow("ID") = reader.GetAttribute("ID")
                            newrow("ParamID") = dimParamID
                            newrow("Address") = GetVarAddr(dimParamID)
                            newrow("EnumID") = reader.GetAttribute("EnumOrdinalRef")
                            newrow("DimID") = reader.GetAttribute("DimensionRef")
                            newrow("MinParamID") = reader.GetAttribute("MinParameterRef") 'min conv
                            newrow("MinParamID2") = reader.GetAttribute("MinParameterRef2") 'min conv
                            newrow("MaxParamID") = reader.GetAttribute("MaxParameterRef") 'max conv
                            newrow("MaxParamID2") = reader.GetAttribute("MaxParameterRef2") 'max conv
                            RelationTable.Rows.Add(newrow)

                        ' Depth - 3 makes a Section three levels below the root level 0, e.g.
                        ' depth 5 gives level 2. Index is the row's own position, the value later
                        ' stored in tree-node and control Tags.
                        Case "Section"
                            blockValueForCurrentParam = ""
                            currMenuID = reader.GetAttribute("ID")
                            newrow = MenuTreeTable.NewRow
                            newrow("MenuID") = currMenuID
                            newrow("Type") = "Menu"
                            newrow("Level") = reader.Depth - 3
                            newrow("TextID") = reader.GetAttribute("TextIDRef")
                            newrow("Number") = reader.GetAttribute("MenuNumber")
                            newrow("Index") = MenuTreeTable.Rows.Count
                            MenuTreeTable.Rows.Add(newrow)
                            'gestione supervision
                            If reader.GetAttribute("Name") = "Supervision" Then
                                ' supervisionBlock counts the Sections opened inside the
                                ' Supervision section, so only its own </Section> ends collection.
                                ' Until then every parameter's address is added to
                                ' SupervisionDOString. SupervisionMenuIndex keeps the second
                                ' segment of the section's ID.
                                supervisionBlockStart = True
                                SupervisionMenuIndex = XlatMenuIndex(reader.GetAttribute("ID"))
                                supervisionBlock = 0
                            Else
                                If supervisionBlockStart Then supervisionBlock += 1
                            End If

                        ' Applies to the row just added, and only while a parameter is open, i.e.
                        ' blockParamID is set. WriteLevel "Nobody" marks the row ReadOnly; any
                        ' other level leaves it writable.
                        Case "AccessRights"
                            If Len(blockParamID) > 0 Then
                                newrow = MenuTreeTable.Rows(MenuTreeTable.Rows.Count - 1)
                                newrow("ReadOnly") = (reader.GetAttribute("WriteLevel") = "Nobody")
                            End If

                        ' The element's text is a DepID, and its stored expression is pasted in
                        ' parentheses, so Dependency blocks must come earlier in the file. Outside
                        ' both dependency blocks the reference is ignored and its text is left for
                        ' the next Read.
                        Case "DependencyRef"
                            If inWriteDependencies Then
                                If Len(blockValueForCurrentParam) > 0 Then
                                    blockValueForCurrentParam &= currOperator
                                End If
                                blockValueForCurrentParam &= "(" & GetDependencyExpr(reader.ReadElementContentAsString) & ")"
                            ElseIf inVisibilityDependencies Then
                                If Len(blockValueForCurrentParam) > 0 Then
                                    blockValueForCurrentParam &= currOperator
                                End If
                                blockValueForCurrentParam &= "(" & GetDependencyExpr(reader.ReadElementContentAsString) & ")"
                            End If
                        ' A View row reuses the daddr and ddatatype left by the previous parameter
                        ' node, so its Address is that parameter's, and it gets no DataIndex.
                        ' Value holds LinkDTMFunction, which OnViewFunc splits at the comma.
                        Case "ViewNode"
                            ' ricerca dei MenuNode
                            isParamVisible = False
                            If isMenuEnable = False Or isFunctionParam Then Continue While
                            newrow = MenuTreeTable.NewRow

                            newrow("MenuID") = reader.GetAttribute("ID")
                            newrow("Number") = reader.GetAttribute("MenuNumber")
                            newrow("Type") = "View"
                            newrow("Level") = reader.Depth - 3
                            newrow("ParamID") = ""
                            newrow("Name") = reader.GetAttribute("Name")
                            newrow("Address") = daddr
                            newrow("DataType") = ddatatype
                            newrow("TextID") = reader.GetAttribute("TextIDRef")
                            newrow("ReadOnly") = False
                            newrow("Value") = reader.GetAttribute("LinkDTMFunction")
                            newrow("Index") = MenuTreeTable.Rows.Count
                            MenuTreeTable.Rows.Add(newrow)

                        ' GetVarInfo resolves the parameter reference to address, type, data row
                        ' position and dimension, all 0 or "" when unknown. A MinParameterRef or
                        ' MaxParameterRef replaces the literal limit. A UnitSelectionRef later
                        ' overrides the data object's dimension in FormatParam.
                        Case "NumeralParameter"
                            isParamVisible = False
                            If isMenuEnable = False Or isFunctionParam Then Continue While
                            'ricerca dei MenuNode
                            blockParamID = reader.GetAttribute("ParameterIDRef")
                            GetVarInfo(blockParamID, daddr, ddatatype, dindex, dDimID) 'addr,type,index,dimID
                            newrow = MenuTreeTable.NewRow
                            newrow("MenuID") = reader.GetAttribute("ID")
                            newrow("Number") = reader.GetAttribute("MenuNumber")
                            newrow("Type") = "Text"
                            newrow("Level") = reader.Depth - 3
                            newrow("ParamID") = blockParamID
                            newrow("Name") = reader.GetAttribute("Name")
                            newrow("Address") = daddr
                            newrow("DataType") = ddatatype
                            newrow("DataIndex") = dindex
                            newrow("DimID0") = dDimID
                            newrow("DimID1") = reader.GetAttribute("UnitSelectionRef") & ""
                            newrow("ConvID") = reader.GetAttribute("ConversionRef") & ""
                            newrow("MinValue") = reader.GetAttribute("MinValue")
                            newrow("Decimals2") = reader.GetAttribute("AdditionalDecimals")
                            newrow("DisplayAs") = reader.GetAttribute("DisplayAs")

                            s = reader.GetAttribute("MinParameterRef") & ""
                            If Len(s) > 0 Then newrow("MinValue") = s
                            newrow("MaxValue") = reader.GetAttribute("MaxValue")

                            s = reader.GetAttribute("MaxParameterRef") & ""
                            If Len(s) > 0 Then newrow("MaxValue") = s

                            newrow("TextID") = reader.GetAttribute("TextIDRef")
                            newrow("ReadOnly") = False
                            newrow("Index") = MenuTreeTable.Rows.Count
                            MenuTreeTable.Rows.Add(newrow)

                            'gestione SupervisionDOString
                            If supervisionBlockStart Then
                                ' Addresses are appended in decimal, each followed by "|", e.g.
                                ' "12|40|". UpdateSupervisionData relies on the trailing separator
                                ' to read the last one.
                                SupervisionDOString &= CStr(CUInt(daddr)) & "|" 'gestione richiesta in base all'albero
                            End If

                        ' Same as NumeralParameter, but without limits, unit selection or
                        ' conversion.
                        Case "StringParameter"
                            isParamVisible = False
                            If isMenuEnable = False Or isFunctionParam Then Continue While
                            blockParamID = reader.GetAttribute("ParameterIDRef")
                            GetVarInfo(blockParamID, daddr, ddatatype, dindex, dDimID) 'addr,type,index,dimID
                            newrow = MenuTreeTable.NewRow
                            newrow("MenuID") = reader.GetAttribute("ID")
                            newrow("Number") = reader.GetAttribute("MenuNumber")
                            newrow("Type") = "Text"
                            newrow("Level") = reader.Depth - 3
                            newrow("ParamID") = blockParamID
                            newrow("Name") = reader.GetAttribute("Name")
                            newrow("Address") = daddr
                            newrow("DataType") = ddatatype
                            newrow("DataIndex") = dindex
                            newrow("TextID") = reader.GetAttribute("TextIDRef")
                            newrow("ReadOnly") = False
                            newrow("Index") = MenuTreeTable.Rows.Count
                            MenuTreeTable.Rows.Add(newrow)

                            'gestione SupervisionDOString
                            If supervisionBlockStart Then
                                SupervisionDOString &= CStr(CUInt(daddr)) & "|" 'gestione richiesta in base all'albero
                            End If

                        ' A List row whose choices come from the EnumerationElementNode children.
                        ' objEnumElementAttributes is cleared here and stored in ListData at
                        ' </SelectionParameter>.
                        Case "SelectionParameter"
                            isParamVisible = False
                            If isMenuEnable = False Or isFunctionParam Then Continue While
                            blockParamID = reader.GetAttribute("ParameterIDRef")
                            GetVarInfo(blockParamID, daddr, ddatatype, dindex, dDimID) 'addr,type,index,dimID
                            newrow = MenuTreeTable.NewRow
                            newrow("MenuID") = reader.GetAttribute("ID")
                            newrow("Number") = reader.GetAttribute("MenuNumber")
                            newrow("Type") = "List"
                            newrow("Level") = reader.Depth - 3
                            newrow("ParamID") = blockParamID
                            newrow("Name") = reader.GetAttribute("Name")
                            newrow("Address") = daddr
                            newrow("DataType") = ddatatype
                            newrow("DataIndex") = dindex
                            newrow("TextID") = reader.GetAttribute("TextIDRef")
                            newrow("ReadOnly") = False
                            newrow("ReloadAfterChange") = reader.GetAttribute("ReloadAfterChange")
                            newrow("Index") = MenuTreeTable.Rows.Count
                            MenuTreeTable.Rows.Add(newrow)
                            objEnumElementAttributes = ""


                            'gestione SupervisionDOString
                            If supervisionBlockStart Then
                                SupervisionDOString &= CStr(CUInt(daddr)) & "|" 'gestione richiesta in base all'albero
                            End If

                        ' Unlike the parameter cases, only isMenuEnable is checked. The address is
                        ' the suffix of ParameterIDRef rather than a GetVarInfo lookup, and
                        ' DataIndex is whatever dindex the previous parameter left. readOnly_d
                        ' stays set until </Function>, and isFunctionParam is cleared so the
                        ' function's own row is added.
                        Case "Function"
                            isParamVisible = False
                            If isMenuEnable = False Then Continue While
                            readOnly_d = True
                            isFunctionParam = False
                            blockParamID = reader.GetAttribute("ParameterIDRef")
                            daddr = CType(Mid(blockParamID, InStrRev(blockParamID, ".") + 1), UInt16)
                            ddatatype = DataObjectType.T_FUNCTION
                            newrow = MenuTreeTable.NewRow
                            newrow("MenuID") = reader.GetAttribute("ID")
                            newrow("Number") = reader.GetAttribute("MenuNumber")
                            newrow("Type") = "Function"
                            newrow("Level") = reader.Depth - 3
                            newrow("ParamID") = blockParamID
                            newrow("Name") = reader.GetAttribute("Name")
                            newrow("Address") = daddr
                            newrow("DataType") = ddatatype
                            newrow("DataIndex") = dindex
                            newrow("TextID") = reader.GetAttribute("TextIDRef")
                            newrow("ReadOnly") = False
                            newrow("Index") = MenuTreeTable.Rows.Count
                            MenuTreeTable.Rows.Add(newrow)

                        Case "EnumerationElementNode"
                            isParamVisible = True
                            ' Appends "ordinal;textID;1" to the list, separated by "\", e.g.
                            ' "0;TXT_OFF;1\1;TXT_ON;1". The third field is the entry's visibility
                            ' expression: "1" unless a VisibilityDependencies block inside the
                            ' node replaces it.
                            objEnumElementAttributes &= (IIf(Len(objEnumElementAttributes) = 0, "", "\") & GetOrdValue(reader.GetAttribute("OrdinalRef")) & ";" & reader.GetAttribute("TextIDRef") & ";1")
                    End Select
                ElseIf reader.NodeType = XmlNodeType.EndElement Then
                    ' Self-closing elements produce no EndElement node with XmlTextReader, so the
                    ' resets below run only for elements written with a separate end tag.
                    s = reader.Name
                    Select Case s
                        Case "Menu"
                            isMenuEnable = False
                        Case "FunctionParameter"
                            isFunctionParam = False
                        Case "WriteDependencies"
                            If Not isFunctionParam Then
                                ' The finished expression goes to the last row added, the
                                ' parameter being read, except inside a function's parameter list.
                                newrow = MenuTreeTable.Rows(MenuTreeTable.Rows.Count - 1)
                                newrow("WriteExpr") = blockValueForCurrentParam
                            End If
                            blockValueForCurrentParam = ""
                            inWriteDependencies = False
                        Case "VisibilityDependencies"
                            ' Inside an enumeration entry, the trailing "1" is cut and the
                            ' expression appended, turning "1;TXT_ON;1" into "1;TXT_ON;(V12==3)".
                            ' Continue While skips the resets below; the buffer is cleared again
                            ' at the next block start.
                            If isParamVisible = True Then
                                objEnumElementAttributes = Left(objEnumElementAttributes, objEnumElementAttributes.Length - 1)
                                objEnumElementAttributes &= blockValueForCurrentParam
                                Continue While
                            Else
                                If isFunctionParam = False Then
                                    newrow = MenuTreeTable.Rows(MenuTreeTable.Rows.Count - 1)
                                    newrow("VisExpr") = blockValueForCurrentParam
                                End If
                            End If
                            blockValueForCurrentParam = ""
                            inVisibilityDependencies = False
                        Case "Dependency"
                            ' Empty expressions are not stored, so GetDependencyExpr returns ""
                            ' for them.
                            If Len(blockValueForCurrentParam) = 0 Then Continue While
                            newrow = DependenciesTable.NewRow
                            newrow("DepID") = s1 'dependid
                            newrow("Expr") = blockValueForCurrentParam
                            DependenciesTable.Rows.Add(newrow)
                            blockValueForCurrentParam = ""
                        Case "NumeralParameter", "StringParameter", "ViewNode"
                            blockParamID = ""
                            objEnumElementAttributes = ""
                            isParamVisible = False
                        Case "SelectionParameter"
                            ' ListData is stored only while readOnly_d is False, i.e. no
                            ' FunctionParameter or Function block is still open.
                            If Not readOnly_d Then
                                MenuTreeTable.Rows(MenuTreeTable.Rows.Count - 1).Item("ListData") = objEnumElementAttributes
                            End If
                            blockParamID = ""
                            objEnumElementAttributes = ""
                            isParamVisible = False
                        Case "Function"
                            If isMenuEnable Then
                                readOnly_d = False
                                isFunctionParam = False
                                blockParamID = ""
                                isParamVisible = False
                            End If
                        Case "Dimension"
                            dimParamID = ""
                        Case "Section"
                            currMenuID = ""
                            blockValueForCurrentParam = ""
                            ' Closing the Supervision section itself, with its nested count back
                            ' at 0, stops address collection; closing a nested section only lowers
                            ' the count.
                            If supervisionBlockStart Then
                                If supervisionBlock = 0 Then
                                    supervisionBlockStart = False
                                Else
                                    supervisionBlock = supervisionBlock - 1
                                End If
                            End If
                        Case "EnumerationElementNode"
                            isParamVisible = False
                    End Select
                End If
            End While
            reader.Close()
        Catch ex As Exception
            If reader IsNot Nothing Then reader.Close()
            ' The message is shown, and the tables keep whatever rows were added before the
            ' exception.
            ErrorBox2("Unexpected Exception", ex.Message)
        End Try
        Return DataObjectTable.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Reopens the file found by ReadDeviceDefinitionFile and reloads only the texts of the current
    ''' LanguageID, stopping at &lt;/Texts&gt;; other tables are untouched. The return value tests
    ''' LanguageTable, which this routine does not fill, so it reflects the last full read.
    ''' </summary>
    Public Function ReadDeviceDefinitionTexts() As Boolean
        Dim newrow As DataRow
        Dim langID As String = ""
        Dim textID As String = ""
        Dim readingTexts As Boolean = False

        If Not System.IO.File.Exists(IniVar.mIniVar.XmlFileName) Then Return False
        InitTable(TextTable, "LangID;ID;Text;HelpText")

        langID = ""
        textID = ""
        readingTexts = False

        Using reader As XmlTextReader = New XmlTextReader(IniVar.mIniVar.XmlFileName)
            reader.XmlResolver = Nothing
            While reader.Read
                If reader.NodeType = XmlNodeType.Element Then
                    Select Case reader.Name
                        Case "Texts"
                            readingTexts = True
                        Case "Text"
                            textID = reader.GetAttribute("TextId")
                        Case "LanguageText"
                            If readingTexts Then
                                langID = XlatLang(reader.GetAttribute("LanguageIDRef"))
                                If langID = IniVar.mIniVar.LanguageID Then
                                    newrow = TextTable.NewRow
                                    newrow("LangID") = langID
                                    newrow("ID") = textID
                                    newrow("Text") = reader.GetAttribute("Text")
                                    newrow("HelpText") = reader.GetAttribute("HelpText")
                                    TextTable.Rows.Add(newrow)
                                End If
                            End If
                    End Select
                ElseIf reader.NodeType = XmlNodeType.EndElement Then
                    Select Case reader.Name
                        Case "Texts" : Exit While
                    End Select
                End If
            End While
        End Using
        Return LanguageTable.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Builds the tree from Menu rows only, in table order. A number with no "-" is a first-level
    ''' menu; otherwise the parent is the number with its last "-" part removed, e.g. "2-1-3" goes
    ''' under "2-1". Node keys are the menu numbers and Tags the row positions.
    ''' </summary>
    Public Sub BuildMenuTree()
        Dim tv As TreeView = Form1.TreeView1
        Dim nd As TreeNode, msg As String, parentNd As String, prevParent As String
        Dim prevTop As String = ""
        Dim nds() As TreeNode
        Dim n As Integer
        Dim parentTn As TreeNode = Nothing, topTn As TreeNode

        tv.Nodes.Clear()
        topTn = tv.Nodes.Add("Device Menu - " & IniVar.mIniVar.DeviceName & " " & IniVar.mIniVar.PackageVersion)

        For Each Row As Object In MenuTreeTable.Rows
            If Row("Type") <> "Menu" Then Continue For

            parentNd = Row("Number") & ""
            msg = parentNd & "  " & XlatText(Row("TextID"))

            'Calcolo posizione nell'albero
            n = InStrRev(parentNd, "-")

            nd = Nothing
            If n = 0 Then 'menu di primo livello
                nd = topTn.Nodes.Add(parentNd, msg)
            Else
                ' The parent found last is cached in parentTn while consecutive rows share it. If
                ' the parent key is found zero or several times, parentTn is Nothing, so the row
                ' and everything numbered under it are not shown.
                prevParent = Left(parentNd, n - 1)
                'sotto menu
                If prevParent <> prevTop Then
                    nds = tv.Nodes.Find(prevParent, True)
                    If nds.Length = 1 Then
                        parentTn = nds(0)
                    Else
                        parentTn = Nothing
                    End If
                    prevTop = prevParent
                End If
                If parentTn IsNot Nothing Then nd = parentTn.Nodes.Add(parentNd, msg)
            End If

            If nd IsNot Nothing Then
                nd.Tag = Row("Index")
                ' Menu rows normally have no Address, so this tooltip appears only when one was
                ' set.
                If Not IsDBNull(Row("Address")) Then nd.ToolTipText = "0x" & Hex(Row("Address"))
            End If
        Next
        ' Selects the first first-level menu, which requires at least one Menu row.
        tv.Nodes.Item(0).Expand()
        tv.SelectedNode = tv.Nodes.Item(0).Nodes.Item(0)

        UpdateMenuTreeVisibility()
    End Sub

    Private Sub UpdateTextsRecursive(SubTree As TreeNode)
        Dim row As DataRow

        If SubTree.Tag IsNot Nothing Then
            row = MenuTreeTable.Rows(SubTree.Tag)
            ' Every node except the root is relabelled from its row in the current language.
            SubTree.Text = row("Number") & "  " & XlatText(row("TextID"))
        End If
        For Each nd As TreeNode In SubTree.Nodes
            UpdateTextsRecursive(nd)
        Next
    End Sub

    ''' <summary>
    ''' Reloads the texts for the current LanguageID before relabelling the tree and rebuilding the
    ''' panel, which reads its labels through XlatText.
    ''' </summary>
    Public Sub UpdateMenuTreeTexts()
        Dim tv As TreeView = Form1.TreeView1

        ReadDeviceDefinitionTexts()

        If tv.Nodes.Count > 0 Then
            UpdateTextsRecursive(tv.Nodes.Item(0))
            RedrawEditablePanel()
        End If
    End Sub

    Public Sub RedrawEditablePanel()
        Dim i As Integer

        i = mMenuIndex0
        ' Setting mMenuIndex0 to -1 defeats CreateEditablePanel's same-menu check, so the current
        ' menu is rebuilt.
        mMenuIndex0 = -1
        CreateEditablePanel(i)
        ' AutoScrollPosition reads back negative offsets but is set with positive ones, hence the
        ' sign flip. mCurrPos is a Point structure, so this block runs on every redraw, and after
        ' being set to Nothing it is (0,0). A redraw without a fresh SetCurrentScrollPosition
        ' therefore scrolls to the top.
        If Not IsNothing(mCurrPos) Then
            If mCurrPos.Y < 0 Then mCurrPos.Y = -mCurrPos.Y
            Form1.TabPage3.AutoScrollPosition = mCurrPos
            mCurrPos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' mYPos is the running top of the next control row while a panel is built, and mMenuIndex0 the
    ''' menu row last drawn. mEditCtrl is the control showing an edit color until the timer clears
    ''' it; mEditCtrl2 is the text box whose Validating is active.
    ''' </summary>
    Private mCurrPos As Point
    Private mYPos As Integer
    Private mMenuIndex As Integer
    Private mMenuIndex0 As Integer = 0
    Private mEditCtrl As Control
    Private mEditCtrl2 As Control
    Private mOverCombo As TextBox
    Private mFocusCtrl As Control

    ''' <summary>
    ''' Horizontal layout from each row's indent ix = 20 * Level: label at ix, edit box at ix + 300,
    ''' unit label at ix + 555. For example, level 2 puts the edit box at 340. Menu headers advance
    ''' mYPos by 40, parameter rows by 30.
    ''' </summary>
    Private Const indentOffset As Integer = 20
    Private Const paramLabelWidth As Integer = 280
    Private Const paramEditBoxOffset As Integer = 20 'Should be enough for a 20x20 green button
    Private Const paramEditBoxWidth As Integer = 235
    Private Const paramUnitLabelOffset As Integer = 20
    Private Const paramUnitLabelWidth As Integer = 50
    Private Const menuToParamYOffset As Integer = 40
    Private Const paramToParamYOffset As Integer = 30

    ''' <summary>
    ''' Draws the Menu row at Index and every following row until one at its level or higher, i.e.
    ''' its whole subtree in table order. ss holds one show flag per level. An invisible submenu at
    ''' level j clears the flags deeper than j so its contents are skipped, and the next visible
    ''' submenu at level j sets them again. Levels beyond 15 do not fit the array.
    ''' </summary>
    Public Sub CreateEditablePanel(Index As Integer)
        Dim Row As DataRow = MenuTreeTable.Rows(Index)
        Dim ctrlIndex As Integer = -1

        ' Non-menu rows and the menu already shown are ignored.
        If Not (Row("Type") = "Menu" AndAlso mMenuIndex0 <> Index) Then Return

        Form1.Cursor = Cursors.WaitCursor

        Dim page As TabPage = Form1.TabPage3
        page.Controls.Clear()

        ' An invisible menu leaves the page empty but is still recorded in mMenuIndex0.
        If IsMenuVisible(Row) Then
            mYPos = paramToParamYOffset

            NewMenuBox(Row)

            Dim i As Integer = Row!Level
            Dim j, k, n As Integer
            Dim Row0 As DataRow

            ' j first holds the row count, which fixes the For bound when the loop starts; inside
            ' the loop it is reused for each row's level.
            j = MenuTreeTable.Rows.Count
            Dim ss(15) As Boolean
            For k = 0 To 15
                ss(k) = True
            Next

            For n = Index + 1 To j - 1
                Row0 = MenuTreeTable.Rows(n)

                j = Row0!Level
                If j <= i Then Exit For 'fine menú
                If IsMenuVisible(Row0) Then
                    ' Example under a level-1 menu: an invisible level-2 submenu clears ss(3) to
                    ' ss(15), so its level-3 parameters are skipped. The next level-2 parameter is
                    ' still drawn because ss(2) is True.
                    If ss(j) Then
                        Select Case Row0!Type
                            Case "Menu"
                                NewMenuBox(Row0)
                                For k = j To 15
                                    ss(k) = True
                                Next
                            Case "Text" : NewTextParam(Row0)
                            Case "List" : NewListParam(Row0)
                            Case "Function" : NewFunctionBox(Row0)
                            Case "View" : NewViewBox(Row0)
                        End Select
                    End If
                Else
                    If Row0("Type") = "Menu" Then
                        For k = j + 1 To 15
                            ss(k) = False
                        Next
                    End If
                End If
            Next

            ' Clear also removed the overlay box, so NewGreenEditBox adds the one cached instance
            ' back after a blank bottom label.
            mYPos += paramToParamYOffset
            NewLabelBox()
            NewGreenEditBox()

            mMenuIndex = Index
        End If

        page.Refresh()
        mMenuIndex0 = Index

        Form1.Cursor = Cursors.Default

        If ctrlIndex <> -1 Then
            mFocusCtrl = Form1.TabPage3.Controls("EBox" & ctrlIndex)
            IDT_SETFOCUS = 1
        End If
    End Sub

    ''' <summary>
    ''' One read-only TextBox is created and then reused across panels. OnSelectedIndexChanged moves
    ''' it over a combo to show the write result in green or red.
    ''' </summary>
    Private Sub NewGreenEditBox()
        If mOverCombo Is Nothing Then
            mOverCombo = New TextBox
            With mOverCombo
                .Name = "OverBox"
                .Size = New Size(150, 20)
                .Location = New Point(0, 0)
                .BackColor = Color.Lime
                .ReadOnly = True
                .Visible = False
            End With
        End If
        Form1.TabPage3.Controls.Add(mOverCombo)
    End Sub

    ''' <summary>
    ''' Header label for a menu. The bold font is created once and kept in the Static for later
    ''' panels.
    ''' </summary>
    Private Sub NewMenuBox(c As DataRow)
        Dim tb As Label = New Label()
        Dim index As Integer = c("Index")
        Dim ix As Integer = indentOffset * c("Level")
        Static mbFont As Font

        If mbFont Is Nothing Then mbFont = New Font("Tahoma", 9, FontStyle.Bold)
        With tb
            .Name = "MBox" & index
            .Size = New Size(625, paramToParamYOffset)
            .Location = New Point(0 + ix, mYPos)
            .TextAlign = ContentAlignment.MiddleLeft
            .Text = c("Number") & "  " & XlatText(c("TextID"))
            .BackColor = System.Drawing.Color.FromArgb(25, 89, 166)
            .ForeColor = Color.White
            .Font = mbFont
            .Tag = index
        End With
        Form1.TabPage3.Controls.Add(tb)
        mYPos += menuToParamYOffset
    End Sub

    ''' <summary>
    ''' Places the label at the current mYPos without advancing it; callers move mYPos after the
    ''' whole row.
    ''' </summary>
    Private Function NewLabelBox(Name As String, i As Integer, x As Integer, dx As Integer, t As String, a As ContentAlignment) As Label
        Dim tb As Label = New Label

        With tb
            .Name = Name & i
            .Size = New Size(dx, 20)
            .Location = New Point(x, mYPos)
            .TextAlign = a
            .Text = t
            .Tag = i
        End With
        Form1.TabPage3.Controls.Add(tb)
        Return tb
    End Function

    Private Sub NewLabelBox()
        NewLabelBox("VBox", 999, 0, paramUnitLabelWidth, "", ContentAlignment.MiddleRight)
    End Sub

    ''' <summary>
    ''' The control is always named "EBox" &amp; i whatever Name is passed, and that is the name
    ''' UpdateTextParam searches for. TabIndex follows the row position, so Tab moves through
    ''' parameters in menu order. The key and validation handlers are attached only to editable
    ''' boxes.
    ''' </summary>
    Private Function NewEditBox(Name As String, i As Integer, x As Integer, dx As Integer, t As String, ro As Boolean, t2 As String) As TextBox
        Dim tb As TextBox = New TextBox

        With tb
            .Name = "EBox" & i
            .Size = New Size(dx, 20)
            .Location = New Point(x, mYPos)
            .Text = t
            .Tag = i
            .Enabled = Not ro
            .TabIndex = i
        End With

        Form1.TabPage3.Controls.Add(tb)

        If ro = False Then
            AddHandler tb.KeyPress, AddressOf OnKeyPress
            AddHandler tb.Validating, AddressOf OnValidating
        End If

        Form1.ToolTip1.SetToolTip(tb, t2)
        Return tb
    End Function

    ''' <summary>
    ''' Named "EBox" &amp; i like the edit boxes. The caption picks the handler: "View" goes to
    ''' OnViewFunc, any other caption to OnExecFunc. The 28-pixel height and 4-pixel raise line the
    ''' button up with the 20-pixel labels.
    ''' </summary>
    Private Sub NewButtonBox(Name As String, i As Integer, x As Integer, dx As Integer, t As String, ro As Boolean)
        Dim tb As Button = New Button

        With tb
            .Name = "BBox" & i
            .Size = New Size(dx, 28)
            .Location = New Point(x, mYPos - 4)
            .BackColor = SystemColors.ButtonFace
            .ForeColor = SystemColors.WindowText
            .Text = t
            .Tag = i
            .TabIndex = i
            .Enabled = Not ro
        End With

        Form1.TabPage3.Controls.Add(tb)
        If t = "View" Then
            AddHandler tb.Click, AddressOf OnViewFunc
        Else
            AddHandler tb.Click, AddressOf OnExecFunc
        End If
    End Sub

    ''' <summary>
    ''' Disabled when the row is ReadOnly or its WriteExpr evaluates to 0 at draw time. That state
    ''' is fixed until the panel is redrawn.
    ''' </summary>
    Private Sub NewFunctionBox(c As DataRow)
        Dim index As Integer = c("Index")
        Dim ix As Integer = indentOffset * c("Level")
        Dim readOnly_f As Boolean = False
        Dim s As String = ""

        readOnly_f = c("ReadOnly")
        If Not readOnly_f Then
            s = c("WriteExpr") & ""
            If Len(s) > 0 Then
                If ZALVOVIA_EvalExpr(s) = 0 Then readOnly_f = True
            End If
        End If
        NewLabelBox("LBox", index, ix, paramLabelWidth, c("Number") & " " & XlatText(c("TextID")), ContentAlignment.MiddleLeft)
        NewButtonBox("EBox", index, ix + paramLabelWidth + paramEditBoxOffset, paramEditBoxWidth, "Execute", readOnly_f)
        mYPos += paramToParamYOffset
    End Sub

    Private Sub NewViewBox(c As DataRow)
        Dim index As Integer = c("Index")
        Dim ix As Integer = indentOffset * c("Level")
        Dim readOnly_f As Boolean = False
        Dim s As String = ""

        readOnly_f = c("ReadOnly")
        If Not readOnly_f Then
            s = c("WriteExpr") & ""
            If Len(s) > 0 Then
                If ZALVOVIA_EvalExpr(s) = 0 Then readOnly_f = True
            End If
        End If
        NewLabelBox("LBox", index, ix, paramLabelWidth, c("Number") & " " & XlatText(c("TextID")), ContentAlignment.MiddleLeft)
        NewButtonBox("EBox", index, ix + paramLabelWidth + paramEditBoxOffset, paramEditBoxWidth, "View", readOnly_f)
        mYPos += paramToParamYOffset
    End Sub

    ''' <summary>
    ''' FormatParam runs first because it fills LabelText, EditText, UmText and the limit columns
    ''' read by the label, the box and IsValidEntry. A current value already outside its limits is
    ''' flagged on the box right away.
    ''' </summary>
    Private Sub NewTextParam(c As DataRow)
        Dim index As Integer = c("Index")
        Dim ix As Integer = indentOffset * c("Level")
        Dim ro As Boolean = False
        Dim s As String = "", tb As TextBox, tt As String = ""

        FormatParam(c)
        ro = c("ReadOnly")

        If Not ro Then
            s = c("WriteExpr") & ""
            If Len(s) > 0 Then
                If ZALVOVIA_EvalExpr(s) = 0 Then ro = True
            End If
        End If
        NewLabelBox("LBox", index, ix, paramLabelWidth, c("LabelText") & "", ContentAlignment.MiddleLeft)
        tb = NewEditBox("EBox", index, ix + paramLabelWidth + paramEditBoxOffset, paramEditBoxWidth, c("EditText") & "", ro, XlatHelpText(c("TextID")))
        If IsValidEntry(c, c("EditText"), tt) = False Then
            Form1.ErrorProvider1.SetError(tb, tt)
        End If
        If Not IsDBNull(c("UmText")) Then
            NewLabelBox("UBox", index, ix + paramLabelWidth + paramEditBoxOffset + paramEditBoxWidth + paramUnitLabelOffset, paramUnitLabelWidth, c("UmText") & "", ContentAlignment.MiddleLeft)
        End If
        mYPos += paramToParamYOffset
    End Sub

    ''' <summary>
    ''' Refreshes only the text of an existing box, after FormatParam re-reads the value. If the box
    ''' is not on the page, the row is still reformatted but nothing is shown.
    ''' </summary>
    Private Sub UpdateTextParam(ByRef tp As TabPage, c As DataRow)
        Dim ctrl As Control()
        FormatParam(c)
        ctrl = tp.Controls.Find("EBox" & c("Index"), True)
        If ctrl.Length = 1 Then
            ctrl(0).Text = c("EditText") & ""
        End If

    End Sub

    ''' <summary>
    ''' Only entries whose visibility expression (the third ListData field) evaluates nonzero are
    ''' added, so the selected index counts visible entries only. Value from FormatParam is the raw
    ''' ordinal, matched against the first field. No match leaves the combo without a selection
    ''' (-1).
    ''' </summary>
    Private Sub NewListParam(c As DataRow)
        Dim index As Integer = c("Index")
        Dim ctrl As MyComboBox
        Dim ix As Integer = indentOffset * c("Level")
        Dim ro As Boolean = False
        Dim s As String = ""

        FormatParam(c)
        NewLabelBox("LBox", index, ix, paramLabelWidth, c("LabelText") & "", ContentAlignment.MiddleLeft)
        ro = c("ReadOnly")
        If Not ro Then
            s = c("WriteExpr") & ""
            If Len(s) > 0 Then
                If ZALVOVIA_EvalExpr(s) = 0 Then ro = True
            End If
        End If
        ctrl = New MyComboBox()
        ctrl.Name = "EBox" & index
        ctrl.Size = New Size(paramEditBoxWidth, 20)
        ctrl.Location = New Point(ix + paramLabelWidth + paramEditBoxOffset, mYPos)
        ctrl.DropDownStyle = ComboBoxStyle.DropDownList
        ctrl.Enabled = Not ro
        ctrl.Tag = index
        ctrl.TabIndex = index
        Form1.ToolTip1.SetToolTip(ctrl, XlatHelpText(c("TextID")))

        ' Split stops at 64 pieces, so beyond 64 entries the last piece keeps the remaining
        ' entries joined with "\".
        Dim ecList() As String = Split(c("ListData"), "\", 64) 'ecData, ord, txt, vis
        Dim s1() As String
        Dim i As Integer = 0
        Dim ii As Integer = -1
        Dim v As String = c("Value")

        For Each s In ecList
            s1 = Split(s, ";")
            If ZALVOVIA_EvalExpr(s1(2)) Then
                ctrl.Items.Add(XlatText(s1(1)))
                If s1(0) = v Then ii = i
                i += 1
            End If
        Next
        ctrl.SelectedIndex = ii
        Form1.TabPage3.Controls.Add(ctrl)
        ' The handler is attached after SelectedIndex is set, so filling the combo does not
        ' trigger a write.
        AddHandler ctrl.SelectedIndexChanged, AddressOf OnSelectedIndexChanged

        If Not IsDBNull(c("UmText")) Then
            NewLabelBox("UBox", index, ix + paramLabelWidth + paramEditBoxOffset + paramEditBoxWidth + paramUnitLabelOffset, paramUnitLabelWidth, c("UmText") & "", ContentAlignment.MiddleLeft)
        End If
        mYPos += paramToParamYOffset
    End Sub

    ''' <summary>
    ''' An empty VisExpr means visible; otherwise any nonzero result of ZALVOVIA_EvalExpr counts as
    ''' visible.
    ''' </summary>
    Public Function IsMenuVisible(c As DataRow) As Boolean
        Dim v As Object = c("VisExpr") & ""
        Dim visible As Boolean = True

        If Len(v) > 0 Then
            visible = ZALVOVIA_EvalExpr(v)
        End If
        Return visible
    End Function

    ''' <summary>
    ''' Reads the parameter's live value and fills the row's display and limit columns. The raw text
    ''' is formatted with extra decimals or as binary or hex. Limits come from the data object
    ''' unless the menu row overrides them. An active conversion can pick the dimension and the span
    ''' limits, and a matching unit turns the value into display units. The stored Offset, Factor
    ''' and Decimals are what IsValidEntry and OnKeyPress use to convert back.
    ''' </summary>
    Public Function FormatParam(Param As DataRow) As Boolean
        'se List, il valore è un ordinale ENUM
        Dim valueType As UInt16 = 0
        Dim text0 As String, v0 As String, v1 As String, ItemIndex As UInt16
        Dim row1 As DataRow
        Dim offset As Double = 0
        Dim rv As Double = 1
        Dim DecimalsPW As Integer = 0 'Parameter Web decimals
        Dim DecimalsTM As Integer = 0 '"Total Management" decimals
        Dim decimals2 As Integer = 0
        Dim minConvParamID As String = ""
        Dim maxConvParamID As String = ""

        Dim addrPV As UInt16 = Param("Address")
        ItemIndex = Param("DataIndex")
        Dim widthPV As UInt16

        text0 = Space(256)
        ' ZALVOVIA_GetVarValue also returns the value's type code, in valueType.
        ZALVOVIA_GetVarValue(addrPV, valueType, text0)
        v0 = Trim0(text0)
        v1 = v0

        ' DataIndex is the data object's row position found while parsing, so only rows that have
        ' it can be formatted.
        row1 = DataObjectTable.Rows(ItemIndex)

        ' Without a matching unit, float values are shown with only the row's AdditionalDecimals.
        If valueType = DataObjectType.T_FLOAT32 Or valueType = DataObjectType.T_FLOAT64 Then
            If Not IsDBNull(Param("Decimals2")) Then DecimalsPW += Param("Decimals2")
            v1 = FormatDoubleS(ConvertToDouble(v1), DecimalsPW)
        End If

        If IsIntegerType(valueType) Then
            If Not IsDBNull(Param("DisplayAs")) Then
                ' TypeSizeArray gives the width in bytes, e.g. 2 for UInt16, which is passed to
                ' FormatInt with the base.
                widthPV = TypeSizeArray(valueType)
                Select Case Param![DisplayAs]
                    Case "Binary" : v1 = FormatInt(v1, widthPV, 2)
                    Case "Hexadecimal" : v1 = FormatInt(v1, widthPV, 16)
                End Select
            End If
        End If

        Param("LabelText") = Param("Number") & "  " & XlatText(Param("TextID"))
        Param("EditText") = v1

        ' The data object's limits are the defaults. The menu row's MinValue and MaxValue, which
        ' may be parameter references, replace them when set.
        Dim MinVal As String = row1!MinValue & ""
        Dim MaxVal As String = row1!MaxValue & ""
        Dim MaxLength As String = row1!MaxLength & ""

        ' A unit selection on the menu row takes precedence over the data object's own dimension.
        Dim dimID As String = Param!DimID1 & ""
        If Len(dimID) = 0 Then dimID = Param!DimID0 & ""
        Dim convID As String = Param!ConvID & ""
        Dim s As String

        s = Param!MinValue & ""
        If Len(s) > 0 Then MinVal = s

        s = Param!MaxValue & ""
        If Len(s) > 0 Then MaxVal = s

        ' Relation rows of one conversion are contiguous in file order. The selector variable is
        ' read once, at the group's first row, and the row whose ordinal equals its live value
        ' gives the dimension and span-limit references, the "2" references winning when present.
        ' A failed or non-enum read counts as ordinal 0, and with no match the loop stops at the
        ' group's end. For example, selector value 2 with rows for ordinals 1 and 2 picks the
        ' second row.
        If Len(convID) > 0 Then
            Dim mtched As Boolean
            Dim i As Integer = 0
            Dim valtype As UInt16 = 0
            Dim enumVal As UInt16 = 0
            Dim enumID As UInt16 = 0
            For Each rowR As DataRow In RelationTable.Rows
                If rowR("RelID") = convID Then
                    If i = 0 Then
                        Dim AddrA As UInt16 = rowR("Address")
                        Dim strv As String = Space(256)
                        enumVal = 0
                        If (ZALVOVIA_GetVarValue(AddrA, valtype, strv) = 1) Then
                            If valtype = DataObjectType.T_ENUM Then
                                enumVal = CUShort(Trim0(strv))
                            End If
                        End If
                    End If
                    enumID = GetOrdValue(rowR("EnumID"))
                    mtched = (enumID = enumVal)
                    If mtched Then
                        dimID = rowR("DimID") & ""

                        If Not IsDBNull(rowR("MinParamID")) Then
                            minConvParamID = rowR("MinParamID")
                        End If
                        If Not IsDBNull(rowR("MinParamID2")) Then
                            minConvParamID = rowR("MinParamID2") 'PC
                        End If
                        If Not IsDBNull(rowR("MaxParamID")) Then
                            maxConvParamID = rowR("MaxParamID")
                        End If
                        If Not IsDBNull(rowR("MaxParamID2")) Then
                            maxConvParamID = rowR("MaxParamID2") 'PC
                        End If

                        Exit For
                    End If
                    i += 1
                ElseIf i > 0 Then
                    Exit For
                End If
            Next
        End If


        ' Non-numeric limits are parameter references and become "V<address>", e.g. "P.DO.77"
        ' becomes "V77", so ConvertToDoubleEx reads them live at check time.
        If Len(MinVal) > 0 Then
            If (IsNumericString(MinVal) = 0) Then MinVal = "V" & GetVarAddr(MinVal)
        End If

        If (Len(MaxVal) > 0) Then
            If IsNumericString(MaxVal) = 0 Then MaxVal = "V" & GetVarAddr(MaxVal)
        End If

        ' The conversion's limits are parameter references too, or numbers.
        If Len(minConvParamID) > 0 AndAlso IsNumericString(minConvParamID) = 0 Then minConvParamID = "V" & GetVarAddr(minConvParamID)
        If Len(maxConvParamID) > 0 AndAlso IsNumericString(maxConvParamID) = 0 Then maxConvParamID = "V" & GetVarAddr(maxConvParamID)

        'Check special ConversionID & UnitSelect
        If Len(dimID) > 0 Then
            Dim match, matched As Boolean, s2 As String
            Dim i As Integer = 0
            Dim valli As UInt16 = 0
            Dim ordinal As UInt16 = 0
            Dim valt As UInt16

            matched = False
            For Each row2 As DataRow In DimensionTable.Rows
                s2 = row2("ParamID") & ""
                match = Len(s2) = 0 Or s2 = "0"
                If row2("ID") = dimID Then
                    valli = 0
                    ordinal = 0
                    matched = True
                ElseIf row2("DimID") = dimID AndAlso match Then
                    valli = 0
                    ordinal = 0
                    matched = True
                ElseIf row2("DimID") = dimID AndAlso Not match Then
                    ' ParamID holds the selector's address suffix, so it converts to the address
                    ' directly.
                    Dim Addrli As UInt16 = s2
                    Dim strli As String = Space(256)
                    valli = 0
                    If (ZALVOVIA_GetVarValue(Addrli, valt, strli) = 1) Then
                        If valt = DataObjectType.T_ENUM Then
                            valli = CUShort(Trim0(strli))
                        End If
                    End If
                    ordinal = row2("Ordinal")
                    matched = (valli = ordinal)
                    i += 1
                End If

                If matched Then
                    Dim d, min, max As Double, ds As String
                    If Not IsDBNull(row2("Offset")) Then
                        ds = row2("Offset")
                        offset = ConvertToDouble(ds)
                    End If
                    If Not IsDBNull(row2("Factor")) Then
                        ds = row2("Factor")
                        rv = ConvertToDouble(ds)
                    End If
                    ' Worked case: a unit with Factor 1.8 and Offset 32 turns a raw 20 into 20 *
                    ' 1.8 + 32 = 68.
                    d = ConvertToDouble(v0)

                    ' With a conversion, the raw value is a percentage of the span between the two
                    ' limit parameters; it is mapped first and then scaled. Raw 50 with limits 0
                    ' and 200 gives 100 before Factor and Offset apply.
                    If Len(convID) > 0 Then
                        If Len(minConvParamID) > 0 Then min = ConvertToDoubleEx(minConvParamID)
                        If Len(maxConvParamID) > 0 Then max = ConvertToDoubleEx(maxConvParamID)

                        d = d * (max - min) / 100 + min
                    End If
                    d = d * rv + offset
                    ' Unit decimals apply only to float values. decimals2 keeps the unit's
                    ' decimals alone; IsValidEntry adds AdditionalDecimals to it again.
                    DecimalsTM = 0
                    If valueType = DataObjectType.T_FLOAT32 Or valueType = DataObjectType.T_FLOAT64 Then
                        If Not IsDBNull(row2("Decimals")) Then
                            DecimalsTM = row2("Decimals")
                        End If
                        decimals2 = DecimalsTM
                        If Not IsDBNull(Param("Decimals2")) Then
                            DecimalsTM += Param("Decimals2") 'Param Web
                        End If
                    End If
                    ' EditText and UmText are replaced only on a match. Otherwise EditText keeps
                    ' the formatted raw value and UmText keeps its previous content.
                    s = FormatDoubleS(d, DecimalsTM)

                    Param("EditText") = s
                    Param("UmText") = XlatText(row2("TextID"))

                    Exit For
                End If

                If Not (row2("DimID") = dimID) AndAlso i > 0 Then
                    Exit For
                End If
            Next
        End If

        ' Without a unit, Offset stays 0 and Factor 1, so the back conversion in OnKeyPress leaves
        ' the typed value unchanged. Value gets the formatted raw text, not the converted one;
        ' NewListParam and OnSelectedIndexChanged compare it with ordinals.
        Param("MaxL") = MaxLength
        Param("MinV") = MinVal
        Param("MaxV") = MaxVal
        Param("Value") = v1
        Param("Offset") = offset
        Param("Factor") = rv
        Param("Decimals") = decimals2

        Param("MinVConv") = minConvParamID
        Param("MaxVConv") = maxConvParamID

        Return True
    End Function

    ''' <summary>
    ''' Value holds "name, target" from LinkDTMFunction, and only the target "app" is handled.
    ''' Supervision is suspended around the action and restarted after it.
    ''' </summary>
    Private Sub OnViewFunc(sender As Object, e As EventArgs)
        Dim btn As Button = CType(sender, Button)
        Dim Row As DataRow
        Dim s1 As String = ""
        Dim s2 As String = ""

        Row = MenuTreeTable.Rows(btn.Tag)

        SuspendSupervisionData()

        IniVar.SplitLine(Row!Value & "", s1, s2, ","c)
        s1 = Trim(s1)
        s2 = Trim(s2)
        If LCase(s2) = "app" Then
            Select Case s1
                Case "showTime"
                    Form1.TabControl1.SelectedIndex = eIdxTimeDateTab
                Case "showDate"
                    Form1.TabControl1.SelectedIndex = eIdxTimeDateTab
                Case "showDIN"
                    ErrorBox("DIN: Not yet implemented")
                Case "showDOUT"
                    ErrorBox("DOUT: Not yet implemented")
            End Select
        End If
        StartSupervisionData()
    End Sub

    ''' <summary>
    ''' The function dialog opens for the row's address only when IniVar reports IsAlive. Afterwards
    ''' the tree colors and the panel are refreshed, since the function may change values the
    ''' expressions read. Supervision is restarted in both cases.
    ''' </summary>
    Private Sub OnExecFunc(sender As Object, e As EventArgs)
        Dim btn As Button = CType(sender, Button)
        Dim addr As UInt16

        SuspendSupervisionData()
        If IniVar.mIniVar.IsAlive Then
            addr = MenuTreeTable.Rows(btn.Tag)!Address
            Dim mFunctionDialog As New FunctionDialog
            mFunctionDialog.FunctionAddr = addr
            mFunctionDialog.ShowDialog()
            'rileggi stato VarList
            UpdateMenuTreeVisibility()
            RedrawEditablePanel()
        Else
            AutoCloseDialog.MsgBoxEx("No communication", MsgBoxStyle.Critical, "Execute Function", 3)
        End If
        StartSupervisionData()
    End Sub

    ''' <summary>
    ''' The first key marks the box yellow and records it in mEditCtrl and mEditCtrl2. Escape
    ''' restores the last formatted text; Enter checks, converts and writes the value. Other keys
    ''' only clear the error mark.
    ''' </summary>
    Private Sub OnKeyPress(sender As Object, e As KeyPressEventArgs)
        Dim edit As TextBox = CType(sender, TextBox)
        Dim Row As DataRow
        Dim writeOk As Boolean = False
        Dim rv As Integer = 0

        If mEditCtrl Is Nothing Then

            mEditCtrl = edit
            mEditCtrl2 = edit
            edit.BackColor = Color.Yellow
        End If

        Form1.ErrorProvider1.SetError(edit, "")

        If e.KeyChar = ChrW(Keys.Escape) Then 'è un escape
            Row = MenuTreeTable.Rows(edit.Tag)
            edit.Text = Row!EditText
            edit.BackColor = SystemColors.Window
            mEditCtrl = Nothing
            Return
        End If

        If e.KeyChar = ChrW(Keys.Enter) Then ' il valore è stato inserito solo con l'invio
            Dim s As String = "", v As Double, v0 As Double, v1 As Double, v2 As Double, ix As UInt16, ptype As UInt16
            Dim rExpr As String, vExpr As String

            Row = MenuTreeTable.Rows(edit.Tag)
            ix = Row("Address")
            rExpr = Row("WriteExpr") & ""
            vExpr = Row("VisExpr") & ""

            ' The expressions are evaluated with the Online variant here, and if either gives 0
            ' the write is refused. Device data is then reloaded and the panel rebuilt. The scroll
            ' position is saved first so RedrawEditablePanel can restore it.
            If (Len(rExpr) > 0 AndAlso ZALVOVIA_EvalExprOnline(rExpr) = 0) Or (Len(vExpr) > 0 AndAlso ZALVOVIA_EvalExprOnline(vExpr) = 0) Then

                ErrorBox2("Cannot modify parameter value", "at this time")
                SuspendSupervisionData()
                SetCurrentScrollPosition()

                Form1.UpdateDeviceData()
                Form1.StartSupervisionCommunication(1000)
                RedrawEditablePanel()
                UpdateMenuTreeVisibility()
                edit.Text = Row!EditText
                edit.BackColor = SystemColors.Window
                mEditCtrl2 = Nothing
                Return
            End If

            If IsValidEntry(Row, edit.Text, s) = False Then
                Form1.ErrorProvider1.SetError(edit, s)
                ErrorBox(s)
                Return
            End If

            ptype = Row("DataType")
            s = edit.Text
            ' Strings are sent as typed. Numbers are parsed in the display base, then the unit
            ' conversion is inverted: native = (display - Offset) / Factor, so 68 with Factor 1.8
            ' and Offset 32 gives 20. With a conversion the result then goes back to a percentage
            ' of the span: 100 between 0 and 200 gives 50. The steps run in the reverse order of
            ' FormatParam's.
            If ptype <> DataObjectType.T_STRING Then
                Dim v3 As Object = Row("DisplayAs")
                If Not IsDBNull(v3) Then
                    Select Case v3
                        Case "Binary" : v = Convert.ToUInt32(edit.Text, 2)
                        Case "Hexadecimal" : v = Convert.ToUInt32(edit.Text, 16)
                        Case Else : v = Convert.ToUInt32(edit.Text)
                    End Select
                Else
                    v = ConvertToDouble(edit.Text) 'convert to native units
                End If

                v2 = ConvertToDouble(CStr(Row("Factor")))
                Dim rs As String, off As Double
                rs = Row!Offset
                off = ConvertToDouble(rs)
                v = (v - off) / v2

                'Special ConversionID & UnitSelect
                If Len(Row("ConvID") & "") > 0 Then
                    v0 = ConvertToDoubleEx(Row("MaxVConv"))
                    v1 = ConvertToDoubleEx(Row("MinVConv"))
                    v = 100 * (v - v1) / (v0 - v1)
                End If

                s = FormatDoubleS(v, 5)
            End If

            ' Up to three attempts: result 2 waits 25 ms and tries again, 1 is success, and any
            ' other result gives up at once.
            Dim cnt As Integer = 1
            Do

                rv = ZALVOVIA_WriteValue(ix, ptype, s)
                If rv = 2 Then
                    Threading.Thread.Sleep(25)
                ElseIf rv = 1 Then
                    writeOk = True
                    Exit Do
                Else
                    Exit Do
                End If
                cnt += 1
            Loop While cnt <= 3

            ' On failure the box shows the old text in red. Clearing mEditCtrl2 stops OnValidating
            ' from holding the focus, while mEditCtrl stays set so the timer resets the color.
            If Not writeOk Then
                ErrorBox2("Cannot write value", "at address 0x" & Hex(ix))
                edit.Text = Row("EditText")
                edit.BackColor = Color.Red   ' e.Cancelled non permette di cambiare frame per visualizzazione corretta dell'errore
                mEditCtrl2 = Nothing
            Else
                Form1.Cursor = Cursors.WaitCursor

                ' On success the value is re-read and formatted from the device and the box turns
                ' green. mEditAddr makes the timer rebuild the panel.
                FormatParam(Row)
                edit.Text = Row("EditText")
                edit.BackColor = Color.Lime
                mEditAddr = ix

                Dim varTable(99) As String
                Dim i, j As Integer, varid As String
                Dim found As Boolean
                Dim varAddrTable(99) As UInt16
                Dim n As Integer = 0
                Dim k As Integer = 0

                ' Collects up to 100 distinct conversions whose span limits include the address
                ' just written. Each menu row using one of them then has its address read again,
                ' once per address, for up to 100 addresses. The first failed read ends the loop
                ' and shows a message.
                For Each Row2 As DataRow In RelationTable.Rows
                    If CompareVarAddr(ix, Row2("MinParamID") & "") Or CompareVarAddr(ix, Row2("MaxParamID") & "") Or _
                       CompareVarAddr(ix, Row2("MinParamID2") & "") Or CompareVarAddr(ix, Row2("MaxParamID2") & "") Then
                        varid = Row2("RelID")
                        found = False
                        For j = 0 To i - 1
                            If varTable(j) = varid Then
                                found = True
                                Exit For
                            End If
                        Next
                        If Not found Then
                            If i < 100 Then
                                varTable(i) = varid
                                i += 1
                            End If

                        End If
                    End If
                Next

                'gestione enumerativi
                For Each row3 As DataRow In MenuTreeTable.Rows
                    Row = row3
                    Dim cv As String = row3("ConvID") & ""
                    If Len(cv) > 0 Then
                        Dim aix As UInt16 = CType(Row("Address"), UInt16)
                        For j = 0 To i - 1
                            If varTable(j) = cv Then
                                found = False
                                For temp As Integer = 0 To n - 1
                                    If aix = varAddrTable(temp) Then found = True
                                Next
                                If found = False AndAlso n < 100 Then 'nuovo Index non trovato
                                    varAddrTable(n) = aix
                                    n += 1
                                    s = Space(256)
                                    If ZALVOVIA_ReadValue(aix, ptype, s) <> 1 Then
                                        k += 1
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    End If
                    If k > 0 Then Exit For
                Next
                Form1.Cursor = Cursors.Default
                If (k > 0) Then AutoCloseDialog.MsgBoxEx("Errors reading parameters", MsgBoxStyle.Critical, "", 3)
            End If
            ' Arms the color reset for about 800 ms counted in timer ticks, after both a
            ' successful and a failed write. Integer division gives 0 for intervals over 800 ms.
            IDT_RSTCLR = 800 \ Form1.Timer1.Interval
        End If
    End Sub

    ''' <summary>
    ''' Active only while an edit is pending, i.e. mEditCtrl2 is set. An invalid entry keeps the
    ''' focus and selects the text. A valid entry still yellow (typed but not confirmed with Enter)
    ''' also keeps the focus, so the user must press Enter or Escape to leave.
    ''' </summary>
    Private Sub OnValidating(sender As Object, e As CancelEventArgs)
        Dim edit As TextBox = CType(sender, TextBox)
        Dim ii As Integer
        Dim s As String = ""
        If mEditCtrl2 Is Nothing Then Return

        ii = edit.Tag
        If IsValidEntry(MenuTreeTable.Rows(ii), edit.Text, s) = False Then
            e.Cancel = True
            edit.Select(0, edit.Text.Length)
            Form1.ErrorProvider1.SetError(edit, s)
            ErrorBox(s)
        Else
            If edit.BackColor = Color.Yellow Then e.Cancel = True
            Form1.ErrorProvider1.SetError(edit, "")
            Form1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Mouse-wheel input is marked handled without calling the base. Scrolling the panel over a
    ''' combo therefore cannot change its selection and trigger a write.
    ''' </summary>
    Friend Class MyComboBox : Inherits ComboBox
        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            CType(e, HandledMouseEventArgs).Handled = True ' disable mouse-wheel
        End Sub
    End Class

    Private Sub OnSelectedIndexChanged(sender As Object, e As EventArgs)
        ' The Static flag makes the handler ignore the event raised when it restores the old
        ' selection itself.
        Static resettingIndex As Boolean = False
        If resettingIndex Then resettingIndex = False : Return

        Dim ctrl As ComboBox = CType(sender, ComboBox)
        Dim Row As DataRow = MenuTreeTable.Rows(CType(ctrl.Tag, Integer))
        Dim ConfigJbsAddr As UInt16 = Row!Address
        Dim ConfigJbsV0 As String = Row!Value
        Dim ConfigJbsV1 As String = ctrl.Text
        Dim ConfigJbsV2 As String = ""
        Dim clr As Color
        Dim writeExpr As String = Row!WriteExpr & ""
        Dim visExpr As String = Row!VisExpr & ""
        Dim result As Integer
        Dim ops() As String
        Dim ops1() As String
        Dim ii, k As Integer

        ops = Split(Row("ListData"), "\")

        ii = -1
        k = 0
        ' ii is the combo index of the current value, counted over the visible entries as
        ' NewListParam fills the box, used to restore the selection when the write is refused.
        For Each s1 As String In ops
            ops1 = Split(s1, ";")
            If ZALVOVIA_EvalExpr(ops1(2)) Then
                If ConfigJbsV0 = ops1(0) Then
                    ii = k
                    Exit For
                End If
                k += 1
            End If
        Next

        ' The chosen ordinal is found by matching the combo text to the translated text of a
        ' visible entry. Two visible entries with the same text resolve to the first; no match
        ' sends "0".
        ConfigJbsV2 = "0"
        k = 0
        For Each s1 As String In ops
            ops1 = Split(s1, ";")
            result = ZALVOVIA_EvalExpr(ops1(2))
            If result <> 0 AndAlso ConfigJbsV1 = XlatText(ops1(1)) Then
                ConfigJbsV2 = ops1(0)
                Exit For
            End If
            k += 1
        Next

        ' Same refusal path as in OnKeyPress, except the previous selection is first restored
        ' under the flag, before the panel is rebuilt.
        If (Len(writeExpr) > 0 AndAlso ZALVOVIA_EvalExprOnline(writeExpr) = 0) Or (Len(visExpr) > 0 AndAlso ZALVOVIA_EvalExprOnline(visExpr) = 0) Then
            resettingIndex = True
            ctrl.SelectedIndex = ii
            resettingIndex = False
            ErrorBox2("Cannot modify parameter value", "at this time")
            SuspendSupervisionData()
            SetCurrentScrollPosition()
            Form1.UpdateDeviceData()
            Form1.StartSupervisionCommunication(1000)
            RedrawEditablePanel()
            UpdateMenuTreeVisibility()
            Exit Sub
        End If


        ' Any nonzero result counts as success, and unlike OnKeyPress there is no retry.
        Dim ret As Integer = ZALVOVIA_WriteValue(ConfigJbsAddr, DataObjectType.T_ENUM, ConfigJbsV2)
        If ret = 0 Then

            resettingIndex = True
            ctrl.SelectedIndex = ii
            resettingIndex = False

            ErrorBox2("Cannot write value", "at address 0x" & Hex(ConfigJbsAddr))
            clr = Color.Red
        Else

            mEditAddr = ConfigJbsAddr
            clr = Color.Lime
        End If

        ' The overlay covers the hidden combo, showing the new text in the result color. mEditCtrl
        ' points at the combo, so OnMenuTimer_Tick hides the overlay and shows the combo again.
        With mOverCombo

            .Location = ctrl.Location
            .Size = ctrl.Size
            .Text = ctrl.Text
            .Visible = True
            .BackColor = clr

            ctrl.Visible = False
            mEditCtrl = ctrl

            ' For ReloadAfterChange rows, all device data is reloaded right after the write, with
            ' the scroll position saved for the later redraw.
            If Not IsDBNull(Row("ReloadAfterChange")) Then
                If Row("ReloadAfterChange") Then
                    SuspendSupervisionData()
                    SetCurrentScrollPosition()
                    Form1.UpdateDeviceData()
                    Form1.StartSupervisionCommunication(1000)
                End If
            End If

            IDT_RSTCLR = 800 \ Form1.Timer1.Interval
        End With
    End Sub

    ''' <summary>
    ''' Redraws only if a write happened since the reset last ran, then clears the marker.
    ''' </summary>
    Private Sub UpdatePageControls() 'refresh runtime solo al cambio menu
        If mEditAddr Then
            RedrawEditablePanel()
            mEditAddr = 0
        End If
    End Sub

#Disable Warning
    ''' <summary>
    ''' Parents are colored before their children, so a gray parent grays its whole subtree without
    ''' evaluating the children's expressions. ForeColor is assigned only on change, which avoids
    ''' needless repaints.
    ''' </summary>
    Private Sub UpdateVisibilityRecursive(SubTree As TreeNode)
        Dim expr As String
        Dim clr As Color
        Dim stn As TreeNode

        clr = SystemColors.WindowText
        ' The root node has no Tag and no expression.
        If SubTree.Tag IsNot Nothing Then expr = MenuTreeTable.Rows(SubTree.Tag)!VisExpr & ""

        stn = SubTree.Parent
        If stn IsNot Nothing AndAlso stn.ForeColor = Color.Gray Then
            clr = Color.Gray
        ElseIf Len(expr) > 0 Then
            If ZALVOVIA_EvalExpr(expr) = 0 Then
                clr = Color.Gray
            End If
        End If
        If SubTree.ForeColor <> clr Then SubTree.ForeColor = clr
        For Each stn In SubTree.Nodes
            UpdateVisibilityRecursive(stn)
        Next
    End Sub
#Enable Warning
    Public Sub UpdateMenuTreeVisibility()
        Dim tv As TreeView = Form1.TreeView1

        If tv.Nodes.Count > 0 Then UpdateVisibilityRecursive(tv.Nodes.Item(0))
    End Sub

    ''' <summary>
    ''' Stored for RedrawEditablePanel, which applies it once and then resets it.
    ''' </summary>
    Public Sub SetCurrentScrollPosition()
        mCurrPos = Form1.TabPage3.AutoScrollPosition 'salva posizione corrente
    End Sub

    ''' <summary>
    ''' Runs on each timer tick. When the IDT_RSTCLR countdown fires, the overlay is hidden, the
    ''' edited control restored, the panel rebuilt if a write happened, and the tree colors
    ''' re-evaluated. IDT_SETFOCUS hands focus to mFocusCtrl the same way. Any exception in a tick
    ''' is swallowed.
    ''' </summary>
    Public Sub OnMenuTimer_Tick()
        Try
            If DecZ(IDT_RSTCLR) Then
                SetCurrentScrollPosition()
                mOverCombo.Visible = False
                mEditCtrl.Visible = True
                mEditCtrl.BackColor = SystemColors.Window
                mEditCtrl = Nothing
                UpdatePageControls()
                UpdateMenuTreeVisibility()
            End If
            If DecZ(IDT_SETFOCUS) Then
                mFocusCtrl.Focus()
                mFocusCtrl = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Checks a typed value against the limits FormatParam stored. MinV and MaxV are native values,
    ''' possibly read live from "V" references. They are mapped through the conversion span when
    ''' both span limits exist, then into display units with Factor and Offset, and rounded at the
    ''' displayed decimals. Strings are only checked against MaxL; by TypeNameArray's numbering,
    ''' Bool and types after Enum pass unchecked.
    ''' </summary>
    Public Function IsValidEntry(Param As DataRow, Value As String, ByRef ErrMsg As String) As Boolean
        Dim isFloat, isNumber, isSigned As Boolean
        Dim offset As Double = 0
        Dim factor As Double = 1

        Dim valueNumber As Double
        Dim integerValue As Integer

        Dim minValue01, maxValue01 As Double
        Dim minValue02, maxValue02 As Double
        Dim minValue, maxValue As Double
        Dim hit01 As Boolean = False
        Dim hit02 As Boolean = False
        Dim hitMinConv As Boolean = False
        Dim hitMaxConv As Boolean = False
        Dim hitJ As Boolean
        Dim decimals As Integer = 0

        Dim ptype As UInt16 = Param("DataType")

        minValue = 0 : maxValue = 0
        If Len(Param!MinV & "") > 0 Then
            minValue = ConvertToDoubleEx(Param!MinV)
            hit01 = True
        End If

        If Len(Param!MaxV & "") > 0 Then
            maxValue = ConvertToDoubleEx(Param!MaxV)
            hit02 = True
        End If

        If Len(Param!MinVConv & "") > 0 Then
            minValue02 = ConvertToDoubleEx(Param!MinVConv)
            hitMinConv = True
        End If

        If Len(Param!MaxVConv & "") > 0 Then
            maxValue02 = ConvertToDoubleEx(Param!MaxVConv)
            hitMaxConv = True
        End If

        If Integer.TryParse(Param("MaxL"), integerValue) Then hitJ = True

        ' Here the limits are percentages: MinV 0 and MaxV 100 with span limits 10 and 50 become
        ' 10 and 50.
        If hitMinConv And hitMaxConv Then
            minValue = minValue * (maxValue02 - minValue02) / 100 + minValue02
            maxValue = maxValue * (maxValue02 - minValue02) / 100 + minValue02
        End If

        If ptype = DataObjectType.T_STRING AndAlso hitJ AndAlso Len(Value) > integerValue Then
            If Not IsDBNull(ErrMsg) Then
                ErrMsg = "String length must be less or equal to " & integerValue
            End If
            Return False
        End If

        If (ptype = DataObjectType.T_INT8) Or (ptype = DataObjectType.T_INT16) Or (ptype = DataObjectType.T_INT32) Or (ptype = DataObjectType.T_FLOAT32) Or (ptype = DataObjectType.T_FLOAT64) Then
            isSigned = True
        End If

        If (ptype >= DataObjectType.T_INT8) And (ptype <= DataObjectType.T_ENUM) Then
            isNumber = True
        End If

        If (ptype = DataObjectType.T_FLOAT32) Or (ptype = DataObjectType.T_FLOAT64) Then
            isFloat = True
        End If

        ' Worked case: native limits 0 and 100 with Factor 1.8 and Offset 32 allow display values
        ' from 32 to 212.
        If isNumber Then
            offset = ConvertToDouble(CStr(Param("Offset")))
            factor = ConvertToDouble(CStr(Param("Factor")))

            Try

                'Convert to double
                Dim v3 As Object = Param("DisplayAs")
                ' Binary and hex entries are parsed as unsigned, so a negative or malformed entry
                ' throws and ends in "Invalid input".
                If Not IsDBNull(v3) Then
                    Select Case v3
                        Case "Binary" : valueNumber = Convert.ToUInt32(Value, 2)
                        Case "Hexadecimal" : valueNumber = Convert.ToUInt32(Value, 16)
                        Case Else : valueNumber = Convert.ToUInt32(Value)
                    End Select
                Else
                    If (IsNumericString(Value) = 0) Then
                        If Not IsDBNull(ErrMsg) Then
                            ErrMsg = "Numeric value expected"
                        End If
                        Return False
                    End If
                    valueNumber = ConvertToDouble(Value)
                End If
                ' decimals is the unit's decimals plus AdditionalDecimals, the same precision
                ' FormatParam used for display.
                If Not IsDBNull(Param!Decimals) Then
                    decimals += Param!Decimals
                End If
                If Not IsDBNull(Param!Decimals2) Then
                    decimals += Param!Decimals2 'PC
                End If
                ' The minimum goes through roundHigher and the maximum through roundLower, so both
                ' bounds are compared at display precision.
                minValue01 = roundHigher(minValue * factor + offset, decimals) 'Convert from native-units to edit-units
                maxValue01 = roundLower(maxValue * factor + offset, decimals)

                If Not isSigned AndAlso valueNumber < 0 Then
                    If Not IsDBNull(ErrMsg) Then
                        ErrMsg = "Non-negative value expected"
                    End If
                    Return False
                End If

                ' Applies to Enum as well as the integer types: a fraction or any "." in the text
                ' is rejected. A CInt overflow on a huge value is caught as "Invalid input".
                If Not isFloat AndAlso ((valueNumber <> CInt(valueNumber)) Or InStr(Value, ".") > 0) Then
                    If Not IsDBNull(ErrMsg) Then ErrMsg = "Integer value expected"
                    Return False
                End If

                If hit01 AndAlso valueNumber < minValue01 Then
                    If Not IsDBNull(ErrMsg) Then ErrMsg = "Value must be greater or equal to " & minValue01
                    Return False
                End If

                If hit02 AndAlso valueNumber > maxValue01 Then
                    If Not IsDBNull(ErrMsg) Then ErrMsg = "Value must be less or equal to " & maxValue01
                    Return False
                End If

            Catch ex As Exception
                If Not IsDBNull(ErrMsg) Then
                    ErrMsg = "Invalid input"
                End If
                Return False
            End Try
        End If

        Return True
    End Function

    ''' <summary>
    ''' Extracts default.xml from every "&lt;name&gt;-&lt;version&gt;.zip" in the device's config
    ''' folder into the temp folder as default-&lt;version&gt;.xml. If the highest version beats the
    ''' one recorded in version.txt, it is also extracted as plain default.xml. PackageVersion is
    ''' set to the highest version found, or "" when there is none.
    ''' </summary>
    Public Sub RescanDeviceFiles()
        Dim workDir As String
        Dim tempDir As String
        Dim curPackageVer As String
        Dim fa() As String
        Dim sl As Integer
        Dim versionFileName As String
        Dim xmlPath As String
        Dim bestPackageVer As String = ""
        Dim bestFileName As String = ""
        Dim fname As String = ""
        Dim verf As String = ""

        workDir = IniVar.mIniVar.ConfigDir & "\" & IniVar.mIniVar.DeviceName
        tempDir = IniVar.mIniVar.TempDir & "\Xml\" & IniVar.mIniVar.DeviceName

        If Not Directory.Exists(workDir) Then
            Exit Sub
        End If

        If Not Directory.Exists(tempDir) Then Directory.CreateDirectory(tempDir)

        curPackageVer = ""
        versionFileName = tempDir & "\version.txt"
        If File.Exists(versionFileName) Then
            curPackageVer = File.ReadAllText(versionFileName)
        End If

        fa = Directory.GetFiles(workDir, "*.zip", SearchOption.TopDirectoryOnly)
        For Each f In fa
            fname = Path.GetFileName(f)
            ' The version is the text after the first "-", without the extension: "Dev-1.2.zip"
            ' gives "1.2" and "A-B-1.2.zip" gives "B-1.2".
            sl = InStr(fname, "-")
            If sl > 0 Then
                verf = Mid(fname, sl + 1)
                sl = InStrRev(verf, ".")
                If sl > 1 Then verf = Left(verf, sl - 1)
                If IsNewerVersion(verf, bestPackageVer) Then
                    bestPackageVer = verf
                    bestFileName = fname
                End If

                ' Errors in one package are reported and the scan continues with the next.
                Try
                    Using archive As ZipArchive = ZipFile.OpenRead(workDir & "\" & fname)
                        For Each entry As ZipArchiveEntry In archive.Entries
                            If String.Compare(entry.Name, "default.xml", True) = 0 Then
                                xmlPath = tempDir & "\default-" & verf & ".xml"
                                If File.Exists(xmlPath) Then File.Delete(xmlPath)
                                entry.ExtractToFile(xmlPath)
                                Exit For
                            End If
                        Next
                    End Using
                Catch ex As Exception
                    ErrorBox2("Unexpected Exception", ex.Message)
                End Try
            End If
        Next

        ' version.txt is rewritten only after default.xml was actually extracted, so a failed
        ' extraction is tried again on the next scan.
        If IsNewerVersion(bestPackageVer, curPackageVer) Then
            Dim Myfound As Boolean = False
            Try
                Using archive As ZipArchive = ZipFile.OpenRead(workDir & "\" & bestFileName)
                    For Each entry As ZipArchiveEntry In archive.Entries
                        If String.Compare(entry.Name, "default.xml", True) = 0 Then
                            xmlPath = tempDir & "\" & entry.Name
                            If File.Exists(xmlPath) Then File.Delete(xmlPath)
                            entry.ExtractToFile(xmlPath)
                            Myfound = True
                            Exit For
                        End If
                    Next
                End Using
            Catch ex As Exception
                ErrorBox2("Unexpected Exception", ex.Message)
            End Try
            If Myfound Then File.WriteAllText(versionFileName, bestPackageVer)
        End If
        ' Set even when nothing was extracted; ReadLoginParameterFromXml builds the package file
        ' name from it.
        IniVar.mIniVar.PackageVersion = bestPackageVer
    End Sub

    ''' <summary>
    ''' True when version v is newer than w, compared part by part as numbers, e.g. "10.0" is newer
    ''' than "9.5"; any version is newer than "".
    ''' </summary>
    Friend Function IsNewerVersion(v As String, w As String) As Boolean
        ' Missing parts count as -1 and non-numeric parts as 0 through Val. So "1.2.0" beats "1.2"
        ' at the third part, and equal versions give False.
        Dim a() As String = Split(v, "."), b() As String = Split(w, ".")
        For i As Integer = 0 To Math.Max(a.Length, b.Length) - 1
            Dim x As Double = If(i < a.Length, Val(a(i)), -1), y As Double = If(i < b.Length, Val(b(i)), -1)
            If x <> y Then Return x > y
        Next
        Return False
    End Function

    ''' <summary>
    ''' Takes all but the last two characters as the major part and the last character as the minor
    ''' part: "1.5" gives 105 and "12.3" gives 1203. This assumes a single-character minor part.
    ''' </summary>
    Private Function ConvertVersionToInt(v As String) As Integer
        Dim V1 As Integer = CType(Left(v, Len(v) - 2), Integer)
        Dim V2 As Integer = CType(Right(v, 1), Integer)

        Return V1 * 100 + V2
    End Function


    ''' <summary>
    ''' For example, "1.5" against "2.0" gives 105 - 200 = -95; the caller uses the absolute value.
    ''' </summary>
    Private Function DiffVersion(V1 As String, V2 As String) As Integer
        Return ConvertVersionToInt(V1) - ConvertVersionToInt(V2)
    End Function

    ''' <summary>
    ''' Picks among the extracted default-*.xml files: an exact version match first; with no
    ''' requested version, the highest one, compared as text; otherwise the nearest by DiffVersion.
    ''' Among equal matches the newest package wins.
    ''' Package is set only on an exact match, from the file name "default-&lt;package&gt;.xml".
    ''' </summary>
    Public Function GetCompatibleDeviceFileName(ByRef DeviceFileName As String, ByRef DeviceVersion As String, Version As String, ByRef Package As String) As Boolean
        Dim workDir As String, k As Integer, kd As Integer, maxkd As Integer = 9999
        Dim fa() As String
        Dim bestFileName As String = ""
        Dim bestVersion As String = ""
        Dim bestFileName0 As String = ""
        Dim bestVersion0 As String = ""
        Dim found As Boolean = False
        Dim bestFullFileName As String = ""
        Dim bestFullVersion As String = ""
        Dim v As String = ""
        Dim sk As String = ""
        Dim pkg As String = ""

        workDir = IniVar.mIniVar.TempDir & "\Xml\" & IniVar.mIniVar.DeviceName
        DeviceFileName = "" : DeviceVersion = ""
        If Not Directory.Exists(workDir) Then Return False
        fa = Directory.GetFiles(workDir, "default*.xml", SearchOption.TopDirectoryOnly)

        ' Only the versioned copies written by RescanDeviceFiles are considered; plain default.xml
        ' is skipped. Each file is read line by line until the first "<Version" line that has a
        ' Version attribute.
        For Each f In fa
            Using sr As New StreamReader(f)

                sk = Path.GetFileName(f)
                If String.Compare(sk, "default.xml", True) = 0 Then
                Else
                    v = ""
                    Do While sr.Peek() <> -1
                        Dim s As String = sr.ReadLine()
                        If InStr(s, "<Version") > 0 Then
                            k = InStr(s, " Version=""")
                            If k > 0 Then
                                ' InStr is 1-based and the searched text is 10 characters long, so
                                ' k + 9 is the 0-based index of the first character after the
                                ' opening quote.
                                k = k + 9
                                Do While s(k) <> """"
                                    v += s(k)
                                    k = k + 1
                                Loop

                                If Len(Version) = 0 Then
                                    ' A text comparison, so "1.9" beats "1.10".
                                    If v > bestVersion0 Then
                                        bestFileName0 = sk
                                        bestVersion0 = v
                                    End If
                                ElseIf v = Version Then
                                    ' Mid(sk, 9) drops "default-", leaving "<package>.xml"; the
                                    ' "xml" part compares as 0 on both sides.
                                    If Not found OrElse IsNewerVersion(Mid(sk, 9), Mid(bestFullFileName, 9)) Then
                                        bestFullFileName = sk
                                        bestFullVersion = Version
                                        found = True
                                    End If
                                Else
                                    kd = DiffVersion(v, Version)
                                    ' The nearest version by absolute DiffVersion wins, with ties
                                    ' going to the newer package.
                                    If kd < 0 Then kd = -kd
                                    If kd < maxkd OrElse (kd = maxkd AndAlso IsNewerVersion(Mid(sk, 9), Mid(bestFileName, 9))) Then
                                        bestFileName = sk
                                        bestVersion = v
                                        maxkd = kd
                                    End If
                                End If
                                Exit Do
                            End If
                        End If
                    Loop
                End If
            End Using
        Next

        If found Then
            DeviceFileName = bestFullFileName
            DeviceVersion = bestFullVersion
            ' The package is the file name after the first "-", without extension:
            ' "default-1.4.xml" gives "1.4".
            k = InStr(bestFullFileName, "-")
            If k > 0 Then
                pkg = Mid(bestFullFileName, k + 1)
                k = InStrRev(pkg, ".")
                If k > 1 Then pkg = Left(pkg, k - 1)
            End If
            Package = pkg
            Return True
        ElseIf Len(bestFileName0) > 0 Then
            DeviceFileName = bestFileName0
            DeviceVersion = bestVersion0
            Return True
        ElseIf maxkd <> 9999 Then
            DeviceFileName = bestFileName
            DeviceVersion = bestVersion
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Accepts text that IsNumeric takes either as written or with every "." turned into ",", so
    ''' "1.5" counts whichever decimal separator the culture uses. "" gives False.
    ''' </summary>
    Public Function IsNumericString(s As String) As Boolean
        Dim ss As String = ""
        Dim i As Integer
        Dim i1, i2 As Integer

        If s.Length = 0 Then Return False

        For i = 0 To s.Length - 1
            If s(i) = "." Then ss &= "," Else ss &= s(i)
        Next

        i1 = IsNumeric(s)
        i2 = IsNumeric(ss)

        Return i1 Or i2
    End Function

    ''' <summary>
    ''' Checks only the first character, which must be a digit or a sign.
    ''' </summary>
    Private Function IsNumericChar(s As String) As Boolean
        If (s.Length = 0) Then Return False
        Return (s(0) >= "0" And s(0) <= "9") Or (s(0) = "-") Or (s(0) = "+")
    End Function


    ''' <summary>
    ''' Enum values may arrive as item IDs or as ordinals. Two IDs are compared as text; otherwise
    ''' IDs become ordinals and are compared as integers, so an item with ordinal 1 equals "1".
    ''' Float values that both start with "#" compare as text, and other values not starting with a
    ''' digit or sign never match. Integer types compare through CLng.
    ''' </summary>
    Public Function CompareDataValue(v1 As String, v2 As String, t As UInt16) As Boolean
        Dim i1 As Boolean, i2 As Boolean

        i1 = IsNumericChar(v1)
        i2 = IsNumericChar(v2)

        'Test for Enum type (Select/Work)
        If t = DataObjectType.T_ENUM Then
            If Not i1 And Not i2 Then
                Return (v1 = v2) 'entrambe enum, compare string
            Else
                If Not i1 Then v1 = GetOrdValue(v1)
                If Not i2 Then v2 = GetOrdValue(v2)
                Return (CInt(v1) = CInt(v2)) 'entrambe int
            End If

        ElseIf IsFloatType(t) Then
            If v1(0) = "#" And v2(0) = "#" Then
                Return (v1 = v2)
            End If
            If Not i1 Then
                Return False
            ElseIf Not i2 Then
                Return False
            Else
                Return (ConvertToDouble(v1) = ConvertToDouble(v2))
            End If

        ElseIf IsIntegerType(t) Then
            Return CLng(v1) = CLng(v2)
        Else
            Return v1 = v2
        End If
    End Function

    ''' <summary>
    ''' Sends the supervision address list only when the list is non-empty, the link status is 1 and
    ''' isSupervisionInitilized is False. On success it waits 1 s and starts updates only if the
    ''' selected menu is in supervision scope. On failure it reports that updates are unavailable.
    ''' </summary>
    Public Sub InitilizedSupervisionCommunication()
        Dim commStatus, readStatus, transferStatus As UInt16

        ZALVOVIA_GetCommStatus(commStatus, readStatus, transferStatus)

        'Se la stringa SupervisionDOString è vuota, non è disponibile il sistema di synoptic (non viene effettuato l'upload della stringa nella fase di init per questo prodotto)
        If SupervisionDOString <> "" And commStatus = 1 And Not isSupervisionInitilized Then
            Dim r As UInt16 = ZALVOVIA_ReadSupervisionData(SupervisionDOString)
            ' Note: return false if not connected or busy current socket
            ' maybe the connection was broken already
            If (r) Then
                isSupervisionInitilized = True
                Threading.Thread.Sleep(1000)
                If checkSupervisionRequest(Form1.TreeView1.SelectedNode.Tag) Then
                    isSupervisionRunning = (ZALVOVIA_StartSupervisionCommunication() <> 0)
                End If
            Else
                isSupervisionInitilized = False
                isSupervisionRunning = False
                InfoBox2("Information", "The supervision instant update isn't available for this product")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks SupervisionDOString one address at a time and refreshes the edit box of the first
    ''' non-menu row with that address; a box not on the current page is simply not found. Updates
    ''' are suspended once the selected menu leaves supervision scope.
    ''' </summary>
    Public Sub UpdateSupervisionData()
        Dim commStatus, readStatus, transferStatus As UInt16
        Dim page As TabPage = Form1.TabPage3
        Dim SupervisionDOValueCode As String = ""
        Dim SupervisionDOvalue As String = SupervisionDOString
        Dim subs As Integer
        Dim Row As DataRow = Nothing
        Dim i As Integer

        ZALVOVIA_GetCommStatus(commStatus, readStatus, transferStatus)
        If Not (isSupervisionInitilized And isSupervisionRunning And commStatus = 1) Then
            Exit Sub
        End If

        Do While True
            subs = InStr(SupervisionDOvalue, "|")
            If subs = 0 Then Exit Do

            SupervisionDOValueCode = Left(SupervisionDOvalue, subs - 1)
            SupervisionDOvalue = SupervisionDOvalue.Substring(subs)

            For i = 0 To MenuTreeTable.Rows.Count - 1
                Row = MenuTreeTable.Rows(i)
                ' AndAlso keeps Menu rows, whose Address is DBNull, out of the text comparison
                ' with the address.
                If Row("Type") <> "Menu" AndAlso Row("Address") = SupervisionDOValueCode Then
                    Exit For
                End If
            Next

            ' i equals the row count only when the loop ran out without a match.
            If i <> MenuTreeTable.Rows.Count Then UpdateTextParam(page, Row) ' se ho trovato la row la aggiorno

            ' Because every address is followed by "|", the last address leaves an empty remainder
            ' here.
            If (SupervisionDOvalue = "") Then Exit Do
        Loop

        'Nota se cambio menu disattiva update supervision (tranne hidden/custom signals)
        If Not checkSupervisionRequest(Form1.TreeView1.SelectedNode.Tag) Then SuspendSupervisionData()
    End Sub

    ''' <summary>
    ''' Returns True without starting anything when supervision is not initialized. Otherwise
    ''' updates start only in scope, and the result is the running flag.
    ''' </summary>
    Public Function StartSupervisionData() As Boolean 'qua vanno gestiti più lanci di StartSupervisionData
        If Not isSupervisionInitilized Then Return True

        If checkSupervisionRequest(Form1.TreeView1.SelectedNode.Tag) Then
            isSupervisionRunning = (ZALVOVIA_StartSupervisionCommunication() <> 0)
        End If
        Return isSupervisionRunning
    End Function

    ''' <summary>
    ''' Suspends only when running, and returns True when updates are stopped afterwards.
    ''' </summary>
    Public Function SuspendSupervisionData() 'qua vanno gestiti più lanci di stopSupervisionSynoptic
        If isSupervisionInitilized And isSupervisionRunning Then
            ZALVOVIA_SuspendSupervisionCommunication()
            isSupervisionRunning = False
        End If
        Return Not isSupervisionRunning
    End Function


    ''' <summary>
    ''' Clearing both flags makes the next InitilizedSupervisionCommunication send the list again.
    ''' </summary>
    Public Sub DeinitilizedSupervisionCommunication()
        ZALVOVIA_AbortFileTransfer()
        isSupervisionInitilized = False
        isSupervisionRunning = False
    End Sub

    ''' <summary>
    ''' A running synoptic always allows updates, and errors while checking it are ignored.
    ''' Otherwise the Menus tab must be open, and one of the selected menu's second ID segment and
    ''' SupervisionMenuIndex must be a prefix of the other. For example, "2" with "2" passes and "3"
    ''' with "2" does not.
    ''' </summary>
    Public Function checkSupervisionRequest(ByVal Index As Integer) As Boolean
        Dim BaseId As String = XlatMenuIndex(MenuTreeTable.Rows(Index)("MenuID"))
        Try
            If Form1.synopticObj.running Then Return True
        Catch ex As Exception

        End Try

        If Form1.TabControl1.SelectedIndex <> eIdxMenusTab Then
            Return False
        Else
            If InStr(BaseId, SupervisionMenuIndex) = 1 Or InStr(SupervisionMenuIndex, BaseId) = 1 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Private SupervisionDOString As String 'ex "DOText1|DOText2|DOText3|
    Private SupervisionMenuIndex As String ' ex "2.1"
    ''' <summary>
    ''' Initialized once the device accepted the address list; running between a successful start
    ''' and the next suspend.
    ''' </summary>
    Private isSupervisionRunning As Boolean = False
    Private isSupervisionInitilized As Boolean = False


    ''' <summary>
    ''' Extracts DeviceConfig.xml from the "&lt;device&gt;-&lt;PackageVersion&gt;.zip" package,
    ''' whose version RescanDeviceFiles set. It then reads the readLevel address and the two
    ''' passwords, each read from the device at its internalId with the type from dataType. An
    ''' output is filled only when the caller passed a non-Nothing string, and the extracted file is
    ''' deleted afterwards.
    ''' </summary>
    Public Function ReadLoginParameterFromXml(ByRef readLevelDOId As String, ByRef passwordService As String, ByRef passwordCliente As String) As Boolean

        Dim xmlFileName As String = ""
        Dim xmlConfigName As String = "DeviceConfig.xml"
        Dim result As Boolean = True
        Dim password As UInt16
        Dim servicePasswordAddr As UInt16
        Dim dil As UInt16

        Dim reader As XmlTextReader = Nothing
        Try
            Using archive As ZipArchive = ZipFile.OpenRead(IniVar.mIniVar.ConfigDir & "\" & IniVar.mIniVar.DeviceName & "\" & IniVar.mIniVar.DeviceName & "-" & IniVar.mIniVar.PackageVersion & ".zip")
                For Each entry As ZipArchiveEntry In archive.Entries
                    If String.Compare(entry.Name, xmlConfigName, True) = 0 Then
                        xmlFileName = Path.Combine(IniVar.mIniVar.TempDir & "\Xml\" & IniVar.mIniVar.DeviceName, entry.Name)
                        If File.Exists(xmlFileName) Then File.Delete(xmlFileName)
                        entry.ExtractToFile(xmlFileName)
                        Exit For
                    End If
                Next
            End Using

            Dim eName As String
            reader = New XmlTextReader(xmlFileName)
            reader.XmlResolver = Nothing
            While reader.Read
                If reader.NodeType = XmlNodeType.Element Then
                    eName = reader.Name
                    Select Case eName
                        Case "DeviceInfo", "DeviceTableParameters"
                            ' These subtrees hold nothing needed here and are skipped whole.
                            reader.Skip()
                        Case "DeviceFunctionParameter"

                            If Not IsNothing(readLevelDOId) AndAlso reader.GetAttribute("parameter") = "readLevel" Then

                                MyTryParseUInt16(reader.GetAttribute("internalId"), readLevelDOId)
                            ElseIf Not IsNothing(passwordService) AndAlso reader.GetAttribute("parameter") = "servicePassword" Then

                                dil = XlatType(reader.GetAttribute("dataType"))

                                Dim strv As String = Space(256)
                                MyTryParseUInt16(reader.GetAttribute("internalId"), servicePasswordAddr)
                                If ZALVOVIA_ReadValue(servicePasswordAddr, dil, strv) = 1 Then
                                    passwordService = Trim0(strv)
                                End If

                            ElseIf Not IsNothing(passwordCliente) AndAlso reader.GetAttribute("parameter") = "customerPassword" Then
                                MyTryParseUInt16(reader.GetAttribute("internalId"), password)
                                dil = XlatType(reader.GetAttribute("dataType"))

                                Dim strv As String = Space(256)
                                If ZALVOVIA_ReadValue(password, dil, strv) = 1 Then
                                    passwordCliente = Trim0(strv)
                                End If

                            End If
                    End Select
                End If
            End While
            reader.Close()
            File.Delete(xmlFileName)
        Catch ex As Exception
            If reader IsNot Nothing Then reader.Close()
            If xmlFileName <> "" Then File.Delete(xmlFileName)
            If Not IsDBNull(readLevelDOId) Then readLevelDOId = 0
            If Not IsDBNull(passwordService) Then passwordService = ""
            If Not IsDBNull(passwordCliente) Then passwordCliente = ""

            result = False
        End Try

        Return result

    End Function


End Module
