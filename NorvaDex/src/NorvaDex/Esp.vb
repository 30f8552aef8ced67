' Loads six seismic site-effect grids and an input spectrum from folders beside the assembly. For
' a site it builds one spectrum per epoch by scaling the input spectrum with each grid's ratios,
' optionally damping them by a Ts ratio. It then reduces the included epochs to a per-period
' maximum that is handed to ParametrosEspectro.Envuelve. CargaForma must run first, because it
' sizes Mallas, MIncluir, Periodos and EspectroEntrada, which every other method reads; grids are
' stored 1-based with slot 0 unused. Grid 1 supplies the period list, grid size and bounds, and
' grid 2 supplies the Ts returned to callers. Malla_EfectoSismo adds batch reads to the base grid
' class: spectra for many sites from the ".ft" file and Ts for many points.
Imports System.Reflection
Imports System.Drawing
Imports Crisis.Geometry
Imports WELTEZO.MiniGraph
Imports WELTEZO.FileTypes
Imports System.IO
Namespace NorvaDex
Public Class Esp
    ''' <summary>
    ''' Set to 6 in CargaForma and zero before it. The grid and curve arrays run 1..NumEpocas, while
    ''' MIncluir runs 0..NumEpocas-1.
    ''' </summary>
    Private NumEpocas As Integer
    ''' <summary>
    ''' Index 0 is never filled. Slot i holds the grid loaded from ArrNames(i).
    ''' </summary>
    Private Mallas() As Malla_EfectoSismo
    ''' <summary>
    ''' Copied from grid 1's periods with element 0 unused and element 1 forced to 0. It serves as
    ''' the abscissa list of every curve built here.
    ''' </summary>
    Private Periodos() As Double
    ''' <summary>
    ''' The Seleccion methods treat NumPuntos &lt;= 0 as a zero spectrum and return Nothing instead
    ''' of computing.
    ''' </summary>
    Private EspectroEntrada As Curva
    ''' <summary>
    ''' IncluirEpoca maps epoch n to MIncluir(n-1), so these flags are 0-based while the epochs are
    ''' 1-based.
    ''' </summary>
    Private MIncluir() As Boolean
    ''' <summary>
    ''' The ByRef parameter shadows the Mallas field, so inside this method Mallas is the Boolean
    ''' flag array and the grids are reached through Me.Mallas. The parameter itself is only read.
    ''' </summary>
    Public Function CargaForma(ByRef Mallas As Boolean()) As Boolean
        'Carga los archivos y configura los arreglos necesarios para trabajar

        'Encuentra Directorio base
        Dim i As Integer
        Dim directorio As String
        Dim ArrNames() As String
        '*************************************************
        'Rutina de dimensionamiento dinamico de mallas
        '*************************************************
        NumEpocas = 6

        ' ReDim to NumEpocas gives 7 slots (0..6), and slot 0 stays Nothing.
        ReDim Me.Mallas(NumEpocas)
        EspectroEntrada = New Curva(2)
        ' This must precede IncluirMallas, which writes into MIncluir. Flags the caller does not
        ' supply stay False after this ReDim.
        ReDim MIncluir(NumEpocas - 1)
        IncluirMallas(Mallas)

        ' CodeBase is a URI; its LocalPath is the file-system path (cutting "file:\" off leaves a
        ' relative path under Mono).
        directorio = IO.Path.GetDirectoryName(New Uri(Reflection.Assembly.GetAssembly(GetType(ParametrosEspectro)).CodeBase).LocalPath) + "\System"

        ' Carga Mallas
        ReDim ArrNames(NumEpocas)
        ' Slot 0 is skipped to match the 1-based grid slots. Each path is a base name without an
        ' extension.
        ArrNames(1) = directorio & "\Mallas Futuras\Malla1985\ES_DF1985"
        ArrNames(2) = directorio & "\Mallas Futuras\Malla2010\ES_DF2010"
        ArrNames(3) = directorio & "\Mallas Futuras\Malla2030\ES_DF2030"
        ArrNames(4) = directorio & "\Mallas Futuras\Malla2050\ES_DF2050"
        ArrNames(5) = directorio & "\Mallas Futuras\Malla2100\ES_DF2100"
        ArrNames(6) = directorio & "\Mallas Futuras\Malla Tmin\ES_DFTmin"

        ' This is reassigned with each grid's result, so only the current grid's errors are
        ' checked.
        Dim descripciones As New ArrayList
        For i = 1 To NumEpocas
            Me.Mallas(i) = New Malla_EfectoSismo()
            descripciones = Me.Mallas(i).OpenRead(ArrNames(i))
            ' OpenRead returns its errors: loading stops at the first grid that has any; later
            ' slots stay Nothing and the input spectrum is not read.
            If (descripciones.Count > 0) Then Return False
        Next

        ' All epochs use grid 1's period count and abscissas.
        ReDim Periodos(Me.Mallas(1).NumPeriodos)
        For i = 1 To Me.Mallas(1).NumPeriodos
            Periodos(i) = Me.Mallas(1).Periodo(i)
        Next
        ' The first abscissa is forced to 0 here, as LeeEspectro also does for the input spectrum,
        ' so both start at zero period.
        Periodos(1) = 0.0

        ' This sits outside any Try. A missing or malformed spectrum file throws from here instead
        ' of making CargaForma return False.
        LeeEspectro(directorio & "\Espectros de entrada\EPU_250años_Caso7.txt")

        Return True
    End Function

    ''' <summary>
    ''' Any exception, such as a call before CargaForma or after a failed load left Mallas(1) unset,
    ''' yields 0.
    ''' </summary>
    Public ReadOnly Property deltaX() As Double

        Get
            Try
                Return Mallas(1).MyGridHeader.Dx
            Catch
                Return 0.0
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Same fallback as deltaX: 0 when grid 1's header can't be reached.
    ''' </summary>
    Public ReadOnly Property deltaY() As Double

        Get
            Try
                Return Mallas(1).MyGridHeader.Dy
            Catch
                Return 0.0
            End Try
        End Get
    End Property
    '**********************************************************************************************
    Private Sub LeeEspectro(ByVal archesp As String)
        'Lee el espectro de entrada
        Dim i, numpt As Integer
        Dim T(), A() As Double
        Dim sr As StreamReader
        Dim s As String
        Dim words() As String
        Dim separators() As Char = {CChar(","), CChar(" ")}

        ' The file holds a point count on the first line, then one line per point with period and
        ' ordinate separated by commas or spaces. Columns after the second are ignored.
        sr = New StreamReader(archesp)

        ' Convert.ToInt16 caps the count at 32767 and throws if the first line is not an integer.
        numpt = Convert.ToInt16(sr.ReadLine)

        ' Index 0 of T and A stays 0, because points are stored from 1.
        ReDim T(numpt)
        ReDim A(numpt)

        For i = 1 To numpt
            s = sr.ReadLine
            ' RemoveEmptyEntries lets "0.1, 0.5" or runs of spaces yield exactly two words. A line
            ' with fewer than two values throws at words(1).
            words = s.Split(separators, StringSplitOptions.RemoveEmptyEntries)
            T(i) = Convert.ToDouble(words(0))
            A(i) = Convert.ToDouble(words(1))
            ' The first point's period is overwritten with 0, whatever the file says.
            If i = 1 Then
                T(i) = 0.0
            End If
        Next

        EspectroEntrada.SetValues(T, A, 0)

        sr.Close()
    End Sub
    '**********************************************************************************************
    Private Function CalculaEspectros(ByVal Site As PointType) As Curva()
        'Creamos los espectros

        Dim iEpoca As Integer
        Dim C As Double

        Dim Ts_De_Filtrada As Double
        Dim Espectro_De_Filtrada() As Double

        ' C is the exponent of the blend ratio. At 1.0 the ratio enters linearly.
        C = 1.0

        ' The reference Ts for the blend comes from grid 2 at the site.
        Ts_De_Filtrada = Mallas(2).GetTs(Site)
        Espectro_De_Filtrada = Mallas(2).GetSpectrum(Site, 1, 1)

        ' Element 0 is left Nothing, and consumers such as EnvolventeV2 read epochs from 1.
        Dim returnArray(NumEpocas) As Curva

        For iEpoca = 1 To NumEpocas

            Dim Espectro() As Double
            Dim Espectro_Salida() As Double

            Espectro = Mallas(iEpoca).GetSpectrum(Site, 1, 1)
            Dim Ts_Espectro = Mallas(iEpoca).GetTs(Site)


            ReDim Espectro_Salida(Mallas(iEpoca).NumPeriodos)

            For i = 1 To Mallas(1).NumPeriodos
                ' The input spectrum's ordinate at this period is kept, and the grid's value
                ' becomes a multiplier on it.
                Espectro_Salida(i) = EspectroEntrada.To_GetY(Periodos(i))
                Dim Pseudo As Double = Espectro(i)

                ' Worked example: grid Ts 0.8, reference 1.1 and grid value 2.0 give ratio 0.3/0.6
                ' = 0.5, so Pseudo = 1 + 0.5*1.0 = 1.5. An input ordinate of 0.3 then yields 0.45.
                ' When the grid Ts is at or below 0.5 the ratio clamps to 0 and Pseudo is 1.
                If Ts_Espectro < Ts_De_Filtrada Then
                    ' Same blend as in the other versions, ratio clamped at 0, with the reference Ts
                    ' taken from grid 2. The input ordinate is kept in Espectro_Salida and the result
                    ' overwrites Espectro, which becomes the curve ordinates.
                    Pseudo = 1.0 + (Math.Max((Ts_Espectro - 0.5) / (Ts_De_Filtrada - 0.5), 0) ^ C * (Espectro(i) - 1.0))
                End If

                ' When the grid Ts is not below the reference, Pseudo is the unmodified grid
                ' value, so the output is input times grid ratio.
                Espectro(i) = Espectro_Salida(i) * Pseudo
            Next

            returnArray(iEpoca) = New Curva(1)
            returnArray(iEpoca).SetValues(Periodos, Espectro, 0)
        Next

        CalculaEspectros = returnArray

    End Function
    '**********************************************************************************************
    Private Function CalculaEspectros_2016v1(ByVal Site As PointType) As Curva()
        'Creamos los espectros

        Dim iEpoca As Integer
        Dim C As Double

        Dim Ts_De_Filtrada As Double

        C = 1.0

        ' Unlike CalculaEspectros, the reference Ts here is grid 1's. Epoch 1 therefore always
        ' takes the unfiltered branch, since its Ts equals the reference.
        Ts_De_Filtrada = Mallas(1).GetTs(Site)
        Dim returnArray(NumEpocas) As Curva

        For iEpoca = 1 To NumEpocas

            Dim Ts_Espectro As Double = Mallas(iEpoca).GetTs(Site)
            Dim Espectro() As Double = Mallas(iEpoca).GetSpectrum(Site, 1, 1)

            If Ts_Espectro < Ts_De_Filtrada Then
                For i = 1 To Mallas(1).NumPeriodos
                    ' f does not depend on i. If the reference is exactly 0.5, the numerator is
                    ' negative and the division gives -Infinity, which Math.Max clamps to 0. The
                    ' output is then just the input spectrum.
                    Dim f As Double = Math.Max((Ts_Espectro - 0.5) / (Ts_De_Filtrada - 0.5), 0)
                    Espectro(i) = EspectroEntrada.To_GetY(Periodos(i)) * (1 + (f ^ C * (Espectro(i) - 1.0)))
                Next
            Else
                'filter does not apply
                For i = 1 To Mallas(1).NumPeriodos
                    'output spectrum
                    Espectro(i) = EspectroEntrada.To_GetY(Periodos(i)) * Espectro(i)
                Next
            End If

            returnArray(iEpoca) = New Curva(1)
            returnArray(iEpoca).SetValues(Periodos, Espectro, 0)

        Next

        Return returnArray

    End Function

    ''' <summary>
    ''' The result is indexed (site, epoch), with sites 0-based and epochs 1..NumEpocas; column 0
    ''' stays Nothing. It returns Nothing for a Nothing or empty site array.
    ''' </summary>
    Private Function CalculaMultiEspectros_2016v1(ByVal Site() As PointType) As Curva(,)
        'Creamos los espectros

        If Site Is Nothing Then Return Nothing
        Dim numSites As Integer = Site.Length
        If numSites <= 0 Then Return Nothing

        Dim C As Double = 1.0
        Dim numPeriodos As Integer = Mallas(1).NumPeriodos

        ' The reference Ts comes from grid 2, one value per site in the same order as Site.
        Dim ts_DeFiltrada As Double() = Mallas(2).GetMultiTs(Site)

        Dim returnArray(,) As Curva
        ReDim returnArray(numSites - 1, NumEpocas)
        ' The input spectrum is evaluated once for all periods and reused for every site and
        ' epoch. It is indexed like Periodos.
        Dim espectroEntrada_Periodos As Double() = EspectroEntrada.To_GetMultiY(Periodos)
        For iEpoca = 1 To NumEpocas

            Dim ts_Espectro As Double() = Mallas(iEpoca).GetMultiTs(Site)
            ' This is the (site, period) matrix of grid ratios for this epoch, read in one pass
            ' over the grid file.
            Dim espectros(,) As Double = Mallas(iEpoca).GetMultipleSpectrum(Site, 1, 1)

            For iSite As Integer = 0 To numSites - 1
                ' Each site gets its own array of numPeriodos+1 elements, with element 0 left at
                ' 0.
                Dim espectro As Double() = New Double(numPeriodos) {}
                ' The blend matches CalculaEspectros_2016v1, but each site is compared with its
                ' own reference Ts.
                If ts_Espectro(iSite) < ts_DeFiltrada(iSite) Then
                    For i As Integer = 1 To numPeriodos
                        Dim f As Double = Math.Max((ts_Espectro(iSite) - 0.5) / (ts_DeFiltrada(iSite) - 0.5), 0)
                        espectro(i) = espectroEntrada_Periodos(i) * (1 + (f ^ C * (espectros(iSite, i) - 1.0)))
                    Next
                Else
                    'filter does not apply
                    For i As Integer = 1 To numPeriodos
                        'output spectrum
                        espectro(i) = espectroEntrada_Periodos(i) * espectros(iSite, i)
                    Next
                End If
                returnArray(iSite, iEpoca) = New Curva(1)
                returnArray(iSite, iEpoca).SetValues(Periodos, espectro, 0)
            Next

        Next

        Return returnArray
    End Function

    ''' <summary>
    ''' Only grid 1 is read here. Instead of each grid's own Ts, six Ts values are synthesized,
    ''' evenly spaced from a minimum up to grid 1's Ts at the site.
    ''' </summary>
    Private Function CalculaEspectros_2016v2(ByVal Site As PointType) As Curva()
        'Creamos los espectros

        'Create suitable filtered spectra
        '"Ts_For_Creating_Filtered_Spectra" is the period at which the filtered spectra shall cross zero
        Dim C As Double = 1.0


        Dim TsForCreatingFilteredSpectra As Double = Mallas(1).GetTs(Site)
        Dim Average_spectrum_before_filtering() As Double
        ' A non-positive grid Ts is replaced by 0.5. This makes Tmin 0.5 and the step 0, so every
        ' epoch equals the reference and no filtering occurs.
        If TsForCreatingFilteredSpectra <= 0.0 Then TsForCreatingFilteredSpectra = 0.5
        Average_spectrum_before_filtering = Mallas(1).GetSpectrum(Site, 1, 1)
        '"Tmin_For_Creating_Filtered_Spectra" is the smallest Ts that shall lead to a "filtered spectrum"
        Dim Tmin_For_Creating_Filtered_Spectra As Double = Math.Min(0.7, TsForCreatingFilteredSpectra)
        ' Example: with a grid Ts of 1.2, Tmin = 0.7 and the step is 0.5/5 = 0.1, so the epochs
        ' use 0.7, 0.8 … 1.2. With a grid Ts below 0.7, Tmin equals it, the step is 0 and all
        ' epochs are unfiltered.
        Dim delta_Ts_For_Creating_Filtered_Spectra As Double = (TsForCreatingFilteredSpectra - Tmin_For_Creating_Filtered_Spectra) / Math.Max((NumEpocas - 1), 1)

        '"iEpoch" is the epoch index (interval: [1,6])
        Dim returnArray(NumEpocas) As Curva
        For iEpoch = 1 To NumEpocas
            'Create a spectrum that can be modified
            Dim Ts_Filtered_Spectrum = Tmin_For_Creating_Filtered_Spectra + (iEpoch - 1) * delta_Ts_For_Creating_Filtered_Spectra
            Dim filteredSpectrum_Curve As New Curva
            Dim Average_Sa() As Double
            ReDim Average_Sa(Mallas(1).NumPeriodos)
            Dim Average_signed_filled_spectrum() As Double
            ReDim Average_signed_filled_spectrum(Mallas(1).NumPeriodos)
            Dim i As Integer
            For i = 1 To Mallas(1).NumPeriodos
                ' Periods are scaled by epoch Ts over grid Ts, so a smaller epoch Ts shifts the
                ' averaged spectrum toward shorter periods. For example, 1.2 maps to 0.7 for epoch
                ' 1 in the example above.
                Average_Sa(i) = (Mallas(1).Periodo(i) / TsForCreatingFilteredSpectra) * Ts_Filtered_Spectrum
                Average_signed_filled_spectrum(i) = Average_spectrum_before_filtering(i)
                If Ts_Filtered_Spectrum >= TsForCreatingFilteredSpectra Then
                    'filter does not apply
                Else
                    Dim f As Double = Math.Max((Ts_Filtered_Spectrum - 0.5) / (TsForCreatingFilteredSpectra - 0.5), 0)
                    ' The blend is the same as in the other methods. Epoch 1 in the example gets f
                    ' = 0.2/0.7 ≈ 0.286, so a grid value of 2.0 becomes about 1.286.
                    Average_signed_filled_spectrum(i) = 1.0 + (f ^ C * (Average_signed_filled_spectrum(i) - 1.0))
                End If
            Next
            filteredSpectrum_Curve.SetValues(Average_Sa, Average_signed_filled_spectrum, 0)


            Dim Average_Sa_At_Mallas_Periods() As Double
            ReDim Average_Sa_At_Mallas_Periods(Mallas(1).NumPeriodos)
            For i = 1 To Mallas(1).NumPeriodos
                ' The shifted curve is sampled back at the grid's own periods to obtain one filter
                ' factor per period.
                Average_Sa_At_Mallas_Periods(i) = filteredSpectrum_Curve.To_GetY(Mallas(1).Periodo(i))
            Next

            'Apply input spectrum
            Dim Average_Sa_At_Mallas_Periods_Amplified() As Double
            ReDim Average_Sa_At_Mallas_Periods_Amplified(Mallas(iEpoch).NumPeriodos)
            For i = 1 To Mallas(1).NumPeriodos
                Average_Sa_At_Mallas_Periods_Amplified(i) = EspectroEntrada.To_GetY(Periodos(i))
                Dim Filter_factor As Double = Average_Sa_At_Mallas_Periods(i)
                ' The array is overwritten with input ordinate times filter factor. The
                ' "Amplified" array keeps only the input ordinates.
                Average_Sa_At_Mallas_Periods(i) = Average_Sa_At_Mallas_Periods_Amplified(i) * Filter_factor
            Next

            returnArray(iEpoch) = New Curva()
            returnArray(iEpoch).SetValues(Periodos, Average_Sa_At_Mallas_Periods, 0)
        Next
        Return returnArray

    End Function

    Private Function CalculaMultiEspectros_2016v2(ByVal Site() As PointType) As Curva(,)
        'Creamos los espectros

        If Site Is Nothing Then Return Nothing
        Dim numSites As Integer = Site.Length
        If numSites <= 0 Then Return Nothing

        Dim C As Double = 1.0
        Dim numPeriodos As Integer = Mallas(1).NumPeriodos

        ' Here grid 1 supplies both the reference Ts and the ratios for every epoch. Each epoch's
        ' grid contributes only its Ts, which decides the branch and the blend ratio.
        Dim ts_DeFiltrada As Double() = Mallas(1).GetMultiTs(Site)
        Dim espectros_DeFiltrada As Double(,) = Mallas(1).GetMultipleSpectrum(Site, 1, 1)

        Dim returnArray(,) As Curva
        ReDim returnArray(numSites - 1, NumEpocas)
        Dim espectroEntrada_Periodos As Double() = EspectroEntrada.To_GetMultiY(Periodos)
        For iEpoca = 1 To NumEpocas

            Dim ts_Espectro As Double() = Mallas(iEpoca).GetMultiTs(Site)

            For iSite As Integer = 0 To numSites - 1
                Dim espectro As Double() = New Double(numPeriodos) {}
                If ts_Espectro(iSite) < ts_DeFiltrada(iSite) Then
                    For i As Integer = 1 To numPeriodos
                        Dim f As Double = Math.Max((ts_Espectro(iSite) - 0.5) / (ts_DeFiltrada(iSite) - 0.5), 0)
                        espectro(i) = espectroEntrada_Periodos(i) * (1 + (f ^ C * (espectros_DeFiltrada(iSite, i) - 1.0)))
                    Next
                Else
                    'filter does not apply
                    For i As Integer = 1 To numPeriodos
                        'output spectrum
                        espectro(i) = espectroEntrada_Periodos(i) * espectros_DeFiltrada(iSite, i)
                    Next
                End If
                returnArray(iSite, iEpoca) = New Curva(1)
                returnArray(iSite, iEpoca).SetValues(Periodos, espectro, 0)
            Next

        Next

        Return returnArray
    End Function
    '**********************************************************************************************
    Public Function EDIS( _
        ByVal T As Double, _
        ByVal A0 As Double, ByVal c As Double, _
        ByVal Ta As Double, ByVal Tb As Double, _
        ByVal k As Double, ByVal Q As Double, _
        ByVal FactorK1 As Double, ByVal FactorGrupo As Double, ByVal FactorIrregular As Double, _
        ByVal elasticoPuro As Boolean _
    ) As Double
        'sears del codigo viejo (ParametrosEspectro)
        'la elasticidad no puede disminuir la aceleracion a menos 
        'de SO.Factor_de_nivel_de_desempeno_inelastico * A (o c*TB/Ti^2)
        Dim S As Double = 0.0
        Dim lambda As Double = 0.0

        ' The spectrum ramps linearly from A0 at T=0 to c at Ta, stays flat at c up to Tb, and
        ' decays beyond Tb. Ta and k must be nonzero, and k must be positive for the square roots
        ' to be real.
        If T < Ta Then
            'codigo final
            S = A0 + ((c - A0) * (T / Ta))
            lambda = 1.0 + ((Q - 1.0) * Math.Sqrt(1.0 / k) * (T / Ta))
        ElseIf T > Tb Then
            ' Worked example: c=0.4, Tb=1, T=2 and k=1.5 give (Tb/T)^2 = 0.25 and SaNr = 1.5 -
            ' 0.5*0.25 = 1.375. That makes S = 0.4*1.375*0.25 = 0.1375, and with Q=4, lambda = 1 +
            ' 3*sqrt(1.375/1.5) ≈ 3.87.
            Dim SaNr As Double = k + ((1.0 - k) * (Tb / T) ^ 2.0)
            S = c * SaNr * (Tb / T) ^ 2.0
            lambda = 1.0 + ((Q - 1.0) * Math.Sqrt(SaNr / k))
        Else
            S = c
            lambda = 1.0 + ((Q - 1.0) * Math.Sqrt(1.0 / k))
        End If
        ' The irregularity factor scales only lambda, so it affects the reduced branches and not
        ' the elastic one.
        lambda = lambda * FactorIrregular
        ' The elastic result ignores lambda, k, Q and FactorK1. It is only the shape times
        ' FactorGrupo.
        If elasticoPuro Then
            Return S * FactorGrupo
        ElseIf Q >= 3 Then
            'factor de modificacion de Rm
            Dim Kr As Double = 2.0
            'conforme va subiendo el periodo la 
            'probabilidad de colision disminuye
            'el sistema se acerca a la solicitacion
            'la falla global va siendo mejor distribuida
            'la excursion inelastica disminuye
            'la energia de deformacion demandada disminuye
            'la ductilidad demandada disminuye
            'la resistencia global aumenta
            'el Q global se reduce
            'la resistencia per se aumenta
            'la Q per se aumenta
            Dim Ky As Double = 0.5 * (1.0 - (T / Ta) ^ 0.5)
            ' Ky is positive only for T < Ta, for example 0.25 at T = Ta/4 and 0.5 at T=0. Beyond
            ' Ta it is negative and clamped to 0.
            Dim R0 As Double = Math.Max(Ky, 0.0)

            ' With FactorK1=1 and T=Ta/4, R = 2 + 0.25 = 2.25. This branch differs from the Q < 3
            ' branch only in Kr (2.0 versus 1.75).
            Dim R As Double = FactorK1 * Kr + R0
            Dim Sa As Double = S * FactorGrupo / (lambda * R)
            Return Sa
        Else
            'factor de modificacion de Rm
            Dim Kr As Double = 1.75
            'conforme va subiendo el periodo la 
            'probabilidad de colision disminuye
            'el sistema se acerca a la solicitacion
            'la falla global va siendo mejor distribuida
            'la excursion inelastica disminuye
            'la energia de deformacion demandada disminuye
            'la ductilidad demandada disminuye
            'la resistencia global aumenta
            'el Q global se reduce
            'la resistencia per se aumenta
            'la Q per se aumenta
            Dim Ky As Double = 0.5 * (1.0 - (T / Ta) ^ 0.5)
            Dim R0 As Double = Math.Max(Ky, 0.0)

            Dim R As Double = FactorK1 * Kr + R0
            Dim Sa As Double = S * FactorGrupo / (lambda * R)
            Return Sa
        End If
    End Function
    '****************************************************************
    Private Function IncluirEpoca(ByVal num As Integer) As Boolean
        ' Any number outside 1..6 returns False, so epoch 0 or a seventh slot is never included.
        Select Case num
            Case 1
                Return MIncluir(0)
            Case 2
                Return MIncluir(1)
            Case 3
                Return MIncluir(2)
            Case 4
                Return MIncluir(3)
            Case 5
                Return MIncluir(4)
            Case 6
                Return MIncluir(5)
            Case Else
                Return False
        End Select
    End Function
    '****************************************************************************
    'Determina las mallas que deben tomarse en cuenta
    Public Sub IncluirMallas(ByRef Mallas As Boolean())
        Dim i, Num_Mallas As Integer

        ' Only min(flags supplied, NumEpocas) flags are copied, and extra flags are ignored.
        ' Before CargaForma NumEpocas is 0, so nothing is copied. A later call overwrites only the
        ' leading flags.
        Num_Mallas = Mallas.Length
        If NumEpocas < Num_Mallas Then Num_Mallas = NumEpocas
        For i = 0 To Num_Mallas - 1
            MIncluir(i) = Mallas(i)
        Next
    End Sub
    '****************************************************************************
    Private Function EnvolventeV2(ByVal EspectroEpoca() As WELTEZO.MiniGraph.Curva, ByVal Ts As Double) As ParametrosEspectro

        Dim Envolvente As New ParametrosEspectro
        Envolvente.Ta = Double.PositiveInfinity
        Envolvente.R = Double.PositiveInfinity
        'una cota minima puede evitar toda verificacion...
        'por lo tanto se obliga a pasar por las dos primeras epocas...
        Dim PendientesFuturas(NumEpocas) As ParametrosEspectro

        Dim i As Integer
        Dim aplica As Boolean
        Dim numpt As Integer

        ' The point count comes from epoch 1 and the abscissas from epoch 2, so all epoch curves
        ' must share the same number of points.
        numpt = EspectroEpoca(1).NumPuntos

        ' A starts at zeros, so the envelope is never negative. If no epoch is included it stays
        ' all zero.
        Dim A() As Double
        ReDim A(numpt)

        For iepoca = 1 To NumEpocas
            aplica = IncluirEpoca(iepoca)
            If aplica = False Then Continue For

            For i = 1 To numpt
                ' The per-period maximum runs over included epochs only. For example, ordinates
                ' 0.3 and 0.5 from epochs 1 and 3 give 0.5.
                A(i) = Math.Max(A(i), EspectroEpoca(iepoca).Ordenadas(i))
            Next
        Next

        ' calcula las ordenadas espectrales de la envolvente y calcula RandTe
        Dim TempCurva As New WELTEZO.MiniGraph.Curva(1)
        TempCurva.SetValues(EspectroEpoca(2).Abscisas, A, numpt)

        ' The Ts argument is passed through, and every caller here passes 0.0.
        Return ParametrosEspectro.Envuelve(TempCurva, Ts, False)

    End Function
    '****************************************************************************
    Private Sub test(ByVal curva As WELTEZO.MiniGraph.Curva)
        Dim X() As Double = curva.Abscisas
        Dim Y() As Double = curva.Ordenadas
        Using sw As New StreamWriter("C:\Users\usuario\Desktop\Test.csv")
            ' Points are written from index 1, matching the 1-based arrays. Each line holds the
            ' abscissa and ordinate with six decimals.
            For i As Integer = 1 To X.Length - 1

                Dim s As String = String.Format("{0:F6},{1:F6}", X(i), Y(i))
                sw.WriteLine(s)
            Next
        End Using
    End Sub
    ''' <summary>
    ''' Returns grid 1's column count, or 0 if its header can't be reached.
    ''' </summary>
    Public ReadOnly Property NumX() As Integer
        Get
            Try
                Return Mallas(1).MyGridHeader.Nx
            Catch
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns grid 1's row count, or 0 if its header can't be reached.
    ''' </summary>
    Public ReadOnly Property NumY() As Integer
        Get
            Try
                Return Mallas(1).MyGridHeader.Ny
            Catch
                Return 0
            End Try
        End Get
    End Property
    Public Function SeleccionarParam( _
        ByVal InX As Double, ByVal InY As Double, _
        ByVal FactorK1 As Double, ByVal FactorImportancia As Double, ByVal FactorIrregular As Double, _
        ByRef ReturnTs As Double _
    ) As ParametrosEspectro

        ' The site is built at elevation 0 from the given coordinates.
        Dim Site As New PointType(InX, InY, 0.0)

        Dim returnVal As ParametrosEspectro
        Dim ZeroSpectrum As Boolean = (EspectroEntrada.NumPuntos <= 0)

        Dim Average_Sa() As Double
        ReDim Average_Sa(Mallas(1).NumPeriodos)

        If Not ZeroSpectrum Then
            ' Spectra come from CalculaEspectros, which uses grid 2's Ts as the blend reference.
            Dim espectros() As Curva = CalculaEspectros(Site)

            Dim PInA As Integer = 1000
            For iEpoca = 1 To espectros.Length - 1
                Dim incluir As Boolean = True
                If Not incluir Then Continue For
                PInA = Math.Min(iEpoca, PInA)
            Next

            returnVal = EnvolventeV2(espectros, 0.0)

        Else
            returnVal = Nothing
        End If

        ' ReturnTs is set from grid 2 even for a zero spectrum, unlike SeleccionParam_2016v1,
        ' which returns 0 in that case.
        ReturnTs = Mallas(2).GetTs(Site)

        Return returnVal
    End Function

    Public Function SeleccionParam_2016v1( _
        ByVal InX As Double, ByVal InY As Double, _
        ByVal FactorK1 As Double, ByVal FactorImportancia As Double, ByVal FactorIrregular As Double, _
        ByRef ReturnTs As Double, ByRef EpuMax(,) As Double, Optional ByVal CopyEPU As Boolean = False) As ParametrosEspectro

        Dim returnVal As ParametrosEspectro
        Dim ZeroSpectrum As Boolean = (EspectroEntrada.NumPuntos <= 0)

        If Not ZeroSpectrum Then
            Dim site As New PointType(InX, InY, 0.0)

            ' Spectra come from CalculaEspectros_2016v2, built from grid 1 with synthesized epoch
            ' Ts values, while ReturnTs still comes from grid 2.
            Dim espectros() As Curva = CalculaEspectros_2016v2(site)
            returnVal = EnvolventeV2(espectros, 0.0)
            ReturnTs = Mallas(2).GetTs(site)

            If CopyEPU Then
                ' ReDim discards any caller array and zeroes it. Row 0 receives periods and row 1
                ' the maximum over included epochs, both from column 1.
                ReDim EpuMax(1, Mallas(1).NumPeriodos)

                For iPeriodo = 1 To Mallas(1).NumPeriodos
                    EpuMax(0, iPeriodo) = espectros(1).X(iPeriodo)
                    For iEpoca = 1 To espectros.Length - 1
                        ' For example, included epochs with ordinates 0.2 and 0.35 at a period
                        ' store 0.35. With no epoch included the row stays 0.
                        If IncluirEpoca(iEpoca) Then EpuMax(1, iPeriodo) = Math.Max(EpuMax(1, iPeriodo), espectros(iEpoca).Y(iPeriodo))
                    Next
                Next
            End If
        Else
            ReturnTs = 0.0
            returnVal = Nothing
        End If

        Return returnVal
    End Function

    Public Function SeleccionMultiParam_2016v1( _
        ByVal inX As Double(), ByVal inY As Double(), _
        ByVal factorK1 As Double, ByVal FactorImportancia As Double, ByVal FactorIrregular As Double, _
        ByRef returnTs As Double() _
    ) As ParametrosEspectro()

        Dim returnVal As ParametrosEspectro() = Nothing
        Dim ZeroSpectrum As Boolean = (EspectroEntrada.NumPuntos <= 0)
        If ZeroSpectrum OrElse (inX Is Nothing) OrElse (inY Is Nothing) Then Return Nothing

        Dim totalX As Integer = inX.Length
        Dim totalY As Integer = inY.Length
        ' Sites form a grid with x varying fastest, so site index = y*totalX + x. With totalX=3,
        ' (x=1, y=2) is site 7. After the loop pindex again equals totalX*totalY and bounds the
        ' site loop.
        Dim pindex As Integer = totalX * totalY
        ReDim returnVal(pindex - 1)
        Dim site(pindex - 1) As PointType
        pindex = 0
        For y As Integer = 0 To totalY - 1
            For x As Integer = 0 To totalX - 1
                site(pindex) = New PointType(inX(x), inY(y), 0.0)
                pindex += 1
            Next
        Next

        ' There is one Ts per site, in the same order as the site array and the result array.
        returnTs = Mallas(2).GetMultiTs(site)

        Dim espectros(,) As Curva = CalculaMultiEspectros_2016v1(site)
        ' This is the upper bound of the epoch dimension, so each per-site array has NumEpocas+1
        ' slots with slot 0 Nothing, the layout EnvolventeV2 expects.
        Dim pcount As Integer = espectros.GetUpperBound(1)

        For iSite As Integer = 0 To pindex - 1
            Dim siteEspectros As Curva() = New Curva(pcount) {}
            For iEpoca As Integer = 0 To pcount
                siteEspectros(iEpoca) = espectros(iSite, iEpoca)
            Next
            returnVal(iSite) = EnvolventeV2(siteEspectros, 0.0)
        Next

        Return returnVal

    End Function

    ''' <summary>
    ''' Xhi, Xlo, Yhi and Ylo all report grid 1's header bounds and return 0 when the header can't
    ''' be reached.
    ''' </summary>
    Public ReadOnly Property Xhi As Double
        Get
            Try
                Return Mallas(1).MyGridHeader.Xhi
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Public ReadOnly Property Xlo As Double
        Get
            Try
                Return Mallas(1).MyGridHeader.Xlo
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Public ReadOnly Property Yhi As Double
        Get
            Try
                Return Mallas(1).MyGridHeader.Yhi
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Public ReadOnly Property Ylo As Double
        Get
            Try
                Return Mallas(1).MyGridHeader.Ylo
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

