''' <summary>
''' Computes a design spectrum of accelerations against period from a soil period Ts and the
''' structure's group, Q, regularity and R choice. Setting Ts in the constructor fills a0, amin, c,
''' k, Ta and Tb in MyEsp, and setting EsRegular fills the irregularity correction; both must happen
''' before Get_Esp is called. Get_Esp walks the EJE period axis, asks Calcular_Aceleracion for each
''' ordinate, tracks the maximum, and can splice exact Ta and Tb points into the result. Q, group, R
''' and the axis are read from MyReq at calculation time, so changing them only affects later
''' Get_Esp calls. ReturnHeader, ReturnResume and NombreEspectro turn the same state into report
''' labels.
''' </summary>
Public Class NTC04ApA_Esp
    Public ReadOnly Property Name As String
        Get
            Return "NTC-DS-Ap A 2004"
        End Get
    End Property

    ''' <summary>
    ''' Builds a dash-separated tag from the group letter, Q with one decimal, 1-based regularity,
    ''' an R marker, Ts and a trailing 0. For example, group B, Q 2, Regular, no R and Ts 1 give
    ''' ED-B-2.0-1-1-0 under a culture that uses a decimal point. When FormatoTs is given, it is a
    ''' Format pattern that applies only to Ts.
    ''' </summary>
    Public ReadOnly Property NombreEspectro(Optional ByVal FormatoTs As String = "") As String
        Get
            Dim NText As String = "ED-"
            If MyReq.GrupoEst = Grupo.B Then
                NText &= "B-"
            Else
                NText &= "A-"
            End If
            NText &= Format(MyReq.Q, "0.0") & "-"
            NText &= CInt(MyReq.Regular) + 1 & "-"
            If MyReq.CalculaR Then
                NText &= "R-"
            End If
            If FormatoTs = "" Then
                NText &= MyEsp.Ts & "-"
            Else
                NText &= Format(MyEsp.Ts, FormatoTs) & "-"
            End If
            NText &= 0
            Return NText
        End Get
    End Property

    Private MyEsp As Espectro
    Private MyReq As RequiredFor

    ''' <summary>
    ''' The order matters. Assigning Ts through its property clamps it and computes the six
    ''' parameters. Assigning EsRegular through its property computes CorrRegularidad; writing
    ''' MyReq.Regular directly would leave the correction at 0 and make the divisor in
    ''' Calcular_Aceleracion zero.
    ''' </summary>
    Public Sub New(ByVal Ts As Double, ByVal Vector As EJE, Optional TipoEst As Grupo = Grupo.B, _
                    Optional ByVal Q As Single = 1, Optional LaRegularida As Regularidad = Regularidad.Regular, _
                    Optional CalcularR As Boolean = False, Optional ForzarTC As Boolean = False)
        MyClass.Ts = Ts
        MyEsp.beta = 1
        MyReq.vVector = Vector
        MyReq.GrupoEst = TipoEst
        MyReq.Q = Q
        MyReq.CalculaR = CalcularR
        MyReq.EnPeriodos = ForzarTC
        EsRegular = LaRegularida
    End Sub

    Enum Grupo
        B
        A
    End Enum

    Enum Regularidad
        Regular
        Irregular
        AltoIrregular
        FuerteIrregular
    End Enum

    Private Structure Espectro
        Public Const Norma As String = "NTC-DS-Ap A 2004"
        Public a0 As Double
        Public amin As Double
        Public c As Double
        Public k As Double
        Public Ta As Double
        Public Tb As Double
        Public Ts As Double
        Public beta As Double
        Public CorrRegularidad As Double
        Public ValorMax As Double
    End Structure

    Private Structure RequiredFor
        Public vVector As EJE
        Public GrupoEst As Grupo
        Public Q As Single
        Public Regular As Regularidad
        Public CalculaR As Boolean
        Public EnPeriodos As Boolean
    End Structure

