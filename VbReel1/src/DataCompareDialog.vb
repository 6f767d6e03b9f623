''' <summary>
''' Lists the parameters that differ between two sources, one row per record of ValueList
''' ("group;name;0xKEY;type;value1;value2", records joined by "|"). DataSource names the two value
''' columns in the order the callers build the records.
''' </summary>
Public Class DataCompareDialog

    Public Enum CompareDataSource
        FROM_MEM            ' program value, device value
        FROM_FILE           ' device value, file value
        FROM_XML_DEFAULTS   ' default value, device value
    End Enum

    Private mValueList As String = ""
    Private mDataSource As CompareDataSource = CompareDataSource.FROM_MEM

    Public Property ValueList As String
        Get
            Return mValueList
        End Get
        Set(ByVal value As String)
            mValueList = value
        End Set
    End Property

    Public Property DataSource As CompareDataSource
        Get
            Return mDataSource
        End Get
        Set(ByVal value As CompareDataSource)
            mDataSource = value
        End Set
    End Property

    Private Sub DataCompareDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim f() As String

        Select Case mDataSource
            Case CompareDataSource.FROM_MEM
                ColumnValue1.HeaderText = "Program"
                ColumnValue2.HeaderText = "Device"
            Case CompareDataSource.FROM_FILE
                ColumnValue1.HeaderText = "Device"
                ColumnValue2.HeaderText = "File"
            Case CompareDataSource.FROM_XML_DEFAULTS
                ColumnValue1.HeaderText = "Default"
                ColumnValue2.HeaderText = "Device"
        End Select

        DataGridView1.Rows.Clear()
        For Each rec As String In Split(mValueList, "|")
            If Len(rec) > 0 Then
                ' Exactly one cell per column: missing fields stay empty, extra ones are dropped.
                f = Split(rec, ";")
                ReDim Preserve f(DataGridView1.Columns.Count - 1)
                DataGridView1.Rows.Add(f)
            End If
        Next

        Me.Text = "Compare Data - " & DataGridView1.Rows.Count & IIf(DataGridView1.Rows.Count = 1, " difference", " differences")
    End Sub

    Private Sub Close_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Close_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
