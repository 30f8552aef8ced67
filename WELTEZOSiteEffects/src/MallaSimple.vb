Imports WELTEZO.FileTypes
Imports Crisis.Geometry

<System.CLSCompliant(True)> Public Class MallaSimple


    ''' <summary>
    ''' Grid read from the .grd file; here it only decides whether a point is inside and
    ''' supplies the header.
    ''' </summary>
    Private mvarTs As ModGRN

    Dim mvarArchivoBase As String

    ''' <summary>
    ''' Lista de periodos considerados en la malla
    ''' </summary>
    Private mvarPeriodos() As Double

    ''' <summary>
    ''' Lista de amplificaciones correspondientes en sí mismas
    ''' a un sitio de tipo medio
    ''' </summary>
    Private mvarAmpli() As Double


    ''' <summary>
    ''' Numero de periodos en la malla de la FT
    ''' </summary>
    ReadOnly Property NumPeriodos() As Integer
        Get
            If mvarPeriodos Is Nothing Then Return 0
            Return UBound(mvarPeriodos)
        End Get
    End Property

    Public Sub Close()
        mvarTs.Clear()
        ReDim mvarPeriodos(-1)
        ReDim mvarAmpli(-1)
        mvarArchivoBase = ""
    End Sub

    Public Function GetSiteEffectsFromGrid(punto As Crisis.Geometry.PointType, PeriodosDeseados() As Double) As IREfectosSitio

        ' A single acceleration level at index 1, with 0 as a placeholder, so the returned FT
        ' does not vary with acceleration.
        Dim AlMenosUno As Double() = New Double() {0, 10000}
        Dim Resultado As New FTSitioSismo(1, AlMenosUno, PeriodosDeseados)
        ' Outside the grid the FT is unity, that is, no amplification.
        If Not mvarTs.InsideGrid(punto) Then
            'para el caso de que no tengamos respuesta, consideramos 
            ';la FT unitaria
            Resultado.HazUnitaria()
            Resultado.TipoDeSuelo = 1 'medio
        Else
            'Suponemos postulado el periodo de sitio, unificado
            ';Cornell y Lee es el grid. Suponemos, pues, resp. M.E.
            Resultado.PeriodoDeSitio = PeriodoDeSitio(punto)
            Resultado.TipoDeSuelo = 1
            'dentro del grid, cada caso es diferente utilizando la misma
            ';interpolación bilineal
            Dim z As Double
            ' Index 0 of PeriodosDeseados is skipped to match the 1-based FT grid; inside the
            ' grid the amplification depends only on period, not on position.
            For i As Integer = 1 To UBound(PeriodosDeseados)
                z = Interpola(PeriodosDeseados(i))
                Resultado.SetFTValue(1, 1, i, z)
            Next


        End If
        Return Resultado
    End Function

    Private Function Interpola(T As Double) As Double
        'la interpolación debe hacerse en logarítmos
        If T <= mvarPeriodos(1) Then Return mvarAmpli(1)
        If T >= mvarPeriodos(NumPeriodos) Then Return mvarAmpli(NumPeriodos)
        For i As Integer = 2 To NumPeriodos
            If T <= mvarPeriodos(i) Then

                Dim x, x1, x2, y, y1, y2 As Double
                ' Linear in log-log: periods 0.1 and 1.0 with amplifications 1 and 10 give
                ' about 3.16 at T = 0.316. Periods and amplifications must be positive for
                ' Log10.
                x = Math.Log10(T)
                x1 = Math.Log10(Me.mvarPeriodos(i - 1))
                x2 = Math.Log10(Me.mvarPeriodos(i))
                y1 = Math.Log10(Me.mvarAmpli(i - 1))
                y2 = Math.Log10(Me.mvarAmpli(i))

                Dim pendiente As Double = (y2 - y1) / (x2 - x1)
                y = y1 + pendiente * (x - x1)
                Return 10 ^ y

            End If
        Next

        ' Only reached if the period table is not ascending or T is NaN.
        Throw New Exception("Error interpolando FT simple")
    End Function


    Public ReadOnly Property MyGridHeader As GridHeader
        Get
            Return mvarTs.MyGridHeader
        End Get

    End Property

    Public Function OpenRead(ByVal archivoBase As String) As System.Collections.ArrayList
        Dim toret As New ArrayList

        ' Both the .grd and .ft files must exist; missing ones are reported together and
        ' nothing is read. Errors come back in the returned list.
        If Not System.IO.File.Exists(archivoBase & ".grd") Then
            toret.Add("No existe el archivo " & archivoBase & ".grd")
        End If
        If Not System.IO.File.Exists(archivoBase & ".ft") Then
            toret.Add("No existe el archivo " & archivoBase & ".ft")
        End If
        If toret.Count > 0 Then Return toret
        mvarTs.ReadGRNFromFile(archivoBase & ".grd")
        mvarArchivoBase = archivoBase

        Dim nf As Integer = FreeFile()
        Try
            ' The .ft file holds a count followed by period and amplification pairs, stored
            ' from index 1. A read error is returned as a message, and FileClose runs in every
            ' case.
            FileOpen(nf, archivoBase & ".ft", OpenMode.Input)
            Dim nP As Integer = 0
            'lectura de los datos
            Input(nf, nP)
            ReDim mvarPeriodos(nP)
            ReDim mvarAmpli(nP)
            For i As Integer = 1 To nP
                Input(nf, mvarPeriodos(i))
                Input(nf, mvarAmpli(i))
            Next
            Return toret
        Catch ex As Exception
            toret.Add(ex.Message)
            Return toret
        Finally
            FileClose(nf)
        End Try
    End Function

    ''' <summary>
    ''' En esta versión de efectos de sitio, todos los edificios quedan homogeneizados
    ''' y relacionados con dos suelos. Con independencia de su situación, se considera
    ''' que el edificio descansa sobre suelo medio. Así, el periodo de sitio es fijo,
    ''' que es el pasado por la malla, a todo punto donde se inquiera.
    ''' </summary>
    ReadOnly Property PeriodoDeSitio(posicion As PointType) As Double
        Get
            ' The same site period is returned for every position.
            Return 0.5
        End Get
    End Property
End Class
