''' <summary>
''' Una caja de texto con latitud y longitud separadas por coma: LeftText es la latitud y
''' RightText la longitud; cada una avisa cuando cambia.
''' </summary>
Public Class CoordTextBox
    Inherits TextBox

    Public Event LeftText_Changed As EventHandler
    Public Event RightText_Changed As EventHandler

    Private _left As String = ""
    Private _right As String = ""

    Public Sub New()
        Width = 170
    End Sub

    Public Property LeftText As String
        Get
            Return _left
        End Get
        Set(value As String)
            SetParts(value, _right)
        End Set
    End Property

    Public Property RightText As String
        Get
            Return _right
        End Get
        Set(value As String)
            SetParts(_left, value)
        End Set
    End Property

    ''' <summary>
    ''' Both parts are stored before any event is raised, so a handler reading either property sees
    ''' the new pair. Text is rewritten only while the box is unfocused, so the user's typing is not
    ''' replaced mid-edit. Each event fires only when its own part changed.
    ''' </summary>
    Private Sub SetParts(ByVal left As String, ByVal right As String)
        Dim leftChanged As Boolean = left <> _left
        Dim rightChanged As Boolean = right <> _right
        _left = left
        _right = right
        If Not Focused Then Text = _left & ", " & _right
        If leftChanged Then RaiseEvent LeftText_Changed(Me, EventArgs.Empty)
        If rightChanged Then RaiseEvent RightText_Changed(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnTextChanged(e As EventArgs)
        MyBase.OnTextChanged(e)
        If Focused Then
            ' Only what the user types is parsed. Text is split on commas and the first two pieces
            ' are trimmed, so "19.4, -99.1" gives "19.4" and "-99.1". Text with no comma leaves
            ' the right part empty.
            Dim parts() As String = Text.Split(","c)
            SetParts(parts(0).Trim, If(parts.Length > 1, parts(1).Trim, ""))
        End If
    End Sub
End Class
