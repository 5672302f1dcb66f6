''' <summary>
''' The probability functions of VariableAleatoria, callable without qualification.
''' </summary>
<CLSCompliant(True)> Public Module ProbabilityFunctions
    ''' <summary>Standard normal CDF.</summary>
    Public Function FNorAc(ByVal x As Double) As Double
        Return VariableAleatoria.FNorAc(x)
    End Function

    ''' <summary>Inverse of the standard normal CDF.</summary>
    Public Function FNorInv(ByVal p As Double) As Double
        Return VariableAleatoria.FNorInv(p)
    End Function

    ''' <summary>Regularized incomplete gamma function P(a, x).</summary>
    Public Function GammaAcumulada(ByVal x As Double, ByVal a As Double) As Double
        Return VariableAleatoria.GammaAcumulada(x, a)
    End Function

    ''' <summary>Regularized incomplete beta function I_x(a, b).</summary>
    Public Function BetaAcumulada(ByVal a As Double, ByVal b As Double, ByVal x As Double) As Double
        Return VariableAleatoria.BetaAcumulada(a, b, x)
    End Function

    ''' <summary>Beta shapes A and B from the mean and the standard deviation.</summary>
    Public Sub ObtenerAyBdeBeta(ByVal media As Double, ByVal sigma As Double, ByRef A As Double, ByRef B As Double)
        VariableAleatoria.ObtenerAyBdeBeta(media, sigma, A, B)
    End Sub

    ''' <summary>Two concentrations (1-based) keeping the raw moments M1, M2 and M3.</summary>
    Public Function DosConc(ByVal M1 As Double, ByVal M2 As Double, ByVal M3 As Double) As ProbabilityConcentration()
        Return VariableAleatoria.DosConc(M1, M2, M3)
    End Function

    ''' <summary>Inverse CDF of any IRandom, by search.</summary>
    Public Function DistribucionInversaGeneral(ByVal rv As IRandom, ByVal prob As Double) As Double
        Return VariableAleatoria.DistribucionInversaGeneral(rv, prob)
    End Function
End Module
