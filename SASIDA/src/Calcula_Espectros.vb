' Builds spectra and grid parameters from a NorvaDex.Esp source through NTC16_MO_v1_Esp objects,
' then hands them to GrafControl charts, DataGridView tables or string matrices. Each public
' method builds its own NTC16_MO_v1_Esp from the same argument list, packed in ED_Prop and
' NTC16v1_Prop. No state is kept between calls except an NTC04 instance that the caller may pass
' back in. The Calcular overloads plot into fixed series slots: 0 from Get_Esp(False), 1 from
' Get_Esp(True), 2 from EPUItem, and 3 and 4 from NTC04 variants. They then fill a two-column
' matrix, writing the values first and adding the labels through LoadLabels just before
' LoadDataViewer_Invoker shows it. CalculaVariacion samples one parameter over the NorvaDex grid,
' and CalculaLomas clamps that grid to a band.
Imports NorvaDex.Esp
Imports NTC16_MO_v1_Esp.Grupo
Imports NTC16_MO_v1_Esp.Regularidad
Imports NorvaDex.Esp.EJE

Public Class Calcula_Espectros

    ''' <summary>
    ''' Samples Ts over the whole grid through CalculaVariacion and clamps every value into 0.5 to
    ''' 0.7. For example, 0.42 becomes 0.5, 0.63 stays and 0.81 becomes 0.7. Any exception inside
    ''' the loop makes the method return Nothing instead of a partly clamped matrix.
    ''' </summary>
    Public Function CalculaLomas(ByRef UsingNorvaDex As NorvaDex.Esp, ByRef IncluirMalla() As Boolean) As Double(,)
        Dim nVar As Integer
        Dim MEsp(,) As Double
        Dim mY As Integer

        ' This call is outside the Try, so failures while building the grid reach the caller
        ' instead of turning into Nothing.
        MEsp = CalculaVariacion(UsingNorvaDex, IncluirMalla, NTC16_MO_v1_Esp.Parametro.Ts)
        Dim mXUBound As Integer
        Dim mYUBound As Integer
        Try
            ' Dimension 1 indexes grid rows (Y) and dimension 2 indexes columns (X), as
            ' CalculaVariacion lays them out.
            mXUBound = UBound(MEsp, 1)
            mYUBound = UBound(MEsp, 2)
            nVar = 0
            For mX = 0 To mXUBound
                For mY = 0 To mYUBound
                    Dim mT0 As Double

                    mT0 = (MEsp(mX, mY))
                    If mT0 < 0.5 Then
                        MEsp(mX, mY) = 0.5
                    ElseIf mT0 > 0.7 Then
                        MEsp(mX, mY) = 0.7
                    End If

                    nVar += 1
                Next
            Next
        Catch ex As Exception
            MEsp = Nothing
        End Try
        Return MEsp
    End Function

    ''' <summary>
    ''' ForzarTs and the EJE vector go into every NTC16_MO_v1_Esp constructor in this class, and the
    ''' vector also goes into the NTC04 variants.
    ''' </summary>
    Public Structure ED_Prop
        Dim ForzarTs As Boolean
        Dim Vector As EJE
    End Structure
    ''' <summary>
    ''' Chart axis options forwarded unchanged to GrafControl.FillChartInvoke for the main chart.
    ''' The per-Q charts in the second Calcular overload take only the X options and always pass an
    ''' automatic Y maximum.
    ''' </summary>
    Public Structure Eje_Prop
        Dim X_MaxIsAuto As Boolean
        Dim X_Max As Double
        Dim Y_MaxIsAuto As Boolean
        Dim Y_Max As Double
        Dim Y_StepIsFijo As Boolean
    End Structure
    ''' <summary>
    ''' Constructor arguments for NTC16_MO_v1_Esp. PLatitud and PLongitud also fill the coordinate
    ''' rows of the result table and drive the NTC04 lookup by coordinates.
    ''' </summary>
    Public Structure NTC16v1_Prop
        Const NTCIndex As Integer = 0 'El indice para guardar la NTC 16 v 1 es nulo, pues es la primer NTC
        Dim Grupo As NTC16_MO_v1_Esp.Grupo
        Dim Q As Single
        Dim FRegular As NTC16_MO_v1_Esp.Regularidad
        Dim R As Boolean
        Dim k1 As Single
        Dim PLongitud As Double
        Dim PLatitud As Double
        Dim IncluirMalla() As Boolean
    End Structure
    ''' <summary>
    ''' Returns the chosen spectrum as an n-by-2 string matrix by transposing the 2-by-n Double
    ''' array. Row i holds point i: column 0 comes from Esp row 0 and column 1 from Esp row 1, each
    ''' rounded to StyleMng.Number.DataRound digits and then formatted with DataFormat. With three
    ''' points, UBound(Esp, 2) is 2 and MResult becomes (2, 1), which is three rows of two cells. If
    ''' Esp is Nothing, UBound throws, mNumData stays -1 and the result is Nothing.
    ''' </summary>
    Public Function CalculaToString(ByVal tipoEspectro As Espectro.tipoEspectro, ByRef UsingNorvaDex As NorvaDex.Esp, ByRef ED As ED_Prop, ByRef ED_NTC16v1 As NTC16v1_Prop) As String(,)
        Dim Esp(,) As Double, MResult(,) As String
        Dim mNumData As Integer
        Dim NTC_16 As NTC16_MO_v1_Esp = Nothing

        NTC_16 = New NTC16_MO_v1_Esp(UsingNorvaDex, ED_NTC16v1.IncluirMalla, ED_NTC16v1.PLongitud, ED_NTC16v1.PLatitud, ED.Vector, ED_NTC16v1.Grupo, ED_NTC16v1.Q, ED_NTC16v1.FRegular, ED_NTC16v1.R, ED_NTC16v1.k1, ED.ForzarTs)
        With NTC_16
            ' PeligroUniforme reads EPUItem, DeDiseño reads Get_Esp(False), and every other type
            ' (ElasticoSinModificar) reads Get_Esp(True).
            Select Case tipoEspectro
                Case Espectro.tipoEspectro.PeligroUniforme
                    Esp = .EPUItem.Get_Esp()
                Case Espectro.tipoEspectro.DeDiseño
                    Esp = .Get_Esp(False)
                Case Else
                    Esp = .Get_Esp(True)
            End Select
            MResult = Nothing
            mNumData = -1
            Try
                mNumData = UBound(Esp, 2)
            Catch ex As Exception
                mNumData = -1
            End Try

            If mNumData >= 0 Then
                ReDim MResult(mNumData, 1)
                For mInd = 0 To mNumData
                    'Deformaciones
                    MResult(mInd, 0) = String.Format(StyleMng.Number.DataFormat, (Math.Round(Esp(0, mInd), StyleMng.Number.DataRound)))
                    'Aceleraciones
                    MResult(mInd, 1) = String.Format(StyleMng.Number.DataFormat, (Math.Round(Esp(1, mInd), StyleMng.Number.DataRound)))
                Next
            End If
        End With
        Return MResult
    End Function
    ''' <summary>
    ''' Draws the three NTC16 spectra into GrafC even when DataViewer is Nothing, then shows a
    ''' parameter table only if a grid is given. Values are written into column 1 by fixed row
    ''' position, because LoadLabels names rows 0 to 8 by index.
    ''' </summary>
    Public Sub Calcular(ByRef UsingNorvaDex As NorvaDex.Esp, ByRef ED As ED_Prop, ByRef ED_NTC16v1 As NTC16v1_Prop, ByRef EjeProp As Eje_Prop, ByRef GrafC As GrafControl, Optional ByRef DataViewer As DataGridView = Nothing)
        Dim nFormat As String = StyleMng.Number.DataFormat
        Dim nParamFormat As String = StyleMng.Number.CoordFormat
        ' Nine rows, 0 to 8, one for each fixed label in LoadLabels. Column 0 is filled there.
        Dim MResult As String(,) = New String(8, 1) {}
        Dim NTC_16 As NTC16_MO_v1_Esp = Nothing

        NTC_16 = New NTC16_MO_v1_Esp(UsingNorvaDex, ED_NTC16v1.IncluirMalla, ED_NTC16v1.PLongitud, ED_NTC16v1.PLatitud, ED.Vector, ED_NTC16v1.Grupo, ED_NTC16v1.Q, ED_NTC16v1.FRegular, ED_NTC16v1.R, ED_NTC16v1.k1, ED.ForzarTs)
        With GrafC
            ' Series numbers are slot positions in the Chart, so the Chart must already hold at
            ' least three series. The other overload uses the same slot order.
            .FillChartInvoke(NTC_16.EPUItem.Get_Esp(), 2, EjeProp.X_MaxIsAuto, EjeProp.X_Max, EjeProp.Y_MaxIsAuto, EjeProp.Y_Max, EjeProp.Y_StepIsFijo)
            .FillChartInvoke(NTC_16.Get_Esp(False), 0, EjeProp.X_MaxIsAuto, EjeProp.X_Max, EjeProp.Y_MaxIsAuto, EjeProp.Y_Max, EjeProp.Y_StepIsFijo)
            .FillChartInvoke(NTC_16.Get_Esp(True), 1, EjeProp.X_MaxIsAuto, EjeProp.X_Max, EjeProp.Y_MaxIsAuto, EjeProp.Y_Max, EjeProp.Y_StepIsFijo)
        End With

        'Latitud
        If DataViewer IsNot Nothing Then
            MResult(0, 1) = String.Format(nParamFormat, ED_NTC16v1.PLatitud)
            'Longitud
            MResult(1, 1) = String.Format(nParamFormat, ED_NTC16v1.PLongitud)
            'Ts
            With NTC_16
                MResult(2, 1) = String.Format(nFormat, .Ts)
                'A0
                MResult(3, 1) = String.Format(nFormat, .A0(True))
                'c bruta
                MResult(4, 1) = String.Format(nFormat, .c(True))
                'Ta
                MResult(5, 1) = String.Format(nFormat, .Ta)
                'Tb
                MResult(6, 1) = String.Format(nFormat, .Tb)
                'k
                MResult(7, 1) = String.Format(nFormat, .k)
                MResult(8, 1) = String.Format(nFormat, .VMax)
            End With
            LoadLabels(MResult)
            LoadDataViewer_Invoker(DataViewer, MResult)
        End If
    End Sub
    ''' <summary>
    ''' Extends the first overload in two ways. It can fill one small chart per MGrafC entry with
    ''' the design spectrum for a fixed Q, and it adds NTC04-based curves chosen by nEspectrum.
    ''' Because NTC_04 is ByRef, an NTC04 created here is handed back to the caller for reuse.
    ''' </summary>
    Public Sub Calcular(ByRef UsingNorvaDex As NorvaDex.Esp, ByRef ED As ED_Prop, ByRef ED_NTC16v1 As NTC16v1_Prop, ByRef EjeProp As Eje_Prop, ByRef GrafC As GrafControl, ByRef MGrafC() As GrafControl, ByVal nEspectrum As Integer, Optional ByRef DataViewer As DataGridView = Nothing, Optional ByRef NTC_04 As NTC04 = Nothing)
        Dim nFormat As String = StyleMng.Number.DataFormat
        Dim nParamFormat As String = StyleMng.Number.CoordFormat
        Dim nTitles As Integer = 0
        Dim Q As Single()
        Dim MResult(,) As String
        Dim NTC_16 As NTC16_MO_v1_Esp = Nothing
        Dim NTC_16Item As NTC16_MO_v1_Esp

        ' Estimado and Elastico add a tenth row for the NTC04 zone, so MResult gets rows 0 to 9.
        ' Every other spectrum type keeps the nine rows of the first overload.
        If nEspectrum = Espectro.tipoEspectro.Estimado OrElse nEspectrum = Espectro.tipoEspectro.Elastico Then
            nTitles = 1
        End If
        If nTitles <> 0 Then
            ReDim MResult(9, 1)
        Else
            ReDim MResult(8, 1)
        End If
        NTC_16 = New NTC16_MO_v1_Esp(UsingNorvaDex, ED_NTC16v1.IncluirMalla, ED_NTC16v1.PLongitud, ED_NTC16v1.PLatitud, ED.Vector, ED_NTC16v1.Grupo, ED_NTC16v1.Q, ED_NTC16v1.FRegular, ED_NTC16v1.R, ED_NTC16v1.k1, ED.ForzarTs)

        With GrafC

            .FillChartInvoke(NTC_16.EPUItem.Get_Esp(), 2, EjeProp.X_MaxIsAuto, EjeProp.X_Max, EjeProp.Y_MaxIsAuto, EjeProp.Y_Max, EjeProp.Y_StepIsFijo)
            .FillChartInvoke(NTC_16.Get_Esp(False), 0, EjeProp.X_MaxIsAuto, EjeProp.X_Max, EjeProp.Y_MaxIsAuto, EjeProp.Y_Max, EjeProp.Y_StepIsFijo)
            .FillChartInvoke(NTC_16.Get_Esp(True), 1, EjeProp.X_MaxIsAuto, EjeProp.X_Max, EjeProp.Y_MaxIsAuto, EjeProp.Y_Max, EjeProp.Y_StepIsFijo)
        End With

        ' When MGrafC is Nothing, all per-Q and NTC04 work is skipped. In that case an allocated
        ' row 9 stays Nothing in both columns and shows as blank in the grid.
        If MGrafC IsNot Nothing Then
            'Debe examinarse si está ordenado 
            ReDim Q(3)
            ' Chart i in MGrafC is paired with Q(i), so these four values serve up to four charts,
            ' in this order.
            Q(0) = 1.5
            Q(1) = 2
            Q(2) = 3
            Q(3) = 4
            Dim Indice As Integer
            For Indice = 0 To MGrafC.Length - 1
                ' Only Q differs from the main spectrum. Every other argument comes from the same
                ' ED and ED_NTC16v1 values.
                NTC_16Item = New NTC16_MO_v1_Esp(UsingNorvaDex, ED_NTC16v1.IncluirMalla, ED_NTC16v1.PLongitud, ED_NTC16v1.PLatitud, ED.Vector, ED_NTC16v1.Grupo, Q(Indice), ED_NTC16v1.FRegular, ED_NTC16v1.R, ED_NTC16v1.k1, ED.ForzarTs)
                With MGrafC(Indice)
                    ' Slot 0 of each small chart takes the design spectrum. Because YMaxAuto is
                    ' passed as True, FillChart derives the Y range from that chart's own series.
                    .FillChartInvoke(NTC_16Item.Get_Esp(False), 0, EjeProp.X_MaxIsAuto, EjeProp.X_Max, True, NTC_16.VMax, EjeProp.Y_StepIsFijo)
                End With
            Next

            ' The NTC04ApA curves reuse the Ts computed by NTC_16, with Grupo.B and
            ' Regularidad.Regular fixed. The main chart gets one in slot 3 with the user's Q, and
            ' each small chart gets one in slot 1 with its Q(i).
            If nEspectrum = Espectro.tipoEspectro.Estimado OrElse nEspectrum = Espectro.tipoEspectro.NormaTitulos1a3 Then
                'NTC_04
                Dim NTC_04ApA As NTC04ApA_Esp


                NTC_04ApA = New NTC04ApA_Esp(NTC_16.Ts, ED.Vector, NTC04ApA_Esp.Grupo.B, ED_NTC16v1.Q, NTC04ApA_Esp.Regularidad.Regular, ED_NTC16v1.R, ED.ForzarTs)
                GrafC.FillChartInvoke(NTC_04ApA.Get_Esp(), 3, EjeProp.X_MaxIsAuto, EjeProp.X_Max, EjeProp.Y_MaxIsAuto, EjeProp.Y_Max, EjeProp.Y_StepIsFijo)

                For Indice = 0 To MGrafC.Length - 1
                    NTC_04ApA = New NTC04ApA_Esp(NTC_16.Ts, ED.Vector, NTC04ApA_Esp.Grupo.B, Q(Indice), NTC04ApA_Esp.Regularidad.Regular, ED_NTC16v1.R, ED.ForzarTs)
                    MGrafC(Indice).FillChartInvoke(NTC_04ApA.Get_Esp(), 1, EjeProp.X_MaxIsAuto, EjeProp.X_Max, True, NTC_16.VMax, EjeProp.Y_StepIsFijo)
                Next

            End If

            If nEspectrum = Espectro.tipoEspectro.Estimado OrElse nEspectrum = Espectro.tipoEspectro.Elastico Then
                'NTC_04
                Dim NTC04Esp As NTC04.Esp
                ' Created on first use with "Mapa" and returned to the caller through ByRef.
                If NTC_04 Is Nothing Then
                    NTC_04 = New NTC04("Mapa")
                End If

                ' Looks up the spectrum at the site coordinates with Q 1. If FabricEsp gives
                ' Nothing, slot 4, the zone row and the per-Q NTC04 curves are all skipped.
                NTC04Esp = NTC_04.FabricEsp(ED_NTC16v1.PLatitud, ED_NTC16v1.PLongitud, ED.Vector, NTC04.Esp.Grupo.B, 1, NTC04.Esp.Regularidad.Regular, True)
                If NTC04Esp IsNot Nothing Then

                    GrafC.FillChartInvoke(NTC04Esp.Get_Esp(), 4, EjeProp.X_MaxIsAuto, EjeProp.X_Max, EjeProp.Y_MaxIsAuto, EjeProp.Y_Max, EjeProp.Y_StepIsFijo)

                    With NTC04Esp
                        ' The zone is read before the loop because NTC04Esp is reassigned inside
                        ' it. Each small chart then gets, in slot 2, a spectrum fabricated from
                        ' this zone rather than from the coordinates.
                        Dim nZona As NTC04.Esp.eZona = .Zona

                        ' Row 9 keeps this label because LoadLabels rewrites only rows 0 to 8.
                        MResult(9, 0) = "Zona"
                        MResult(9, 1) = nZona.ToString

                        For Indice = 0 To MGrafC.Length - 1
                            NTC04Esp = NTC_04.FabricEsp(nZona, ED.Vector, NTC04.Esp.Grupo.B, Q(Indice), NTC04.Esp.Regularidad.Regular, True)

                            MGrafC(Indice).FillChartInvoke(NTC04Esp.Get_Esp(), 2, EjeProp.X_MaxIsAuto, EjeProp.X_Max, True, NTC_16.VMax, EjeProp.Y_StepIsFijo)
                        Next

                    End With
                End If
            End If
        End If
        ' Fills the same rows as the first overload, after which LoadLabels names rows 0 to 8 and
        ' leaves row 9 as set above.
        If DataViewer IsNot Nothing Then
            'Latitud
            MResult(0, 1) = String.Format(nParamFormat, ED_NTC16v1.PLatitud)
            'Longitud
            MResult(1, 1) = String.Format(nParamFormat, ED_NTC16v1.PLongitud)
            'Ts
            With NTC_16
                MResult(2, 1) = String.Format(nFormat, .Ts)
                'A0
                MResult(3, 1) = String.Format(nFormat, .A0(True))
                'c bruta
                MResult(4, 1) = String.Format(nFormat, .c(True))
                'Ta
                MResult(5, 1) = String.Format(nFormat, .Ta)
                'Tb
                MResult(6, 1) = String.Format(nFormat, .Tb)
                'k
                MResult(7, 1) = String.Format(nFormat, .k)
                MResult(8, 1) = String.Format(nFormat, .VMax)
            End With
            LoadLabels(MResult)
            LoadDataViewer_Invoker(DataViewer, MResult)
        End If

    End Sub

    ''' <summary>
    ''' Evaluates one NTC16 parameter at every node of the NorvaDex grid and returns a (NumY-1,
    ''' NumX-1) matrix indexed by row Y and column X. Node coordinates grow from Ylo and Xlo in
    ''' steps of deltaY and deltaX. For example, Ylo 19, deltaY 0.5 and NumY 3 give 19, 19.5 and 20.
    ''' </summary>
    Public Function CalculaVariacion(ByRef UsingNorvaDex As NorvaDex.Esp, ByRef IncluirMalla() As Boolean, Optional ByVal theParam As NTC16_MO_v1_Esp.Parametro = NTC16_MO_v1_Esp.Parametro.Ts) As Double(,)
        Dim nPtosX As Integer
        Dim MCoordX() As Double
        Dim nPtosY As Integer
        Dim MCoordY() As Double
        Dim MData(,) As Double
        Dim mY As Integer
        Dim mX As Integer
        Dim nPunto As Integer

        nPtosY = UsingNorvaDex.NumY - 1
        ReDim MCoordY(nPtosY)
        MCoordY(0) = UsingNorvaDex.Ylo
        For mY = 1 To nPtosY
            MCoordY(mY) = MCoordY(mY - 1) + UsingNorvaDex.deltaY
        Next
        nPtosX = UsingNorvaDex.NumX - 1
        ReDim MCoordX(nPtosX)
        MCoordX(0) = UsingNorvaDex.Xlo
        For mX = 1 To nPtosX
            MCoordX(mX) = MCoordX(mX - 1) + UsingNorvaDex.deltaX
        Next

        ReDim MData(nPtosY, nPtosX)

        Dim MParam() As Double
        Dim NTC_16 As NTC16_MO_v1_Esp

        ' One NTC16_MO_v1_Esp is built with fixed defaults: Grupo.B, Q 1, Regularidad.Regular, R
        ' False, k1 0, no EJE and ForzarTs False. It only serves to evaluate the parameter over
        ' both coordinate arrays.
        NTC_16 = New NTC16_MO_v1_Esp(UsingNorvaDex, IncluirMalla, UsingNorvaDex.Ylo, UsingNorvaDex.Xlo, Nothing, NTC16_MO_v1_Esp.Grupo.B, 1, NTC16_MO_v1_Esp.Regularidad.Regular, False, 0, False)

        ' Parametro.k goes through PruebaGetMultiParam, which takes no parameter argument. Every
        ' other parameter goes through GetMultiParam.
        If theParam = NTC16_MO_v1_Esp.Parametro.k Then
            MParam = NTC_16.PruebaGetMultiParam(MCoordX, MCoordY)
        Else
            MParam = NTC_16.GetMultiParam(theParam, MCoordX, MCoordY)
        End If
        ' MParam is read as a flat list with X varying fastest. With NumX 3 and NumY 2, entries 0
        ' to 2 fill row 0 and entries 3 to 5 fill row 1, so MParam needs NumX times NumY values in
        ' that order.
        nPunto = 0
        For mY = 0 To nPtosY
            For mX = 0 To nPtosX
                MData(mY, mX) = MParam(nPunto)
                nPunto += 1
            Next
        Next
        Return MData
    End Function

    ''' <summary>
    ''' Calls itself again through Invoke when running off the grid's UI thread, so LoadDataViewer
    ''' always runs on the thread that owns the control.
    ''' </summary>
    Private Sub LoadDataViewer_Invoker(ByRef DataV As DataGridView, ByRef MResult(,) As String)
        If DataV.InvokeRequired Then
            Dim CallBack As New LoadDataViewer_CallBack(AddressOf LoadDataViewer_Invoker)
            DataV.Invoke(CallBack, DataV, MResult)
        Else
            LoadDataViewer(DataV, MResult)
        End If
    End Sub
    ''' <summary>
    ''' Replaces every row of the grid. It clears the rows, builds one DataGridViewRow per MResult
    ''' row from the grid's own columns, and adds them all in a single AddRange call.
    ''' </summary>
    Private Sub LoadDataViewer(ByRef DataV As DataGridView, ByRef MResult(,) As String)
        With DataV
            With .Rows
                Dim DataViewerRow() As DataGridViewRow

                'Limpia
                .Clear()
                'Asigna
                Dim nIndice As Integer
                ReDim DataViewerRow(UBound(MResult, 1))
                For nIndice = 0 To UBound(MResult, 1)
                    DataViewerRow(nIndice) = New DataGridViewRow
                    With DataViewerRow(nIndice)
                        .CreateCells(DataV)
                        .SetValues(MResult(nIndice, 0), MResult(nIndice, 1))
                    End With
                Next
                .AddRange(DataViewerRow)
            End With
        End With
    End Sub

    ''' <summary>
    ''' Writes fixed labels into column 0 by row position, from Latitud in row 0 to amax in row 8.
    ''' Any later row keeps whatever column 0 already holds, such as "Zona" in row 9.
    ''' </summary>
    Private Sub LoadLabels(ByRef MResult(,) As String)
        Dim nIndice As Integer
        For nIndice = 0 To UBound(MResult, 1)
            Dim mString As String

            Select Case nIndice
                Case 0
                    mString = "Latitud"
                Case 1
                    mString = "Longitud"
                Case 2
                    mString = "Ts"
                Case 3
                    mString = "a0"
                Case 4
                    mString = "c"
                Case 5
                    mString = "Ta"
                Case 6
                    mString = "Tb"
                Case 7
                    mString = "k"
                Case 8
                    mString = "amax"
                Case Else
                    mString = MResult(nIndice, 0)
            End Select

            MResult(nIndice, 0) = mString
        Next

    End Sub

    ''' <summary>
    ''' The signature matches LoadDataViewer_Invoker so that AddressOf can bind it for
    ''' Control.Invoke.
    ''' </summary>
    Private Delegate Sub LoadDataViewer_CallBack(ByRef DataV As DataGridView, ByRef MResult(,) As String)
End Class
