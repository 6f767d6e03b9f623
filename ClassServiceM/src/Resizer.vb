''' <summary>
''' Keeps every control's size and place in proportion to its form's client area. FindAllControls
''' records the layout once the form is built; ResizeAllControls scales it after each resize.
''' </summary>
Public Class Resizer

    Private Class ControlBounds
        Public Ctrl As Control
        Public Bounds As RectangleF
    End Class

    Private mControls As New List(Of ControlBounds)
    Private mFormSize As SizeF

    Public Sub FindAllControls(ByVal frm As Form)
        mControls.Clear()
        mFormSize = frm.ClientSize
        AddControls(frm)
    End Sub

    Private Sub AddControls(ByVal parent As Control)
        For Each c As Control In parent.Controls
            mControls.Add(New ControlBounds With {.Ctrl = c, .Bounds = c.Bounds})
            AddControls(c)
        Next
    End Sub

    Public Sub ResizeAllControls(ByVal frm As Form)
        ' Nothing is recorded before FindAllControls, and a minimised form has no client area.
        If mControls.Count = 0 OrElse frm.ClientSize.Width = 0 OrElse frm.ClientSize.Height = 0 Then Exit Sub
        Dim kx As Single = frm.ClientSize.Width / mFormSize.Width
        Dim ky As Single = frm.ClientSize.Height / mFormSize.Height
        For Each cb As ControlBounds In mControls
            cb.Ctrl.SetBounds(CInt(cb.Bounds.X * kx), CInt(cb.Bounds.Y * ky), CInt(cb.Bounds.Width * kx), CInt(cb.Bounds.Height * ky))
        Next
    End Sub

End Class
