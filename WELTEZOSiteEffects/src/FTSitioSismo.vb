''' <summary>
''' Clase que engloba a las Funciones de Transferencia que dependen de Peligrosisdad,
''' tipo de sitio y funciones de transferencia propiamente dichas.
''' </summary>
<System.CLSCompliant(True)> Public Class FTSitioSismo
    Implements IREfectosSitio

    Private mvarTs As Double = 0
    Private mvarSuelo As Byte = 0
    'en las FT, la 1ª dimensión empieza en 1 y es el tipo de peligrosidad. La
    '2ª dimensión es el nivel de aceleración, el máximo. La tercera dimensión
    'es el periodo, empieza por la unidad, como las otras dos.
    Dim mvarFT(,,) As Single

    'El hecho de ofrecer estos datos en la misma clase que las FT debe ser
    ';revisado, pues no son inherentes a cada FT
    Dim mvarPeriodos() As Double
    Dim mvarAcel As Double()

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each axis is sized with its count as upper bound, so index 0 exists but the accessors
    ''' only use 1 to count. Periods and levels stay at zero here, and FT values start at zero.
    ''' </summary>
    Public Sub New(ByVal newNumTipos As Integer, ByVal newNumNiveles As Integer, ByVal _
        newNumPeriodos As Integer)
        'fijamos los valores del período del sitio y del tipo de suelo


        mvarTs = 0
        mvarSuelo = 0

        ReDim mvarFT(newNumTipos, newNumNiveles, newNumPeriodos)
        ReDim mvarPeriodos(newNumPeriodos)
        ReDim mvarAcel(newNumNiveles)
    End Sub

    Public Sub New(ByVal newNumTipos As Integer, ByVal newAcel() As Double, ByVal _
        newPeriods() As Double)
        mvarTs = 0
        mvarSuelo = 0

        ' UBound is the upper index, not the length: an array {0, 1} gives one level, with
        ' index 0 as a placeholder.
        Dim newNumNiveles As Integer = UBound(newAcel)
        Dim newNumPeriodos As Integer = UBound(newPeriods)

        'creemos ahora una matriz con m niveles de peligrosidad y n periodos
        'con interés (no tienen porqué ser equiespaciados). La derivada
        ';de la FT se tabula de forma uniforme.

        ReDim mvarFT(newNumTipos, newNumNiveles, newNumPeriodos)
        ReDim mvarPeriodos(newNumPeriodos)
        ReDim mvarAcel(newNumNiveles)

        ' Element 0 is copied too, so the grids keep the same bounds as the input arrays.
        For i As Integer = 0 To newNumPeriodos
            mvarPeriodos(i) = newPeriods(i)
        Next

        For j As Integer = 0 To newNumNiveles
            mvarAcel(j) = newAcel(j)
        Next

        ' Starts with every FT value at zero; callers fill them through SetFTValue,
        ' HazUnitaria or CurvasAmplificacion.
        HazNula()
    End Sub

    Public Property PeriodoDeSitio() As Double
        Get
            Return mvarTs
        End Get
        Set(ByVal value As Double)
            mvarTs = value
        End Set
    End Property

    Public Property TipoDeSuelo() As Byte
        Get
            Return mvarSuelo
        End Get
        Set(ByVal value As Byte)
            mvarSuelo = value
        End Set
    End Property

    ''' <summary>
    ''' Numero de periodos en la malla de la FT
    ''' </summary>
    ReadOnly Property NumPeriodos() As Integer
        Get
            If mvarFT Is Nothing Then Return 0
            ' The counts come from the FT array bounds, not from the period or level arrays,
            ' so those arrays must be sized to match.
            Return UBound(mvarFT, 3)
        End Get
    End Property

    ''' <summary>
    ''' Numero de niveles de aceleracion en la malla de la FT
    ''' </summary>
    ReadOnly Property NumNiveles() As Integer
        Get
            If mvarFT Is Nothing Then Return 0
            Return UBound(mvarFT, 2)
        End Get
    End Property

    ''' <summary>
    ''' Numero de tipos de sismo en la malla de la FT
    ''' </summary>
    ReadOnly Property NumTiposSismo() As Integer
        Get
            If mvarFT Is Nothing Then Return 0
            Return UBound(mvarFT, 1)
        End Get
    End Property

    ''' <summary>
    ''' Periodo indicado en la malla de la FT
    ''' </summary>
    Default ReadOnly Property Periodo(ByVal index As _
        Integer) As Double
        Get
            ' Index 0 is rejected even though the array holds it; valid indices are 1 to
            ' NumPeriodos.
            If index > 0 And index <= NumPeriodos Then
                Return mvarPeriodos(index)
            Else
                Throw New IndexOutOfRangeException("From Periodo")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Asigna un valor de la FT en un punto
    ''' </summary>
    Public Sub SetFTValue(ByVal iTipo As Integer, ByVal iNivel As Integer, ByVal _
        iPeriodo As Integer, ByVal z As Double)

        ' The same 1-based range check is made on all three axes, so index 0 is never written
        ' through here.
        If iTipo < 1 Or iTipo > NumTiposSismo Then Throw New _
            IndexOutOfRangeException()

        If iNivel < 1 Or iNivel > NumNiveles Then Throw New _
            IndexOutOfRangeException()

        If iPeriodo < 1 Or iPeriodo > NumPeriodos Then Throw New _
            IndexOutOfRangeException()
        mvarFT(iTipo, iNivel, iPeriodo) = z
    End Sub

    ''' <summary>
    ''' Obtiene el valor de la FT en uno de los puntos de la malla
    ''' </summary>
    Public Function GetFTValue(ByVal iTipo As Integer, ByVal iNivel As Integer, ByVal _
        iPeriodo As Integer) As Single

        If iTipo < 1 Or iTipo > NumTiposSismo Then Throw New _
            IndexOutOfRangeException()

        If iNivel < 1 Or iNivel > NumNiveles Then Throw New _
            IndexOutOfRangeException()

        If iPeriodo < 1 Or iPeriodo > NumPeriodos Then Throw New _
            IndexOutOfRangeException()

        Return mvarFT(iTipo, iNivel, iPeriodo)

    End Function

    ''' <summary>
    ''' Devuelve el indice de la malla de periodo inmediatamente
    ''' superior a un periodo indicado. El indice siempre esta 
    ''' entre 2 y NumPeriodos
    ''' </summary>
    Private Function GetIndicePeriodo(ByVal T As Double) As Integer
        'Devuelve el indice de la malla de periodo inmediatamente
        'superior a un periodo indicado. El indice siempre esta 
        'entre 2 y NumPeriodos
        If T <= mvarPeriodos(1) Then
            ' Periods at or below the first grid point map to index 2, so the caller works on
            ' the first segment and extrapolates linearly below the grid.
            Return 2
        ElseIf T >= mvarPeriodos(NumPeriodos) Then
            Return NumPeriodos
        Else
            ' Grid periods must be ascending; the first point not below T closes the interval.
            ' With a grid 0.1, 0.5, 1.0 and T = 0.3 the index is 2.
            For i As Integer = 2 To NumPeriodos
                If mvarPeriodos(i) >= T Then Return i
            Next
            ' Only reachable if the grid is not ascending or T is NaN.
            Throw New IndexOutOfRangeException
        End If
    End Function

    'devuelve punteros (I1 y I2), y pesos (W1 y W2) a aplicar sobre los
    'puntos de la malla para interpolar en el periodo dado. Si los punteros
    'son iguales, vale 0.5 los pesos.
    ''' <summary>
    ''' Devuelve punteros e índices para interpolar linealmente entre los periodos de la
    ''' malla. Cuando son iguales (malla de periodos de un sólo elemento), los pesos son
    ''' iguales y valen 0.5
    ''' </summary>
    Private Function PeriodIndexesAndWeights(ByVal Periodo As Double) As _
        IndexesAndWeights
        Dim res As New IndexesAndWeights
        ' With one period the same point is used twice at half weight, so its value comes back
        ' unchanged.
        If NumPeriodos = 1 Then
            res.I1 = 1
            res.I2 = 1
            res.W1 = 0.5
            res.W2 = 0.5
        Else
            ' With two or more periods I2 is at least 2, so I1 is always I2 - 1 and the
            ' equal-index branch is not reached.
            res.I2 = GetIndicePeriodo(Periodo)
            res.I1 = Math.Max(res.I2 - 1, 1)
            If res.I1 = res.I2 Then
                res.W1 = 0.5
                res.W2 = 0.5
            Else
                ' With periods 0.5 and 1.0 and T = 0.8, W1 = 0.2 / 0.5 = 0.4 and W2 = 0.6.
                ' Outside the grid one weight turns negative, which extrapolates the end
                ' segment.
                res.W1 = (Me.Periodo(res.I2) - Periodo) / (Me.Periodo(res.I2) - Me.Periodo(res.I1))
                res.W2 = 1 - res.W1
            End If
        End If
        Return res
    End Function

    ''' <summary>
    ''' Devuelve el indice de la malla de niveles de aceleración inmediatamente
    ''' superior a un nivel de aceleración indicado.
    ''' </summary>
    Private Function GetIndiceNivel(ByVal Amax As Double) As Integer
        ' Below the first level index 1 is returned, so I1 = I2 = 1 and the first level's
        ' value is used as is. At or above the last level the top segment is used.
        If Amax <= mvarAcel(1) Then
            Return 1
        ElseIf Amax >= mvarAcel(NumNiveles) Then
            Return NumNiveles
        Else
            For i As Integer = 2 To NumNiveles
                If mvarAcel(i) >= Amax Then Return i
            Next
            Throw New IndexOutOfRangeException
        End If
    End Function

    ''' <summary>
    ''' Devuelve punteros e índices para interpolar linealmente entre los niveles de
    ''' aceleración de la malla. Cuando son iguales (malla de niveles de un sólo
    ''' elemento), los pesos son iguales y valen 0.5
    ''' </summary>
    Private Function AccelerationIndexesAndWeights(ByVal Amax As Double) As _
        IndexesAndWeights
        Dim res As New IndexesAndWeights
        ' A single level is used twice at half weight, so acceleration has no effect.
        If NumNiveles = 1 Then
            res.I1 = 1
            res.I2 = 1
            res.W1 = 0.5
            res.W2 = 0.5
        Else
            res.I2 = GetIndiceNivel(Amax)
            res.I1 = Math.Max(res.I2 - 1, 1)
            If res.I1 = res.I2 Then
                res.W1 = 0.5
                res.W2 = 0.5
            Else
                ' With levels 0.1 and 0.3 and Amax = 0.25, W1 = 0.05 / 0.2 = 0.25 and W2 =
                ' 0.75.
                res.W1 = (mvarAcel(res.I2) - Amax) / (mvarAcel(res.I2) - mvarAcel(res.I1))
                res.W2 = 1 - res.W1
            End If
        End If
        Return res
    End Function

    ''' <summary>
    ''' Bilinear interpolation over acceleration and period for one earthquake type; iTipo must
    ''' be 1 to NumTiposSismo or GetFTValue throws.
    ''' </summary>
    Public Function GetFTInterLevelAndPeriod(ByVal iTipo As Integer, ByVal Amax As _
        Double, ByVal Periodo As Double) As Single
        'Está implementado sin más la interpolación en superficie.
        'Lo hacemos únicamente con la FT, sin tener en cuenta el escalado por
        ';la P en el punto, ya que ésta no debe ser amplificada por el sitio.
        'La Peligrosidad en superficie debe calcularse luego de modo adecuado.

        Dim PI As IndexesAndWeights = PeriodIndexesAndWeights(Periodo)
        Dim AI As IndexesAndWeights = AccelerationIndexesAndWeights(Amax)
        'Ahora, hacemos las FT
        Dim f11 As Double = Me.GetFTValue(iTipo, AI.I1, PI.I1) * AI.W1 * PI.W1
        Dim f12 As Double = Me.GetFTValue(iTipo, AI.I1, PI.I2) * AI.W1 * PI.W2
        Dim f21 As Double = Me.GetFTValue(iTipo, AI.I2, PI.I1) * AI.W2 * PI.W1
        Dim f22 As Double = Me.GetFTValue(iTipo, AI.I2, PI.I2) * AI.W2 * PI.W2

        ' The four weights multiply out to (AI.W1 + AI.W2)(PI.W1 + PI.W2) = 1, so an FT
        ' constant at 1.2 returns 1.2.
        Return f11 + f12 + f21 + f22

    End Function

    ''' <summary>
    ''' Construye una FT unitaria
    ''' </summary>
    Public Sub HazUnitaria()
        ' Index 0 is filled too on every axis, though the accessors never read it.
        For i As Integer = 0 To NumPeriodos
            For j As Integer = 0 To NumNiveles
                For k As Integer = 0 To NumTiposSismo
                    mvarFT(k, j, i) = 1
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Construye una FT nula (con todos los valores iguales a 0)
    ''' </summary>
    Public Sub HazNula()
        For i As Integer = 0 To NumPeriodos
            For j As Integer = 0 To NumNiveles
                For k As Integer = 0 To NumTiposSismo
                    mvarFT(k, j, i) = 0
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Permite que una FT tome los valores de otra
    ''' </summary>
    Public Sub Iguala(ES As FTSitioSismo)

        ' Only the site period is copied; the soil type keeps its previous value.
        mvarTs = ES.mvarTs

        ' The array is rebuilt from the source bounds, so this instance takes the source's
        ' shape whatever its own was, and every value is copied into the new array.
        ReDim mvarFT(ES.NumTiposSismo, ES.NumNiveles, ES.NumPeriodos)
        For i As Integer = 0 To ES.NumPeriodos
            For j As Integer = 0 To ES.NumNiveles
                For k As Integer = 0 To ES.NumTiposSismo
                    mvarFT(k, j, i) = ES.mvarFT(k, j, i)
                Next
            Next
        Next

        ReDim mvarAcel(ES.NumNiveles)
        For i As Integer = 0 To ES.NumNiveles
            mvarAcel(i) = ES.mvarAcel(i)
        Next

        ReDim mvarPeriodos(ES.NumPeriodos)
        For i As Integer = 0 To ES.NumPeriodos
            mvarPeriodos(i) = ES.mvarPeriodos(i)
        Next


    End Sub

    ''' <summary>
    ''' Obtiene la amplificación espectral sin tener en cuenta los efectos de sitio
    ''' </summary>
    Public Function GetAmplitude(Optional ByVal JPeriodo As Integer = 1, _
        Optional ByVal nivelAceleracion As Double = 0, Optional TipoSismo As _
        Integer = 0) As Double _
        Implements IREfectosSitio.GetAmplitude

        ' JPeriodo indexes the period grid directly, with no interpolation and no range check.
        ' TipoSismo = 0 averages over all earthquake types; any other value takes that type
        ' only.
        Dim J1 As Integer
        Dim J2 As Integer
        Dim toret As Double
        Dim iTipStart As Integer
        Dim iTipEnd As Integer

        If TipoSismo = 0 Then
            iTipStart = 1
            iTipEnd = NumTiposSismo
        Else
            iTipStart = TipoSismo
            iTipEnd = TipoSismo
        End If

        Dim RefAgM As Double

        Dim DeltaAgM As Double 'es l. interv. en q podria estar
        Dim M1 As Double
        Dim M2 As Double
        Dim Ux As Double
        Dim Uy As Double

        'Localizamos el intervalo del nivel de aceleracion en q esta
        If NumNiveles = 1 Then
            J1 = 1
            J2 = 1

        Else
            RefAgM = nivelAceleracion
            ' Accelerations at or beyond either end level are held at that level; nothing is
            ' extrapolated here, unlike the period weights.
            If RefAgM <= mvarAcel(1) Then
                J1 = 1
                J2 = 1
                GoTo salida
            End If

            If RefAgM >= mvarAcel(NumNiveles) Then
                J1 = NumNiveles
                J2 = NumNiveles
                GoTo salida
            End If
            ' Intervals are open below and closed above: an acceleration equal to level j + 1
            ' falls in (j, j + 1) with M2 = 1. Levels must be ascending to match.
            For j = 1 To NumNiveles - 1
                If nivelAceleracion > mvarAcel(j) And nivelAceleracion <= _
                   mvarAcel(j + 1) Then
                    J1 = j
                    J2 = J1 + 1
                    Exit For
                End If
            Next

        End If

salida:

        If J1 = J2 Then
            toret = 0.0
            For i = iTipStart To iTipEnd
                toret += mvarFT(i, J2, JPeriodo)
            Next
            ' The sum is divided by the number of types taken; with TipoSismo = 0 and three
            ' types, three values are added and divided by 3.
            Return toret / (iTipEnd - iTipStart + 1)
        Else
            ' With levels 0.1 and 0.3 and 0.25, M2 = 0.75 and M1 = 0.25, the same weights as
            ' AccelerationIndexesAndWeights.
            M2 = (nivelAceleracion - mvarAcel(J1)) / (mvarAcel(J2) - mvarAcel(J1))
            M1 = 1.0 - M2
            toret = 0.0
            For iTipSismo = iTipStart To iTipEnd
                Uy = mvarFT(iTipSismo, J1, JPeriodo)

                Ux = mvarFT(iTipSismo, J2, JPeriodo)

                toret += M1 * Uy + M2 * Ux
            Next
            Return toret / (iTipEnd - iTipStart + 1)
        End If
    End Function

    ''' <summary>
    ''' Builds a one-type, one-level FT on the periods in Testr; the level grid {0, 1} has a
    ''' single level at index 1, so acceleration never changes the result.
    ''' </summary>
    Public Shared Function FTFuera(ByVal Suelo As Byte, ByVal Testr() As Double) As _
        FTSitioSismo
        'Devuelve una FT según el tipo de suelo

        FTFuera = New FTSitioSismo(1, New Double() {0, 1}, Testr)
        Select Case Suelo
            Case 1 'Muestra blanda
                FTFuera.HazUnitaria()
                FTFuera.mvarSuelo = 1
            Case 2 ' NSR-98 y CCP-03 para Seismodule
                For i As Integer = 1 To FTFuera.NumPeriodos
                    For j As Integer = 1 To FTFuera.NumNiveles
                        For k As Integer = 1 To FTFuera.NumTiposSismo
                            ' Both closed-form cases divide by the same period curve; only the
                            ' numerator curve differs by soil.
                            FTFuera.mvarFT(k, j, i) = _
                                ((1 + 23 * (FTFuera.mvarPeriodos(i) ^ 1.8)) / _
                                (1 + 22 * (FTFuera.mvarPeriodos(i) ^ 3.35))) / _
                                ((1 + 25 * FTFuera.mvarPeriodos(i) ^ 1.5) / _
                                (1 + 35 * FTFuera.mvarPeriodos(i) ^ 2.94))
                        Next
                    Next
                Next
                FTFuera.mvarSuelo = 2
            Case 0, 3, 4
                'sin matices
                For i As Integer = 1 To FTFuera.NumPeriodos
                    For j As Integer = 1 To FTFuera.NumNiveles
                        For k As Integer = 1 To FTFuera.NumTiposSismo
                            FTFuera.mvarFT(k, j, i) = _
                                ((0.9 + 8.6 * FTFuera.mvarPeriodos(i) ^ 1.2) / _
                                (1 + 5 * FTFuera.mvarPeriodos(i) ^ 2.8)) / _
                                ((1 + 25 * FTFuera.mvarPeriodos(i) ^ 1.5) / _
                                (1 + 35 * FTFuera.mvarPeriodos(i) ^ 2.94))
                        Next

                    Next
                    ' Soils 0, 3 and 4 all store soil type 3.
                    FTFuera.mvarSuelo = 3
                Next
        End Select

        'damos valor 1 a I.S. para garantizar comportamiento
        'lineal del sist. en P. blandos
        For i As Integer = 1 To FTFuera.NumPeriodos
            For j As Integer = 1 To FTFuera.NumNiveles
                For k As Integer = 1 To FTFuera.NumTiposSismo
                    ' The floor at 1 applies to every soil, so this FT never reduces shaking;
                    ' any soil code not listed above ends with all values equal to 1.
                    If FTFuera.mvarFT(k, j, i) < 1 Then FTFuera.mvarFT(k, j, i) = 1
                Next
            Next
        Next
    End Function

    ''' <summary>
    ''' Asigna los periodos de la malla de la FT desde un xml SOLAMENTE
    ''' </summary>
    Public Property PeriodosXml() As Double()
        Get
            ' The getter returns the internal array itself, so a caller changing it changes
            ' the grid.
            Return mvarPeriodos
        End Get
        Set(value As Double())
            ' The setter replaces the period grid without resizing the FT, so NumPeriodos
            ' still follows the FT array.
            ReDim mvarPeriodos(UBound(value))
            For i As Integer = 0 To UBound(value)
                mvarPeriodos(i) = value(i)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Asigna los nveles de la malla de la FT desde un xml SOLAMENTE
    ''' </summary>
    Public Property NivelesXml() As Double()
        Get
            Return mvarAcel
        End Get
        Set(value As Double())
            ReDim mvarAcel(UBound(value))
            For i As Integer = 0 To UBound(value)
                mvarAcel(i) = value(i)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Devuelve la disponibilidad de los datos como curvas de 
    ''' amplificación solamente en XML. Las ordena por nivel de aceleración
    ''' </summary>
    Public Property CurvasAmplificacion() As List(Of FTSimple)
        Get

            ' One curve per type and level, with period index 0 unused; the list goes by type,
            ' then by acceleration level.
            Dim toret As New List(Of FTSimple)

            For ty As Integer = 1 To Me.NumTiposSismo
                For ni As Integer = 1 To Me.NumNiveles
                    Dim ampli As New FTSimple
                    ampli.IDTipoSismo = ty
                    ampli.IDNivelAceleracion = ni
                    ReDim ampli.Amplificacion(Me.NumPeriodos)
                    For i As Integer = 1 To Me.NumPeriodos
                        ampli.Amplificacion(i) = Me.mvarFT(ty, ni, i)
                    Next
                    toret.Add(ampli)
                Next
            Next

            Return toret
        End Get
        Set(value As List(Of FTSimple))

            ' The type count comes from the largest IDTipoSismo given, but levels and periods
            ' keep the current FT bounds, so the FT must already be sized before this is set.
            Dim numTipos As Integer = 0

            For Each Ampli As FTSimple In value
                numTipos = Math.Max(numTipos, Ampli.IDTipoSismo)
            Next

            ' ReDim without Preserve clears every previous FT value.
            ReDim mvarFT(numTipos, Me.NumNiveles, Me.NumPeriodos)

            ' Marks each filled point so that a missing one can be found after loading.
            Dim llenado(numTipos, Me.NumNiveles, Me.NumPeriodos) As Boolean

            For ty As Integer = 1 To Me.NumTiposSismo
                For ni As Integer = 1 To Me.NumNiveles
                    For per As Integer = 1 To Me.NumPeriodos
                        llenado(ty, ni, per) = False
                    Next
                Next
            Next

            For Each ampli As FTSimple In value
                ' Curves with a level or type beyond the grid are dropped, as are periods
                ' beyond NumPeriodos; a later duplicate curve overwrites an earlier one.
                If ampli.IDNivelAceleracion <= Me.NumNiveles And ampli.IDTipoSismo <= Me.NumTiposSismo Then
                    For i As Integer = 1 To ampli.NumPeriodos
                        If i <= Me.NumPeriodos Then
                            Me.mvarFT(ampli.IDTipoSismo, ampli.IDNivelAceleracion, i) = ampli.Amplificacion(i)
                            llenado(ampli.IDTipoSismo, ampli.IDNivelAceleracion, i) = True
                        End If
                    Next
                End If
            Next

            ' Every type, level and period from 1 up must be covered by some curve, or the
            ' whole set fails and the FT is left partly filled.
            For ty As Integer = 1 To Me.NumTiposSismo
                For ni As Integer = 1 To Me.NumNiveles
                    For per As Integer = 1 To Me.NumPeriodos
                        If Not llenado(ty, ni, per) Then
                            Throw New Exception("No se han dado todos los elementos en una FT por puntos")
                        End If
                    Next
                Next
            Next
        End Set
    End Property
End Class

''' <summary>
''' Index pair and weights for one interpolation axis; W1 goes with I1, W2 with I2, and they sum
''' to 1.
''' </summary>
Public Class IndexesAndWeights
    Public I1 As Integer
    Public I2 As Integer
    Public W1 As Double
    Public W2 As Double
End Class

''' <summary>
''' Representa a una funcion de transferencia directa, asociada a un valor
''' de aceleracion máxima, para un tipo de peligrosidad determinado
''' </summary>
<System.CLSCompliant(True)> Public Class FTSimple

    ''' <summary>
    ''' Identificativo del tipo de sismo con que se calculó
    ''' </summary>
    Public IDTipoSismo As Integer = 1

    ''' <summary>
    ''' Identificativo del nivel de aceleracion
    ''' </summary>
    Public IDNivelAceleracion As Integer = 1

    ''' <summary>
    ''' Amplificacion
    ''' </summary>
    Public Amplificacion() As Double

    ''' <summary>
    ''' Numero de periodos en la malla de la FT
    ''' </summary>
    ReadOnly Property NumPeriodos() As Integer
        Get
            If Amplificacion Is Nothing Then Return 0
            ' Upper bound, not length: index 0 of Amplificacion is not counted as a period.
            Return UBound(Amplificacion)
        End Get
    End Property

End Class
