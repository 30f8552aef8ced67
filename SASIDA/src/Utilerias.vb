''' <summary>Cursor de espera mientras vive el objeto.</summary>
Public Class Hourglass
    Implements IDisposable

    Public Sub New()
        Cursor.Current = Cursors.WaitCursor
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Cursor.Current = Cursors.Default
    End Sub
End Class

''' <summary>El icono del programa (My.Resources.SASID_A_Icon).</summary>
Public Class C_Icon
    Implements IDisposable

    Private _icon As Icon = My.Resources.SASID_A_Icon

    Public ReadOnly Property Icon As Icon
        Get
            Return _icon
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        _icon = Nothing
    End Sub
End Class

Public Class Op_Icon
    ''' <summary>La imagen del icono con el tamaño pedido, o Nothing si el icono no la tiene.</summary>
    Public Function ExtractIcon(ByVal _icon As Icon, ByVal size As Integer) As Bitmap
        Using sized As New Icon(_icon, size, size)
            If sized.Width <> size Then Return Nothing
            Return sized.ToBitmap
        End Using
    End Function
End Class

''' <summary>Título y versión de este programa.</summary>
Public Class AssemblyInfo
    Private ReadOnly _info As New ApplicationServices.AssemblyInfo(GetType(AssemblyInfo).Assembly)

    Public ReadOnly Property Title As String
        Get
            Return _info.Title
        End Get
    End Property

    Public ReadOnly Property Version As String
        Get
            Return _info.Version.ToString
        End Get
    End Property
End Class

Public Class Mensaje
    ''' <summary>Título de los cuadros de mensaje.</summary>
    Public Shared Function MsgTitle() As String
        Return My.Resources.Nombre
    End Function
End Class