End Class
''' <summary>
''' Extends the base site-effects grid with batch reads for many sites, so one open file and one
''' call serve a whole site array.
''' </summary>
Public Class Malla_EfectoSismo
    Inherits WELTEZO.SiteEffects.MallaEfectosSitioSismo


    Public Function GetMultipleSpectrum(ByVal sites() As PointType, ByVal iTipo As Integer, ByVal iNivel As Integer) As Double(,)
        'Returns the multiple spectra at the given sites

        If (sites Is Nothing) Then Return Nothing
        Dim numSites As Integer = sites.Length
        If numSites <= 0 Then Return Nothing

        ' The result is indexed (site, period), with periods 1-based and column 0 left at 0.
        Dim returnVal(numSites - 1, NumPeriodos) As Double
        Dim iSite As Integer
        Dim fsArch As FileStream = Nothing
        Dim fileRead As BinaryReader = Nothing
        Try
            ' The ".ft" file is opened once and read for every site. Finally closes it even if a
            ' read throws.
            fsArch = New IO.FileStream(Me.ArchivoBase & ".ft", IO.FileMode.Open, IO.FileAccess.Read)
            fileRead = New BinaryReader(fsArch)
            For iSite = 0 To numSites - 1
                Dim indexX_Y As Point = Me.PeriodoFundamental.SacaIndices(sites(iSite), TipoInterpolacion.Lineal)

                ' Sites whose fundamental period value is not positive get 1.0 at every period.
                ' Multiplying the input spectrum by these ratios leaves it unchanged.
                If Me.PeriodoFundamental.GetZ(indexX_Y.X, indexX_Y.Y) <= 0 Then
                    'no spectrum
                    For iPer As Integer = 1 To NumPeriodos
                        returnVal(iSite, iPer) = 1.0
                    Next
                    Continue For
                End If

                Dim Salva() As Byte = New Byte(3) {}
                ' The stream is positioned one byte before the value GetPosicionEnBytes returns
                ' for this cell, type, level and first period.
                fsArch.Position = Me.GetPosicionEnBytes(indexX_Y.X, indexX_Y.Y, iTipo, iNivel, 1) - 1
                ' The periods are read as one block of 4-byte singles. With 20 periods that is 80
                ' bytes.
                Dim buffer() As Byte = fileRead.ReadBytes(NumPeriodos * 4)
                Dim pindex As Integer = 0
                For iPer As Integer = 1 To NumPeriodos
                    For iByte As Integer = 0 To 3
                        Salva(iByte) = buffer(pindex)
                        pindex += 1
                    Next
                    ' BitConverter interprets the 4 bytes in the machine's byte order and widens
                    ' the single to Double.
                    returnVal(iSite, iPer) = Convert.ToDouble(BitConverter.ToSingle(Salva, 0))
                Next
            Next
        Finally
            If fileRead IsNot Nothing Then fileRead.Close()
            If fsArch IsNot Nothing Then fsArch.Close()
        End Try

        Return returnVal
    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty array, when P is Nothing or empty. Otherwise it returns one Ts
    ''' per point in the same order.
    ''' </summary>
    Public Function GetMultiTs(ByVal P() As Crisis.Geometry.PointType) As Double()
        Dim numPtos As Integer
        Dim myreturn As Double() = Nothing

        If P IsNot Nothing Then
            numPtos = P.Length
            If numPtos > 0 Then
                ReDim myreturn(numPtos - 1)
                For i As Integer = 0 To numPtos - 1
                    myreturn(i) = Me.GetTs(P(i))
                Next
            End If
        End If

        Return myreturn
    End Function

End Class
End Namespace
