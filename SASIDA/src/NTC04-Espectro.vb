' Builds a design spectrum for one zone, structural group, reduction factor Q and regularity
' class, and returns it as a period/acceleration table. Setting the zone fills the corner periods,
' the ordinates and the decay exponent through the Set_ routines, and setting the regularity fills
' the correction factor; both are kept in MyEsp, while the caller's choices sit in MyReq. Get_Esp
' samples periods over the EJE range and evaluates Calcular_Aceleracion at each one. It records
' the peak in ValorMax and can insert the Ta and Tb corners as extra columns. ReturnHeader and
' ReturnResume expose these values as string tables, and the resume includes the peak from the
' last Get_Esp.
Partial Public Class NTC04
    Public Class Esp

        ''' <summary>
        ''' Holds the zone-derived spectrum parameters and the regularity correction, plus the peak
        ''' found by the most recent Get_Esp.
        ''' </summary>
        Private MyEsp As Espectro
        ''' <summary>
        ''' Holds the caller's inputs; Get_Esp and Calcular_Aceleracion read them on every call, so
        ''' a change made through a setter takes effect on the next call.
        ''' </summary>
        Private MyReq As RequiredFor

        Public Sub New(EnLaZona As eZona, Vector As EJE, Optional EsGrupo As Grupo = Grupo.B, _
                       Optional Q As Single = 1, Optional LaRegularidad As Regularidad = Regularidad.Regular, _
                       Optional ForzarTC As Boolean = False)
            ' Zona is set first because its setter fills a0, c, Ta, Tb and r before any ordinate
            ' can be evaluated.
            Zona = EnLaZona
            With MyReq
                .vVector = Vector
                .GrupoEst = EsGrupo
                .Q = Q
                .EnPeriodos = ForzarTC
            End With
            ' Assigned through the property rather than the field so the setter also computes
            ' CorrRegularidad; writing MyReq.Regular directly would leave the factor at zero and
            ' make the divisor in Calcular_Aceleracion zero.
            EsRegular = LaRegularidad
        End Sub

