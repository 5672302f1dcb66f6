''' <summary>
''' Models a lognormal variable whose logarithm has mean ln(Mediana) and standard deviation Sln,
''' optionally truncated to [Xmin, Xmax]. The constructor takes each finite bound's standardized log
''' value, shifts it by 0 to 3 times Sln, and evaluates FNorAc at each shift. Distribucion rescales
''' with the unshifted values. DistribucionInversa maps a probability into that window and back
''' through FNorInv. Each moment scales the untruncated lognormal moment by its shifted window
''' ratio.
''' </summary>
Public Class RvLognormal : Inherits BaseRandom : Implements IRandom
    Private mvarMedian As Double = 0
    Private mvarSln As Double = 0
    Private mvarXmin As Double = 0
    Private mvarXmax As Double = Double.PositiveInfinity
    Private mvarTruncadaIzquierda As Boolean = False
    Private mvarTruncadaDerecha As Boolean = False
    ''' <summary>
    ''' Window values per shift 0 to 3; the defaults 0 and 1 leave every ratio at 1 without
    ''' truncation.
    ''' </summary>
    Private mvarPmin0 As Double = 0
    Private mvarPmin1 As Double = 0
    Private mvarPmin2 As Double = 0
    Private mvarPmin3 As Double = 0
    Private mvarPmax0 As Double = 1
    Private mvarPmax1 As Double = 1
    Private mvarPmax2 As Double = 1
    Private mvarPmax3 As Double = 1

    Public Sub New(ByVal Mediana As Double, ByVal Sln As Double, Optional ByVal Xmin As Double = 0, Optional ByVal Xmax As Double = Double.PositiveInfinity)
        ' As in the Gamma class, equality is tested again after negative bounds are raised to 0.
        If Xmax = Xmin Then Throw New InvalidCastException("Xmax y Xmin tienen que ser diferentes")
        If Sln <= 0 Then Throw New InvalidCastException("Sln tiene que ser positiva")
        If Mediana <= 0 Then Throw New InvalidCastException("La mediana tiene que ser positiva")

        Xmin = Math.Max(Xmin, 0)
        Xmax = Math.Max(Xmax, 0)
        If Xmax = Xmin Then Throw New InvalidCastException("Xmax y Xmin tienen que ser diferentes")
        '1-Asignación de variables
        mvarMedian = Mediana : mvarSln = Sln
        '2.- Calculo de parámetros de truncamiento
        mvarXmax = Math.Max(Xmax, Xmin)
        mvarXmin = Math.Min(Xmax, Xmin)

        '3. Truncada por la izquierda
        mvarTruncadaIzquierda = False
        If mvarXmin <> 0 Then
            mvarTruncadaIzquierda = True
            ' z = ln(Xmin/Mediana)/Sln, so Mediana 1, Sln 0.5 and Xmin ≈ 0.607 give z = −1. The
            ' shift by k·Sln supplies the window weight for E[X^k].
            Dim z As Double = Math.Log(mvarXmin / Mediana) / Sln
            mvarPmin0 = FNorAc(z)
            mvarPmin1 = FNorAc(z - Sln)
            mvarPmin2 = FNorAc(z - 2 * Sln)
            mvarPmin3 = FNorAc(z - 3 * Sln)
        End If

        '4. Truncada por la derecha
        If mvarXmax <> Double.PositiveInfinity Then
            mvarTruncadaDerecha = True
            Dim z As Double = Math.Log(mvarXmax / Mediana) / Sln
            mvarPmax0 = FNorAc(z)
            mvarPmax1 = FNorAc(z - Sln)
            mvarPmax2 = FNorAc(z - 2 * Sln)
            mvarPmax3 = FNorAc(z - 3 * Sln)
        End If
    End Sub

    Public ReadOnly Property Momento1() As Double Implements WELTEZO.RandomFunctions.IRandom.Momento1
        Get
            ' The untruncated mean is Mediana·e^(Sln²/2); Mediana 1 and Sln 0.5 give e^0.125 ≈
            ' 1.133.
            Return mvarMedian * Math.Exp(mvarSln * mvarSln / 2) * (mvarPmax1 - mvarPmin1) / (mvarPmax0 - mvarPmin0)
        End Get
    End Property

    Public ReadOnly Property Momento2() As Double Implements WELTEZO.RandomFunctions.IRandom.Momento2
        Get
            ' Untruncated E[X²] = Mediana²·e^(2Sln²), about 1.649 for Mediana 1 and Sln 0.5.
            Return Math.Exp(2 * mvarSln * mvarSln) * mvarMedian * mvarMedian * (mvarPmax2 - mvarPmin2) / (mvarPmax0 - mvarPmin0)
        End Get
    End Property

    Public ReadOnly Property Momento3() As Double Implements WELTEZO.RandomFunctions.IRandom.Momento3
        Get
            ' Untruncated E[X³] = Mediana³·e^(9Sln²/2), about 3.080 for the same values.
            Return Math.Exp(9 * mvarSln * mvarSln / 2) * mvarMedian * mvarMedian * mvarMedian * (mvarPmax3 - mvarPmin3) / (mvarPmax0 - mvarPmin0)
        End Get
    End Property

    Public ReadOnly Property MiNombre() As String Implements WELTEZO.RandomFunctions.IRandom.MiNombre
        Get
            Return "Lognormal"
        End Get
    End Property

    Public Function Distribucion(ByVal x As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.Distribucion
        '1. limites
        If x <= mvarXmin Then Return 0
        If x >= mvarXmax Then Return 1
        '2. Ambitos
        Dim z As Double = Math.Log(x / mvarMedian) / mvarSln
        Dim pp As Double = FNorAc(z)
        If Not (mvarTruncadaDerecha Or mvarTruncadaIzquierda) Then Return pp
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
        ' Inverts the truncated CDF: prob is placed inside [Pmin0, Pmax0], turned into a normal
        ' quantile and exponentiated. Untruncated, prob 0.5 returns the median.
        Dim xx As Double = mvarPmin0 + (prob * (mvarPmax0 - mvarPmin0))
        Dim yy As Double = FNorInv(xx)
        Return mvarMedian * Math.Exp(mvarSln * yy)
    End Function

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
            ' Zero spread returns the mean with full weight in slot 1; otherwise the three raw
            ' moments go to DosConc.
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
