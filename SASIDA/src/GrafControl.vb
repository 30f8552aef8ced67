' Wraps a Windows Forms Chart together with two EJE ranges, index 0 for the X axis and 1 for the Y
' axis. FillChartInvoke moves onto the chart's UI thread, and FillChart replaces one series'
' points. FillChart then takes axis maxima from all series or from the caller's fixed values,
' picks steps with FindStep, and passes each EJE to AjustaEje, which copies it onto ChartArea 0.
' The EJE objects persist between calls, so their setters compare new limits with those left by
' the previous call.
Imports OperacionLibrary.Operacion
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.DataVisualization.Charting.SeriesChartType
Imports System.Windows.Forms.DataVisualization.Charting.Axis
Public Class GrafControl
    Private mEje() As EJE
    Public Sub New(ByRef Grafica As Chart)
        ReDim mEje(1)
        mEje(0) = New EJE
        mEje(1) = New EJE
        mGraf = Grafica
    End Sub

    ''' <summary>
    ''' Default indexer over the two EJE ranges; only indices 0 and 1 exist.
    ''' </summary>
    Default Property Eje(ByVal Type As Short) As EJE
        Get
            Return mEje(Type)
        End Get
        Set(ByVal Value As EJE)
            mEje(Type) = Value
        End Set
    End Property
    Private mGraf As Chart
    Public Sub FillChartInvoke(ByRef MData(,) As Double, ByVal NumSerie As Integer, Optional ByVal XMaxAuto As Boolean = True, Optional ByVal XMax As Double = 0, Optional ByVal YMaxAuto As Boolean = True, Optional ByVal YMax As Double = 0, Optional ByVal YStepFijo As Boolean = False)
        If mGraf.InvokeRequired Then
            Dim CallBack As New FillChartInvoke_CallBack(AddressOf FillChartInvoke)
            mGraf.Invoke(CallBack, MData, NumSerie, XMaxAuto, XMax, YMaxAuto, YMax, YStepFijo)
        Else
            FillChart(MData, NumSerie, XMaxAuto, XMax, YMaxAuto, YMax, YStepFijo)
        End If
    End Sub
    Private Sub FillChart(ByRef MData(,) As Double, ByVal NumSerie As Integer, Optional ByVal XMaxAuto As Boolean = True, Optional ByVal XMax As Double = 0, Optional ByVal YMaxAuto As Boolean = True, Optional ByVal YMax As Double = 0, Optional ByVal YStepFijo As Boolean = False)
        Dim mNumData As Integer
        Dim mInd As Integer
        Dim mX_MaxGraf As Double
        ' MData holds X values in row 0 and Y values in row 1, one column per point. The Y maximum
        ' starts from the first point's Y, so MData needs at least one column.
        Dim mY_MaxGraf As Double = MData(1, 0) ' La aceleración inicial
        With mGraf.Series(NumSerie)
            .Points.Clear()
            'Deformaciones
            mNumData = UBound(MData, 2)
            For mInd = 0 To mNumData
                .Points.AddXY(MData(0, mInd), MData(1, mInd))
            Next
            If XMaxAuto Or YMaxAuto Then
                With mGraf
                    'Buscar la c máxima
                    Dim mY As Double
                    Dim mX As Double

                    ' Scans every series in the chart, not just the one filled, so all curves fit.
                    ' A series whose lookup throws counts as 0, and NaN results are ignored.
                    For mInd = 0 To .Series.Count - 1
                        With .Series(mInd)
                            Try
                                mY = .Points.FindMaxByValue.YValues(0)
                            Catch ex As Exception
                                mY = 0
                            End Try
                            If Not Double.IsNaN(mY) Then
                                If mY > mY_MaxGraf Then
                                    mY_MaxGraf = mY
                                End If
                            End If
                            Try
                                mX = .Points.FindMaxByValue("X").XValue
                            Catch ex As Exception
                                mX = 0
                            End Try
                            If Not Double.IsNaN(mX) Then
                                If mX > mX_MaxGraf Then
                                    mX_MaxGraf = mX
                                End If
                            End If
                        End With
                    Next
                    ' When only one axis is automatic, the other still takes the caller's fixed
                    ' value.
                    If Not XMaxAuto Then mX_MaxGraf = XMax
                    If Not YMaxAuto Then mY_MaxGraf = YMax
                End With
            Else
                mX_MaxGraf = XMax
                mY_MaxGraf = YMax
            End If
            'Asignar los ejes
            With mEje(1)
                'Por ejemplo mY_max = 221 cm/s2
                .Min = 0
                If YMaxAuto Then
                    .UnidadMayor = FindStep(mY_MaxGraf, 11)
                    ' The step is rounded to one decimal after adding 0.05, then halved if the
                    ' ratio plus one is below 5.5. Max becomes the step times that ratio plus one.
                    ' For example, a step of 0.22 rounds to 0.3; with a maximum of 1.5, 1.5/0.3 +
                    ' 1 = 6, so the step stays and Max is 1.8.
                    If YStepFijo Then 'Nuevo Code 21-05-2015
                        .UnidadMayor = Math.Round(.UnidadMayor + 0.05, 1)
                        If (((mY_MaxGraf) / .UnidadMayor) + 1) < 5.5 Then
                            .UnidadMayor = .UnidadMayor / 2
                        End If
                        .Max = (.UnidadMayor * ((mY_MaxGraf / .UnidadMayor) + 1))

                    Else 'El método original
                        ' Otherwise the axis spans eleven steps from 0.
                        .Max = .UnidadMayor * 11
                    End If

                Else
                    'EJE_s(2).Max se asigna con un valor fijo. Si el valor de EJE_s(2).Max es mayor a 2200 entonces la variable EJE_s(2).UnidadMayor se iguala a 0.5, lo que no es adecuado
                    'a_step
                    .Max = mY_MaxGraf
                    ' A fixed maximum is kept as given, and only the step is derived from it, with
                    ' the same rounding and halving when YStepFijo is set.
                    .UnidadMayor = FindStep(.Max, 11)
                    If YStepFijo Then
                        .UnidadMayor = Math.Round(.UnidadMayor + 0.05, 1)
                        If (((mY_MaxGraf) / .UnidadMayor) + 1) < 5.5 Then
                            .UnidadMayor = .UnidadMayor / 2
                        End If
                    End If
                End If


                ' A step under 0.001 switches the axis labels to a format that ElFormato builds
                ' from the step.
                AjustaEje(1, .UnidadMayor < 0.001)


            End With
            'Asignar los ejes 
            With mEje(0)
                ' X starts at the first point's X. Because Min is set before Max, the EJE setter
                ' checks it against the Max from the previous call.
                .Min = MData(0, 0)
                .Max = mX_MaxGraf
                .UnidadMayor = FindStep(.Max, 11)
                AjustaEje(0, .UnidadMayor < 0.001)
            End With

        End With
    End Sub
    ''' <summary>
    ''' Copies one EJE onto the first ChartArea: 0 selects the X axis and any other number selects
    ''' the Y axis.
    ''' </summary>
    Public Sub AjustaEje(ByVal NEje As Short, Optional ByVal FormatNumber As Boolean = False)
        Dim mAxis As Axis
        If NEje = 0 Then
            mAxis = mGraf.ChartAreas(0).AxisX
        Else
            mAxis = mGraf.ChartAreas(0).AxisY
        End If
        With mEje(NEje)
            mAxis.Maximum = .Max
            mAxis.Minimum = .Min
            mAxis.Interval = .UnidadMayor

            If FormatNumber Then
                mAxis.LabelStyle.Format = ElFormato(.UnidadMayor, "")
            End If
        End With
    End Sub
    ''' <summary>
    ''' Matches FillChartInvoke so that it can be re-entered through Control.Invoke.
    ''' </summary>
    Private Delegate Sub FillChartInvoke_CallBack(ByRef MData(,) As Double, ByVal NumSerie As Integer, ByVal XMaxAuto As Boolean, ByVal XMax As Double, ByVal YMaxAuto As Boolean, ByVal YMax As Double, ByVal YStepFijo As Boolean)
End Class