#Region "Propiedades y campos calculados"

    ReadOnly Property a0 As Double
        Get
            Return MyEsp.a0
        End Get
    End Property

    ReadOnly Property amin As Double
        Get
            Return MyEsp.amin
        End Get
    End Property

    ReadOnly Property c As Double
        Get
            Return MyEsp.c
        End Get
    End Property

    ReadOnly Property k As Double
        Get
            Return MyEsp.k
        End Get
    End Property

    ReadOnly Property Ta As Double
        Get
            Return MyEsp.Ta
        End Get
    End Property

    ReadOnly Property Tb As Double
        Get
            Return MyEsp.Tb
        End Get
    End Property

    ''' <summary>
    ''' The setter is private, so Ts is fixed after construction. Values under 0.5 are raised to 0.5
    ''' first, so Ts 0.3 gives a0 0.1, c 0.28, k 1.5, Ta 0.2, Tb 1.35 and amin 0.03.
    ''' </summary>
    Property Ts As Double
        Get
            Return MyEsp.Ts
        End Get
        Private Set(ByVal value As Double)
            If value < 0.5 Then
                MyEsp.Ts = 0.5
            Else
                MyEsp.Ts = value
            End If
            Set_a0()
            Set_amin()
            Set_c()
            Set_k()
            Set_Ta()
            Set_Tb()
        End Set
    End Property

    ReadOnly Property VMax As Double
        Get
            Return MyEsp.ValorMax
        End Get
    End Property

    ReadOnly Property beta As Double
        Get
            Return MyEsp.beta
        End Get
    End Property

    ReadOnly Property CorreccionIrregularidad As Double
        Get
            Return MyEsp.CorrRegularidad
        End Get
    End Property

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

    Property Tipo As Grupo
        Get
            Return MyReq.GrupoEst
        End Get
        Set(ByVal value As Grupo)
            MyReq.GrupoEst = value
        End Set
    End Property

    Property Q As Single
        Get
            Return MyReq.Q
        End Get
        Set(ByVal value As Single)
            MyReq.Q = value
        End Set
    End Property

    ''' <summary>
    ''' This setter recomputes a stored value at once, because CorrRegularidad lives in MyEsp
    ''' instead of being derived during Get_Esp.
    ''' </summary>
    Property EsRegular As Regularidad
        Get
            Return MyReq.Regular
        End Get
        Set(ByVal value As Regularidad)
            MyReq.Regular = value
            Set_CorreccionIrregularidad()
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

    Property ForzarPeriodosC As Boolean
        Get
            Return MyReq.EnPeriodos
        End Get
        Set(ByVal value As Boolean)
            MyReq.EnPeriodos = value
        End Set
    End Property

#End Region

