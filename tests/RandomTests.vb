Imports WELTEZO.RandomFunctions
Imports Xunit

Public Class RandomTests
    <Fact>
    Public Sub LognormalExceedanceMatchesNormalTail()
        ' ln(x/median)/Sln = 1, so P(X > x) = 1 - Phi(1) = 0.1586553.
        Dim rv As IRandom = New RvLognormal(2, 0.5)
        Assert.Equal(0.1586553, rv.ProbabilidadExcedencia(2 * Math.Exp(0.5)), 0.0000002)
        Assert.Equal(0.5, rv.ProbabilidadExcedencia(2), 0.0000002)
        ' Truncated at the median from above: half the mass left, all below the bound.
        Dim t As IRandom = New RvLognormal(2, 0.5, 0, 2)
        Assert.Equal(0.0, t.ProbabilidadExcedencia(2), 12)
        Assert.Equal(2 * 0.1586553, 1 - t.ProbabilidadExcedencia(2 * Math.Exp(-0.5)), 0.0000004)
        ' A normal variable handed on as IRandom keeps its normal tail: one sigma above the mean.
        Dim n As IRandom = New VariableAleatoria(TipoDistribucion.Normal, 10, 2).ToIRandom
        Assert.Equal(0.1586553, n.ProbabilidadExcedencia(12), 0.0000002)
    End Sub

    <Fact>
    Public Sub TruncatedWithAnOpenBoundInvertsItsCDF()
        Dim v As New VariableAleatoria(TipoDistribucion.Normal, 0, 1, 1, True, Double.NegativeInfinity, 1)
        Dim t = System.Threading.Tasks.Task.Run(Function() v.InverseCDF(0.5))
        Assert.True(t.Wait(5000))
        Assert.Equal(0.5, v.ProbNoEx(t.Result), 4)
    End Sub
End Class
