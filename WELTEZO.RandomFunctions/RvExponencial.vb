''' <summary>
''' Models an exponential variable with rate lambda, optionally truncated to [Xmin, Xmax]. The
''' constructor records which ends are truncated and the untruncated CDF at each end. Distribucion
''' and DistribucionInversa rescale between that window and [0, 1]. The moment properties divide
''' closed-form partial integrals by the window probability. With no truncation, the methods fall
''' back to the plain exponential formulas.
''' </summary>
Public Class RvExponencial : Inherits BaseRandom : Implements IRandom
    Private mvarLambda As Double = 1
    Private mvarXmin As Double = 0
    Private mvarXmax As Double = Double.PositiveInfinity
    ''' <summary>
    ''' Truncation flags and the untruncated CDF at each bound; the defaults 0 and 1 make the window
    ''' the whole distribution.
    ''' </summary>
    Private mvarTruncadaIzquierda As Boolean = False
    Private mvarTruncadaDerecha As Boolean = False
    Private mvarPmin As Double = 0
    Private mvarPmax As Double = 1


    Public Sub New(ByVal lambda As Double, Optional ByVal Xmin As Double = 0, Optional ByVal Xmax As Double = Double.PositiveInfinity)
        If lambda <= 0 Then Throw New InvalidCastException("Lambda tiene que ser positiva")
        ' Both bounds must be non-negative and distinct. They may be given in either order because
        ' the smaller becomes the lower bound.
        If Xmin < 0 Then Throw New InvalidCastException("Xmin tiene que ser >=0")
        If Xmax < 0 Then Throw New InvalidCastException("Xmax tiene que ser >=0")
        If Xmin = Xmax Then Throw New InvalidCastException("Xmin y Xmax tienen que ser diferentes")
        mvarLambda = lambda
        ''Truncamiento
        mvarXmin = Math.Min(Xmin, Xmax)
        mvarXmax = Math.Max(Xmin, Xmax)

        '5.If Truncada
        
        If mvarXmin <> 0 Then
            mvarTruncadaIzquierda = True
            ' F(Xmin) = 1 − e^(−λ·Xmin); λ=1 and Xmin=1 give about 0.632.
            mvarPmin = 1 - Math.Exp(-mvarLambda * mvarXmin)
        End If

        If mvarXmax <> Double.PositiveInfinity Then
            mvarTruncadaDerecha = True
            ' Only a finite upper bound truncates; λ=1 and Xmax=2 give F ≈ 0.865.
            mvarPmax = 1 - Math.Exp(-mvarLambda * mvarXmax)
        End If

    End Sub

    ''' <summary>
    ''' Not Shared, so it is called on an existing instance. The rate is the reciprocal of the mean,
    ''' so a mean of 4 gives λ=0.25 with no truncation.
    ''' </summary>
    Public Function GetNewExponentialFromMoments(ByVal Media As Double) As RvExponencial
        If Media <= 0 Then Throw New InvalidCastException("La media tiene que ser positiva")
        Return New RvExponencial(1 / Media, 0, Double.PositiveInfinity)
    End Function


    Public Function Distribucion(ByVal x As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.Distribucion
        If x <= mvarXmin Then Return 0
        If x >= mvarXmax Then Return 1
        Dim pp As Double = 1 - Math.Exp(-mvarLambda * x)
        If Not (mvarTruncadaIzquierda Or mvarTruncadaDerecha) Then Return pp
        ' The truncated CDF is (F(x) − Pmin)/(Pmax − Pmin). For λ=1 on [1, 2], x=1.5 gives (0.777
        ' − 0.632)/(0.865 − 0.632) ≈ 0.62. The clamps below absorb rounding just outside [0, 1].
        Dim Nueva As Double = (pp - mvarPmin) / (mvarPmax - mvarPmin)
        Nueva = Math.Max(0, Nueva)
        Nueva = Math.Min(1, Nueva)
        Return Nueva
    End Function

    Public Function DistribucionInversa(ByVal prob As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.DistribucionInversa
        Dim p As Double = prob
        ' Probabilities at or past the ends return the bounds directly, so 1 on an untruncated
        ' variable yields +Infinity rather than a log of zero.
        If p >= 1 Then Return mvarXmax
        If p <= 0 Then Return mvarXmin
        ' Maps prob into [Pmin, Pmax] and inverts F analytically. For λ=1 on [1, 2] with prob 0.5,
        ' pp ≈ 0.748 and x = −ln(0.252) ≈ 1.38.
        Dim pp As Double = mvarPmin + (prob * (mvarPmax - mvarPmin))
        Return -Math.Log(1 - pp) / mvarLambda
    End Function

    Public ReadOnly Property MiNombre() As String Implements WELTEZO.RandomFunctions.IRandom.MiNombre
        Get
            Return "Exponencial"
        End Get
    End Property

    Public ReadOnly Property Momento1() As Double Implements WELTEZO.RandomFunctions.IRandom.Momento1
        Get
            ' Uses the antiderivative (1+λx)e^(−λx)/λ of x·λe^(−λx), evaluated between the bounds.
            ' An open lower end contributes 1 and an open upper end contributes 0. For λ=1 on [1,
            ' 2]: (0.736 − 0.406)/0.233 ≈ 1.42.
            If mvarTruncadaIzquierda Or mvarTruncadaDerecha Then
                Dim A As Double = 0 : Dim B As Double = 0
                If mvarTruncadaIzquierda Then
                    A = (1 + mvarLambda * mvarXmin) * Math.Exp(-mvarLambda * mvarXmin)
                Else
                    A = 1
                End If

                If mvarTruncadaDerecha Then
                    B = (1 + mvarLambda * mvarXmax) * Math.Exp(-mvarLambda * mvarXmax)
                Else
                    B = 0
                End If
                Return (A - B) / (mvarPmax - mvarPmin) / mvarLambda
            Else
                Return 1 / mvarLambda
            End If

        End Get
    End Property

    Public ReadOnly Property Momento2() As Double Implements WELTEZO.RandomFunctions.IRandom.Momento2
        Get
            ' Same scheme with the term (2 + 2u + u²)e^(−u), where u = λ·bound, scaled by 1/λ²;
            ' untruncated it reduces to 2/λ².
            If mvarTruncadaIzquierda Or mvarTruncadaDerecha Then
                Dim A As Double = 0 : Dim B As Double = 0, lXmin, lxmax As Double
                If mvarTruncadaIzquierda Then
                    lXmin = mvarLambda * mvarXmin
                    A = (2 + 2 * lXmin + lXmin * lXmin) * Math.Exp(-lXmin)
                Else
                    A = 2
                End If

                If mvarTruncadaDerecha Then
                    lxmax = mvarLambda * mvarXmax
                    B = (2 + 2 * lxmax + lxmax * lxmax) * Math.Exp(-lxmax)
                Else
                    B = 0
                End If
                Return (A - B) / (mvarPmax - mvarPmin) / mvarLambda / mvarLambda
            Else
                Return 2 / mvarLambda / mvarLambda
            End If
        End Get
    End Property

    Public ReadOnly Property Momento3() As Double Implements WELTEZO.RandomFunctions.IRandom.Momento3
        Get
            ' The third moment uses (6 + 6u + 3u² + u³)e^(−u), scaled by 1/λ³; untruncated it is
            ' 6/λ³.
            If mvarTruncadaIzquierda Or mvarTruncadaDerecha Then
                Dim A As Double = 0 : Dim B As Double = 0, lXmin, lxmax As Double
                If mvarTruncadaIzquierda Then
                    lXmin = mvarLambda * mvarXmin
                    A = (6 + 6 * lXmin + 3 * lXmin * lXmin + lXmin * lXmin * lXmin) * Math.Exp(-lXmin)
                Else
                    A = 6
                End If

                If mvarTruncadaDerecha Then
                    lxmax = mvarLambda * mvarXmax
                    B = (6 + 6 * lxmax + 3 * lxmax * lxmax + lxmax * lxmax * lxmax) * Math.Exp(-lxmax)
                Else
                    B = 0
                End If
                Return (A - B) / (mvarPmax - mvarPmin) / mvarLambda / mvarLambda / mvarLambda
            Else
                Return 6 / mvarLambda / mvarLambda / mvarLambda
            End If
        End Get
    End Property

    Public ReadOnly Property ProbabilidadExcedencia(ByVal x As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.ProbabilidadExcedencia
        Get
            Return 1 - Distribucion(x)
        End Get
    End Property

    Public ReadOnly Property RosenbluethDensity() As ProbabilityConcentration() Implements WELTEZO.RandomFunctions.IRandom.RosenbluethDensity
        Get
            ' With zero spread, all mass goes to slot 1 at the mean and slot 2 gets zero weight;
            ' otherwise the three raw moments go to DosConc.
            If DesviacionEstandar = 0 Then
                Dim dble(2) As ProbabilityConcentration
                dble(1) = ProbabilityConcentration.Nueva(Media, 1)
                dble(2) = ProbabilityConcentration.Nueva(Media, 0)
                Return dble
            Else
                Return DosConc(Momento1, Momento2, Momento3)
            End If
        End Get
    End Property

    Public ReadOnly Property Xmax() As Double Implements WELTEZO.RandomFunctions.IRandom.Xmax
        Get
            ' May be +Infinity when no upper truncation was given.
            Return mvarXmax
        End Get
    End Property

    Public ReadOnly Property Xmin() As Double Implements WELTEZO.RandomFunctions.IRandom.Xmin
        Get
            Return mvarXmin
        End Get
    End Property
End Class
