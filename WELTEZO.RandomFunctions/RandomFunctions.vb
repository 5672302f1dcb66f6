Imports System.Math

''' <summary>
''' Rationalizes the definition of a Random Variable. Two central and dispersion parameters are set upon creation, assigning for standard normal,
''' unnatural values for non-normal random variables.
''' </summary>
<Serializable(), CLSCompliant(True)> Public Class VariableAleatoria

    Private mvarCentral As Double = 0#
    Private mvarDispersion As Double = 1#
    Private mvarXmin As Double = Double.NegativeInfinity
    Private mvarXmax As Double = Double.PositiveInfinity
    Public Peso As Double = 1#
    Private mvarTipo As TipoDistribucion = TipoDistribucion.Normal
    Private mvarTruncada As Boolean = False
    ''' <summary>
    ''' These cache the untruncated CDF at Xmin and Xmax. ProbNoEx rescales by them, so they
    ''' must be recomputed whenever Central, Dispersion or the bounds change on a truncated
    ''' variable. When there is no truncation they stay at 0 and 1.
    ''' </summary>
    Private mvarP0 As Double = 0.0#
    Private mvarP1 As Double = 1.0#

    Public Property Central() As Double
        Get
            Return mvarCentral
        End Get
        Set(ByVal value As Double)
            ' The cache is refreshed only on a real change of a truncated variable, since
            ' untruncated P0/P1 never depend on the parameters.
            If mvarTruncada Then
                If Not (mvarCentral = value) Then
                    mvarCentral = value
                    UpDateP0P1()
                End If
            Else
                mvarCentral = value
            End If
        End Set
    End Property

    Public Property Dispersion() As Double
        Get
            Return mvarDispersion
        End Get
        Set(ByVal value As Double)
            If mvarTruncada Then
                If Not (mvarDispersion = value) Then
                    mvarDispersion = value
                    UpDateP0P1()
                End If
            Else
                mvarDispersion = value
            End If
        End Set
    End Property

    Public Property Truncada() As Boolean
        Get
            Return mvarTruncada
        End Get
        Set(ByVal value As Boolean)
            mvarTruncada = value
            UpDateP0P1()
        End Set
    End Property

    ''' <summary>
    ''' Variable lower truncation.
    ''' </summary>
    Public Property Xmin() As Double
        Get
            Return mvarXmin
        End Get
        Set(ByVal value As Double)
            mvarXmin = value
            UpDateP0P1()
        End Set
    End Property


    ''' <summary>
    ''' Variable upper truncation.
    ''' </summary>
    Public Property Xmax() As Double
        Get
            Return mvarXmax
        End Get
        Set(ByVal value As Double)
            mvarXmax = value
            UpDateP0P1()
        End Set
    End Property

    ''' <summary>
    ''' Variable distribution type.
    ''' </summary>
    Public Property Tipo() As TipoDistribucion
        Get
            Return mvarTipo
        End Get
        Set(ByVal value As TipoDistribucion)
            mvarTipo = value
            UpDateP0P1()
        End Set
    End Property

    ''' <summary>
    ''' Standard constructior, which allows the rationalization of the definition of random variables by providing
    ''' basically the main parameters if their probability distribution function
    ''' </summary>
    ''' <param name="newtipo">The type of distribution.</param>
    ''' <param name="newCentral">The central paramenter of the distribucion. Usually the Mean value, or some good estumator of it.
    ''' The lognormal distribution actually holds the Median and not the mean.
    ''' </param>
    ''' <param name="newDispersion">Some measure of dispersion of the random variable.
    ''' The standard deviation is the one, for the Normal and lognormal distribution</param>
    ''' <param name="newPeso">A Weigth of probability to choose the variable to build k-tuples. Typically 1</param>
    ''' <param name="newTruncada">Should the distribution be truncated? This new feature should be used with caution</param>
    ''' <param name="newXmin">Lower Truncation of the variable</param>
    ''' <param name="newXmax">Upper truncation of the variable</param>
    ''' <remarks>Truncation in this code should be used by pure mathematicians only. It changes extremely the nature of the variables under
    ''' consideration (the central parameters should not be taken as means, for example).</remarks>
    Public Sub New(ByVal newtipo As TipoDistribucion, ByVal newCentral As Double, ByVal newDispersion As Double, Optional ByVal newPeso As Double = 1.0#, Optional ByVal newTruncada As Boolean = False, Optional ByVal newXmin As Double = Double.NegativeInfinity, Optional ByVal newXmax As Double = Double.PositiveInfinity)
        mvarTipo = newtipo
        mvarCentral = newCentral
        mvarDispersion = newDispersion
        Peso = newPeso
        mvarTruncada = newTruncada
        ' Bounds are kept only when truncated. Otherwise the field defaults of ±Infinity
        ' remain.
        If newTruncada Then
            mvarXmin = newXmin
            mvarXmax = newXmax
        End If
        ' This must run after the type, parameters and bounds are set, because it reads all of
        ' them.
        UpDateP0P1()
    End Sub


    ''' <summary>
    ''' A standard normal, untruncated: the field defaults.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Default constructor, which build a default RandomVariable
    ''' </summary>
    ''' <param name="Tipo">Tipo de variable</param>
    Public Sub New(ByVal Tipo As TipoDistribucion)
        ' No UpDateP0P1 call is needed because truncation is off. The type's support is stored
        ' in Xmin/Xmax but does not affect ProbNoEx.
        Peso = 1.0#
        mvarTruncada = False
        mvarTipo = Tipo
        mvarP0 = 0.0#
        mvarP1 = 1.0#
        Select Case Tipo
            Case TipoDistribucion.Normal
                mvarCentral = 0.0#
                mvarDispersion = 1.0#
                mvarXmin = Double.NegativeInfinity
                mvarXmax = Double.PositiveInfinity
            Case TipoDistribucion.LogNormal, TipoDistribucion.Gamma
                mvarCentral = 1.0#
                mvarDispersion = 1.0#
                mvarXmin = 0.0#
                mvarXmax = Double.PositiveInfinity
            Case TipoDistribucion.Beta
                mvarCentral = 0.5
                mvarDispersion = 0.2
                mvarXmin = 0.0#
                mvarXmax = 1.0#
            Case Else
                ' An enum variable can hold any integer, including 0, which is not a member.
                Throw New InvalidCastException("An attempt has been made to create a RandomVariable instance of unknown type")
        End Select
    End Sub

    Public Sub Llena(ByVal newMedia As Double, ByVal newSigma As Double, ByVal newXmin As Double, ByVal newXmax As Double, ByVal newPeso As Double, ByVal newtipo As TipoDistribucion, ByVal newTruncada As Boolean)
        mvarTipo = newtipo
        mvarCentral = newMedia
        mvarDispersion = newSigma
        Peso = newPeso
        mvarTruncada = newTruncada
        ' When newTruncada is False, Xmin and Xmax keep their previous values.
        If newTruncada Then
            mvarXmin = newXmin
            mvarXmax = newXmax
        End If
        UpDateP0P1()
    End Sub

    ''' <summary>
    ''' Devuelve una instancia de la Interfaz IRandom, con los mismos valores que la de aquí.
    ''' Lanza InvalidCastException si se produce alguna operación imposible
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Las betas sólo se convierten en los casos no truncados.</remarks>
    Public Function ToIRandom() As IRandom
        Select Case mvarTipo
            Case TipoDistribucion.Beta
                ' A beta counts as truncated here when its bounds lie inside 0 to 1, whatever
                ' the Truncada flag says. The ±Infinity defaults pass this check.
                If mvarXmax < 1.0# Or mvarXmin > 0.0# Then
                    Throw New InvalidCastException("Interface IRandom not implemented for truncated beta functions")
                Else
                    Return RvBeta.NewBetaFromMoments(mvarCentral, mvarDispersion)
                End If
            Case TipoDistribucion.Gamma
                Return New RvGamma(mvarCentral, mvarDispersion, mvarXmin, mvarXmax)
            Case TipoDistribucion.LogNormal
                Return New RvLognormal(mvarCentral, mvarDispersion, mvarXmin, mvarXmax)
            Case TipoDistribucion.Normal
                Return New RvTruncatedNormal(mvarCentral, mvarDispersion, mvarXmin, mvarXmax)
            Case Else
                Throw New InvalidCastException("Interface IRandom not implemented for random variables of type " + mvarTipo.ToString)
        End Select
    End Function


    ''' <summary>
    ''' Calculates the inverse of the cumulative distribution function (CDF) of a variable.
    ''' </summary>
    ''' <param name="prob">Value of the cdf for which the inverse should be computed</param>
    ''' <returns>The value x such that the CDF of the variable is prob</returns>
    Public Function InverseCDF(ByVal prob As Double) As Double
        Dim xi As Double
        Dim treshold As Double
        Dim xmin, xmax, fxmin, fxmax As Double

        If Not Truncada Then
            Return UntruncatedInverseCDF(prob)
        Else
            ' The truncated CDF is exactly 0 at Xmin and 1 at Xmax, so finite bounds start the
            ' bracket. The loop ends only when the CDF is within 1e-5 of prob.
            xmin = mvarXmin
            fxmin = 0.0#
            xmax = mvarXmax
            fxmax = 1.0#
            ' An infinite bound is replaced by a finite point found by stepping outward from
            ' Central with growing steps.
            Dim paso As Double = mvarDispersion
            If Double.IsNegativeInfinity(xmin) Then
                xmin = Math.Min(mvarCentral, xmax)
                Do
                    xmin -= paso
                    paso *= 2.0#
                    fxmin = ProbNoEx(xmin)
                Loop While fxmin > prob
            End If
            paso = mvarDispersion
            If Double.IsPositiveInfinity(xmax) Then
                xmax = Math.Max(mvarCentral, xmin)
                Do
                    xmax += paso
                    paso *= 2.0#
                    fxmax = ProbNoEx(xmax)
                Loop While fxmax < prob
            End If
            treshold = 0.00001
            xi = 0
            Do
                xi = xmin + (xmax - xmin) / (fxmax - fxmin) * (prob - fxmin)
                Dim fxi As Double = ProbNoEx(xi)
                If Math.Abs(fxi - prob) <= treshold Then Exit Do
                If fxi < prob Then
                    xmin = xi
                    fxmin = fxi
                Else
                    xmax = xi
                    fxmax = fxi
                End If
            Loop
        End If
        Return xi
    End Function

    Private Function UntruncatedInverseCDF(ByVal prob As Double) As Double

        Dim valorUp As Double
        Dim valorDw As Double
        Dim fxi As Double
        Dim xi As Double
        Dim treshold As Double
        Dim xmin, xmax, fxmin, fxmax As Double

        ' Normal and lognormal use closed forms. The lognormal Central is the median, so x =
        ' median*exp(z*sigma). For example, median 2, sigma 0.5 and z=1 give about 3.30.
        Select Case Tipo
            Case TipoDistribucion.Normal
                valorDw = FNorInv(prob)
                Return Central + valorDw * mvarDispersion
            Case TipoDistribucion.LogNormal
                valorUp = FNorInv(prob)
                Return Exp(valorUp * mvarDispersion) * mvarCentral
            Case TipoDistribucion.Beta, TipoDistribucion.Gamma
                xmin = 0.0#
                fxmin = 0.0#
                ' Beta is bracketed by its support. Gamma is bracketed up to Central +
                ' 10*Dispersion, and the CDF is taken as 1 there.
                xmax = IIf(mvarTipo = TipoDistribucion.Beta, 1.0#, mvarCentral + 10.0# * mvarDispersion)
                fxmax = 1.0#
                treshold = 0.0001
                Do
                    ' This is a false-position step that interpolates prob linearly between
                    ' the bracket ends. For example, ends 0 and 1 with CDF 0 and 1 and
                    ' prob=0.3 give xi=0.3.
                    xi = xmin + (xmax - xmin) / (fxmax - fxmin) * (prob - fxmin)
                    fxi = ProbNoEx(xi)
                    If Math.Abs(fxi - prob) <= treshold Then Exit Do
                    If fxi < prob Then
                        xmin = xi
                        fxmin = fxi
                    Else
                        xmax = xi
                        fxmax = fxi
                    End If
                Loop
                Return xi
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Calculates Exceedance probability P(x>X)
    ''' </summary>
    ''' <param name="x">The value with respect to which the exceedance prob is computed</param>
    ''' <returns>The probability that x is exceeded</returns>
    ''' <remarks>The truncation will be taken into account.</remarks>
    Public Function ProbEx(ByVal x As Double) As Double
        Return 1 - ProbNoEx(x)
    End Function

    ''' <summary>
    ''' Probability of not exceedance x (P(X &lt; x)), including truncation
    ''' </summary>
    ''' <param name="x">The value with respect to which the not-exceedance prob is computed</param>
    ''' <returns>The probability that x is not exceeded</returns>
    Public Function ProbNoEx(ByVal x As Double) As Double
        Dim probTruncada As Double = ProbNoExSinTruncar(x)
        If Not mvarTruncada Then Return probTruncada
        ' Values outside the bounds are clamped before rescaling, so the result stays within 0
        ' to 1.
        If x <= mvarXmin Then Return 0.0#
        If x >= mvarXmax Then Return 1.0#
        Dim pgmin As Double = mvarP0
        Dim pgmax As Double = mvarP1
        If pgmax < pgmin Then Throw New InvalidCastException("Pmax<=Pmin when computing truncated probabilities")
        ' This rescales the untruncated CDF to the truncated range,
        ' (F(x)-F(Xmin))/(F(Xmax)-F(Xmin)). For example, with F(Xmin)=0.1, F(Xmax)=0.9 and
        ' F(x)=0.3, the result is 0.25. A range that carries no probability returns 0.
        If pgmax > pgmin Then Return (probTruncada - pgmin) / (pgmax - pgmin) Else Return 0.0#
    End Function

    Private Function ProbNoExSinTruncar(ByVal x As Double) As Double
        Select Case mvarTipo
            Case TipoDistribucion.Gamma
                If x <= 0.0# Or mvarCentral <= 0.0# Then Return 0.0#
                If mvarDispersion = 0.0# Then
                    If x <= mvarCentral Then Return 1.0# Else Return 0.0#
                End If
                Dim factX, fact1, factC As Double
                ' Central and Dispersion are the mean and the standard deviation. The shape is
                ' (mean/sd)^2 and the rate is shape/mean. For example, mean 2 and sd 1 give
                ' shape 4 and rate 2, so the result is P(4, 2x).
                factX = mvarDispersion / mvarCentral
                fact1 = 1 / factX / factX
                factC = fact1 / mvarCentral
                Return GammaAcumulada(factC * x, fact1)
            Case TipoDistribucion.Normal
                Return FNorAc((x - mvarCentral) / mvarDispersion)
            Case TipoDistribucion.Beta
                Dim A, B As Double
                ObtenerAyBdeBeta(mvarCentral, mvarDispersion, A, B)
                Return BetaAcumulada(A, B, x)
            Case TipoDistribucion.LogNormal
                If x <= 0 Then Return 0.0#
                ' With a non-positive median, every positive x gets CDF 1.
                If mvarCentral <= 0 Then Return 1.0#
                ' Using the median, x equal to Central gives an argument of 0 and a CDF of
                ' about 0.5.
                Return FNorAc(Log(x / mvarCentral) / mvarDispersion)
            Case Else
                Throw New InvalidCastException("An attempt has been made to compute exceedance probabilities for a non-implemented distribution")
        End Select
    End Function

    Private Sub UpDateP0P1()
        If Truncada Then
            mvarP0 = ProbNoExSinTruncar(Me.Xmin)
            mvarP1 = ProbNoExSinTruncar(Me.Xmax)
        Else
            Me.mvarP0 = 0.0#
            Me.mvarP1 = 1.0#
        End If
    End Sub

    ''' <summary>
    ''' Calculates the two concentrations (Value, Weigth), which will retain the said values and probabilities that a given
    ''' set of moments from the original RandomVariable. A 2 concentration scheme can only fit 3 moments. Alas, you should know
    ''' what you should be doing ...
    ''' </summary>
    ''' <returns>A pair of ProbabilityConcentration, corresponding to the two concentrations</returns>
    Public Function SacaDosConcentraciones() As ProbabilityConcentration()
        ' Concentration arrays are 1-based: elements 1 and 2 are filled and element 0 is left
        ' at its default. Zero dispersion puts all the weight on Central.
        If mvarDispersion = 0.0# Then
            Dim Interpolante(2) As ProbabilityConcentration
            Interpolante(1).Value = mvarCentral
            Interpolante(2).Value = mvarCentral
            Interpolante(1).Weight = 1
            Interpolante(2).Weight = 0
            Return Interpolante
        End If
        Dim MediaLN As Double
        Dim m1, m2, m3 As Double
        Dim lambda, sigma2 As Double
        Dim A, B, q As Double

        Select Case mvarTipo
            Case TipoDistribucion.LogNormal
                'http://en.wikipedia.org/wiki/Log-normal_distribution
                If mvarCentral <= 0.0# Then
                    Dim Interpolante(2) As ProbabilityConcentration
                    Interpolante(1).Value = 0.0#
                    Interpolante(2).Value = 0.0#
                    Interpolante(1).Weight = 1.0#
                    Interpolante(2).Weight = 0.0#
                    Return Interpolante
                End If
                MediaLN = mvarCentral
                sigma2 = mvarDispersion ^ 2
                ' These are raw lognormal moments with Central as the median, E[X^k] =
                ' median^k * exp(k^2 * sigma^2 / 2). That gives the exponents 0.5, 2 and 4.5
                ' for k = 1, 2 and 3.
                m1 = MediaLN * Exp(sigma2 / 2)
                m2 = MediaLN * MediaLN * Exp(2 * sigma2)
                m3 = MediaLN * MediaLN * MediaLN * Exp(4.5 * sigma2)

            Case TipoDistribucion.Gamma
                ' q is the gamma shape and lambda the rate. For example, mean 2 and sd 1 give
                ' q=4 and lambda=2, so m2=5 (variance 1 plus 4) and m3=15.
                q = (mvarCentral / mvarDispersion) ^ 2
                lambda = (q) / mvarCentral
                m1 = mvarCentral
                m2 = m1 * (q + 1) / lambda
                m3 = m2 * (q + 2) / lambda

            Case TipoDistribucion.Normal
                If mvarDispersion > 0.0# Then
                    m1 = Me.mvarCentral 'Mean pa poder copiar
                    m2 = Me.mvarCentral ^ 2 + mvarDispersion ^ 2
                    m3 = Me.mvarCentral ^ 3 + 3 * Me.mvarDispersion ^ 2 * mvarCentral
                Else
                    Dim Interpolante(2) As ProbabilityConcentration
                    Interpolante(1).Value = mvarCentral
                    Interpolante(2).Value = mvarCentral
                    Interpolante(1).Weight = 1
                    Interpolante(2).Weight = 0
                    Return Interpolante
                End If

            Case TipoDistribucion.Beta
                ObtenerAyBdeBeta(mvarCentral, mvarDispersion, A, B)
                m1 = mvarCentral
                m2 = Me.mvarCentral ^ 2 + mvarDispersion ^ 2
                ' This uses the beta recursion E[X^3] = E[X^2]*(A+2)/(A+B+2), with A and B
                ' obtained from the mean and standard deviation.
                m3 = m2 * (2.0# + A) / (2.0# + A + B)

            Case Else
                Throw New Exception("Random variable is not of an implemented type. Concentrations cannot be computed")
        End Select
        Return DosConc(m1, m2, m3)
    End Function

    ''' <summary>
    ''' Returns an array of RandomVariable initialized
    ''' </summary>
    ''' <param name="n">Upper index of the array (0-based)</param>
    ''' <returns>The array</returns>
    Public Shared Function VaInicializada(ByVal n As Integer, ByVal tipo As TipoDistribucion) As VariableAleatoria()
        ' Element 0 is left Nothing and only indices 1 to n are filled, as CombinaMedia
        ' expects.
        Dim vanew(n) As VariableAleatoria
        For i As Integer = 1 To n
            vanew(i) = New VariableAleatoria(tipo)
        Next
        Return vanew
    End Function

    ''' <summary>
    ''' Probabilities of the successes in a Poisson process
    ''' </summary>
    ''' <param name="n">The maximum number of successes</param>
    ''' <param name="lambda">Mean number of successes over one unit time</param>
    ''' <param name="T">Lenght of the time interval for the poisson process</param>
    ''' <returns>The probability of k successes over and interval of lenght T 
    ''' of a process whose mean Rate is lambda, for n+1 values of k,0-based. </returns>
    ''' <remarks>The discrete version makes the maths very simple. \n
    ''' This method has no assertions about the veracity of
    ''' the hypothesis made for a process to be considered poissonian.</remarks>
    Public Shared Function ProbPoisson(ByVal n As Integer, ByVal lambda As Double, ByVal T As Double) As Double()
        ' Each term is exp(-m0)*m0^k/k!, built incrementally. For example, lambda*T=2 gives
        ' about 0.135, 0.271 and 0.271 for k=0, 1 and 2. Past k=170, k! exceeds Double range,
        ' so the terms become 0, or NaN once m also overflows.
        Dim Probabs(n) As Double
        Dim m As Double = 1.0#
        Dim mFact As Double = 1.0#
        Dim m0 As Double = lambda * T
        Dim ExpFactor As Double = Exp(-m0)
        For k As Integer = 0 To n
            Probabs(k) = ExpFactor * m / mFact
            m *= m0
            mFact *= (k + 1)
        Next
        Return Probabs
    End Function

    '''<summary>Cumulative Gamma Distribution Function (regularized incomplete gamma function P(a,x))</summary>
    Public Shared Function GammaAcumulada(ByVal x As Double, ByVal a As Double) As Double
        ' Note the argument order (x, a), while the helpers take (a, x). The series is used
        ' below a+1 and the continued fraction above it.
        If x < 0 Or a <= 0 Then Return 0.0#
        If x < a + 1 Then Return GamSer(a, x)
        ' GammContFrac returns 0 when it does not converge, which makes this result 1.
        Return 1.0# - GammContFrac(a, x)
    End Function

    ''' <summary>
    ''' Calculates the inverse of the Standard Normal CDF. Approximated by a number of methods
    ''' for p &lt;= 0.5 and p > 0.5
    ''' </summary>
    ''' <param name="P">Probability value for which the inverse should be calculated</param>
    ''' <returns>The value x such that
    ''' P*(x,mean=0,sigma=1)=P</returns>
    Public Shared Function FNorInv(ByVal P As Double) As Double
        Dim pc As Double = 1.0# - P
        Dim p2 As Double
        If P <= 0.5 Then p2 = P Else p2 = 1.0# - P
        ' p2 is the smaller tail and t = sqrt(-2*ln p2). The sign is restored at the end. At
        ' P=0 or P=1, t is infinite and the result is not finite.
        Dim t As Double = Math.Sqrt(Log(1.0# / p2 / p2))
        Dim val As Double = t - (2.515517 + 0.802853 * t + 0.010328 * t * t) / (1 + 1.432788 * t + 0.189269 * t * t + 0.001308 * t * t * t)
        If P <= 0.5 Then Return -val Else Return val
    End Function


    ''' <summary>
    ''' Standard Normal CDF, approximated by a polynomial
    ''' </summary>
    Public Shared Function FNorAc(ByRef Arg As Double) As Double
        Dim T As Double
        Dim ApX As Double
        Dim T2 As Double
        Dim T3 As Double

        T = 1 / (1 + 0.2316419 * Math.Abs(Arg))
        T2 = T * T
        T3 = T2 * T
        ApX = T * (+0.31938153) + T2 * (-0.356563782) + T3 * (1.781477937) + T2 * T2 * (-1.821255978) + T2 * T3 * 1.330274429
        ApX = 0.3989423 * Math.Exp(-0.5 * Arg * Arg) * ApX
        Select Case Arg
            Case Is >= 0
                Return 1 - ApX
            Case Else
                Return ApX
        End Select
    End Function

    Public Shared Function BetaAcumulada(ByVal a As Double, ByVal b As Double, ByVal x As Double) As Double
        Dim bt As Double
        Select Case x
            Case Is >= 1
                Return 1
            Case Is <= 0
                Return 0
            Case Else
                ' bt is x^a(1-x)^b/B(a,b), computed through log-gamma to avoid overflow. Above
                ' (a+1)/(a+b+2) the symmetry I_x(a,b) = 1 - I_(1-x)(b,a) is used so that the
                ' continued fraction is evaluated where it converges fast.
                bt = Math.Exp(GAMMLN(a + b) - GAMMLN(a) - GAMMLN(b) + a * Math.Log(x) + b * Math.Log(1 - x))
                If x < (a + 1) / (a + b + 2) Then
                    Return bt * BetaCF(a, b, x) / a
                Else
                    Return 1 - bt * BetaCF(b, a, 1 - x) / b
                End If
        End Select
    End Function

    ''' <summary>
    ''' cof(0) is unused and the loop reads elements 1 to 6. XX must be positive for the
    ''' logarithms.
    ''' </summary>
    Public Shared Function GAMMLN(ByVal XX As Double) As Double
        Dim cof(6) As Double
        Dim I As Integer
        Dim x As Double
        Dim Tmp As Double
        Dim j As Double
        Dim ser As Double
        'INTERNAL ARRAY CONSTANTS
        cof(1) = 76.18009173
        cof(2) = -86.50532033
        cof(3) = 24.01409822
        cof(4) = -1.231739516
        cof(5) = 0.00120858003
        cof(6) = -0.00000536382
        x = XX - 1
        Tmp = x + 5.5
        Tmp = (x + 0.5) * Log(Tmp) - Tmp
        ser = 1
        For I = 1 To 6
            x = x + 1
            ser = ser + cof(I) / x
        Next I
        GAMMLN = Tmp + Log(2.50662827465 * ser)
    End Function

    ''' <summary>
    ''' Calculates AK and BK for a beta distribution given its mean E and
    ''' its standard deviation Sdv
    '''</summary>
    Public Shared Sub ObtenerAyBdeBeta(ByVal E As Double, ByVal Sdv As Double, ByRef A As Double, ByRef B As Double)
        ' Converts the mean and standard deviation into beta shapes using var =
        ' E(1-E)/(A+B+1). For example, E=0.5 and sd=0.2 give q=0.16 and A=B=2.625. A is
        ' positive only when sd^2 < E(1-E), and E=0 divides by zero.
        Dim q As Double = (Sdv / E) ^ 2
        A = (1.0# - E - E * q) / q
        B = A * (1.0# - E) / E
    End Sub


    ''' <summary>
    ''' Combines a set of variables, which are supposed to be different values for
    ''' the same underlying unknown variable (observations of "independent and identically
    ''' distributed variables), to form one single variable. The contribution weigth
    ''' Peso given the Mean and Standard deviation
    ''' </summary>
    ''' <param name="P">The array of random variables with same mean and standard deviations</param>
    ''' <returns>The conforming random variable</returns>
    ''' <remarks>Do not confuse it with a truncated variable. A truncated variable is a way
    ''' to represent the indepently known fact that it is impossible that the variable
    ''' assume certain values. Here, we are computing the "theoretically" most probable 
    ''' value of X by aggregating values from different origins. This is absolutely impossible
    ''' if a variable is truncated, for which combination formulae will not apply. Note the
    ''' Exception that is thrown if any of the random variables which are to be combined
    ''' are truncated.</remarks>
    Public Shared Function CombinaMedia(ByVal P() As VariableAleatoria) As VariableAleatoria
        ' Elements 1 to n are used and element 0 is ignored. An array with no element past
        ' index 0 returns Nothing.
        Dim n As Integer = UBound(P)
        Dim Sigma As Double
        Dim M1, M2 As Double
        If n <= 0 Then Return Nothing
        M1 = 0.0#
        M2 = 0.0#
        Sigma = 0.0#
        For k As Integer = 1 To n
            If P(k).Truncada Then Throw New InvalidCastException("CombinaMedia does not expect truncated random variables")
            M1 += P(k).mvarCentral * P(k).Peso
            Sigma += P(k).mvarDispersion * P(k).mvarDispersion * P(k).Peso
            M2 += P(k).mvarCentral ^ 2 * P(k).Peso
        Next k
        ' This is the law of total variance: the weighted variances plus the spread of the
        ' weighted centrals. M1 is a mean only when the Peso values add up to 1. For example,
        ' centrals 1 and 3 with sd 1 and weight 0.5 each give M1=2 and Sigma=sqrt(2).
        Sigma = Math.Sqrt(Sigma + Math.Abs(M2 - M1 ^ 2))
        ' The result takes its type from P(1) and is never truncated.
        Return New VariableAleatoria(P(1).Tipo, M1, Sigma)
    End Function

    ''' <summary>
    ''' Same weighting as CombinaMedia, but it reads through the properties, and it neither
    ''' rejects truncated inputs nor returns Nothing for an empty array.
    ''' </summary>
    Public Shared Function CombinaMediaAMIS(ByVal P() As VariableAleatoria) As VariableAleatoria
        Dim n As Integer = UBound(P)
        Dim Sigma As Double
        Dim M1, M2 As Double
        M1 = 0.0#
        M2 = 0.0#
        Sigma = 0.0#
        For k As Integer = 1 To n
            M1 += P(k).Central * P(k).Peso
            Sigma += P(k).Dispersion * P(k).Dispersion * P(k).Peso
            M2 += P(k).Central ^ 2 * P(k).Peso
        Next k
        Sigma = Math.Sqrt(Sigma + Math.Abs(M2 - M1 ^ 2))
        Return New VariableAleatoria(P(1).Tipo, M1, Sigma)
    End Function

    ''' <summary>
    ''' Calculates the two concentrations (Value, Weigth), which will retain the said values and probabilities that a given
    ''' set of moments from the original RandomVariable. A 2 concentration scheme can only fit 3 moments. Alas, you should know
    ''' what you should be doing ...
    ''' </summary>
    ''' <param name="Rv">The Random variable for which the concentrations are computed</param>
    ''' <returns>A pair of ProbabilityConcentration, corresponding to the two concentrations</returns>
    Public Shared Function SacaDosConcentraciones(ByVal Rv As IRandom) As ProbabilityConcentration()
        ' With no dispersion, the second point is placed at 0 with zero weight. The instance
        ' overload places it at Central instead.
        If Rv.DesviacionEstandar > 0 Then
            Return DosConc(Rv.Momento1, Rv.Momento2, Rv.Momento3)
        Else
            'Build a single concentration with no weight, as the other aren't defined
            Dim Interpolante(2) As ProbabilityConcentration
            Interpolante(1).Value = Rv.Momento1
            Interpolante(2).Value = 0
            Interpolante(1).Weight = 1
            Interpolante(2).Weight = 0
            Return Interpolante
        End If
    End Function

    ''' <summary>
    ''' Calculates the inverse of the cumulative distribution of an arbitrary random variable
    ''' </summary>
    ''' <param name="randomVar">The random variable, an implementation of the interface IRandom</param>
    ''' <param name="prob">The value of the cumulative distribution function for which the inverse is computed</param>
    ''' <returns>The value x such that the cdf of RandomVar is equal to prob for x</returns>
    Public Shared Function DistribucionInversaGeneral(ByVal randomVar As IRandom, ByVal prob As Double) As Double
        ' Probabilities at or past 0 and 1 return the support bounds, because the search below
        ' could not reach them.
        If prob >= 1 Then Return randomVar.Xmax
        If prob <= 0 Then Return randomVar.Xmin
        Dim alfa As Double = 0.5
        Dim sigma As Double = randomVar.DesviacionEstandar
        Dim xmin, xmax As Double
        Dim fxmin, fxmax, fxi, xi As Double
        Dim mu As Double = randomVar.Media
        ' The starting guess is mu + sign(p-0.5)*sqrt(1/(1-p))*sigma. For example, p=0.9
        ' starts about 3.16 sigma above the mean, and p=0.5 starts at the mean. Both scans
        ' step by half a sigma, so sigma must be positive for them to move.
        Dim beta As Double = Sqrt(1.0# / (1.0# - prob))
        beta *= Sign(prob - 0.5)
        xmin = mu + beta * sigma
        'Búsqueda de minimo
        fxmin = 0
        Do
            fxmin = randomVar.Distribucion(xmin)
            If fxmin <= prob Then Exit Do
            xmin = xmin - alfa * sigma
        Loop
        xmax = xmin + alfa * sigma
        'Búsqueda de máximo
        fxmax = 0
        Do
            fxmax = randomVar.Distribucion(xmax)
            If fxmax >= prob Then Exit Do
            xmax = xmax + alfa * sigma
        Loop

        Dim treshold As Double = 0.0001

        Do
            xi = xmin + (xmax - xmin) / (fxmax - fxmin) * (prob - fxmin)
            fxi = randomVar.Distribucion(xi)
            ' The tolerance is relative to prob, so small probabilities need proportionally
            ' closer matches.
            Dim dff As Double = Math.Abs(fxi - prob) / prob
            If dff <= treshold Then Exit Do
            If fxi < prob Then
                xmin = xi : fxmin = fxi
            Else
                xmax = xi : fxmax = fxi
            End If
        Loop
        Return xi
    End Function

    ''' <summary>
    ''' Returns the incomplete gamma function P(a,x) evaluated
    ''' by its series representation as GamSer.
    ''' </summary>
    ''' <param name="a">The "a" from the original PDF (where it is the k)</param>
    ''' <param name="x">The value evaluated. In our application, x=1/sigma^2 and the["k"]=1/sigma^2</param>
    ''' <returns>Something that has to do with
    ''' formula (6.2.5) By definition is Gamma[P(a,x)] = Gamma[a]*Integrate[tt^(a- 1)*Exp[-tt], {tt, 0, x}]/GammFact
    ''' </returns>
    ''' <remarks>Adopted merrily from "Numerical Recipes"</remarks>
    Private Shared Function GamSer(ByVal a As Double, ByVal x As Double) As Double
        'Las convergencias
        Dim ITMAX As Integer = 100
        Dim EPS As Double = 0.0000003
        Dim gln, ap, sum, del As Double
        Dim n As Integer
        If x < 0 Then Return 0
        If x = 0 Then Return 0
        ap = a
        gln = GAMMLN(a)
        sum = 1.0# / a
        del = 1.0# / a
        For n = 1 To ITMAX
            ap = ap + 1
            del = del * x / ap
            sum = sum + del
            If Math.Abs(del) < Math.Abs(sum) * EPS Then Return sum * Math.Exp(-x + a * Math.Log(x) - gln)
        Next n
        ' A series that has not converged in 100 terms gives 0.
        Return 0.0#
    End Function

    ''' <summary>
    ''' Returns the complementary incomplete gamma function Q(a,x) evaluated
    ''' by its continued fractions representation, as defined by Lentz's algorithm. 
    ''' </summary>
    ''' <param name="a">The "a" from the original PDF (where it is the k)</param>
    ''' <param name="x">The value evaluated. In our application, x=1/sigma^2 and the["k"]=1/sigma^2</param>
    ''' <returns>Something that has to do with
    ''' formula (6.2.5) By definition is Gamma[P(a,x)] = Gamma[a]*Integrate[tt^(a- 1)*Exp[-tt], {tt, 0, x}]/GammFact
    ''' </returns>
    ''' <remarks>Adopted merrily from "Numerical Recipes"</remarks>
    Private Shared Function GammContFrac(ByVal a As Double, ByVal x As Double) As Double
        Dim ITMAX As Integer = 100
        Dim EPS As Double = 0.0000003
        Dim FPMIN As Double = 1.0E-30
        Dim gln, an, b, c, d, del, h As Double
        Dim n As Integer
        gln = GAMMLN(a)
        b = x + 1.0# - a
        c = 1.0# / FPMIN
        d = 1.0# / b
        h = d
        For n = 1 To ITMAX
            an = -n * (n - a)
            b = b + 2.0#
            d = an * d + b
            ' FPMIN keeps the denominators away from zero so the Lentz iteration cannot divide
            ' by zero.
            If Math.Abs(d) < FPMIN Then d = FPMIN
            c = b + an / c
            If Math.Abs(c) < FPMIN Then c = FPMIN
            d = 1.0# / d
            del = d * c
            h = h * del
            If (Math.Abs(del - 1.0#) < EPS) Then Return Math.Exp(-x + a * Math.Log(x) - gln) * h
        Next n
        Return 0
    End Function

    ''' <summary>
    ''' Evaluates the continued fraction for the incomplete beta function
    ''' </summary>
    ''' <param name="a">A parameter from the beta function</param>
    ''' <param name="B">Another parameter from the beta function</param>
    ''' <param name="X">The argument of the beta-function (valid in 0 to 1)</param>
    ''' <returns>The value of BetaCf to be used</returns>
    ''' <remarks>Taken merrily from "Numerical Recipes". Needed for calculation of Beta functions</remarks>
    Private Shared Function BetaCF(ByVal a As Double, ByVal B As Double, ByVal X As Double) As Double
        Dim am As Double = 1.0#
        Dim aold, ap, app As Double
        Dim bm As Double = 1.0#
        Dim az As Double = 1.0#
        Dim bp, bpp, bz, dd, em As Double
        Dim MAXIT As Integer = 100
        Dim EPS As Double = 0.00001
        Dim m As Integer
        Dim qab As Double = a + B
        Dim qam As Double
        Dim qap As Double = a + 1.0#
        qam = a - 1.0#
        bz = 1.0# - qab * X / qap
        m = 1
        Dim tem As Double
        Do
            em = m
            tem = em + em
            dd = em * (B - m) * X / ((qam + tem) * (a + tem))
            ap = az + dd * am
            bp = bz + dd * bm
            dd = -(a + em) * (qab + em) * X / ((a + tem) * (qap + tem))
            app = ap + dd * az
            bpp = bp + dd * bz
            aold = az
            ' Dividing by bpp each pass keeps the terms from growing without bound, which is
            ' why bz is reset to 1.
            am = ap / bpp
            bm = bp / bpp
            az = app / bpp
            bz = 1.0#
            If Math.Abs(az - aold) < EPS Then Exit Do
            m += 1
        Loop While m < MAXIT
        Return az
    End Function

    ''' <summary>
    ''' Builds a two-point distribution whose first three raw moments are M1, M2 and M3, with
    ''' results in elements 1 and 2. For example, M1=0, M2=1 and M3=0 give disc=4, so the points
    ''' are -1 and 1 with weight 0.5 each.
    ''' </summary>
    Public Shared Function DosConc(ByVal M1 As Double, ByVal M2 As Double, ByVal M3 As Double) As ProbabilityConcentration()

        Dim c(2) As ProbabilityConcentration
        Dim xa, xb, alfa, beta, disc As Double
        ' Zero or negative variance collapses to a single point at M1 with all the weight,
        ' because the two-point formulas would divide by M1^2 - M2.
        If M2 - M1 * M1 <= 0.0# Then
            c(1).Value = M1 : c(1).Weight = 1.0#
            c(2).Value = M1 : c(2).Weight = 0.0#
            Return c
        End If
        disc = (M3 ^ 2 - 6 * M3 * M2 * M1 - 3 * M2 ^ 2 * M1 ^ 2 + 4 * M1 ^ 3 * M3 + 4 * M2 ^ 3)
        If disc >= 0.0# Then
            xa = 1.0# / 2.0# * (-M3 + M2 * M1 + disc ^ (1.0# / 2.0#)) / (M1 * M1 - M2)
            xb = 1.0# / 2.0# * (-M3 + M2 * M1 - disc ^ (1.0# / 2.0#)) / (M1 * M1 - M2)
            ' With coincident points, all the weight goes to xa.
            If xa = xb Then
                alfa = 1
                beta = 0.0#
            Else
                ' The weights always add up to 1 and satisfy alfa*xa + beta*xb = M1, so the
                ' first moment is kept exactly.
                beta = (xa - M1) / (xa - xb)
                alfa = -(xb - M1) / (xa - xb)
            End If
        Else
            ' A negative discriminant has no real pair of points, so both concentrations come
            ' back at 0 with zero weight. Callers then see a total weight of 0, not 1.
            xa = 0 : xb = 0 : alfa = 0.0# : beta = 0.0#
        End If
        c(1).Value = xa : c(1).Weight = alfa
        c(2).Value = xb : c(2).Weight = beta
        Return c

    End Function

End Class

#Region "Generic structures"

''' <summary>
''' The structure that holds the values of a concentration of probabilities (cpv). It is specially
''' designed to work with a general cpv interpolation procedure implemented for only one output variable.
''' It can be used, therefore, to model Random Variables by means of weighted concentrations of values,
''' each mimicking a dirac's delta function.
''' </summary>
<Serializable(), CLSCompliant(True)> Public Structure ProbabilityConcentration

    Public Value As Double
    Public Weight As Double

    ''' <summary>
    ''' Creates a new probabiltyConcentration-
    ''' </summary>
    ''' <param name="valor">The presumed value of the variable</param>
    ''' <param name="peso">The weight used to measure the probability given to value by the concentration</param>
    ''' <returns>A structure holding that data</returns>
    Public Shared Function Nueva(ByVal valor As Double, ByVal peso As Double) As ProbabilityConcentration
        Dim pc As ProbabilityConcentration
        With pc
            .Value = valor
            .Weight = peso
        End With
        Return pc
    End Function

    Public Sub Fill(ByVal newValue As Double, ByVal newWeight As Double)
        Value = newValue
        Weight = newWeight
    End Sub

    ''' <summary>
    ''' Calculates the Moment of a set of ProbabiltyConcentration
    ''' </summary>
    ''' <param name="C">The set of ProbabiltyConcentration to be used</param>
    ''' <param name="Moment">The order of the Moment to be returned</param>
    ''' <returns>The value of the Moment of order Moment</returns>
    Public Shared Function MomentosDeConcentraciones(ByVal C() As ProbabilityConcentration, ByVal Moment As Integer) As Double
        Dim k As Integer
        Dim CalcMoment As Double = 0.0#
        Dim nc As Integer = UBound(C)
        ' This starts at index 1, matching the 1-based arrays built by DosConc and
        ' SacaDosConcentraciones. For example, ±1 with weight 0.5 each give moment 2 equal to
        ' 1.
        For k = 1 To nc
            CalcMoment += C(k).Weight * (C(k).Value ^ Moment)
        Next k
        Return CalcMoment
    End Function

End Structure

''' <summary>
''' Implements default properties of a random variables, which will allow an 
''' implementation of them as function "delegates"
''' </summary>
<CLSCompliant(True)> Public Interface IRandomGeneral

    ''' <summary>
    ''' Identifies the class from which this instance is being built
    ''' </summary>
    ReadOnly Property MiClase() As String

    ReadOnly Property Media() As Double

    ReadOnly Property DesviacionEstandar() As Double

End Interface


''' <summary>
''' Implements methods and unique (non-variable) properties of particular random variables
''' </summary>
<CLSCompliant(True)> Public Interface IRandomParticular

    ReadOnly Property Xmin() As Double

    ReadOnly Property Xmax() As Double

    Function Distribucion(x As Double) As Double

    Function DistribucionInversa(prob As Double) As Double

    ReadOnly Property RosenbluethDensity() As ProbabilityConcentration()

    ReadOnly Property Momento1() As Double

    ReadOnly Property Momento2() As Double

    ReadOnly Property Momento3() As Double

    ReadOnly Property MiNombre() As String

End Interface

#End Region

#Region "Random functions properties"

''' <summary>
''' Specifies different types of probabilistic functions. All of them are labeled as
''' RandomVariables, although they need not follow the more strict mathematic definition
''' </summary>
<CLSCompliant(True), Serializable()>
Public Enum TipoDistribucion
    ''' <summary>
    ''' The values start at 1, so the default value 0 is not a member and reaches the Case Else
    ''' branches.
    ''' </summary>
    Normal = 1
    LogNormal = 2
    Beta = 3
    Gamma = 4
    LogLaplace = 5
    LogWeibull = 6
End Enum

#End Region
