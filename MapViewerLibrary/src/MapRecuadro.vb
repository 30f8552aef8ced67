Option Explicit On
Option Infer Off

Imports System.ComponentModel

''' <summary>
''' Tracks the view rectangle's corners and pixel size, and raises events when they change.
''' </summary>
Public Class MapRecuadro

    ''' <summary>
    ''' Recenters on the middle of the desired corners and takes their latitudes. The longitude span
    ''' follows the pixel aspect ratio.
    ''' </summary>
    Public Sub CenterToCords(desireSupIzq As Coordenada, desireInfDer As Coordenada)
        For i As Integer = 0 To 3
            Dim resto_long As Coordenada
            ' This is twice the gap between current and desired center longitudes. For current 0
            ' and 10 against desired 2 and 6, it is 2, so the shift is 1.
            resto_long.Longitud = _esqInfDer.Longitud + _esqSupIzq.Longitud - desireInfDer.Longitud - desireSupIzq.Longitud
            ' Exact equality only. Otherwise the loop runs at most four passes.
            If resto_long.Longitud = 0 Then Exit For
            resto_long.Longitud *= 0.5
            _esqSupIzq.Longitud -= resto_long.Longitud
            _esqSupIzq.Latitud = desireSupIzq.Latitud
            _esqInfDer.Latitud = desireInfDer.Latitud
            ' Longitude span is width / height times latitude span. At 800x400, a latitude span of
            ' 10 gives 20.
            _esqInfDer.Longitud = _tamaño.Width / _tamaño.Height _
                * (_esqSupIzq.Latitud - desireInfDer.Latitud) + _esqSupIzq.Longitud
        Next
        ' Raised once even if no pass moved anything. Handlers receive Nothing as e.
        OnRecuadroZoomChanged(Nothing)
    End Sub

    ''' <summary>
    ''' delta is a share of the span upper-left minus lower-right. Each corner moves by it toward
    ''' the centre, so a positive share zooms in and a negative one zooms out.
    ''' </summary>
    Public Sub VerticalZoom(delta As Coordenada)
        _esqSupIzq.Latitud -= delta.Latitud
        _esqSupIzq.Longitud -= delta.Longitud
        _esqInfDer.Latitud += delta.Latitud
        _esqInfDer.Longitud += delta.Longitud
        OnRecuadroZoomChanged(Nothing)
    End Sub

    ''' <summary>
    ''' Shifts the whole box by delta, keeping its size.
    ''' </summary>
    Public Sub MoveSuperiorIzquierda(delta As Coordenada)
        _esqSupIzq.Latitud += delta.Latitud
        _esqSupIzq.Longitud += delta.Longitud
        _esqInfDer.Latitud += delta.Latitud
        _esqInfDer.Longitud += delta.Longitud
        OnRecuadroSizeChanged(Nothing)
    End Sub

    Public Sub New()

    End Sub

    Public Event RecuadroSizeChanged As EventHandler
    Public Event RecuadroZoomChanged As EventHandler



    Dim _esqSupIzq As Coordenada


    ''' <summary>
    ''' Esquina Superior izquierda del recuadro
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SuperiorIzquierda() As Coordenada
        Get
            Return _esqSupIzq
        End Get
        Set(value As Coordenada)
            _esqSupIzq = value
            ' The first corner assigned becomes the upper-left limit unless a limit is already
            ' defined.
            If Not _limitSupIzq.Defined Then
                _limitSupIzq = value
            End If
            OnRecuadroSizeChanged(Nothing)
        End Set
    End Property
    Dim _esqInfDer As Coordenada

    ''' <summary>
    ''' Esquina inferior Derecha del recuadro
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InferiorDerecha() As Coordenada
        Get
            Return _esqInfDer
        End Get
        Set(value As Coordenada)

            ' Takes the latitude; the longitude follows the pixel aspect ratio, as in CenterToCords.
            _esqInfDer.Latitud = value.Latitud
            _esqInfDer.Longitud = _tamaño.Width / _tamaño.Height * (_esqSupIzq.Latitud - value.Latitud) + _esqSupIzq.Longitud
            OnRecuadroSizeChanged(Nothing)
        End Set
    End Property
    Dim _tamaño As Size

    Public Property Tamaño() As Size
        Get
            Return _tamaño
        End Get
        Set(value As Size)

            With Me
                ' Guards the ratios below from division by zero. With no previous size, the
                ' latitude is kept unchanged.
                If ._tamaño.Height <> 0 And ._tamaño.Width <> 0 Then
                    Dim oldrelation As Double = value.Height / _tamaño.Height
                    Dim oldrelation2 As Double = value.Width / _tamaño.Width

                    _tamaño = value
                    ' Equals SupIzq + r * (InfDer - SupIzq). With latitudes 10 and 0 and height
                    ' going 400 to 800 (r = 2), it gives -10.
                    .InferiorDerecha = New Coordenada(oldrelation * .InferiorDerecha.Latitud _
                                                   + .SuperiorIzquierda.Latitud _
                                                   * (1 - oldrelation), 0)
                Else
                    _tamaño = value
                    .InferiorDerecha = New Coordenada(.InferiorDerecha.Latitud, 0)
                End If
            End With
            OnRecuadroSizeChanged(Nothing)
        End Set
    End Property
    ''' <summary>
    ''' Delta
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Delta() As Coordenada
        Get
            ' The latitude component is negative when the upper-left latitude exceeds the
            ' lower-right one.
            Return New Coordenada(InferiorDerecha.Latitud - SuperiorIzquierda.Latitud, InferiorDerecha.Longitud - SuperiorIzquierda.Longitud)
        End Get
    End Property


    Protected Overridable Sub OnRecuadroSizeChanged(e As EventArgs)
        RaiseEvent RecuadroSizeChanged(Me, e)
    End Sub

    Protected Overridable Sub OnRecuadroZoomChanged(e As EventArgs)
        RaiseEvent RecuadroZoomChanged(Me, e)
    End Sub

    Dim _limitSupIzq, _limitInfDer As Coordenada

    ''' <summary>
    ''' Setea los limites el mapa, para que no salga de la imagen y completar con zeros los lados
    ''' </summary>
    ''' <param name="SupIzq">La esquina superior izquierda de lo maximo</param>
    ''' <param name="InfDer">La Esquina inferior derecha de lo minimo</param>
    ''' <remarks></remarks>
    Public Sub SetLimits(SupIzq As Coordenada, InfDer As Coordenada)
        ' Only stores the limits. No event is raised.
        _limitSupIzq = SupIzq
        _limitInfDer = InfDer
    End Sub

End Class

''' <summary>
''' Lets a property grid expand the value into its own properties.
''' </summary>
Public Class AreaEditor
    Inherits TypeConverter

    Public Overrides Function GetPropertiesSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetProperties(context As ITypeDescriptorContext, value As Object, attributes() As Attribute) As PropertyDescriptorCollection

        ' Filters by attributes only when some are given.
        GetProperties = If(attributes Is Nothing, TypeDescriptor.GetProperties(value), TypeDescriptor.GetProperties(value, attributes))

    End Function

End Class