#Region "Funciones para calcular el Espectro"

    ''' <summary>
    ''' Returns two rows: periods from Min in steps of UnidadMayor, and their accelerations. The
    ''' count rounds past Max when the step does not divide the span: Min 0, Max 1.2 and step 0.5
    ''' give 2.4, so i = 2; then 1.0 &lt; 1.2 makes i = 3, giving periods 0 to 1.5.
    ''' </summary>
    Function Get_Esp() As Double(,)
        Dim FSC(1) As Double
        If Not MyReq.EnPeriodos Then FSC = Nothing

        Dim i As Integer
        Dim Temp As Double

        Temp = MyReq.vVector.Max - MyReq.vVector.Min
        Temp /= MyReq.vVector.UnidadMayor
        i = Fix(Temp)
        Temp = MyReq.vVector.Min + i * MyReq.vVector.UnidadMayor
        If Temp < MyReq.vVector.Max Then i += 1

        Dim Espectro(1, i) As Double
        Using Suma As New KahamSum.KahamSum
            ' -1 is below any ordinate, because the amin floor keeps every result positive.
            ' ValorMax stays 0 until this method first runs.
            MyEsp.ValorMax = -1
            Temp = MyReq.vVector.Min
            For j As Integer = 0 To i
                Espectro(0, j) = Temp
                Espectro(1, j) = Calcular_Aceleracion(Temp, Q)
                If Espectro(1, j) > MyEsp.ValorMax Then MyEsp.ValorMax = Espectro(1, j)
                Temp = Suma.KSuma(Temp, MyReq.vVector.UnidadMayor)
            Next
        End Using

        ' Ta is handled before Tb, and the Tb search resumes at the column where Ta was matched or
        ' spliced. A period equal to the limit is kept as it is. The first period beyond the limit
        ' causes a computed (limit, acceleration) column to be passed to PutInMatrix at that
        ' index. A limit above every period adds nothing.
        If MyReq.EnPeriodos Then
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
                    Temp = Espectro(0, indexT)
                    If Temp = TLimite Then
                        k = indexT
                        Exit For
                    ElseIf Temp > TLimite Then
                        FSC(0) = TLimite
                        FSC(1) = Calcular_Aceleracion(TLimite, Q)
                        If FSC(1) > MyEsp.ValorMax Then MyEsp.ValorMax = FSC(1)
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
    ''' Below Ta, the ordinate is a straight line from a0 at T = 0 up to beta·c at Ta. Up to Tb it
    ''' is the plateau beta·c. From Tb on it is beta·c·(Tb/T)²·(k + (1 − k)(Tb/T)²). The result is
    ''' then divided by the Q reduction times CorrRegularidad, optionally divided by R, floored at
    ''' amin and scaled by 1.5 for group A.
    ''' </summary>
    Private Function Calcular_Aceleracion(ByVal T As Double, ByVal Q As Single) As Double
        Dim Temp As Double
        Dim FirstTemp As Double
        Dim Kf As Double
        Select Case T
            Case Is < MyEsp.Ta
                Temp = T / MyEsp.Ta
                Temp = (MyEsp.beta * MyEsp.c - MyEsp.a0) * Temp
                Temp = MyEsp.a0 + Temp
            Case Is < MyEsp.Tb
                Temp = MyEsp.beta * MyEsp.c
            Case Is >= MyEsp.Tb
                ' With Ts 1 (c 0.74, k 1, Tb 1.35) and T 2.7, (Tb/T)² = 0.25 and Kf = 1, so the
                ' ordinate before reduction is 0.185.
                Kf = (MyEsp.Tb / T) ^ 2
                Temp = Kf
                Kf *= 1 - MyEsp.k
                Kf += k
                Temp *= MyEsp.beta * MyEsp.c * Kf
        End Select

        ' The divisor grows linearly from 1 at T = 0 to 1 + (Q − 1)√(beta/k) at Ta and stays there
        ' up to Tb. Beyond Tb it reuses Kf, which the first Select always sets for T ≥ Tb. When Q
        ' ≤ 1 there is no reduction.
        If Q > 1 Then
            Select Case T
                Case Is <= MyEsp.Ta
                    FirstTemp = Math.Sqrt(MyEsp.beta / MyEsp.k)
                    FirstTemp *= T / MyEsp.Ta
                Case Is <= MyEsp.Tb
                    FirstTemp = Math.Sqrt(MyEsp.beta / MyEsp.k)
                Case Is > MyEsp.Tb
                    FirstTemp = Math.Sqrt(MyEsp.beta * Kf / MyEsp.k)
            End Select
            FirstTemp *= Q - 1
            FirstTemp += 1
        Else
            FirstTemp = 1
        End If
        ' With Ts 1, T 1.0 and Q 2, the plateau is 0.74 and the Regular divisor is 2, giving 0.37.
        ' FuerteIrregular makes the divisor 1.4, giving about 0.53.
        FirstTemp *= MyEsp.CorrRegularidad
        Temp /= FirstTemp

        ' R falls from 2.5 at T = 0 to 2 at Ta and is 2 beyond that, so the two branches meet at
        ' Ta.
        If R Then
            Select Case T
                Case Is <= MyEsp.Ta
                    FirstTemp = Math.Sqrt(T / Ta)
                    FirstTemp = 10 / (4 + FirstTemp)
                Case Is > MyEsp.Ta
                    FirstTemp = 2
            End Select
            Temp /= FirstTemp
        End If

        If Temp < MyEsp.amin Then Temp = MyEsp.amin

        ' The factor is applied after the floor, so the group A floor is 1.5·amin.
        If Tipo = Grupo.A Then Temp = 1.5 * Temp

        Return Temp
    End Function

#End Region

    ''' <summary>
    ''' Labels go in row 0 and values in row 1, and cell (1, 0) stays Nothing. Regularity is shown
    ''' 1-based, as in NombreEspectro.
    ''' </summary>
    Function ReturnHeader() As String(,)
        ReturnHeader = New String(1, 5) {}
        ReturnHeader(0, 0) = "NTC-DS-Ap A 2004"
        ReturnHeader(0, 1) = "Grupo"
        If MyReq.GrupoEst = Grupo.B Then
            ReturnHeader(1, 1) = "B"
        Else
            ReturnHeader(1, 1) = "A"
        End If
        ReturnHeader(0, 2) = "Q ="
        ReturnHeader(1, 2) = MyReq.Q
        ReturnHeader(0, 3) = "Regularidad"
        ReturnHeader(1, 3) = CInt(MyReq.Regular) + 1
        ReturnHeader(0, 4) = "R"
        If MyReq.CalculaR Then
            ReturnHeader(1, 4) = "Si"
        Else
            ReturnHeader(1, 4) = "No"
        End If
        ReturnHeader(0, 5) = "Ts ="
        ReturnHeader(1, 5) = MyEsp.Ts
    End Function

    ''' <summary>
    ''' Row 1 holds only the maximum, so cells (1, 2) to (1, 6) are Nothing. VMax reflects the most
    ''' recent Get_Esp call.
    ''' </summary>
    Function ReturnResume() As String(,)
        ReturnResume = New String(1, 6) {}

        ReturnResume(0, 0) = "Espectro de diseño"
        ReturnResume(0, 1) = "a0 = " & MyEsp.a0
        ReturnResume(0, 2) = "c = " & MyEsp.c
        ReturnResume(0, 3) = "Ta = " & MyEsp.Ta
        ReturnResume(0, 4) = "Tb = " & MyEsp.Tb
        ReturnResume(0, 5) = "k = " & MyEsp.k
        ReturnResume(0, 6) = "beta = " & MyEsp.beta

        ReturnResume(1, 0) = "Valor máximo"
        ReturnResume(1, 1) = "VMax = " & MyEsp.ValorMax
    End Function