#Region "Properties"

        Public ReadOnly Property Name() As String
            Get
                Return Espectro.Norma
            End Get
        End Property

        ''' <summary>
        ''' Joins group, Q with one decimal, regularity ordinal plus one, zone and a fixed 1; e.g.
        ''' group B, Q 2, Regular, zone IIIb gives ED-B-2.0-1-IIIb-1, with the decimal separator
        ''' following the current culture.
        ''' </summary>
        Public ReadOnly Property NombreEspectro(Optional FormatoTs As String = "") As String
            Get
                'ED-B-S-#-Z-d
                'ED-B-01-1-III-1
                Dim espName As String = "ED-"
                espName &= MyReq.GrupoEst.ToString & "-"
                espName &= Format(MyReq.Q, "0.0") & "-"
                espName &= CInt(MyReq.Regular) + 1 & "-"
                espName &= MyEsp.Zona.ToString & "-"
                espName &= 1
                Return espName
            End Get
        End Property

        Public ReadOnly Property a0() As Double
            Get
                Return MyEsp.a0
            End Get
        End Property

        Public ReadOnly Property c() As Double
            Get
                Return MyEsp.c
            End Get
        End Property

        Public ReadOnly Property Ta() As Double
            Get
                Return MyEsp.Ta
            End Get
        End Property

        Public ReadOnly Property Tb() As Double
            Get
                Return MyEsp.Tb
            End Get
        End Property

        ''' <summary>
        ''' Peak ordinate from the most recent Get_Esp, including any inserted corner points; it is
        ''' zero until Get_Esp has run.
        ''' </summary>
        Public ReadOnly Property VMax() As Double
            Get
                Return MyEsp.ValorMax
            End Get
        End Property

        Public ReadOnly Property Ex_r() As Double
            Get
                Return MyEsp.r
            End Get
        End Property

        ''' <summary>
        ''' The private setter is used only by the constructor; each assignment reloads all five
        ''' zone parameters, so they always match the stored zone.
        ''' </summary>
        Public Property Zona() As eZona
            Get
                Return MyEsp.Zona
            End Get
            Private Set(value As eZona)
                MyEsp.Zona = value
                Set_a0()
                Set_c()
                Set_Ta()
                Set_Tb()
                Set_Ex_r()
            End Set
        End Property

        Public ReadOnly Property CorrecionIrregularidad() As Double
            Get
                Return MyEsp.CorrRegularidad
            End Get
        End Property

        ''' <summary>
        ''' The setters for Vector, GrupoEst, Q and ForzarPeriodosC only store the value; nothing is
        ''' recomputed until Get_Esp reads them.
        ''' </summary>
        Public Property Vector() As EJE
            Get
                Return MyReq.vVector
            End Get
            Set(value As EJE)
                MyReq.vVector = value
            End Set
        End Property

        Public Property GrupoEst() As Grupo
            Get
                Return MyReq.GrupoEst
            End Get
            Set(value As Grupo)
                MyReq.GrupoEst = value
            End Set
        End Property

        Public Property Q() As Single
            Get
                Return MyReq.Q
            End Get
            Set(value As Single)
                MyReq.Q = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the other settable inputs, this setter recomputes the correction factor at once.
        ''' </summary>
        Public Property EsRegular() As Regularidad
            Get
                Return MyReq.Regular
            End Get
            Set(value As Regularidad)
                MyReq.Regular = value
                Set_CorreccionIrregulardiad()
            End Set
        End Property

        Public Property ForzarPeriodosC() As Boolean
            Get
                Return MyReq.EnPeriodos
            End Get
            Set(value As Boolean)
                MyReq.EnPeriodos = value
            End Set
        End Property


        ''' <summary>
        ''' Returns a two-row array, with periods in row 0 and accelerations in row 1, one column
        ''' per sample.
        ''' </summary>
        Public Function Get_Esp() As Double(,)
            Dim Esp(,) As Double 'Periodo#1/Aceleración#2/(n)Puntos
            Dim PeriC(1) As Double 'Periodo#1/Aceleración#2
            Dim ValDelta As Double
            Dim tamN As Integer
            Dim cont As Integer
            Dim kindex As Short
            Dim TLimite As Double

            ' PeriC is used only when the corners are forced.
            If Not MyReq.EnPeriodos Then
                PeriC = Nothing
            End If

            ' The step count is floor((Max − Min)/UnidadMayor), plus one if that falls short of
            ' Max, so the last sample reaches or passes Max; e.g. Min 0, Max 1, step 0.3 gives 3,
            ' then 0.9 < 1 makes it 4, sampling 0, 0.3, 0.6, 0.9 and 1.2.
            With Vector
                ValDelta = .Max - .Min
                ValDelta /= .UnidadMayor
                tamN = Fix(ValDelta)
                ValDelta = .Min + (tamN * .UnidadMayor)
                If ValDelta < .Max Then
                    tamN += 1
                End If
            End With
            ' Dimensioned (1, tamN), so there are tamN + 1 columns, indexed 0 to tamN.
            ReDim Esp(1, tamN)

            With New KahamSum.KahamSum
                ' Starting at −1 lets the first sample's ordinate replace it.
                MyEsp.ValorMax = -1
                For i = 0 To tamN
                    ValDelta = MyReq.vVector.Min + (i * MyReq.vVector.UnidadMayor)
                    Esp(0, i) = ValDelta
                    Esp(1, i) = Calcular_Aceleracion(ValDelta)
                    If Esp(1, i) > MyEsp.ValorMax Then MyEsp.ValorMax = Esp(1, i)
                Next
            End With

            ' The scan runs from cont and stops at the first period at or above the corner: an
            ' exact match needs no new column, and a larger period gets the corner inserted before
            ' it. A corner beyond the last sample adds nothing.
            If MyReq.EnPeriodos Then
                cont = 0
                For kindex = 0 To 1
                    TLimite = If(kindex = 0, MyEsp.Ta, MyEsp.Tb)
                    For i = cont To tamN
                        Select Case Esp(0, i)
                            Case Is = TLimite
                                cont = i
                                Exit For
                            Case Is > TLimite
                                PeriC(0) = TLimite
                                PeriC(1) = Calcular_Aceleracion(TLimite)
                                ' Inserted corner ordinates also count toward the peak.
                                If PeriC(1) > MyEsp.ValorMax Then MyEsp.ValorMax = PeriC(1)
                                OperacionLibrary.Operacion.PutInMatrix(PeriC, Esp, i)
                                ' The matrix has one more column now, so the Tb search reaches the last one.
                                tamN += 1
                                ' The Tb scan restarts at the inserted Ta column, which works
                                ' because Ta is below Tb in every zone.
                                cont = i
                                Exit For
                        End Select
                    Next
                Next
            End If

            Return Esp


        End Function

        ''' <summary>
        ''' Computes the ordinate for period T. It rises linearly from a0 at T = 0 to c at Ta, stays
        ''' at c until Tb, then decays as c·(Tb/T)^r. The result is divided by the reduction factor
        ''' times the regularity correction and raised by 50% for group A.
        ''' </summary>
        Private Function Calcular_Aceleracion(T As Double) As Double
            Dim FactorC As Double
            Dim FactorQ As Double

            Select Case T
                Case Is < MyEsp.Ta
                    FactorC = T / MyEsp.Ta
                    FactorC *= (MyEsp.c - MyEsp.a0)
                    FactorC += MyEsp.a0
                Case Is < MyEsp.Tb
                    FactorC = MyEsp.c
                Case Is >= MyEsp.Tb
                    ' e.g. zone IIIb at T = 6: (3/6)^2 · 0.45 = 0.1125 before the reduction.
                    FactorC = MyEsp.Tb / T
                    FactorC ^= MyEsp.r
                    FactorC *= MyEsp.c
            End Select

            ' With Q above 1, the reduction ramps from 1 at T = 0 to Q at Ta; a Q of 1 or less is
            ' used as is. Example, zone IIIb, T = 0.425, Q = 2: the ordinate is 0.5·(0.45 − 0.11)
            ' + 0.11 = 0.28 and the reduction is 1 + 0.5·1 = 1.5, giving about 0.187.
            If MyReq.Q > 1 Then
                Select Case T
                    Case Is < MyEsp.Ta
                        FactorQ = T / MyEsp.Ta
                        FactorQ *= (MyReq.Q - 1)
                        FactorQ += 1
                    Case Is >= MyEsp.Ta
                        FactorQ = MyReq.Q
                End Select
            Else
                FactorQ = MyReq.Q
            End If

            ' A correction below 1 for the irregular classes shrinks the divisor, which enlarges
            ' the ordinates; e.g. Q 2 with 0.7 gives a divisor of 1.4.
            FactorQ *= MyEsp.CorrRegularidad

            FactorC /= FactorQ

            If MyReq.GrupoEst = Grupo.A Then
                FactorC *= 1.5
            End If

            Return FactorC
        End Function

        ''' <summary>
        ''' Builds a two-row table with labels in row 0 and values in row 1; column 0 carries the
        ''' code name with no value under it, and the regularity shows as ordinal plus one, as in
        ''' NombreEspectro.
        ''' </summary>
        Public Function ReturnHeader() As String(,)
            Dim Header(1, 4) As String

            Header(0, 0) = Espectro.Norma
            Header(0, 1) = "Grupo"
            Header(1, 1) = MyReq.GrupoEst.ToString
            Header(0, 2) = "Q ="
            Header(1, 2) = MyReq.Q
            Header(0, 3) = "Regularidad"
            Header(1, 3) = CInt(MyReq.Regular) + 1
            Header(0, 4) = "Zona"
            Header(1, 4) = MyEsp.Zona.ToString

            Return Header
        End Function

        ''' <summary>
        ''' Row 0 holds a title and a0, c, Ta, Tb in columns 1 to 4, and row 1 holds the peak;
        ''' unused cells stay Nothing, and VMax reflects the last Get_Esp, or zero if none has run.
        ''' </summary>
        Public Function ReturnResume() As String(,)
            Dim [Resume](1, 6) As String

            [Resume](0, 0) = "Espectro de diseño"
            [Resume](0, 1) = "a0 = " & MyEsp.a0
            [Resume](0, 2) = "c = " & MyEsp.c
            [Resume](0, 3) = "Ta = " & MyEsp.Ta
            [Resume](0, 4) = "Tb = " & MyEsp.Tb
            [Resume](1, 0) = "Valor máximo"
            [Resume](1, 1) = "VMax = " & MyEsp.ValorMax

            Return [Resume]
        End Function

