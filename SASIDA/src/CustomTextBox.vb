Namespace CustomTextBox
    ''' <summary>Caja de texto que muestra waterText, en waterColor, mientras está vacía.</summary>
    Public Class CustomTextBox
        Inherits TextBox

        ''' <summary>
        ''' The label sits inside the text box at (1,1) with a transparent background, so its text
        ''' appears over the empty box as a hint.
        ''' </summary>
        Private WithEvents _water As New Label With {.AutoSize = True, .BackColor = Color.Transparent, .Location = New Point(1, 1)}

        Public Sub New()
            Controls.Add(_water)
        End Sub

        Public Property waterText As String
            Get
                Return _water.Text
            End Get
            Set(value As String)
                _water.Text = value
            End Set
        End Property

        Public Property waterColor As Color
            Get
                Return _water.ForeColor
            End Get
            Set(value As Color)
                _water.ForeColor = value
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            ' The hint is shown only while the box is empty, and this is checked again on every
            ' text change.
            _water.Visible = (Text.Length = 0)
        End Sub

        ''' <summary>
        ''' Clicks land on the label rather than the text box underneath, so focus is handed to the
        ''' text box here.
        ''' </summary>
        Private Sub _water_Click(sender As Object, e As EventArgs) Handles _water.Click
            Focus()
        End Sub
    End Class
End Namespace
