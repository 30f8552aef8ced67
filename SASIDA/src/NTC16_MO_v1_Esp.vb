''' <summary>
''' Design spectrum under the 2016 edition, with parameters selected by NorvaDex.Esp for a location.
''' Everything except Vector and R is fixed at construction.
''' </summary>
Public Class NTC16_MO_v1_Esp
    Public Const NormaName As String = "NTC-DS 2016"
    ''' <summary>
    ''' This divisor is applied to every ordinate in Get_Esp, to a0 and c when Reducido is True or
    ''' in GetMultiParam, and to the E.P.U. row 1. amin is compared after this division.
    ''' </summary>
    Const FGal As Double = 981

    Private Structure Espectro
        Public Const Norma As String = "NTC-DS 2016 MO v1"
        Public a0 As Double
        Public c As Double
        Public k As Double
        Public Ta As Double
        Public Tb As Double
        Public Ts As Double
        Public FRegularidad As Double
        Public FImportancia As Double
        Public R0 As Double
        Public ValorMax As Double
        Public PLongitud As Double
        Public PLatitud As Double
        Public EPU As EPU
    End Structure
    Private MyEsp As Espectro

    Private Structure RequiredFor
        Public vVector As EJE
        Public GrupoEst As Grupo
        Public Q As Single
        Public Regular As Regularidad
        Public CalculaR As Boolean
        Public k1 As Single
        Public EnPeriodos As Boolean
    End Structure
    Private MyReq As RequiredFor
    ''' <summary>
    ''' The engine is supplied by the caller and gives every parameter and ordinate. This class
    ''' keeps only the values the engine returned at construction.
    ''' </summary>
    Private MotorEsp As NorvaDex.Esp

    ''' <summary>
    ''' Latitud, Longitud, EsRegular and Tipo go through their setters first, because FRegularidad
    ''' and FImportancia are derived there and passed to the lookup. IncluirMallas is applied to the
    ''' engine before the lookup. MyEsp.Ts is written nowhere else in this class.
    ''' </summary>
    Public Sub New(ByRef UsingNorvaDex As NorvaDex.Esp, ByRef IncluirMallas As Boolean(), _
                   ByVal EnLongitud As Double, ByVal EnLatitud As Double, ByVal vector As EJE, _
                   Optional ByVal TipoEst As Grupo = Grupo.B, Optional ByVal Q As Single = 1, Optional ByVal LaRegularida As Regularidad = Regularidad.Regular, _
                   Optional ByVal CalcularR As Boolean = False, Optional k1_of_R As Single = 0, _
                   Optional ByVal ForzarTC As Boolean = False)
        Dim EpuMax(,) As Double = Nothing
        Dim Result As NorvaDex.ParametrosEspectro
        MotorEsp = UsingNorvaDex

        MyReq.vVector = vector
        MyReq.CalculaR = CalcularR
        MyReq.k1 = k1_of_R

        With Me
            .Latitud = EnLatitud
            .Longitud = EnLongitud
            .EsRegular = LaRegularida
            .Tipo = TipoEst
            .Q = Q
            .ForzarPeriodosC = ForzarTC
            MotorEsp.IncluirMallas(IncluirMallas)
            Result = MotorEsp.SeleccionParam_2016v1(.Longitud, .Latitud, MyReq.k1, .FImportancia, .FRegularidad, MyEsp.Ts, EpuMax, True)
            ' FactoryEPU yields Nothing unless EpuMax is a two-row array with columns.
            MyEsp.EPU = FactoryEPU(EpuMax)
            With Result
                Me.a0 = .A0
                Me.c = .C
                ' The engine's R field becomes k here, and also in GetParam and GetMultiParam.
                k = .R
                Ta = .Ta
                Tb = .Tb
            End With
        End With
    End Sub

    Enum Parametro
        a0
        c
        k
        Ta
        Tb
        Ts
    End Enum

    ''' <summary>
    ''' Runs a fresh lookup for any point with unit importance and regularity, k1 0 and no E.P.U.,
    ''' and leaves the stored parameters untouched. Unlike GetMultiParam, a0 and c come back
    ''' unscaled.
    ''' </summary>
    Function GetParam(ByVal theparam As Parametro, ByVal InLongitud As Double, ByVal InLatitud As Double) As Double
        Dim Param As NorvaDex.ParametrosEspectro
        Dim returnTs As Double
        With MotorEsp
            Dim inputK1 As Double = 0
            Dim inputImportancia As Double = 1
            Dim inputIrregular As Double = 1
            Param = .SeleccionParam_2016v1(InLongitud, InLatitud, inputK1, inputImportancia, inputIrregular, returnTs, Nothing, False)
        End With
        Select Case theparam
            Case Parametro.a0
                Return Param.A0
            Case Parametro.c
                Return Param.C
            Case Parametro.k
                Return Param.R
            Case Parametro.Ta
                Return Param.Ta
            Case Parametro.Tb
                Return Param.Tb
        End Select
        ' Parametro.Ts falls through to here and returns returnTs after the engine call, with no 0
        ' to 0.49 substitution.
        Return returnTs
    End Function

    ''' <summary>
    ''' Latitude is the outer loop. Each R goes to i·(m + 1) + j, where m is UBound(Inlongitud). The
    ''' result holds one entry per point.
    ''' </summary>
    Function PruebaGetMultiParam(ByVal Inlongitud() As Double, ByVal InLatitud() As Double) As Double()
        Dim ArrUp As Integer = UBound(InLatitud)
        ' Two latitudes and three longitudes give 6 entries, and latitude 1 with longitude 2 lands
        ' at 1·3 + 2 = 5.
        Dim Result((ArrUp + 1) * (UBound(Inlongitud) + 1) - 1) As Double
        Dim Param As NorvaDex.ParametrosEspectro
        Dim Temp As Double
        Dim dummy(,) As Double = Nothing
        Dim CurrentIndex As Integer = 0

        For i As Integer = 0 To ArrUp
            For j As Integer = 0 To UBound(Inlongitud)
                ' Unlike GetParam, which passes 0, k1 is passed as 1 here.
                Param = MotorEsp.SeleccionParam_2016v1(Inlongitud(j), InLatitud(i), 1, 1, 1, Temp, dummy, False)
                Result(CurrentIndex) = Param.R
                CurrentIndex += 1
            Next
        Next
        Return Result
    End Function

    ''' <summary>
    ''' REsult is passed to the engine and then indexed up to the count of TempParam, so the engine
    ''' call must leave it at least that long. a0 and c are divided by FGal, while k, Ta and Tb are
    ''' returned as given.
    ''' </summary>
    Function GetMultiParam(ByVal theparam As Parametro, ByVal Inlongitud() As Double, ByVal InLatitud() As Double) As Double()
        Dim REsult() As Double = Nothing
        Dim ArrUp As Integer
        Dim TempParam() As NorvaDex.ParametrosEspectro = MotorEsp.SeleccionMultiParam_2016v1(Inlongitud, InLatitud, 0, 1, 1, REsult)
        ArrUp = TempParam.Length - 1
        For i As Integer = 0 To ArrUp
            Select Case theparam
                Case Parametro.a0
                    REsult(i) = TempParam(i).A0 / FGal
                Case Parametro.c
                    REsult(i) = TempParam(i).C / FGal
                Case Parametro.k
                    REsult(i) = TempParam(i).R
                Case Parametro.Ta
                    REsult(i) = TempParam(i).Ta
                Case Parametro.Tb
                    REsult(i) = TempParam(i).Tb
                Case Parametro.Ts
                    ' For Ts, each entry keeps what the engine call left in REsult, with 0 turned
                    ' into 0.49 as the Ts property does.
                    If REsult(i) = 0 Then REsult(i) = 0.49
            End Select
        Next
        Return REsult
    End Function

    ''' <summary>
    ''' Reducido divides by FGal, so a stored 245.25 reads as 0.25.
    ''' </summary>
    Property a0(Optional ByVal Reducido As Boolean = False) As Double
        Get
            If Reducido Then
                Return MyEsp.a0 / FGal
            Else
                Return MyEsp.a0
            End If

        End Get
        Private Set(ByVal value As Double)
            MyEsp.a0 = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the Ts property, so a Ts of 0 (reported as 0.49) gives the 0.03 floor.
    ''' </summary>
    ReadOnly Property amin As Double
        Get
            If Ts < 1 Then
                Return 0.03
            Else
                Return 0.05
            End If
        End Get
    End Property

    Property c(Optional ByVal Reducido As Boolean = False) As Double
        Get
            If Reducido Then
                Return MyEsp.c / FGal
            Else
                Return MyEsp.c
            End If

        End Get
        Private Set(ByVal value As Double)
            MyEsp.c = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing when FactoryEPU rejected the array left by the engine.
    ''' </summary>
    ReadOnly Property EPUItem() As EPU
        Get
            Return MyEsp.EPU
        End Get
    End Property

    Property FImportancia As Double
        Get
            Return MyEsp.FImportancia
        End Get
        Private Set(ByVal value As Double)
            MyEsp.FImportancia = value
        End Set
    End Property

    Property ForzarPeriodosC As Boolean
        Get
            Return MyReq.EnPeriodos
        End Get
        Private Set(ByVal value As Boolean)
            MyReq.EnPeriodos = value
        End Set
    End Property


    Property FRegularidad As Double
        Get
            Return MyEsp.FRegularidad
        End Get
        Private Set(ByVal value As Double)
            MyEsp.FRegularidad = value
        End Set
    End Property

    Property k As Double
        Get
            Return MyEsp.k
        End Get
        Private Set(ByVal value As Double)
            MyEsp.k = value
        End Set
    End Property

    Property Latitud() As Double
        Get
            Return MyEsp.PLatitud
        End Get
        Private Set(ByVal value As Double)
            MyEsp.PLatitud = value
        End Set
    End Property

    Property Longitud() As Double
        Get
            Return MyEsp.PLongitud
        End Get
        Private Set(ByVal value As Double)
            MyEsp.PLongitud = value
        End Set
    End Property

    Property Ta As Double
        Get
            Return MyEsp.Ta
        End Get
        Private Set(ByVal value As Double)
            MyEsp.Ta = value
        End Set
    End Property

    Property Tb As Double
        Get
            Return MyEsp.Tb
        End Get
        Private Set(ByVal value As Double)
            MyEsp.Tb = value
        End Set
    End Property

    ''' <summary>
    ''' Reporting 0 as 0.49 also decides which amin applies.
    ''' </summary>
    ReadOnly Property Ts As Double
        Get
            If MyEsp.Ts = 0 Then
                Return 0.49
            Else
                Return MyEsp.Ts
            End If
        End Get
    End Property

    ReadOnly Property VMax As Double
        Get
            Return MyEsp.ValorMax
        End Get
    End Property

#Region "Factory of EPU"

    ''' <summary>
    ''' Builds through the private EPUp subclass, because EPU is MustInherit. The row check is
    ''' UBound 1, meaning two rows.
    ''' </summary>
    Private Function FactoryEPU(ByRef value(,) As Double) As EPU
        Dim EPUTemp As EPUp = Nothing
        If Not (value Is Nothing) Then
            Dim LengthVector As Integer = UBound(value, 1)
            Dim LengthItems As Integer = UBound(value, 2)

            If LengthItems >= 0 AndAlso LengthVector = 1 Then
                EPUTemp = New EPUp(value)
            End If
        End If
        Return EPUTemp
    End Function

#End Region

#Region "Propiedades de Requerimientos"

    Property Vector As EJE
        Get
            Return MyReq.vVector
        End Get
        Set(ByVal value As EJE)
            MyReq.vVector = value
        End Set
    End Property

    Enum Grupo
        B = 0
        A1
        A2
    End Enum

    ''' <summary>
    ''' The setter is private, so the group and its importance factor are fixed at construction. The
    ''' factor reaches the engine both in the lookup and in each non-elastic EDIS call.
    ''' </summary>
    Property Tipo() As Grupo
        Get
            Return MyReq.GrupoEst
        End Get
        Private Set(ByVal value As Grupo)
            MyReq.GrupoEst = value
            Select Case value
                Case Grupo.A1
                    FImportancia = 1.5
                Case Grupo.A2
                    FImportancia = 1.3
                Case Else
                    FImportancia = 1
            End Select
        End Set
    End Property

    Property Q As Single
        Get
            Return MyReq.Q
        End Get
        Private Set(ByVal value As Single)
            MyReq.Q = value
        End Set
    End Property

    Enum Regularidad
        Regular
        Irregular
        FuerteIrregular
    End Enum

    ''' <summary>
    ''' Only the constructor calls this. Its factor goes to the lookup and to each non-elastic EDIS
    ''' call.
    ''' </summary>
    Private Property EsRegular As Regularidad
        Get
            Return MyReq.Regular
        End Get
        Set(ByVal value As Regularidad)
            MyReq.Regular = value
            Select Case value
                Case NTC16_MO_v1_Esp.Regularidad.Regular
                    FRegularidad = 1
                Case NTC16_MO_v1_Esp.Regularidad.Irregular
                    FRegularidad = 0.8
                Case NTC16_MO_v1_Esp.Regularidad.FuerteIrregular
                    FRegularidad = 0.7
            End Select
        End Set
    End Property

    Property R As Boolean
        Get
            Return MyReq.CalculaR
        End Get
        Set(ByVal value As Boolean)
            MyReq.CalculaR = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Uses the same period grid and Ta/Tb splicing as the 2004 class, but ordinates come from EDIS
    ''' and are divided by FGal. ElasticoPuro passes unit Q, k1, importance and regularity with the
    ''' last flag True, and skips both the amin floor and the VMax update. VMax therefore keeps its
    ''' value from the last non-elastic call, or 0 before any.
    ''' </summary>
    Public Function Get_Esp(Optional ByVal ElasticoPuro As Boolean = False) As Double(,)
        Dim FSC(1) As Double
        If Not ForzarPeriodosC Then FSC = Nothing
        Dim i As Integer
        Dim temp As Double

        temp = MyReq.vVector.Max - MyReq.vVector.Min
        temp /= MyReq.vVector.UnidadMayor
        i = Fix(temp)
        temp = MyReq.vVector.Min + i * MyReq.vVector.UnidadMayor
        ' Min 0, Max 1.2 and step 0.5 make i = 3, which gives periods 0 to 1.5, one step past Max.
        If temp < MyReq.vVector.Max Then i += 1

        Dim Espectro(1, i) As Double
        Using Suma As New KahamSum.KahamSum
            If Not ElasticoPuro Then MyEsp.ValorMax = -1
            temp = MyReq.vVector.Min
            For j As Integer = 0 To i
                Espectro(0, j) = temp
                With Me
                    If ElasticoPuro Then
                        Espectro(1, j) = MotorEsp.EDIS(temp, .a0, .c, .Ta, .Tb, .k, 1, 1, 1, 1, True)
                    Else
                        Espectro(1, j) = MotorEsp.EDIS(temp, .a0, .c, .Ta, .Tb, .k, .Q, MyReq.k1, .FImportancia, .FRegularidad, False)
                    End If
                End With
                ' Scaling comes before the floor, so amin is compared with the divided ordinate.
                Espectro(1, j) = Espectro(1, j) / FGal
                If ElasticoPuro = False Then
                    If Espectro(1, j) < amin Then Espectro(1, j) = amin
                    If Espectro(1, j) > MyEsp.ValorMax Then MyEsp.ValorMax = Espectro(1, j)
                End If
                temp = Suma.KSuma(temp, MyReq.vVector.UnidadMayor)
            Next
        End Using

        ' Spliced Ta and Tb points get the same scaling, floor and maximum update as grid points,
        ' so VMax can come from a spliced point.
        If ForzarPeriodosC Then
            Dim k As Integer = 0
            Dim indexT As Integer
            Dim TLimite As Double
            For kindex As Short = 0 To 1
                If kindex = 0 Then
                    TLimite = MyEsp.Ta
                Else
                    TLimite = MyEsp.Tb
                End If
                For indexT = k To i
                    temp = Espectro(0, indexT)
                    If temp = TLimite Then
                        k = indexT
                        Exit For
                    ElseIf temp > TLimite Then
                        FSC(0) = TLimite
                        With Me
                            If ElasticoPuro Then
                                FSC(1) = MotorEsp.EDIS(TLimite, .a0, .c, .Ta, .Tb, .k, 1, 1, 1, 1, True)
                            Else
                                FSC(1) = MotorEsp.EDIS(TLimite, .a0, .c, .Ta, .Tb, .k, .Q, MyReq.k1, .FImportancia, .FRegularidad, False)
                            End If
                        End With

                        FSC(1) = FSC(1) / FGal
                        If ElasticoPuro = False Then
                            If FSC(1) < amin Then FSC(1) = amin
                            If FSC(1) > MyEsp.ValorMax Then MyEsp.ValorMax = FSC(1)
                        End If
                        OperacionLibrary.Operacion.PutInMatrix(FSC, Espectro, indexT)
                        ' The matrix has one more column now, so the Tb search reaches the last one.
                        i += 1
                        k = indexT
                        Exit For
                    End If
                Next
            Next
        End If

        Return Espectro
    End Function

    ''' <summary>
    ''' Holds a two-row table whose row 1 is divided by FGal at construction. Inside this class it
    ''' is only created through FactoryEPU.
    ''' </summary>
    Public MustInherit Class EPU
        Public Const NormaName As String = "E.P.U. 2016"

        Private EPUArray(,) As Double
        Sub New(ByRef EPUValues(,) As Double)
            If EPUValues Is Nothing Then Exit Sub

            ' Input column 0 is dropped, so a 2×4 input gives 2×3. A one-column input gives an
            ' empty table (Length 0), while a Nothing input leaves EPUArray unset (Length −1).
            Dim FinArray As Integer = UBound(EPUValues, 2) - 1
            ReDim EPUArray(1, FinArray)
            For i As Integer = 0 To FinArray
                EPUArray(0, i) = EPUValues(0, i + 1)
                EPUArray(1, i) = EPUValues(1, i + 1) / FGal
            Next
        End Sub

        ''' <summary>
        ''' Returns an element-by-element copy, so changes made by the caller never reach EPUArray.
        ''' Returns Nothing when Length is 0 or −1.
        ''' </summary>
        Public Function Get_Esp() As Double(,)
            If Length > 0 Then
                Dim VectorLength As Integer = UBound(EPUArray, 1)
                Dim ItemsLength As Integer = UBound(EPUArray, 2)
                Dim copia(VectorLength, ItemsLength) As Double
                For i As Integer = 0 To VectorLength
                    For j As Integer = 0 To ItemsLength
                        copia(i, j) = EPUArray(i, j)
                    Next
                Next
                Get_Esp = copia
            Else
                Get_Esp = Nothing
            End If
        End Function

        ''' <summary>
        ''' Returns column Index as a 2×1 array of its row 0 and row 1 values. Valid indexes run
        ''' from 0 to Length − 1.
        ''' </summary>
        Default ReadOnly Property Item(ByVal Index As Integer) As Double(,)
            Get
                Dim temp(1, 0) As Double
                temp(0, 0) = EPUArray(0, Index)
                temp(1, 0) = EPUArray(1, Index)
                Return temp
            End Get
        End Property

        ReadOnly Property Length As Integer
            Get
                ' UBound throws when EPUArray was never allocated, and that case is reported as
                ' −1.
                Try
                    Return UBound(EPUArray, 2) + 1
                Catch ex As Exception
                    Return -1
                End Try
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Concrete subclass that only forwards to EPU's constructor.
    ''' </summary>
    Private Class EPUp
        Inherits EPU
        Sub New(ByRef EPUValues(,) As Double)
            MyBase.New(EPUValues)
        End Sub
    End Class
End Class