#End Region

#Region "Properties Set"

        ''' <summary>
        ''' Set_a0, Set_c, Set_Ta, Set_Tb and Set_Ex_r are lookups keyed on MyEsp.Zona, so the new
        ''' zone must already be stored; each one covers every eZona member, so the field is always
        ''' assigned.
        ''' </summary>
        Private Sub Set_a0()
            Dim mya0 As Double
            Select Case MyEsp.Zona
                Case eZona.I
                    mya0 = 0.04
                Case eZona.II
                    mya0 = 0.08
                Case eZona.IIIa
                    mya0 = 0.1
                Case eZona.IIIb
                    mya0 = 0.11
                Case eZona.IIIc
                    mya0 = 0.1
                Case eZona.IIId
                    mya0 = 0.1
            End Select
            MyEsp.a0 = mya0
        End Sub

        Private Sub Set_c()
            Dim myc As Double
            Select Case MyEsp.Zona
                Case eZona.I
                    myc = 0.16
                Case eZona.II
                    myc = 0.32
                Case eZona.IIIa
                    myc = 0.4
                Case eZona.IIIb
                    myc = 0.45
                Case eZona.IIIc
                    myc = 0.4
                Case eZona.IIId
                    myc = 0.3
            End Select
            MyEsp.c = myc
        End Sub

        ''' <summary>
        ''' Ta ends the rising branch, and every value is positive, which matters because
        ''' Calcular_Aceleracion divides by it below Ta.
        ''' </summary>
        Private Sub Set_Ta()
            Dim myTa As Double
            Select Case MyEsp.Zona
                Case eZona.I
                    myTa = 0.2
                Case eZona.II
                    myTa = 0.2
                Case eZona.IIIa
                    myTa = 0.53
                Case eZona.IIIb
                    myTa = 0.85
                Case eZona.IIIc
                    myTa = 1.25
                Case eZona.IIId
                    myTa = 0.85
            End Select
            MyEsp.Ta = myTa
        End Sub

        ''' <summary>
        ''' Tb is above Ta in every zone, which the corner insertion order in Get_Esp relies on.
        ''' </summary>
        Private Sub Set_Tb()
            Dim myTb As Double
            Select Case MyEsp.Zona
                Case eZona.I
                    myTb = 1.35
                Case eZona.II
                    myTb = 1.35
                Case eZona.IIIa
                    myTb = 1.8
                Case eZona.IIIb
                    myTb = 3
                Case eZona.IIIc
                    myTb = 4.2
                Case eZona.IIId
                    myTb = 4.2
            End Select
            MyEsp.Tb = myTb
        End Sub

        ''' <summary>
        ''' r is the exponent of the decay beyond Tb.
        ''' </summary>
        Private Sub Set_Ex_r()
            Dim myR As Double
            Select Case MyEsp.Zona
                Case eZona.I
                    myR = 1
                Case eZona.II
                    myR = 1.33
                Case eZona.IIIa
                    myR = 2
                Case eZona.IIIb
                    myR = 2
                Case eZona.IIIc
                    myR = 2
                Case eZona.IIId
                    myR = 2
            End Select
            MyEsp.r = myR
        End Sub

        ''' <summary>
        ''' The factor multiplies the reduction divisor; it is 1 for Regular and falls by 0.1 for
        ''' each class after it.
        ''' </summary>
        Private Sub Set_CorreccionIrregulardiad()
            Dim CorrReg As Double
            Select Case MyReq.Regular
                Case Regularidad.Regular
                    CorrReg = 1
                Case Regularidad.Irregular
                    CorrReg = 0.9
                Case Regularidad.AltoIrregular
                    CorrReg = 0.8
                Case Regularidad.FuerteIrregular
                    CorrReg = 0.7
            End Select
            MyEsp.CorrRegularidad = CorrReg
        End Sub

#End Region

#Region "Structs"

        Private Structure Espectro
            Public Const Norma As String = "NTC-DS 2004"
            Dim a0 As Double
            Dim c As Double
            Dim Ta As Double
            Dim Tb As Double
            Dim r As Double
            Dim Zona As eZona
            Dim CorrRegularidad As Double
            Dim ValorMax As Double
        End Structure

#End Region

#Region "Enum"

        ''' <summary>
        ''' B is ordinal 0 and the default everywhere; A scales the ordinates by 1.5.
        ''' </summary>
        Public Enum Grupo
            B
            A
        End Enum

        ''' <summary>
        ''' Names and headers show the ordinal plus one, from 1 to 4.
        ''' </summary>
        Public Enum Regularidad
            Regular
            Irregular
            AltoIrregular
            FuerteIrregular
        End Enum

        ''' <summary>
        ''' vVector supplies Min, Max and UnidadMayor for sampling, and EnPeriodos asks Get_Esp to
        ''' insert the corners.
        ''' </summary>
        Private Structure RequiredFor
            Dim vVector As EJE
            Dim GrupoEst As Grupo
            Dim Q As Single
            Dim Regular As Regularidad
            Dim EnPeriodos As Boolean
        End Structure

        ''' <summary>
        ''' The polygon file stores these as Int32 ordinals, from I = 0 to IIId = 5.
        ''' </summary>
        Public Enum eZona
            I
            II
            IIIa
            IIIb
            IIIc
            IIId
        End Enum

#End Region

    End Class
End Class
