''' <summary>
''' Modal dialog for editing the lower and upper limits of a named variable. The caller sets
''' VarName, MinValue and MaxValue before showing it, and Load copies them into the label and text
''' boxes. OK parses both boxes, puts them in order and checks the span, then closes with
''' DialogResult.OK so the caller can read MinValue and MaxValue back.
''' </summary>
Public Class LimitsDialog
    Private mMinVal As Single
    Private mMaxVal As Single
    Private mVarName As String

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Counts the boxes that parsed; both must succeed, and any conversion exception is
        ' reported the same way.
        Dim cnt As Integer = 0
        Try
            If DeviceXml.IsNumericString(TextBoxMin.Text) Then
                mMinVal = CSng(ConvertToDouble(TextBoxMin.Text))
                cnt += 1
            End If
            If DeviceXml.IsNumericString(TextBoxMax.Text) Then
                mMaxVal = CSng(ConvertToDouble(TextBoxMax.Text))
                cnt += 1
            End If
        Catch

            ErrorBox("Invalid Number Format")
            Return
        End Try
        If cnt <> 2 Then
            ErrorBox("Invalid Number Format")
            Return
        End If


        ' Swaps reversed input, so entering 10 and 2 gives min 2 and max 10.
        If mMinVal > mMaxVal Then
            Dim g As Single
            g = mMaxVal
            mMaxVal = mMinVal
            mMinVal = g
        End If
        ' Equal values such as 5 and 5 give a span of 0, which is rejected.
        If mMaxVal - mMinVal < 0.00001 Then
            ErrorBox("Invalid Numeric Range")
            Return
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub LimitsDialog_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        VariableName.Text = mVarName
        TextBoxMin.Text = FormatDoubleS(mMinVal, 1)
        TextBoxMax.Text = FormatDoubleS(mMaxVal, 1)
    End Sub


    ''' <summary>
    ''' Only read on Load, to fill the VariableName label.
    ''' </summary>
    Public WriteOnly Property VarName As String
        Set(ByVal value As String)
            mVarName = value
        End Set
    End Property
    Public Property MinValue As Single
        Get
            Return mMinVal
        End Get
        Set(ByVal value As Single)
            mMinVal = value
        End Set
    End Property
    Public Property MaxValue As Single
        Get
            Return mMaxVal
        End Get
        Set(ByVal value As Single)
            mMaxVal = value
        End Set
    End Property
End Class
