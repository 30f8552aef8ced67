Public Class SelectablePictureBox
    Inherits System.Windows.Forms.PictureBox

    Public Sub New()
        Me.SetStyle(ControlStyles.Selectable, True)
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Clicking takes focus, which the wheel handling needs.
        MyBase.Focus()
        MyBase.OnMouseDown(e)
    End Sub
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseWheel(e)
        If Me.Focused Then
            ' Marked handled so the parent container does not also scroll. Mono passes a plain
            ' MouseEventArgs here, which has nothing to mark.
            If TypeOf e Is HandledMouseEventArgs Then CType(e, HandledMouseEventArgs).Handled = True
        End If

    End Sub
End Class
