''' <summary>
''' Models a Gamma variable with shape a and rate r, optionally truncated to [Xmin, Xmax]. The
''' constructor evaluates GammaAcumulada at r times each finite bound for shapes a, a+1, a+2 and
''' a+3. Distribucion uses the shape-a values to rescale into the window. Each moment multiplies the
''' untruncated moment by the ratio of the shape a+k window to the shape-a window. The inverse is
''' delegated to DistribucionInversaGeneral.
''' </summary>
Public Class RvGamma : Inherits BaseRandom : Implements IRandom
    Private mvarR As Double = 1
    Private mvarA As Double = 1
    Private mvarXmax As Double = Double.PositiveInfinity
    Private mvarXmin As Double = 0
    Private mvarTruncadaIzquierda As Boolean = False
    Private mvarTruncadaDerecha As Boolean = False
    ''' <summary>
    ''' Window values per shape offset 0 to 3; the defaults 0 and 1 make every ratio 1 when
    ''' untruncated.
    ''' </summary>
    Private mvarPmin0 As Double = 0
    Private mvarPmin1 As Double = 0
    Private mvarPmin2 As Double = 0
    Private mvarPmin3 As Double = 0
    Private mvarPmax0 As Double = 1
    Private mvarPmax1 As Double = 1
    Private mvarPmax2 As Double = 1
    Private mvarPmax3 As Double = 1

    Public Sub New(ByVal a As Double, ByVal r As Double, Optional ByVal Xmin As Double = 0, Optional ByVal Xmax As Double = Double.PositiveInfinity)
        ' Equality is checked before and after negative bounds are raised to 0. So Xmin=−1 with
        ' Xmax=0 passes the first test but throws on the second.
        If Xmax = Xmin Then Throw New InvalidCastException("Xmax y Xmin tienen que ser diferentes")
        If a <= 0 Then Throw New InvalidCastException("a tiene que ser positiva")
        If r <= 0 Then Throw New InvalidCastException("r tiene que ser positiva")

        Xmin = Math.Max(Xmin, 0)
        Xmax = Math.Max(Xmax, 0)
        If Xmax = Xmin Then Throw New InvalidCastException("Xmax y Xmin tienen que ser diferentes")

        '1-Asignación de variables
        mvarA = a : mvarR = r
        '2.- Calculo de parámetros de truncamiento
        mvarXmax = Math.Max(Xmax, Xmin)
        mvarXmin = Math.Min(Xmax, Xmin)
        Dim lXmin As Double
        Dim lxmax As Double
        '3. Truncada por la izquierda
        mvarTruncadaIzquierda = False
        ' Only a positive lower bound truncates, since 0 is already the start of the support.
        If mvarXmin <> 0 Then
            mvarTruncadaIzquierda = True
            lXmin = r * mvarXmin
            mvarPmin0 = GammaAcumulada(lXmin, a)
            mvarPmin1 = GammaAcumulada(lXmin, a + 1)
            mvarPmin2 = GammaAcumulada(lXmin, a + 2)
            mvarPmin3 = GammaAcumulada(lXmin, a + 3)
        End If

        '4. Truncada por la derecha
        If mvarXmax <> Double.PositiveInfinity Then
            mvarTruncadaDerecha = True
            lxmax = r * mvarXmax
            mvarPmax0 = GammaAcumulada(lxmax, a)
            mvarPmax1 = GammaAcumulada(lxmax, a + 1)
            mvarPmax2 = GammaAcumulada(lxmax, a + 2)
            mvarPmax3 = GammaAcumulada(lxmax, a + 3)
        End If
    End Sub

    ''' <summary>
    ''' Instance method with a = (mean/sigma)² and r = mean/sigma². Mean 4 and sigma 2 give a=4 and
    ''' r=1, whose mean a/r and variance a/r² are both 4.
    ''' </summary>
    Public Function GetNewGammaFromMoments(ByVal Media As Double, ByVal Sigma As Double) As RvGamma
        If Sigma <= 0 Then Throw New InvalidCastException("Sigma tiene que ser positiva")
        If Media <= 0 Then Throw New InvalidCastException("La media tiene que ser positiva")
        Dim a As Double = (Media / Sigma) ^ 2
        Dim r As Double = Media / (Sigma ^ 2)
        Return New RvGamma(a, r, 0, Double.PositiveInfinity)
    End Function

    Public Function Distribucion(ByVal x As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.Distribucion
        '1. limites
        If x <= mvarXmin Then Return 0
        If x >= mvarXmax Then Return 1
        '2. Ambitos
        Dim Nx As Double = mvarR * x
        Dim pp As Double = GammaAcumulada(Nx, mvarA)
        If Not (mvarTruncadaIzquierda Or mvarTruncadaDerecha) Then Return pp
        ' Same window rescaling the moments use, with the shape-a values; clamping keeps rounding
        ' inside [0, 1].
        Dim Nueva As Double = (pp - mvarPmin0) / (mvarPmax0 - mvarPmin0)
        Nueva = Math.Max(0, Nueva)
        Nueva = Math.Min(1, Nueva)
        Return Nueva
    End Function
    Public ReadOnly Property ProbabilidadExcedencia(ByVal x As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.ProbabilidadExcedencia
        Get
            Return 1 - Distribucion(x)
        End Get
    End Property

    Public Function DistribucionInversa(ByVal prob As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.DistribucionInversa
        Dim res As Double = DistribucionInversaGeneral(Me, prob)
        Return res
    End Function

    Public ReadOnly Property MiNombre() As String Implements WELTEZO.RandomFunctions.IRandom.MiNombre
        Get
            Return "Gamma"
        End Get
    End Property

    Public ReadOnly Property Momento1() As Double Implements WELTEZO.RandomFunctions.IRandom.Momento1
        Get
            ' Untruncated, the ratio is 1 and the mean is a/r, for example 4 with a=4 and r=1.
            Return mvarA / mvarR * (mvarPmax1 - mvarPmin1) / (mvarPmax0 - mvarPmin0)
        End Get
    End Property

    Public ReadOnly Property Momento2() As Double Implements WELTEZO.RandomFunctions.IRandom.Momento2
        Get
            ' Untruncated E[X²] = a(a+1)/r², which is 20 for a=4 and r=1.
            Return mvarA * (mvarA + 1) / (mvarR ^ 2) * (mvarPmax2 - mvarPmin2) / (mvarPmax0 - mvarPmin0)
        End Get
    End Property

    Public ReadOnly Property Momento3() As Double Implements WELTEZO.RandomFunctions.IRandom.Momento3
        Get
            ' Untruncated E[X³] = a(a+1)(a+2)/r³, which is 120 for a=4 and r=1.
            Return mvarA * (mvarA + 1) * (mvarA + 2) / (mvarR ^ 3) * (mvarPmax3 - mvarPmin3) / (mvarPmax0 - mvarPmin0)
        End Get
    End Property

    Public ReadOnly Property Xmax() As Double Implements WELTEZO.RandomFunctions.IRandom.Xmax
        Get
            Return mvarXmax
        End Get
    End Property

    Public ReadOnly Property Xmin() As Double Implements WELTEZO.RandomFunctions.IRandom.Xmin
        Get
            Return mvarXmin
        End Get
    End Property



    Public ReadOnly Property RosenbluethDensity() As ProbabilityConcentration() Implements WELTEZO.RandomFunctions.IRandom.RosenbluethDensity
        Get
            ' Zero spread puts all mass at the mean in slot 1 with a zero-weight slot 2; otherwise
            ' the raw moments go to DosConc.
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
End Class
