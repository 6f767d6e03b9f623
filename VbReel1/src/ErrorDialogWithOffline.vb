''' <summary>
''' A connection error with the choice between retrying and working off-line. Set Line1 and Line2
''' before ShowDialog; afterwards WorkOffLine tells which button was pressed (closing the window
''' counts as Retry).
''' </summary>
Public Class ErrorDialogWithOffline

    Private mLine1 As String = ""
    Private mLine2 As String = ""
    Private mWorkOffLine As Boolean = False

    Public Property Line1 As String
        Get
            Return mLine1
        End Get
        Set(ByVal value As String)
            mLine1 = value
        End Set
    End Property

    Public Property Line2 As String
        Get
            Return mLine2
        End Get
        Set(ByVal value As String)
            mLine2 = value
        End Set
    End Property

    Public ReadOnly Property WorkOffLine As Boolean
        Get
            Return mWorkOffLine
        End Get
    End Property

    Private Sub ErrorDialogWithOffline_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PictureBox1.Image = SystemIcons.Error.ToBitmap()
        LabelLine1.Text = mLine1
        LabelLine2.Text = mLine2
    End Sub

    Private Sub Retry_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Retry_Button.Click
        mWorkOffLine = False
        Me.DialogResult = DialogResult.Retry
        Me.Close()
    End Sub

    Private Sub OffLine_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffLine_Button.Click
        mWorkOffLine = True
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
