''' <summary>
''' Models a Beta variable on [0, 1] with shape parameters A and B. Each raw moment is built from
''' the previous one by a recurrence. Inside the support the CDF is delegated to BetaAcumulada, and
''' the inverse goes to DistribucionInversaGeneral with this object passed in. RosenbluethDensity
''' hands the first three raw moments to DosConc.
''' </summary>
Public Class RvBeta : Inherits BaseRandom : Implements IRandom
    Private mvarA As Double = 1
    Private mvarB As Double = 2
    Sub New(ByVal A As Double, ByVal B As Double)
        ' Both shapes must be positive; zero or negative values throw before any field is changed.
        If A <= 0 Or B <= 0 Then Throw New InvalidCastException("Wrong parameters a nd b when creating new Beta RV")
        mvarA = A
        mvarB = B
    End Sub
    Public Shared Function NewBetaFromMoments(ByVal Media As Double, ByVal Sigma As Double) As RvBeta
        Dim A As Double = 0, B As Double = 0
        ' ObtenerAyBdeBeta fills A and B by reference; moments that yield a non-positive shape
        ' make the constructor throw.
        ObtenerAyBdeBeta(Media, Sigma, A, B)
        Return New RvBeta(A, B)
    End Function

    Public ReadOnly Property Momento1() As Double Implements WELTEZO.RandomFunctions.IRandom.Momento1
        Get
            ' Mean is A/(A+B); with A=1 and B=2 it is 1/3.
            Return mvarA / (mvarA + mvarB)
        End Get
    End Property

    Public ReadOnly Property Momento2() As Double Implements WELTEZO.RandomFunctions.IRandom.Momento2
        Get
            ' E[X^(k+1)] = E[X^k]·(A+k)/(A+B+k); for A=1 and B=2 this gives (1/3)(2/4) = 1/6.
            Return Momento1() * (1 + mvarA) / (mvarA + mvarB + 1)
        End Get
    End Property

    Public ReadOnly Property Momento3() As Double Implements WELTEZO.RandomFunctions.IRandom.Momento3
        Get
            ' Same recurrence with k=2: (1/6)(3/5) = 1/10 for A=1 and B=2.
            Return Momento2() * (2 + mvarA) / (mvarA + mvarB + 2)
        End Get
    End Property

    Public Function Distribucion(ByVal x As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.Distribucion
        ' Inputs outside [0, 1] are answered directly as 0 or 1, so BetaAcumulada only sees
        ' interior points.
        If x <= 0 Then Return 0
        If x >= 1 Then Return 1
        Return BetaAcumulada(mvarA, mvarB, x)
    End Function

    Public ReadOnly Property A() As Double
        Get
            Return mvarA
        End Get
    End Property

    Public ReadOnly Property B() As Double
        Get
            Return mvarB
        End Get
    End Property

    Public ReadOnly Property MiNombre() As String Implements WELTEZO.RandomFunctions.IRandom.MiNombre
        Get
            Return "Beta"
        End Get
    End Property

    Public Function DistribucionInversa(ByVal prob As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.DistribucionInversa
        Dim res As Double = DistribucionInversaGeneral(Me, prob)
        Return res
    End Function

    Public ReadOnly Property Xmax() As Double Implements WELTEZO.RandomFunctions.IRandom.Xmax
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Xmin() As Double Implements WELTEZO.RandomFunctions.IRandom.Xmin
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property ProbabilidadExcedencia(ByVal x As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.ProbabilidadExcedencia
        Get
            Return 1 - Distribucion(x)
        End Get
    End Property

    Public ReadOnly Property RosenbluethDensity() As ProbabilityConcentration() Implements WELTEZO.RandomFunctions.IRandom.RosenbluethDensity
        Get
            If DesviacionEstandar = 0 Then
                ' Degenerate case: the array has slots 0 to 2, and slot 0 stays Nothing. Slot 1
                ' puts all probability at the mean, and slot 2 carries zero weight.
                Dim dble(2) As ProbabilityConcentration
                dble(1) = ProbabilityConcentration.Nueva(Media, 1)
                dble(2) = ProbabilityConcentration.Nueva(Media, 0)
                Return dble
            Else
                Return DosConc(Momento1, Momento2, Momento3)
            End If

        End Get
    End Property
End Class
