''' <summary>
''' On load the form shows the icon from C_Icon, taken from Op_Icon.ExtractIcon at 256 pixels or,
''' when that returns Nothing, from Icon.ToBitmap, then shows the AssemblyInfo version; Escape
''' closes it.
''' </summary>
Public Class About

    Private Function GetIconAt(ByRef _icon As Icon, desired_WithHeight As Integer) As Bitmap
        Dim myIcon As Bitmap = Nothing
        Dim Op_Icon As New Op_Icon
        myIcon = Op_Icon.ExtractIcon(_icon, desired_WithHeight)

        ' If ToBitmap throws too, Nothing is returned and the picture box is left with no
        ' background image.
        If myIcon Is Nothing Then
            Try
                myIcon = _icon.ToBitmap
            Catch ex As Exception
                ' Qué curioso!
                myIcon = Nothing
            End Try
        End If

        Return myIcon
    End Function

    Private Sub About_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Using C_Icon As New C_Icon
            PBox_Icon.BackgroundImage = GetIconAt(C_Icon.Icon, 256)
        End Using

        Dim AssebmlyInf As New AssemblyInfo
        Lb_Version.Text = AssebmlyInf.Version
    End Sub

    Private Sub About_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles MyBase.PreviewKeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub

End Class
