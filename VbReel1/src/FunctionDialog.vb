' Runs one multistage device function in a dialog. On load it reads the function's parameters from
' the device XML into ParamTable, and a timer-driven state machine then walks the stages in turn.
' For each stage it shows the input rows, writes the entered values and the stage number to the
' device, polls the transfer until it ends, and then shows the output rows. A panel with no
' visible rows is passed without waiting for OK, and OK both confirms a panel and restarts the
' timer after a refused value. FunctionAddr must be set before loading; any error leaves only a
' Close button, and passing the last stage closes the dialog with OK.
Imports System.IO
Imports System.Xml

Public Class FunctionDialog
    ''' <summary>
    ''' Function address set through FunctionAddr. Loading matches it against the number after the
    ''' last "." of each Function's ParameterIDRef, and ExecuteFunction writes the stage number to
    ''' it.
    ''' </summary>
    Private mFncAddr As UInt16
    Private mFncName As String
    ''' <summary>
    ''' Stages are 1-based, and rows are shown only when their StageID equals this value.
    ''' </summary>
    Private mStageID As Integer ' current stage
    ''' <summary>
    ''' Highest Stage Number found in the definition, or 0 when the function is not found.
    ''' </summary>
    Private mStageMax As Integer   ' total number of stage
    ''' <summary>
    ''' Top of the next control row in GroupBox1. CreateParamPanel resets it to 30 and each
    ''' New*Param adds 36, so the third row sits at 102.
    ''' </summary>
    Private mYPos As Integer
    Private mStageDir As String
    ''' <summary>
    ''' Once set, the next timer tick stops the state machine, shows mErrMsg and makes OK a Close
    ''' button that closes the dialog.
    ''' </summary>
    Private mErrFlag As Boolean
    Private mErrMsg As String
    ''' <summary>
    ''' Set by OK_Button_Click and reset by the WAIT_OK states. CreateParamPanel also clears it, so
    ''' a click made before a panel appears does not pass that panel.
    ''' </summary>
    Private mOK As Boolean
    ''' <summary>
    ''' Current step of the sequence; each timer tick handles one state.
    ''' </summary>
    Private mFncState As FunctionState
    Private Enum FunctionState
        IDLE
        DRAW_INS
        WAIT_OK_INS
        EXEC_FUNC
        WAIT_FUNC
        DRAW_OUTS
        WAIT_OK_OUTS
        NEXT_STAGE
    End Enum
    ''' <summary>
    ''' One row per Info, Numeral, String or Selection parameter of the function, in document order.
    ''' A row's Index equals its position, which WriteEdit and WriteList rely on when they look rows
    ''' up by Index.
    ''' </summary>
    Private ParamTable As New Data.DataTable
    ''' <summary>
    ''' Column lefts: labels at 12 (158 wide), editors at 180 (230 wide, ending at 410), and unit
    ''' labels at 410.
    ''' </summary>
    Const X0 As Integer = 12
    Const X1 As Integer = X0 + 168
    Const X2 As Integer = X0 + 398

    ''' <summary>
    ''' Validates and writes the text box of row i, returning 1 on success. On an invalid entry or a
    ''' refused write it stops the timer, shows the error and returns 0. ExecuteFunction then stops
    ''' at that row and the state stays EXEC_FUNC until OK restarts the timer.
    ''' </summary>
    Private Function WriteEdit(ByVal i As Integer, addr As UInt16, type As UInt16) As Integer
        Dim textBox As TextBox
        Dim result As Integer
        Dim row As Data.DataRow

        ' Found by the name "EBox" & i that NewTextParam gave it.
        textBox = CType(GroupBox1.Controls("EBox" & CStr(i)), TextBox)

        row = ParamTable.Rows(i)

        Dim msg As String = ""
        If Not DeviceXml.IsValidEntry(row, textBox.Text, msg) Then
            Timer1.Enabled = False
            ServiceFunctions.ErrorBox(msg)
            Return 0
        End If

        result = ZALVOVIA_WriteValue(addr, type, textBox.Text)
        If result = 0 Then
            Timer1.Enabled = False
            ServiceFunctions.ErrorBox2("Cannot write value", "at address 0x" & Hex(addr))
            Return 0
        End If

        Return 1
    End Function

    ''' <summary>
    ''' Writes the selection of row i's combo box as its ordinal. The combo box holds only entries
    ''' whose visibility expression held, so its index cannot be mapped back to ListData. Instead,
    ''' each entry's translated text is compared with the shown text and the matching ordinal (field
    ''' 0) is written; with no match, "0" is written.
    ''' </summary>
    Private Function WriteList(ByVal i As Integer, addr As UInt16) As Integer
        Dim comboBox As ComboBox
        Dim result As Integer
        Dim text As String
        Dim entries As String()
        Dim fields As String()
        Dim content As String
        Dim row As DataRow

        comboBox = CType(GroupBox1.Controls("EBox" & CStr(i)), ComboBox)
        row = ParamTable.Rows(i)
        text = "0"

        ' ListData holds entries split by "\", each "ordinal;textID;visibility expression".
        entries = Split(CStr(row("ListData")), "\")
        content = comboBox.Text
        For Each entry As String In entries
            fields = Split(entry, ";")
            If content = DeviceXml.XlatText(fields(1)) Then
                text = fields(0)
                Exit For
            End If
        Next

        ' Always written as T_ENUM, whatever the row's DataType.
        result = ZALVOVIA_WriteValue(addr, DataObjectType.T_ENUM, text)
        If result = 0 Then
            Timer1.Enabled = False
            ServiceFunctions.ErrorBox2("Cannot write value", "at address 0x" & Hex(addr))
            Return 0
        End If

        Return 1
    End Function

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Also restarts the timer, which error paths in WriteEdit and WriteList stop. After a failed
        ' stage it is the Close button, and it closes the dialog.
        If mErrFlag Then
            Me.Close()
            Return
        End If
        mOK = True
        Timer1.Enabled = True
    End Sub
    ''' <summary>
    ''' Aborts any running transfer before closing; the Closing handler repeats the same steps.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Timer1.Enabled = False
        ZALVOVIA_AbortFileTransfer()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every close, so polling stops and any transfer is aborted whatever way the dialog is
    ''' closed. Only the close after the last stage keeps OK; any other close gives Cancel.
    ''' </summary>
    Private Sub FunctionDialog_Closing(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closing
        Timer1.Enabled = False
        ZALVOVIA_AbortFileTransfer()
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' Starts at stage 1 with no error and reads the function definition. It then starts the timer
    ''' in DRAW_INS, so the first tick builds the first input panel.
    ''' </summary>
    Private Sub FunctionDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mStageID = 1
        mStageMax = 0
        mErrMsg = ""
        mErrFlag = False
        Call ReadDeviceDefinitionFunc()
        mFncState = FunctionState.DRAW_INS
        Timer1.Enabled = True
        ' Label1 carries only error messages, and the error path in Timer1_Tick makes it visible.
        Label1.Visible = False
    End Sub

    ''' <summary>
    ''' Streams the device XML once, with flags tracking which element is open, and adds a
    ''' ParamTable row for each parameter of the Function whose address equals mFncAddr. Rows take
    ''' the stage of the latest Stage element and the direction of the latest FunctionParameter.
    ''' Dependency and AccessRights elements then fill columns of the last row added. Returns True
    ''' only if the function was found; on an exception it shows the error and returns the result so
    ''' far.
    ''' </summary>
    Private Function ReadDeviceDefinitionFunc() As Boolean
        If Not File.Exists(IniVar.mIniVar.XmlFileName) Then
            Return False
        End If

        ' Columns are given as one ";"-separated list, and only some of them are set while
        ' reading.
        DeviceXml.InitTable(ParamTable, "StageID;Dir;Type;Level;Number;Index;VisExpr;WriteExpr;ParamID;Name;Address;DataType;DataIndex;DimID0;DimID1;ConvID;MinValue;MaxValue;ReadOnly;TextID;ListData;LabelText;EditText;UmText;Value;MinV;MaxV;MaxL;Factor;Offset;Decimals;Decimals2;DisplayAs;MinVConv;MaxVConv")

        mFncName = ""
        Dim r As XmlTextReader
        Dim funcId As String
        Dim direction As String
        Dim idx As String
        Dim varName As String
        Dim str As String = ""
        direction = ""
        idx = ""
        varName = ""
        Dim varAddr As UInt16
        Dim varDataType As UInt16
        Dim varDataIndex As UInt16
        Dim varDimID As String = ""
        varAddr = 0
        varDataType = 0
        varDataIndex = 0
        Dim varList As String = ""
        Dim currOperator As String = ""
        Dim a As Integer
        Dim currentRowIndex As Integer = 0
        Dim functionFound As Boolean = False
        Dim insideMenu As Boolean = False
        Dim currentMenuIsFunction As Boolean = False
        Dim insideWriteDependency As Boolean = False
        Dim insideVisibilityDependency As Boolean = False
        ' Each flag marks an open element. currentMenuIsFunction stays set once the function is
        ' matched, and reading stops at that function's end tag.
        Dim insideEnumerationElement As Boolean = False

        Try
            r = New XmlTextReader(IniVar.mIniVar.XmlFileName)
            While r.Read
                If r.NodeType = XmlNodeType.Element Then
                    Select Case r.Name
                        Case "Menu"
                            insideMenu = True
                        Case "Function"
                            If insideMenu Then
                                funcId = r.GetAttribute("ParameterIDRef")
                                ' For example, "Fn.25" gives 25. An id with no "." is skipped, and
                                ' a non-numeric suffix throws into the Catch.
                                a = InStrRev(funcId, ".")
                                If a <> 0 Then
                                    If Convert.ToUInt16(Mid(funcId, a + 1)) = mFncAddr Then
                                        currentMenuIsFunction = True
                                        mFncName = DeviceXml.XlatText(r.GetAttribute("TextIDRef"))
                                        functionFound = True
                                    End If
                                End If
                            End If
                        Case "Stage"
                            If currentMenuIsFunction Then
                                idx = r.GetAttribute("Number")
                                ' idx is the Number attribute string, and the comparison converts
                                ' it to a number. mStageMax thus ends as the highest stage number,
                                ' and the following rows take idx as their StageID.
                                If idx > mStageMax Then mStageMax = idx
                            End If
                        Case "FunctionParameter"
                            ' A new parameter ends any earlier enumeration context.
                            insideEnumerationElement = False
                            If currentMenuIsFunction Then
                                direction = r.GetAttribute("Direction")
                            End If
                        Case "WriteDependencies"
                            If currentMenuIsFunction Then
                                currOperator = DeviceXml.XlatCompType(r.GetAttribute("DependencyLogic"))
                                str = ""
                                insideWriteDependency = True
                            End If
                        Case "VisibilityDependencies"
                            If currentMenuIsFunction Then
                                currOperator = DeviceXml.XlatCompType(r.GetAttribute("DependencyLogic"))
                                str = ""
                                insideVisibilityDependency = True
                            End If
                        Case "Info"
                            If currentMenuIsFunction Then
                                ' Info rows get the ParamID "Info" plus their index, e.g. "Info3".
                                ' This also makes varName non-empty, so following AccessRights and
                                ' dependency elements apply to this row.
                                varName = "Info" & CStr(currentRowIndex)
                                Dim row As Data.DataRow = ParamTable.NewRow
                                row("StageID") = idx
                                row("Dir") = direction
                                row("ParamID") = varName
                                row("Number") = r.GetAttribute("MenuNumber")
                                row("Name") = r.GetAttribute("Name")
                                row("TextID") = r.GetAttribute("InfoTextIDRef")
                                row("Type") = "Info"
                                ' Index equals the row's position in ParamTable, since each added
                                ' row increments currentRowIndex once.
                                row("Index") = currentRowIndex
                                currentRowIndex = currentRowIndex + 1
                                ParamTable.Rows.Add(row)
                            End If
                        Case "NumeralParameter"
                            If currentMenuIsFunction Then
                                varName = r.GetAttribute("ParameterIDRef")
                                DeviceXml.GetVarInfo(varName, varAddr, varDataType, varDataIndex, varDimID)

                                Dim row As Data.DataRow = ParamTable.NewRow
                                row("StageID") = idx
                                row("Number") = r.GetAttribute("MenuNumber")
                                row("Dir") = direction
                                row("Type") = "Text"
                                row("Level") = 0
                                row("ParamID") = varName
                                row("Name") = r.GetAttribute("Name")
                                row("Address") = varAddr
                                row("DataType") = varDataType
                                row("DataIndex") = varDataIndex
                                row("DimID0") = varDimID
                                ' Concatenating "" turns a missing attribute (Nothing) into an
                                ' empty string.
                                row("DimID1") = r.GetAttribute("UnitSelectionRef") & ""
                                row("ConvID") = r.GetAttribute("ConversionRef") & ""
                                row("MinValue") = r.GetAttribute("MinValue")
                                row("MaxValue") = r.GetAttribute("MaxValue")
                                row("TextID") = r.GetAttribute("TextIDRef")
                                row("Index") = currentRowIndex
                                currentRowIndex = currentRowIndex + 1
                                ParamTable.Rows.Add(row)
                            End If
                        Case "StringParameter"
                            If currentMenuIsFunction Then
                                varName = r.GetAttribute("ParameterIDRef")
                                DeviceXml.GetVarInfo(varName, varAddr, varDataType, varDataIndex, varDimID)

                                Dim row As Data.DataRow = ParamTable.NewRow
                                row("StageID") = idx
                                row("Dir") = direction
                                row("Number") = r.GetAttribute("MenuNumber")
                                row("Type") = "Text"
                                row("Level") = 0
                                row("ParamID") = varName
                                row("Name") = r.GetAttribute("Name")
                                row("Address") = varAddr
                                row("DataType") = varDataType
                                row("DataIndex") = varDataIndex
                                row("TextID") = r.GetAttribute("TextIDRef")
                                row("Index") = currentRowIndex
                                currentRowIndex = currentRowIndex + 1
                                ParamTable.Rows.Add(row)
                            End If
                        Case "SelectionParameter"
                            If currentMenuIsFunction Then
                                varName = r.GetAttribute("ParameterIDRef")
                                DeviceXml.GetVarInfo(varName, varAddr, varDataType, varDataIndex, varDimID)

                                Dim row As Data.DataRow = ParamTable.NewRow
                                row("StageID") = idx
                                row("Dir") = direction
                                row("Number") = r.GetAttribute("MenuNumber")
                                row("Type") = "List"
                                row("Level") = 0
                                row("ParamID") = varName
                                row("Name") = r.GetAttribute("Name")
                                row("Address") = varAddr
                                row("DataType") = varDataType
                                row("DataIndex") = varDataIndex
                                row("TextID") = r.GetAttribute("TextIDRef")
                                row("Index") = currentRowIndex
                                currentRowIndex = currentRowIndex + 1
                                ParamTable.Rows.Add(row)
                            End If
                        Case "EnumerationElementNode"
                            If currentMenuIsFunction Then
                                insideEnumerationElement = True
                                ' Each enumeration element appends "ordinal;textID;1" to varList,
                                ' with "\" before all but the first. The trailing "1" is the
                                ' default visibility expression, replaced if the element has
                                ' VisibilityDependencies.
                                varList &= IIf(Len(varList) = 0, "", "\") & DeviceXml.GetOrdValue(r.GetAttribute("OrdinalRef")) & ";" & r.GetAttribute("TextIDRef") & ";1"
                            End If
                        Case "AccessRights"
                            If currentMenuIsFunction Then
                                If Len(varName) > 0 Then
                                    ' Applies to the last row added, which is the parameter still
                                    ' open.
                                    Dim row As Data.DataRow = ParamTable.Rows(ParamTable.Rows.Count - 1)
                                    ' True only when WriteLevel is "Nobody".
                                    row("ReadOnly") = r.GetAttribute("WriteLevel") = "Nobody"
                                End If
                            End If
                        Case "DependencyRef"
                            If currentMenuIsFunction Then
                                If insideWriteDependency Then
                                    If Len(str) > 0 Then
                                        str = str & currOperator
                                    End If
                                    ' Each write dependency is wrapped in parentheses and joined
                                    ' with the DependencyLogic operator, so two refs give "(e1)" &
                                    ' op & "(e2)". ReadElementContentAsString consumes the whole
                                    ' DependencyRef element, end tag included.
                                    str = str & "(" & DeviceXml.GetDependencyExpr(r.ReadElementContentAsString()) & ")"
                                ElseIf insideVisibilityDependency Then
                                    If Len(str) > 0 Then
                                        str = str & currOperator
                                    End If
                                    ' Visibility dependencies are joined with the same operator
                                    ' but not wrapped.
                                    str = str & (DeviceXml.GetDependencyExpr(r.ReadElementContentAsString()))
                                End If
                            End If
                    End Select

                ElseIf r.NodeType = XmlNodeType.EndElement Then
                    Select Case r.Name
                        Case "Menu"
                            ' The first closing Menu tag ends the read, whether or not the
                            ' function was found.
                            Exit While
                        Case "Function"
                            ' After the matching Function closes, mFncName is set (unless its text
                            ' translates to empty) and reading stops; end tags of other Functions
                            ' pass by.
                            If Len(mFncName) > 0 Then
                                Exit While
                            End If
                        Case "EnumerationElementNode"
                            insideEnumerationElement = False
                        Case "WriteDependencies"
                            If currentMenuIsFunction Then
                                If Len(varName) > 0 Then
                                    Dim row As Data.DataRow = ParamTable.Rows(ParamTable.Rows.Count - 1)
                                    row("WriteExpr") = str
                                End If
                            End If
                            str = ""
                            insideWriteDependency = False

                        Case "VisibilityDependencies"
                            If insideEnumerationElement Then
                                ' Inside an enumeration element, the expression replaces the last
                                ' character of varList, which is the default "1". "2;TXT;1"
                                ' becomes "2;TXT;" & str, and NewListParam evaluates that
                                ' expression per entry.
                                varList = Microsoft.VisualBasic.Left(varList, Microsoft.VisualBasic.Len(varList) - 1) & str
                            Else
                                If currentMenuIsFunction Then
                                    If Len(varName) > 0 Then
                                        Dim row As Data.DataRow = ParamTable.Rows(ParamTable.Rows.Count - 1)
                                        row("VisExpr") = str
                                    End If
                                End If
                                str = ""
                                insideVisibilityDependency = False
                            End If
                        ' Clearing varName keeps later AccessRights or dependency elements from
                        ' touching this row.
                        Case "NumeralParameter", "StringParameter", "Info"
                            varName = ""
                        Case "SelectionParameter"
                            If currentMenuIsFunction Then
                                ' The collected enumeration list is attached to the selection row,
                                ' then reset for the next one.
                                Dim row As Data.DataRow = ParamTable.Rows(ParamTable.Rows.Count - 1)
                                row("ListData") = varList
                                varList = ""
                                varName = ""
                            End If
                    End Select
                End If
            End While

            r.Close()

        Catch ex As Exception
            If r IsNot Nothing Then r.Close()
            ServiceFunctions.ErrorBox2("Unexpected Exception", ex.Message)
        End Try

        Return functionFound

    End Function


    ''' <summary>
    ''' Adds one centered label per Info row, spanning both columns (456 wide from 12) and tagged
    ''' with the row index.
    ''' </summary>
    Public Sub NewInfoParam(row As Data.DataRow)

        Dim i As Integer = row("Index")
        Dim label As New Label
        label.Name = "LBox" & CStr(i)
        label.Size = New Size(456, 20)
        label.Location = New Point(X0, mYPos)
        label.TextAlign = ContentAlignment.MiddleCenter
        label.Text = DeviceXml.XlatText(CType(row("TextID"), String))
        label.Tag = i
        GroupBox1.Controls.Add(label)

        mYPos = mYPos + 36

    End Sub

    ''' <summary>
    ''' Puts a label, the text box "EBox" &amp; Index and, when UmText is set, a unit label on one
    ''' row. FormatParam(row) runs before EditText, ReadOnly and UmText are read from the row.
    ''' TabIndex equal to the row index keeps the tab order in document order.
    ''' </summary>
    Private Sub NewTextParam(row As Data.DataRow)
        Dim i As Integer = row("Index")

        Dim label As New Label
        label.Name = "LBox" & CStr(i)
        label.Size = New Size(158, 20)
        label.Location = New Point(X0, mYPos)
        label.TextAlign = ContentAlignment.MiddleRight
        label.Text = DeviceXml.XlatText(CType(row("TextID"), String))
        GroupBox1.Controls.Add(label)

        DeviceXml.FormatParam(row)

        Dim textBox As New TextBox
        textBox.Name = "EBox" & CStr(i)
        textBox.Size = New Size(230, 20)
        textBox.Location = New Point(X1, mYPos)
        textBox.Text = row("EditText") & ""
        textBox.ReadOnly = Convert.ToBoolean(row("ReadOnly"))
        textBox.Tag = i
        textBox.TabIndex = i
        GroupBox1.Controls.Add(textBox)


        If Not IsDBNull(row("UmText")) Then
            Dim u As New Label
            u.Name = "UBox" & CStr(i)
            u.Size = New Size(60, 20)
            u.Location = New Point(X2, mYPos)
            u.TextAlign = ContentAlignment.MiddleLeft
            u.Text = DeviceXml.XlatText(row("UmText"))
            GroupBox1.Controls.Add(u)
        End If

        mYPos = mYPos + 36

    End Sub

    ''' <summary>
    ''' Uses the same layout as NewTextParam, but with a drop-down list filled from ListData.
    ''' </summary>
    Private Sub NewListParam(row As Data.DataRow)
        Dim newLabel As Label
        Dim newCombo As ComboBox
        Dim i As Integer = row("Index")

        newLabel = New Label
        newLabel.Name = "LBox" & CStr(i)
        newLabel.Size = New Size(158, 20)
        newLabel.Location = New Point(X0, mYPos)
        newLabel.TextAlign = ContentAlignment.MiddleRight
        newLabel.Text = DeviceXml.XlatText(CType(row("TextID"), String))
        GroupBox1.Controls.Add(newLabel)

        newCombo = New ComboBox
        DeviceXml.FormatParam(row)
        newCombo.Name = "EBox" & CStr(i)
        newCombo.Size = New Size(230, 20)
        newCombo.Location = New Point(X1, mYPos)
        newCombo.DropDownStyle = ComboBoxStyle.DropDownList
        newCombo.Tag = i
        newCombo.TabIndex = i

        ' The split yields at most 64 pieces; beyond that, the 64th piece holds the rest of the
        ' string.
        Dim fields As String() = Split(CStr(row("ListData")), "\", 64, CompareMethod.Binary)
        Dim val As String = row("Value")
        Dim parts As String()
        Dim cnt As Integer = 0
        Dim j As Integer = -1
        For Each field In fields
            parts = Split(field, ";", , CompareMethod.Binary)
            ' Each entry's third field is its visibility expression, and entries for which it
            ' fails are not added.
            If ZALVOVIA_EvalExpr(parts(2)) Then
                newCombo.Items.Add(DeviceXml.XlatText(parts(1)))
                ' j counts only added items. With entries A, B and C, where B's expression fails
                ' and Value matches C's ordinal, the items are A and C and j is 1.
                If val = parts(0) Then j = cnt
                cnt = cnt + 1
            End If
        Next
        ' An index of -1 leaves nothing selected when Value matches no shown entry.
        newCombo.SelectedIndex = j

        GroupBox1.Controls.Add(newCombo)

        If Not IsDBNull(row("UmText")) Then
            Dim newUnit As New Label
            newUnit.Name = "UBox" & CStr(i)
            newUnit.Size = New Size(60, 20)
            newUnit.Location = New Point(X2, mYPos)
            newUnit.TextAlign = ContentAlignment.MiddleLeft
            newUnit.Text = DeviceXml.XlatText(CType(row("UmText"), String))
            GroupBox1.Controls.Add(newUnit)
        End If

        mYPos = mYPos + 36

    End Sub

    ''' <summary>
    ''' Adds to a(0..n-1) each variable address named in expr that is not already there.
    ''' ZALVOVIA_GetVarsInExpr fills a 512-char buffer with addresses separated by "|", e.g. "12|40". a
    ''' must have room for every distinct address.
    ''' </summary>
    Private Sub AddVars(ByRef a() As UInt16, ByRef n As Integer, ByVal expr As String)
        If Len(expr) <= 0 Then Return

        Dim ret As Integer
        Dim vars As String
        vars = Space(512)
        ret = ZALVOVIA_GetVarsInExpr(expr, vars)
        ' Returns with nothing added when the call reports no variables or fails.
        If ret <= 0 Then Return

        Dim list() As String = Split(Trim0(vars), "|")
        Dim v As UInt16
        Dim found As Boolean
        For Each s In list
            ' Each piece must be a decimal address; a non-numeric piece throws.
            v = Convert.ToUInt16(s)
            found = False
            For i = 0 To n - 1
                If a(i) = v Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                a(n) = v
                n = n + 1
            End If
        Next

    End Sub
    ''' <summary>
    ''' Rebuilds GroupBox1 for the current stage and direction ("IN" or "OUT") and returns how many
    ''' controls it added; 0 tells Timer1_Tick to skip waiting for OK. First it reads, once each,
    ''' every address used by the stage's rows of both directions and by their expressions, so
    ''' visibility and values rest on fresh reads. Then it adds controls for the rows in dir whose
    ''' visibility holds.
    ''' </summary>
    Private Function CreateParamPanel(ByVal dir As String) As Integer

        ' Holds up to 128 distinct addresses per stage.
        Dim vararr(0 To 127) As UInt16
        Dim value As String

        Me.Cursor = Cursors.WaitCursor
        ' The rows' controls are disposed, freeing their window handles; the error label is kept.
        For Each ctrl As Control In GroupBox1.Controls.Cast(Of Control)().ToList()
            If ctrl IsNot Label1 Then ctrl.Dispose()
        Next
        ' Clear also detaches Label1, which the error path adds back.
        GroupBox1.Controls.Clear()
        mOK = False
        mYPos = 30

        ' With address 25 at stage 2 of 3, this gives "F25  <name>: 2/3".
        FunctionName.Text = "F" & CStr(mFncAddr) & "  " & mFncName & ": " & CStr(mStageID) & "/" & CStr(mStageMax)


        Dim varValue As UInt16
        Dim i, n As Integer

        n = 0
        For Each row As Data.DataRow In ParamTable.Rows

            ' StageID is stored as the Number string, and CInt compares it numerically.
            If CInt(row("StageID")) <> mStageID Then Continue For

            AddVars(vararr, n, CStr(row("VisExpr") & ""))
            AddVars(vararr, n, CStr(row("WriteExpr") & ""))
            If row("Type") <> "Info" Then
                ' The row's own value is passed as the expression "V" & address, e.g. "V40", so it
                ' is read along with its dependencies.
                AddVars(vararr, n, CStr("V" & row("Address") & ""))
            End If


        Next

        For i = 0 To n - 1
            value = Space(256)
            ZALVOVIA_ReadValue(vararr(i), varValue, value)    'dummy read to update cache
        Next

        For Each row As Data.DataRow In ParamTable.Rows
            If CInt(row("StageID")) = mStageID Then
                If row("Dir") = dir Then
                    ' IsMenuVisible decides from the row after the reads above.
                    If DeviceXml.IsMenuVisible(row) Then
                        Dim arg As Object = row("Type")
                        If arg = "Info" Then
                            NewInfoParam(row)
                        ElseIf arg = "Text" Then
                            NewTextParam(row)
                        ElseIf arg = "List" Then
                            NewListParam(row)
                        End If
                    End If
                End If
            End If
        Next

        ' On the last stage's output panel, OK becomes Close. Clicking it still goes through
        ' NEXT_STAGE, which closes the dialog with OK.
        If dir = "OUT" AndAlso mStageID = mStageMax Then
            ShowClose()
        End If

        Me.Cursor = Cursors.Default

        ' Label1 was removed by Clear, so the count covers only the controls added here.
        Return GroupBox1.Controls.Count
    End Function
    ''' <summary>
    ''' Writes every IN Text and List row of the stage, returning 2 at the first refused value. When
    ''' anything was written, or on stage 1, it then writes the stage number to the function address
    ''' as T_FUNCTION and returns 1 so the caller polls the transfer. A failed stage write sets the
    ''' error shown on the next tick. Otherwise it returns the loop's last result: 0, meaning go
    ''' straight to outputs, when the stage has no IN rows.
    ''' </summary>
    Private Function ExecuteFunction() As Integer
        Dim nElem As Integer = 0
        Dim ret As Integer = 0

        nElem = 0
        For Each row As DataRow In ParamTable.Rows
            If row("StageID") <> mStageID Then Continue For
            If row("Dir") <> "IN" Then Continue For

            Dim arg As Object = row("Type")
            If arg = "Text" Then
                nElem = nElem + 1
                ret = WriteEdit(row("Index"), row("Address"), row("DataType"))

            ElseIf arg = "List" Then
                nElem = nElem + 1
                ret = WriteList(row("Index"), row("Address"))
            Else
                ' Info rows count as written without sending anything.
                ret = 1
            End If

            If ret = 0 Then
                Return 2
            End If
        Next

        ' Stage 1 is started even when it has no inputs.
        If nElem > 0 Or mStageID = 1 Then
            ' The wait cursor stays until WaitFunction sees the transfer end.
            Me.Cursor = Cursors.WaitCursor
            If ZALVOVIA_WriteValue(mFncAddr, DataObjectType.T_FUNCTION, CStr(mStageID)) <> 1 Then
                mErrMsg = "Cannot Write Function Stage"
                mErrFlag = True
            End If
            ret = 1
        End If
        Return ret


    End Function
    ''' <summary>
    ''' Polls the transfer once per tick. State 1 ends it normally, and 0, 2 or 3 end it with
    ''' "Execution Failed". Both endings restore the cursor and return 1; any other state returns 0
    ''' to keep waiting.
    ''' </summary>
    Private Function WaitFunction() As Integer

        Dim state, result As Integer

        Call ZALVOVIA_GetTransferStatus(state, result)

        Select Case state
            Case 0, 2, 3
                mErrMsg = "Execution Failed"
                mErrFlag = True
                Me.Cursor = Cursors.Default
                Return 1
            Case 1
                Me.Cursor = Cursors.Default
                Return 1
        End Select

        Return 0
    End Function


    ''' <summary>
    ''' Advances the state machine by at most one state per tick, so the dialog stays responsive
    ''' between steps. The WAIT states just return until OK or the transfer moves them on.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim res As Integer

        ' After an error the state machine stops: the message is shown and OK becomes an enabled
        ' Close button.
        If mErrFlag Then
            Timer1.Enabled = False
            GroupBox1.Controls.Add(Label1)
            Me.Label1.Text = mErrMsg
            Me.Label1.Visible = True
            ShowClose()
            For Each ctrl As Control In Me.Controls
                ctrl.Enabled = True
            Next
            Return
        End If

        Select Case mFncState
            Case FunctionState.DRAW_INS
                res = CreateParamPanel("IN")
                ' An empty input panel goes straight to execution, with no OK needed.
                mFncState = IIf(res > 0, FunctionState.WAIT_OK_INS, FunctionState.EXEC_FUNC)
            Case FunctionState.WAIT_OK_INS
                If mOK Then
                    mFncState = FunctionState.EXEC_FUNC
                    mOK = False
                    For Each ctrl As Control In Me.Controls
                        ' Disables the buttons and the group box by name, ignoring case, while
                        ' values are written and the transfer runs.
                        If InStr(ctrl.Name, "button", CompareMethod.Text) _
                         Or InStr(ctrl.Name, "groupbox", CompareMethod.Text) Then
                            ctrl.Enabled = False
                        End If
                    Next

                End If
            Case FunctionState.EXEC_FUNC
                res = ExecuteFunction()
                If res = 0 Then
                    mFncState = FunctionState.DRAW_OUTS
                ElseIf res = 1 Then ' need to wait
                    mFncState = FunctionState.WAIT_FUNC
                Else ' a value was refused: OK writes the values again, Cancel ends
                    For Each ctrl As Control In Me.Controls
                        ctrl.Enabled = True
                    Next
                End If
            Case FunctionState.WAIT_FUNC
                res = WaitFunction()
                If res > 0 Then
                    mFncState = FunctionState.DRAW_OUTS
                End If
            Case FunctionState.DRAW_OUTS
                res = CreateParamPanel("OUT")
                ' An empty output panel passes straight to the next stage.
                mFncState = IIf(res > 0, FunctionState.WAIT_OK_OUTS, FunctionState.NEXT_STAGE)

                ' Re-enables everything disabled in WAIT_OK_INS.
                For Each ctrl As Control In Me.Controls
                    ctrl.Enabled = True
                Next

            Case FunctionState.WAIT_OK_OUTS
                If mOK Then
                    mFncState = FunctionState.NEXT_STAGE
                    mOK = False
                End If
            Case FunctionState.NEXT_STAGE
                ' Stages run in steps of 1 up to mStageMax. After the last one the dialog closes
                ' with OK, which the Closing handler keeps.
                mStageID = mStageID + 1
                If mStageID > mStageMax Then
                    Timer1.Enabled = False
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                Else
                    mFncState = FunctionState.DRAW_INS
                End If


        End Select
    End Sub

    ''' <summary>
    ''' Leaves one centered button; the integer division gives its left edge.
    ''' </summary>
    Private Sub ShowClose()
        Cancel_Button.Visible = False
        OK_Button.Text = "Close"
        OK_Button.Left = (Me.Width - OK_Button.Width) \ 2
    End Sub
    ''' <summary>
    ''' Must be set before the form loads, since Load uses it to pick the function.
    ''' </summary>
    Public WriteOnly Property FunctionAddr As UInt16
        Set(value As UInt16)
            mFncAddr = value
        End Set
    End Property
End Class
