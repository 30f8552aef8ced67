Imports Xunit

Public Class OperacionTests
    <Fact>
    Public Sub KahamSumCarriesCompensation()
        Using k As New KahamSum.KahamSum
            Dim s As Double = 0
            For i = 1 To 10
                s = k.KSuma(s, 0.1)
            Next
            Assert.Equal(1.0, s)
        End Using
    End Sub

    ' Step for an axis: the sum of leading digits taken until step*(n-1+0.5) passes the width.
    ' 1000 in 5 divisions takes 200 then 50; 5.2 in 5 takes 1, then the decimal 3, raised to 4
    ' because an integer part was already taken; below 1 the decimal digits are kept.
    <Theory>
    <InlineData(1000.0, 5, 250.0)>
    <InlineData(5.2, 5, 1.4)>
    <InlineData(0.9, 4, 0.3)>
    Public Sub FindStepRoundsLeadingDigits(width As Double, divisions As Short, stepSize As Double)
        Assert.Equal(stepSize, OperacionLibrary.Operacion.FindStep(width, divisions), 12)
    End Sub

    ' Decimals by the size of the fractional part; an older format with more decimals is kept.
    <Theory>
    <InlineData(3.0, "", "#0.0")>
    <InlineData(3.25, "", "#0.0")>
    <InlineData(3.04, "", "#0.00")>
    <InlineData(3.004, "", "#0.000")>
    <InlineData(0.0004, "", "#0.0E+0")>
    <InlineData(3.25, "#0.000", "#0.000")>
    <InlineData(3.004, "#0.00", "#0.000")>
    Public Sub ElFormatoFollowsFraction(value As Double, oldFormat As String, expected As String)
        Assert.Equal(expected, OperacionLibrary.Operacion.ElFormato(value, oldFormat))
    End Sub

    <Fact>
    Public Sub InterpolaLinearNearestAndBilinear()
        ' Linear along a step, and its inverse (the x at which the line reaches y).
        Assert.Equal(2.0, OperacionLibrary.Operacion.Interpola(4, 1, 0.0, 8.0))
        Assert.Equal(5.0, OperacionLibrary.Operacion.Interpola(0.0, 10.0, 0.0, 5.0, 2.5))
        ' Nearest: exactly halfway stays on y0, past halfway takes y1, a zero step gives y0.
        Assert.Equal(0.0, OperacionLibrary.Operacion.Interpola(4, 2, 0.0, 8.0, False))
        Assert.Equal(8.0, OperacionLibrary.Operacion.Interpola(4, 3, 0.0, 8.0, False))
        Assert.Equal(0.0, OperacionLibrary.Operacion.Interpola(0, 3, 0.0, 8.0, False))
        ' Bilinear from the cell centre: (2.25*4 + 0.75*8 + 0.75*12 + 0.25*16) / 4 = 7.
        Assert.Equal(7.0, OperacionLibrary.Operacion.Interpola(2, 2, 0, 0, 4.0, 8.0, 12.0, 16.0), 12)
        ' Nearest corner: x past halfway, y not.
        Assert.Equal(12.0, OperacionLibrary.Operacion.Interpola(2, 2, 2, 1, 4.0, 8.0, 12.0, 16.0, False))
    End Sub
End Class
