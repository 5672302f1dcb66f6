Option Strict On

''' <summary>
''' Variable aleatoria de la Distribución T de Student
''' </summary>
''' <remarks></remarks>
Public Class IStudent3
    Inherits BaseRandom
    Implements IRandom

    Private mvarMu As Double = 0
    Private mvarBeta As Double = 1
    Private mvarK As Double = 5
    Private mvarXmin As Double = Double.NegativeInfinity
    Private mvarXmax As Double = Double.PositiveInfinity
    Private mvarTruncadaIzquierda As Boolean = False
    Private mvarTruncadaDerecha As Boolean = False

    'Para la transformada estándar...
    Private mvarPmin0 As Double = 0
    ''' <summary>
    ''' Each default is the value of its term at an infinite bound: CDF 0 and 1, first and third
    ''' moment terms 0, and the second-moment term bbb at the upper end. An unbounded side keeps its
    ''' default, so with no bounds the moments reduce to the untruncated ones.
    ''' </summary>
    Private mvarPmax0 As Double = 1
    Private mvarPmin1 As Double = 0
    Private mvarPmax1 As Double = 0
    Private mvarPmin2 As Double = 0
    ''' <summary>
    ''' Field initializers run in declaration order, so this uses the defaults Beta = 1 and K = 5,
    ''' giving 1/7. The constructor recomputes it with the real parameters. It equals bbb, the
    ''' untruncated second moment about Mu.
    ''' </summary>
    Private mvarPmax2 As Double = mvarBeta ^ 2 / (2 * mvarK - 3)
    Private mvarPmin3 As Double = 0
    Private mvarPmax3 As Double = 0

    ''' <summary>
    ''' Variable aleatoria de la Distribución T de Student descrita como en Unal 1999
    ''' </summary>
    ''' <param name="Mu">Momento 1 o media</param>
    ''' <param name="Beta">Parámetro de estado o escala</param>
    ''' <param name="K">Devrove 2014. Parametro de forma</param>
    ''' <param name="Xmin">Limite inferior para la nueva VA</param>
    ''' <param name="Xmax">Limite superior para la nueva VA</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Mu As Double, ByVal Beta As Double, ByVal K As Double, Optional ByVal Xmin As Double = Double.NegativeInfinity, Optional ByVal Xmax As Double = Double.PositiveInfinity)
        Dim aaa As Double, bbb As Double, ccc As Double
        Dim zmin As Double, zmax As Double
        Dim pbaz1, pbaz2 As Double
        If Xmax = Xmin Then Throw New InvalidCastException("Xmax y Xmin tienen que ser diferentes")
        If Beta <= 0 Then Throw New InvalidCastException("Sigma tiene que ser positiva")
        ' K must exceed 1.5, and 1.5 itself is rejected, because at 1.5 the denominator 2K - 3
        ' used for the second moment is zero.
        If K <= 1.5 Then Throw New InvalidCastException("K tiene que ser mayor o igual que 3/2")

        mvarMu = Mu
        mvarBeta = Beta
        mvarK = K
        mvarPmax2 = mvarBeta ^ 2 / (2 * mvarK - 3)

        mvarXmax = Math.Max(Xmax, Xmin) 'Me aseguro que siempre mvarXmin es menor que mvarXmax
        mvarXmin = Math.Min(Xmax, Xmin)

        'Constantes calculadas una sola vez
        aaa = -Beta * System.Math.Exp(VariableAleatoria.GAMMLN(mvarK - 1) - VariableAleatoria.GAMMLN(K - 1 / 2)) / 2 / System.Math.Sqrt(System.Math.PI)
        bbb = mvarBeta ^ 2 / (2 * mvarK - 3)
        ccc = -mvarBeta ^ 3 * System.Math.Exp(VariableAleatoria.GAMMLN(mvarK - 2) - VariableAleatoria.GAMMLN(K - 1 / 2)) / 2 / System.Math.Sqrt(System.Math.PI)

        'Si el limite Inferior no es infinito, calculamos los limites inferiores para las 4 funciones de la transformada estándar...
        If mvarXmin <> Double.NegativeInfinity Then
            mvarTruncadaIzquierda = True

            'Valor estandar de Zmin
            zmin = (mvarXmin - Mu) / mvarBeta
            'Valor de low x=1/(1+z²)
            pbaz1 = 1 / (1 + zmin * zmin)

            'PMin1
            mvarPmin1 = aaa * System.Math.Pow(pbaz1, mvarK - 1)
            'PMin3
            mvarPmin3 = ccc * (1 + zmin * zmin * (mvarK - 1)) * System.Math.Pow(pbaz1, mvarK - 1)
            'PMin0 (y PMin2 ....)
            If zmin <= 0 Then
                mvarPmin0 = 1 / 2 * VariableAleatoria.BetaAcumulada(mvarK - 1 / 2, 1 / 2, pbaz1)
                mvarPmin2 = bbb * 1 / 2 * VariableAleatoria.BetaAcumulada(mvarK - 3 / 2, 3 / 2, pbaz1)
            Else
                mvarPmin0 = 1 - 1 / 2 * VariableAleatoria.BetaAcumulada(mvarK - 1 / 2, 1 / 2, pbaz1)
                mvarPmin2 = bbb * (1 - 1 / 2 * VariableAleatoria.BetaAcumulada(mvarK - 3 / 2, 3 / 2, pbaz1))
            End If
        End If

        'Si el limite Superior no es infinito, calculamos los limites superiores para las 4 funciones de la transformada estándar...
        If mvarXmax <> Double.PositiveInfinity Then
            mvarTruncadaDerecha = True

            'Valor estandar de Zmax
            zmax = (mvarXmax - Mu) / mvarBeta
            'Valor de low x=1/(1+z²)
            pbaz2 = 1 / (1 + zmax * zmax)

            'PMax1
            mvarPmax1 = aaa * System.Math.Pow(pbaz2, mvarK - 1)
            'PMax3
            mvarPmax3 = ccc * (1 + zmax * zmax * (mvarK - 1)) * System.Math.Pow(pbaz2, mvarK - 1)
            'PMax0 (y PMax2 ....)
            If zmax <= 0 Then
                mvarPmax0 = 1 / 2 * VariableAleatoria.BetaAcumulada(mvarK - 1 / 2, 1 / 2, pbaz2)
                mvarPmax2 = bbb * 1 / 2 * VariableAleatoria.BetaAcumulada(mvarK - 3 / 2, 3 / 2, pbaz2)
            Else
                mvarPmax0 = 1 - 1 / 2 * VariableAleatoria.BetaAcumulada(mvarK - 1 / 2, 1 / 2, pbaz2)
                mvarPmax2 = bbb * (1 - 1 / 2 * VariableAleatoria.BetaAcumulada(mvarK - 3 / 2, 3 / 2, pbaz2))
            End If

        End If

    End Sub

    ''' <summary>
    ''' Crea una VA de la familia T de Student reescalada a una media y desviación típica dadas
    ''' </summary>
    ''' <param name="Media">La media de la VA</param>
    ''' <param name="Sigma">La desviación típica</param>
    ''' <param name="K">Parámetro de forma</param>
    ''' <returns>Una VA de la familia T de Student</returns>
    ''' <remarks>By K I mean K sub 1 (the first Student's K parameter, not mu prime)</remarks>
    Public Shared Function NewStudentFromMoments(ByVal Media As Double, ByVal Sigma As Double, ByVal K As Double) As IStudent3
        Dim Beta As Double
        If K <= 1.5 Then Throw New InvalidCastException("K tiene que ser mayor o igual que 3/2")

        'Calculamos la VA
        Beta = Sigma * System.Math.Sqrt(2 * K - 3)
        Return New IStudent3(Media, Beta, K, Double.NegativeInfinity, Double.PositiveInfinity)

    End Function

    ''' <summary>
    ''' Devuelve la probabilidad acumulada hasta X
    ''' </summary>
    ''' <param name="x">Valor de la probabilidad acumulada a devolver</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Distribucion(ByVal x As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.Distribucion
        Dim z As Double, pbaz As Double
        Dim Pt, Pst As Double


        'Calculamos TRANSFORMADA ESTANDAR
        If x <= mvarXmin Then Return 0
        If x >= mvarXmax Then Return 1

        z = (x - mvarMu) / mvarBeta
        'x en terminos estandar
        pbaz = 1 / (1 + z * z)
        'Funcion de probabilidad Ptot para una variable NORMALIZADA [0,1] en caso de que no estuviera truncada
        Pt = 0
        If z < 0 Then
            Pt = 1 / 2 * VariableAleatoria.BetaAcumulada(mvarK - 1 / 2, 1 / 2, pbaz)
        Else
            Pt = 1 - 1 / 2 * VariableAleatoria.BetaAcumulada(mvarK - 1 / 2, 1 / 2, pbaz)
        End If

        'Si no esta truncada, no hay que hacer ninguna modificación de la probabilidad acumulada para obtener el
        'número aleatorio
        If Not (mvarTruncadaIzquierda Or mvarTruncadaDerecha) Then Return Pt
        'Si está truncada, es necesario modificar la función de probabilidad para
        'acotar el dominio de los números resultantes
        Pst = (Pt - mvarPmin0) / (mvarPmax0 - mvarPmin0)
        'Ajustes de limites
        Pst = System.Math.Max(0, Pst)
        Pst = System.Math.Min(1, Pst)
        Return Pst

    End Function

    ''' <summary>
    ''' Devuelve la probabilidad de que salga un numero mayor que X
    ''' </summary>
    ''' <param name="x">Valor en el que se quiere calcular la excedencia</param>
    ''' <remarks></remarks>
    Public ReadOnly Property ProbabilidadExcedencia(ByVal x As Double) As Double Implements IRandom.ProbabilidadExcedencia
        Get
            Return 1.0# - Me.Distribucion(x)
        End Get
    End Property

    ''' <summary>
    ''' Devuelve la VA que se obtiene para una probabilidad dada
    ''' </summary>
    ''' <param name="prob">Probabilidad que se empleará para calcular la variable aleatoria</param>
    ''' <returns>La VA asociada</returns>
    ''' <remarks></remarks>
    Public Function DistribucionInversa(ByVal prob As Double) As Double Implements WELTEZO.RandomFunctions.IRandom.DistribucionInversa
        Dim pr As Double = VariableAleatoria.DistribucionInversaGeneral(Me, prob)
        Return pr
    End Function
    ''' <summary>
    ''' Devuelve el nombre de esta variable
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MiNombre As String Implements WELTEZO.RandomFunctions.IRandom.MiNombre
        Get
            Return "Student3"
        End Get
    End Property

#Region "MisMomentos"
    Public ReadOnly Property Momento1 As Double Implements IRandom.Momento1
        Get
            'M1...

            Dim R1 As Double = (mvarPmax1 - mvarPmin1) / (mvarPmax0 - mvarPmin0)

            'Ajustes para que el centro de masas salga como indica la mu
            Return mvarMu + R1

        End Get
    End Property

    Public ReadOnly Property Momento2 As Double Implements IRandom.Momento2
        Get
            'M2...
            Dim A2 As Double = (mvarPmax2 - mvarPmin2) / (mvarPmax0 - mvarPmin0)

            'Ajustes para que el centro de masas salga como indica la mu
            Return A2 - mvarMu * mvarMu + 2 * mvarMu * Momento1
        End Get
    End Property

    Public ReadOnly Property Momento3 As Double Implements IRandom.Momento3
        Get
            'M3...
            Dim A3 As Double = (mvarPmax3 - mvarPmin3) / (mvarPmax0 - mvarPmin0)

            'Ajustes para que el centro de masas salga como indica la mu
            Return A3 + 3 * mvarMu * Momento2 - 3 * mvarMu * mvarMu * Momento1 + mvarMu ^ 3
        End Get
    End Property
#End Region

    Public ReadOnly Property Xmax As Double Implements IRandom.Xmax
        Get
            Return mvarXmax
        End Get
    End Property

    Public ReadOnly Property Xmin As Double Implements IRandom.Xmin
        Get
            Return mvarXmin
        End Get
    End Property

    Public ReadOnly Property RosenbluethDensity() As ProbabilityConcentration() Implements IRandom.RosenbluethDensity
        Get
            ' Degenerate zero-spread case: all weight at the mean in element 1, none in element 2.
            If Me.DesviacionEstandar = 0 Then
                Dim miSalida(2) As ProbabilityConcentration
                miSalida(1) = ProbabilityConcentration.Nueva(Me.Media, 1)
                miSalida(2) = ProbabilityConcentration.Nueva(Me.Media, 0)
                Return miSalida
            Else
                Return VariableAleatoria.DosConc(Me.Momento1, Me.Momento2, Me.Momento3)
            End If
        End Get
    End Property
End Class