#Region "Subrutinas privadas para calcular los diferentes parámetros"

    ''' <summary>
    ''' Rises from 0.1 at Ts 0.5 to 0.25 at Ts 1.5 and then stays flat; Ts 1 gives 0.175.
    ''' </summary>
    Private Sub Set_a0()
        Dim tempValue As Double
        Select Case MyEsp.Ts
            Case Is <= 1.5
                tempValue = 0.1 + 0.15 * (MyEsp.Ts - 0.5)
            Case Is > 1.5
                tempValue = 0.25
        End Select
        MyEsp.a0 = tempValue
    End Sub

    Private Sub Set_amin()
        Select Case MyEsp.Ts
            Case Is < 1
                MyEsp.amin = 0.03
            Case Is >= 1
                MyEsp.amin = 0.05
        End Select
    End Sub

    ''' <summary>
    ''' Goes from 0.28 at Ts 0.5 up to 1.2 at 1.5, stays flat to 2.5, falls to 0.7 at 3.5, then
    ''' stays flat. Each piece meets the next one.
    ''' </summary>
    Private Sub Set_c()
        Dim tempValue As Double
        Select Case MyEsp.Ts
            Case Is <= 1.5
                tempValue = 0.28 + 0.92 * (MyEsp.Ts - 0.5)
            Case Is <= 2.5
                tempValue = 1.2
            Case Is <= 3.5
                tempValue = 1.2 - 0.5 * (MyEsp.Ts - 2.5)
            Case Is > 3.5
                tempValue = 0.7
        End Select
        MyEsp.c = tempValue
    End Sub

    ''' <summary>
    ''' 2 − Ts reaches 0.35 exactly at 1.65. At Ts 1, k = 1, which turns the decay branch into a
    ''' pure (Tb/T)² curve.
    ''' </summary>
    Private Sub Set_k()
        Select Case MyEsp.Ts
            Case Is <= 1.65
                MyEsp.k = 2 - MyEsp.Ts
            Case Is > 1.65
                MyEsp.k = 0.35
        End Select
    End Sub

    ''' <summary>
    ''' Goes from 0.2 at Ts 0.5 up to 1.5 at 2.5, stays flat to 3.25, falls to 0.85 at 3.9, then
    ''' stays flat; Ts 1 gives 0.525.
    ''' </summary>
    Private Sub Set_Ta()
        Dim tempValue As Double
        Select Case MyEsp.Ts
            Case Is <= 2.5
                tempValue = 0.2 + 0.65 * (MyEsp.Ts - 0.5)
            Case Is <= 3.25
                tempValue = 1.5
            Case Is <= 3.9
                tempValue = 4.75 - MyEsp.Ts
            Case Is > 3.9
                tempValue = 0.85
        End Select
        MyEsp.Ta = tempValue
    End Sub

    ''' <summary>
    ''' 1.2·Ts equals 1.35 at Ts 1.125 and 4.2 at 3.5, so the pieces join without jumps. Tb stays
    ''' above Ta for every Ts, which the Ta-then-Tb search in Get_Esp relies on.
    ''' </summary>
    Private Sub Set_Tb()
        Select Case MyEsp.Ts
            Case Is <= 1.125
                MyEsp.Tb = 1.35
            Case Is <= 3.5
                MyEsp.Tb = 1.2 * MyEsp.Ts
            Case Is > 3.5
                MyEsp.Tb = 4.2
        End Select
    End Sub

    Private Sub Set_CorreccionIrregularidad()
        Dim tempValue As Double
        Select Case MyReq.Regular
            Case Regularidad.Regular
                tempValue = 1
            Case Regularidad.Irregular
                tempValue = 0.9
            Case Regularidad.AltoIrregular
                tempValue = 0.8
            Case Regularidad.FuerteIrregular
                tempValue = 0.7
        End Select
        MyEsp.CorrRegularidad = tempValue
    End Sub

#End Region

End Class
