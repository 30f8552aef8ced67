' Fits the parameters of an enveloping spectral shape to a sampled spectrum held in a 1-based
' Curva. The shape rises linearly from A0 at period zero to a plateau C at period Ta, then falls
' beyond Tb as C·r·(R+(1−R)·r), where r=(Tb/T)². Envuelve and EnvuelveOld take starting values
' from the spectrum itself or, when corregido is set, from piecewise-linear tables of Ts. They
' then shrink Ta and widen Tb in 2% steps until the shape is no more than 20% below the spectrum
' on the rise and no more than 10% below it on the fall. The shared constructor loads a grid file
' once, before the class is first used, and CoefC2013 reads that grid when a site point is given.
Imports WELTEZO.FileTypes
Imports WELTEZO.MiniGraph
Imports Crisis.Geometry
Imports WELTEZO.FileTypes.Enumeraciones
Imports System.IO
Imports System.Reflection

Namespace NorvaDex
Public Class ParametrosEspectro
    Public A0 As Double
    Public C As Double
    Public Ta As Double = 1000
    Public Tb As Double
    Public R As Double = 1000

    ''' <summary>
    ''' Grid that CoefC2013 reads when a site point is given; the shared constructor replaces it
    ''' with the one read from disk.
    ''' </summary>
    Public Shared MallaC As New ModGRN(TipoVariable.Desplazamiento)

    Shared Sub New()
        Dim ruta As String
        ' CodeBase is a URI; its LocalPath is the file-system path (cutting "file:\" off leaves a
        ' relative path under Mono).
        ruta = Path.GetDirectoryName(New Uri(Assembly.GetAssembly(GetType(ParametrosEspectro)).CodeBase).LocalPath)
        ' The grid file is looked for in a System subfolder of the assembly's own directory.
        ruta = ruta & "\" & "System\" & "CMaximo2050 Tr=250.grd"

        MallaC = New ModGRN(TipoVariable.Desplazamiento)
        Dim Resultado As String = MallaC.ReadGRNFromFile(ruta, VersionesGRNSoportadas.GRN)
        ' ReadGRNFromFile reports failure as a non-empty message. Throwing inside a shared
        ' constructor makes the type initializer fail, so every later use of the class raises
        ' TypeInitializationException.
        If String.Compare(Resultado, "", False) <> 0 Then
            Throw New InvalidCastException(Resultado)
        End If
    End Sub

    ''' <summary>
    ''' Variant of Envuelve that runs the same two fitting loops. It floors A0 at 80 only after the
    ''' peak search rather than before, and it lets R fall to 0 instead of 0.56.
    ''' </summary>
    Public Shared Function EnvuelveOld(ByVal Espectro As Curva,
                                       ByVal Ts As Double,
                                       ByVal corregido As Boolean) As ParametrosEspectro

        Dim ParamOut As New ParametrosEspectro, Temp As Double
        Dim RmaxR2GC As Double = 1.5, RminR2GC As Double = 0
        Dim Cmax2 As Double = 320, Cmax As Double = 1600
        Dim Amin As Double = Cmax2 / 4
        Dim A0infty As Double = 350

        ParamOut.A0 = Math.Min(Espectro.Ordenadas(1), A0infty)

        Dim AceleMax As Double = ParamOut.A0
        Dim DesplEspe, DesplMaxR2, Dtemp, DesplMax As Double
        DesplEspe = 0
        DesplMax = 0
        For i = 2 To Espectro.NumPuntos                                                 'Modificado 29 Nov 23:15 
            Temp = Espectro.X(i)

            If Espectro.Y(i) > AceleMax Then
                AceleMax = Espectro.Y(i)
                DesplEspe = Temp
            End If

            Dtemp = Espectro.Y(i) * (Temp ^ 2) / ((2 * Math.PI) ^ 2)
            If Dtemp > DesplMax Then
                DesplMax = Dtemp
            End If
        Next

        DesplMaxR2 = Espectro.Y(Espectro.NumPuntos) * (Espectro.X(Espectro.NumPuntos) ^ 2) / ((2 * Math.PI) ^ 2)

        ParamOut.C = AceleMax
        If ParamOut.C < Cmax2 Then ParamOut.C = Cmax2
        If ParamOut.C > Cmax Then ParamOut.C = Cmax
        If ParamOut.A0 < Amin Then ParamOut.A0 = Amin

        'CORRECCION
        If corregido Then
            ParamOut.C = CoefC2013(Ts)
            ParamOut.A0 = CoefA02013(Ts)
        End If


        Temp = 0.8 * DesplEspe
        If (DesplEspe - Temp) < 0.1 Then Temp = Math.Max(DesplEspe - 0.1, 0.35)

        'CORRECCION
        If corregido Then
            Temp = CoefTa2013(Ts)
        End If

        Dim dif As Double

        dif = -0.2
        Dim NOCont1 As Boolean

        Do
            NOCont1 = True

            Dim A As Integer = 1
            Dim Xa As Double
            Do
                Dim TEsp As Double = (ParamOut.C - ParamOut.A0) / Temp
                Xa = Espectro.X(A)
                If Xa >= (0.15) Then

                    Dtemp = ParamOut.A0 + TEsp * Xa
                    Dtemp = (Dtemp - Espectro.Y(A)) / Espectro.Y(A)
                    If Dtemp < dif Then
                        NOCont1 = False
                        Exit Do
                    End If
                End If
                A += 1
            Loop While Xa < Temp

            If NOCont1 Then
                Exit Do
            Else
                Temp *= 0.98
                ParamOut.A0 *= 1.02
                ParamOut.A0 = Math.Min(ParamOut.A0, A0infty)
            End If
        Loop

        ParamOut.Ta = Temp

        Dim Tb As Double = Temp
        If corregido Then
            Tb = CoefTb2013(Ts)
        End If

        Dim difR As Double = -0.1, difR2 As Double = 0.1
        Dim NOCont2 As Boolean

        Do
            NOCont2 = True

            Dtemp = Math.Pow(Tb, 2) * ParamOut.C / ((2 * Math.PI) ^ 2)

            ' The lower clamp here is 0, so in practice only the 1.5 cap applies.
            ParamOut.R = 30 / Dtemp
            If ParamOut.R > RmaxR2GC Then ParamOut.R = RmaxR2GC
            If ParamOut.R < RminR2GC Then ParamOut.R = RminR2GC

            Dim T As Double = Espectro.X(Espectro.NumPuntos)
            Dim i As Integer = Espectro.NumPuntos
            Do While T > Tb
                T = Espectro.X(i)

                Dim dTest As Double = T * (1 - difR2)
                Dim Sa As Double = Espectro.To_GetY(dTest)

                Dim r As Double = (Tb / T) ^ 2
                Dim Sa2 As Double = ParamOut.C * r * (ParamOut.R + (1 - ParamOut.R) * r)

                Dim pdif As Double = (Sa2 - Sa) / Sa
                If pdif < difR Then
                    NOCont2 = False
                    Exit Do
                End If
                i -= 1
            Loop

            If NOCont2 Then
                Exit Do
            Else
                Tb /= 0.98
            End If
        Loop

        ParamOut.Tb = Tb
        Temp = CoefTa2013(Ts)

        Return ParamOut
    End Function

    ''' <summary>
    ''' Returns A0 and C (ordinates) and Ta, Tb and R (shape periods and descending-branch factor).
    ''' The last point of Espectro must lie at or beyond the starting Ta, because X returns 0 past
    ''' the end.
    ''' </summary>
    Public Shared Function Envuelve(ByVal Espectro As Curva,
                                       ByVal Ts As Double,
                                       ByVal corregido As Boolean) As ParametrosEspectro

        Dim ParamOut As New ParametrosEspectro
        Dim RmaxR2GC As Double = 1.5, RminR2GC As Double = 0.56
        Dim Cmax2 As Double = 320, Cmax As Double = 1600
        Dim Amin As Double = Cmax2 / 4
        Dim A0infty As Double = 350

        Dim Temp As Double = 0
        Dim cumple As Boolean

        Temp = Math.Min(Espectro.Ordenadas(1), A0infty)
        ' Example: a first ordinate of 500 is capped to 350; a first ordinate of 50 is raised to
        ' 80.
        ParamOut.A0 = Math.Max(Temp, Amin)
        Dim DespAcumSa As Double = 0
        Dim cDesp As Double = 0
        Dim cDespMax As Double = 0

        For i = 2 To Espectro.NumPuntos
            Dim periodo As Double = Espectro.X(i)
            Dim Sa As Double = Espectro.Y(i)

            ' Temp starts at the capped first ordinate. If no later point exceeds it, DespAcumSa
            ' stays 0 and Ta becomes max(−0.1, 0.35) = 0.35.
            If Sa > Temp Then
                Temp = Sa
                DespAcumSa = periodo
            End If

            Dim cDespTemp = calcula_desplazamiento(Sa, periodo)
            If cDespTemp > cDesp Then
                cDesp = cDespTemp
                cDespMax = periodo
            End If

        Next

        Dim cDespTempMax As Double = calcula_desplazamiento(Espectro.Y(Espectro.NumPuntos), Espectro.X(Espectro.NumPuntos))
        If corregido Then
            'Parametros estadist. del Peak amb.
            ParamOut.C = CoefC2013(Ts)
            ParamOut.A0 = CoefA02013(Ts)
        Else
            ' The peak is clamped to [320, 1600]: a peak of 250 gives C = 320, and a peak of 900
            ' is kept.
            If Temp < Cmax2 Then
                ParamOut.C = Cmax2
            ElseIf Temp > Cmax Then
                ParamOut.C = Cmax
            Else
                ParamOut.C = Temp
            End If
        End If

        Dim Ta As Double
        If corregido Then
            Ta = CoefTa2013(Ts)
        Else
            Ta = 0.8 * DespAcumSa
            ' Keeps Ta at least 0.1 below the peak period. Example: a peak at 1.0 gives 0.8, but a
            ' peak at 0.4 gives max(0.3, 0.35) = 0.35.
            If (DespAcumSa - Ta) < 0.1 Then Ta = Math.Max(DespAcumSa - 0.1, 0.35)
        End If

        Dim dif As Double

        dif = -0.2

        Do
            cumple = True

            Dim r As Integer = 1
            Dim posi As Double = 0
            ' Walks forward over the points up to and including the first one whose period reaches
            ' Ta, because the test uses the previous point's period.
            Do While posi < Ta
                Dim TEsp As Double = (ParamOut.C - ParamOut.A0) / Ta
                posi = Espectro.X(r)
                ' Points with periods below 0.15 are not checked, so the ramp may undercut the
                ' spectrum there.
                If posi >= (0.15) Then
                    Dim Dtemp As Double = ParamOut.A0 + TEsp * posi
                    Dtemp = diferencia(Espectro.Y(r), Dtemp)

                    ' Fails when the ramp is more than 20% below the spectrum. Example: spectrum
                    ' 500 and ramp 380 give −0.24.
                    If Dtemp < dif Then
                        cumple = False
                        Exit Do
                    End If
                End If
                r += 1
            Loop

            If cumple Then
                Exit Do
            Else
                Ta *= 0.98
                ' Each failed pass moves the plateau start 2% earlier and raises A0 by 2%, up to
                ' 350. Both changes steepen the ramp near the failing point.
                ParamOut.A0 = Math.Min(ParamOut.A0 * 1.02, A0infty)
            End If
        Loop

        ParamOut.Ta = Ta

        Dim Tb As Double
        If corregido Then
            Tb = CoefTb2013(Ts)
        Else
            Tb = Ta
        End If

        Dim difR As Double = -0.1, difR2 As Double = 0.1

        Do
            cumple = True
            ' R comes from the plateau's displacement at Tb. Example: C=1000 and Tb=1 give 25.33,
            ' so R = 30/25.33 ≈ 1.18.
            Dim Dtemp As Double = 30 / calcula_desplazamiento(ParamOut.C, Tb)

            Dtemp = Math.Min(Dtemp, RmaxR2GC)
            Dtemp = Math.Max(Dtemp, RminR2GC)
            ParamOut.R = Dtemp

            Dim T As Double = Espectro.X(Espectro.NumPuntos)
            Dim i As Integer = Espectro.NumPuntos
            ' Walks backward from the last point while the previous period exceeds Tb, so the
            ' first point at or below Tb is also tested.
            Do While T > Tb
                T = Espectro.X(i)

                Dim dTest As Double = T * (1 - difR2)
                ' The spectrum is read at 90% of each period, interpolated and clamped to its end
                ' values by To_GetY.
                Dim Sa As Double = Espectro.To_GetY(dTest)


                Dim r As Double = (Tb / T) ^ 2

                ' At T = Tb, r is 1 and the branch equals C; as T grows, r falls and R weights the
                ' r² term against the r term.
                Dim Sa2 As Double = ParamOut.C * r * (ParamOut.R + (1 - ParamOut.R) * r)
                dTest = diferencia(Sa, Sa2)
                If dTest < difR Then
                    cumple = False
                    Exit Do
                End If
                i -= 1
            Loop

            If cumple Then
                Exit Do
            Else
                ' Dividing by 0.98 lengthens the plateau by about 2.04% on each failed pass.
                Tb /= 0.98
            End If
        Loop

        ParamOut.Tb = Tb

        Return ParamOut
    End Function
    Private Shared Function calcula_desplazamiento(ByVal Sa As Double, T As Double) As Double
        ' Spectral displacement Sa·T²/(2π)². Example: Sa = 1000 at T = 1 gives ≈ 25.33.
        Return Sa * (T ^ 2 / (2 * Math.PI) ^ 2)
    End Function
    Private Shared Function diferencia(ByVal real As Double, ByVal compardo As Double) As Double
        ' Relative error of compardo against real; a negative value means compardo lies below
        ' real.
        Return (compardo - real) / real
    End Function

    Public Shared Function CoefA02013(Ts As Double) As Double
        Dim X(4) As Double
        Dim Y(4) As Double
        ' SetValues skips element 0, so the points are (0.5,100), (1,200), (1.5,300) and (10,300).
        ' Example: Ts = 0.75 gives 150, and Ts ≤ 0.5 gives 100.
        X = {0, 0.5, 1, 1.5, 10}
        Y = {0, 100, 200, 300, 300}
        Dim Espec As New Curva
        Espec.SetValues(X, Y)
        Return Espec.To_GetY(Ts)
    End Function
    Public Shared Function CoefC2013(Ts As Double, Optional Sitio As PointType = Nothing) As Double
        If Sitio = Nothing Then
            Dim X(6), Y(6) As Double
            ' The points used are (0.5,320), (1,1000), (1.5,1600), (2.5,1600), (3.5,800) and
            ' (5.5,800). Example: Ts = 1.25 gives 1300.
            X = {0, 0.5, 1, 1.5, 2.5, 3.5, 5.5}
            Y = {0, 320, 1000, 1600, 1600, 800, 800}
            Dim Espec As New Curva
            Espec.SetValues(X, Y)
            Return Espec.To_GetY(Ts)
        Else
            Return MallaC.GetZValue(Sitio, TipoInterpolacion.BiLinear)
        End If
    End Function
    Public Shared Function CoefTa2013(Ts As Double) As Double
        Dim X(3) As Double
        Dim Y(3) As Double
        ' The points used are (0.5,0.2), (1.75,1.5) and (5.5,1.5). Example: Ts = 1 gives 0.2 +
        ' 0.52 = 0.72.
        X = {0, 0.5, 1.75, 5.5}
        Y = {0, 0.2, 1.5, 1.5}
        Dim Espec As New Curva
        Espec.SetValues(X, Y)
        Return Espec.To_GetY(Ts)
    End Function
    Public Shared Function CoefTb2013(Ts As Double) As Double
        Dim X(4) As Double
        Dim Y(4) As Double
        ' The points used are (0.5,1.35), (1,1.35), (3.75,3.5) and (10,3.5). Example: Ts = 2 gives
        ' about 2.13.
        X = {0, 0.5, 1, 3.75, 10}
        Y = {0, 1.35, 1.35, 3.5, 3.5}
        Dim Espec As New Curva
        Espec.SetValues(X, Y)
        Return Espec.To_GetY(Ts)
    End Function
    Public Shared Function CoefR2013(Ts As Double) As Double
        ' Falls linearly from 1 at Ts = 1 to 0.3 at Ts = 1.75, a slope of 0.7/0.75. Example: Ts =
        ' 1.5 gives about 0.533.
        If Ts <= 1 Then
            Return 1
        ElseIf Ts >= 1.75 Then
            Return 0.3
        Else
            Return 1 - 0.9333333333333332 * (Ts - 1)
        End If
    End Function

End Class
End Namespace
