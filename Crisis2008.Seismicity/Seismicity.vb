' Models how often earthquakes occur in one seismic source under one of three process types: a
' truncated exponential magnitude-rate law, a characteristic law with normally distributed
' magnitude, or a general non-Poisson model. Seismicity holds a parameter set for every type and
' dispatches on mvarType for rates, exceedance probabilities, moment rate and text output. The
' exponential part turns an uncertain slope and an uncertain maximum magnitude into small sets of
' weighted points, and these must be rebuilt whenever its parameters change (FillGR and IgualaCon
' do this). Every array here is 1-based and leaves element 0 unused.
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Text
Imports Crisis2008.Enumeraciones.Enumeraciones

<Serializable()> _
Public Class Seismicity

    ''' <summary>
    ''' Selects which of GutRicht, Caract or General the type-dependent methods read; the other two
    ''' parts keep whatever values they hold and are ignored.
    ''' </summary>
    Dim mvarType As TipoProceso
    Public GutRicht As New SeismicityGR
    Public Caract As New SeismicityCharacteristic
    Public General As SeismicityNP

    ''' <summary>
    ''' Shared multiplier that MomentRate in both parameter classes applies to the magnitude
    ''' integral.
    ''' </summary>
    Public Shared CteC As Double = 1.1220184543019652E+16
    ''' <summary>
    ''' Equals 1.5*ln(10), so Exp(CteD*M) equals 10^(1.5*M); both MomentRate properties integrate
    ''' this factor over magnitude.
    ''' </summary>
    Public Shared CteD As Double = 1.5 * Math.Log(10.0#)

    Public Sub New(ByVal newType As TipoProceso)
        mvarType = newType
    End Sub

    ''' <summary>
    ''' Iguala copies only the scalar parameters, not the concentration arrays, so for the
    ''' exponential type the arrays are recomputed from the copied values. General is assigned
    ''' rather than filled field by field.
    ''' </summary>
    Public Sub IgualaCon(ByVal old As Seismicity)
        mvarType = old.mvarType
        GutRicht.Iguala(old.GutRicht)
        Caract.Iguala(old.Caract)
        General = old.General

        If mvarType = TipoProceso.Gutenberg_Richter Then
            GutRicht.SacaConcentracionesBeta()
            GutRicht.SacaConcentracionesMuNew()
        End If

    End Sub

    ''' <summary>
    ''' Sets all six exponential-law parameters, then rebuilds the beta and Mu concentrations, which
    ''' depend on EBeta, CBeta, Emu and DMu; writing the fields directly without these two calls
    ''' leaves stale concentrations.
    ''' </summary>
    Public Sub FillGR(ByVal newLambda0 As Double, _
                      ByVal newEBeta As Double, _
                      ByVal newcBeta As Double, _
                      ByVal newEmu As Double, _
                      ByVal newDmu As Double, _
                      ByVal newM0 As Double)

        GutRicht.mvarLambda0 = newLambda0
        GutRicht.mvarEBeta = newEBeta
        GutRicht.mvarCBeta = newcBeta
        GutRicht.mvarEmu = newEmu
        GutRicht.mvarDMu = newDmu
        GutRicht.mvarM0 = newM0

        GutRicht.SacaConcentracionesBeta()
        GutRicht.SacaConcentracionesMuNew()

    End Sub

    ''' <summary>
    ''' Only stores values; the characteristic model derives nothing in advance and computes its
    ''' rates on demand.
    ''' </summary>
    Public Sub FillCaract(ByVal newEMt As Double, _
                      ByVal newsMt As Double, _
                      ByVal newt0 As Double, _
                      ByVal newD As Double, _
                      ByVal newF As Double, _
                      ByVal newM0 As Double, _
                      ByVal newMu As Double)

        Caract.mvarEMt = newEMt
        Caract.mvarSMt = newsMt
        Caract.mvarT0 = newt0
        Caract.mvarD = newD
        Caract.mvarF = newF
        Caract.mvarM0 = newM0
        Caract.mvarMu = newMu

    End Sub

    Public Sub FillGeneral(ByVal newFile As String)

        General.File = newFile

    End Sub

    Public Property Tipo() As TipoProceso
        Get
            Return mvarType
        End Get
        Set(ByVal value As TipoProceso)
            mvarType = value
        End Set
    End Property

    ''' <summary>
    ''' Reports 0 for any non-exponential type, even if GutRicht holds concentrations from earlier
    ''' use.
    ''' </summary>
    Public ReadOnly Property NumBeta() As Integer
        Get
            If Me.Tipo = TipoProceso.Gutenberg_Richter Then
                Return GutRicht.NumBeta
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property NumMu() As Integer
        Get
            If Me.Tipo = TipoProceso.Gutenberg_Richter Then
                Return GutRicht.NumMu
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Annual rate of events with magnitude between M1 and M2, as a difference of exceedance rates;
    ''' positive when M1 &lt; M2. The General type falls through and returns 0.
    ''' </summary>
    Public Function GetPoissonDeltaLambda(ByVal M1 As Double, ByVal M2 As Double) As Double
        Select Case mvarType
            Case TipoProceso.Gutenberg_Richter
                Return GutRicht.Lambda(M1) - GutRicht.Lambda(M2)
            Case TipoProceso.Caracteristico
                Return Caract.Lambda(M1) - Caract.Lambda(M2)
        End Select
        Return 0
    End Function


    ''' <summary>
    ''' Valid only for the General type; AllZero is passed by reference so the general model can
    ''' report its result back to the caller.
    ''' </summary>
    Public Function GetNonPoissonProbabilities(ByVal srcnumber As Integer, _
                                               ByVal numBin As Integer, ByRef AllZero As Boolean) As Double(,)
        If Tipo = TipoProceso.General Then

            Return General.NonPoissonProb(srcnumber, numBin, AllZero)

        Else
            Throw New InvalidCastException("Llamada a probabilidades no poissonianas con fuentes poissonianas")
        End If

    End Function

    ''' <summary>
    ''' Poisson probability of at least one event in each time frame, 1 - exp(-Lambda*T). Example:
    ''' Lambda = 0.01 and T = 50 give 1 - e^-0.5 ≈ 0.393. Element 0 of the result stays 0, matching
    ''' the 1-based TF.
    ''' </summary>
    Public Function GetPoissonProbabilities(ByVal Lambda As Double, ByVal TF() As Double) As Double()
        Dim i As Integer
        Dim ntf As Integer = UBound(TF)
        Dim P(ntf) As Double
        For i = 1 To ntf
            P(i) = 1.0# - Math.Exp(-Lambda * TF(i))
        Next i
        Return P
    End Function

    ''' <summary>
    ''' Inverse of the Poisson formula: the rate that gives ProbOfExceedence within TimeFrame.
    ''' Example: P = 0.1 and T = 50 give -ln(0.9)/50 ≈ 0.00211. P = 1 yields an infinite rate and P
    ''' &gt; 1 yields NaN.
    ''' </summary>
    Public Shared Function GetEquivalentLambda(ByVal ProbOfExceedence As Double, ByVal TimeFrame As Double) As Double
        Return -Math.Log(1.0# - ProbOfExceedence) / TimeFrame
    End Function

    ''' <summary>
    ''' Comma-separated parameters in the same order as GetParameterArray. Returns an empty string
    ''' for an unhandled type.
    ''' </summary>
    Public Function GetParameterLine() As String

        Dim outline As String = ""

        Select Case Me.Tipo
            Case TipoProceso.Gutenberg_Richter
                outline = CStr(GutRicht.mvarLambda0) & "," &
                          CStr(GutRicht.mvarEBeta) & "," &
                          CStr(GutRicht.mvarCBeta) & "," &
                          CStr(GutRicht.mvarEmu) & "," &
                          CStr(GutRicht.mvarDMu) & "," &
                          CStr(GutRicht.mvarM0)
            Case TipoProceso.Caracteristico
                ' The order here (EMt, T0, D, F, SMt, M0, Mu) differs from the argument order of
                ' FillCaract (EMt, sMt, t0, D, F, M0, Mu), so mapping these values back into
                ' FillCaract needs reordering.
                outline = CStr(Caract.mvarEMt) & "," &
                          CStr(Caract.mvarT0) & "," &
                          CStr(Caract.mvarD) & "," &
                          CStr(Caract.mvarF) & "," &
                          CStr(Caract.mvarSMt) & "," &
                          CStr(Caract.mvarM0) & "," &
                          CStr(Caract.mvarMu)
            Case TipoProceso.General
                outline = General.File
        End Select

        Return outline

    End Function

    ''' <summary>
    ''' Returns 6, 7 or 1 boxed values by type, 0-based unlike the rest of the file, in the same
    ''' order as GetParameterLine.
    ''' </summary>
    Public Function GetParameterArray() As Object()
        Select Case Me.Tipo
            Case TipoProceso.Gutenberg_Richter
                Dim ArrayOut(5) As Object
                ArrayOut(0) = GutRicht.mvarLambda0
                ArrayOut(1) = GutRicht.mvarEBeta
                ArrayOut(2) = GutRicht.mvarCBeta
                ArrayOut(3) = GutRicht.mvarEmu
                ArrayOut(4) = GutRicht.mvarDMu
                ArrayOut(5) = GutRicht.mvarM0
                Return ArrayOut
            Case TipoProceso.Caracteristico
                Dim ArrayOut(6) As Object
                ArrayOut(0) = Caract.mvarEMt
                ArrayOut(1) = Caract.mvarT0
                ArrayOut(2) = Caract.mvarD
                ArrayOut(3) = Caract.mvarF
                ArrayOut(4) = Caract.mvarSMt
                ArrayOut(5) = Caract.mvarM0
                ArrayOut(6) = Caract.mvarMu
                Return ArrayOut
            Case TipoProceso.General
                Dim ArrayOut(0) As Object
                ArrayOut(0) = General.File
                Return ArrayOut
            ' Callers must handle Nothing for a type outside the three handled cases.
            Case Else
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' Fixed-width text for tabular output: exponential fields are 8 wide with two spaces after
    ''' each and M0 first, characteristic fields are 9 wide with no separator.
    ''' </summary>
    Public Function GetFormattedLine() As String

        Dim outline As String = ""
        Dim fmt As String
        Dim nlen As Integer

        Select Case Me.Tipo
            Case TipoProceso.Gutenberg_Richter

                fmt = "#0.000" : nlen = 8
                outline = NumberRightJustified(GutRicht.mvarM0, fmt, nlen) & "  "

                fmt = "scientific" : nlen = 8
                outline = outline & NumberRightJustified(GutRicht.mvarLambda0, fmt, nlen) & "  "

                fmt = "#0.000" : nlen = 8
                outline = outline & NumberRightJustified(GutRicht.mvarEBeta, fmt, nlen) & "  "

                fmt = "#0.000" : nlen = 8
                outline = outline & NumberRightJustified(GutRicht.mvarCBeta, fmt, nlen) & "  "

                fmt = "#0.000" : nlen = 8
                outline = outline & NumberRightJustified(GutRicht.mvarEmu, fmt, nlen) & "  "

                fmt = "#0.000" : nlen = 8
                outline = outline & NumberRightJustified(GutRicht.mvarDMu, fmt, nlen) & "  "

            Case TipoProceso.Caracteristico

                fmt = "#0.000" : nlen = 9
                outline = NumberRightJustified(Caract.mvarEMt, fmt, nlen)

                fmt = "#0.000" : nlen = 9
                outline = outline & NumberRightJustified(Caract.mvarT0, fmt, nlen)

                fmt = "#0.000" : nlen = 9
                outline = outline & NumberRightJustified(Caract.mvarD, fmt, nlen)

                fmt = "#0.000" : nlen = 9
                outline = outline & NumberRightJustified(Caract.mvarF, fmt, nlen)

                fmt = "#0.000" : nlen = 9
                outline = outline & NumberRightJustified(Caract.mvarSMt, fmt, nlen)

                fmt = "#0.000" : nlen = 9
                outline = outline & NumberRightJustified(Caract.mvarM0, fmt, nlen)

                fmt = "#0.000" : nlen = 9
                outline = outline & NumberRightJustified(Caract.mvarMu, fmt, nlen) & "  "

            Case TipoProceso.General

                outline = " " & General.File

        End Select

        Return outline

    End Function

    ''' <summary>
    ''' One moment rate per time frame. The Poisson types have no time dependence, so the same value
    ''' fills elements 1..ntf and element 0 stays 0.
    ''' </summary>
    Public Function GetMomentRate(ByVal Tf() As Double) As Double()

        Dim ntf As Integer = UBound(Tf)
        Dim MR(ntf) As Double
        Dim i As Integer
        Dim tasa As Double

        Select Case Me.Tipo
            Case TipoProceso.Gutenberg_Richter
                tasa = GutRicht.MomentRate
                For i = 1 To ntf
                    MR(i) = tasa
                Next
            Case TipoProceso.Caracteristico
                tasa = Caract.MomentRate
                For i = 1 To ntf
                    MR(i) = tasa
                Next
            Case TipoProceso.General
                ' Replaces MR with the array from General, so this result's length comes from
                ' General rather than from Tf.
                MR = General.MomentRate
        End Select

        Return MR

    End Function

End Class

''' <summary>
''' Parameters of the truncated exponential law: Lambda0 is the rate at M0, EBeta the expected
''' slope, CBeta its coefficient of variation, and Emu, DMu the expected maximum magnitude and its
''' spread. Defaults give a valid set under Valida.
''' </summary>
<Serializable()> Public Class SeismicityGR

    Friend mvarLambda0 As Double = 1.0#
    Friend mvarEBeta As Double = 2.0#
    Friend mvarCBeta As Double = 0.0#
    Friend mvarEmu As Double = 7.0#
    Friend mvarDMu As Double = 0.0#
    Friend mvarM0 As Double = 4.0#

    ''' <summary>
    ''' Weighted point sets built by SacaConcentracionesBeta and SacaConcentracionesMuNew, indexed
    ''' from 1; they stay Nothing until one of those runs.
    ''' </summary>
    Dim mvarMu() As ProbabilityConcentration
    Dim mvarBeta() As ProbabilityConcentration

    Public ReadOnly Property M0() As Double
        Get
            Return mvarM0
        End Get
    End Property

    Public ReadOnly Property DMu() As Double
        Get
            Return mvarDMu
        End Get
    End Property

    Public ReadOnly Property EMu() As Double
        Get
            Return mvarEmu
        End Get
    End Property

    Public ReadOnly Property Lambda0() As Double
        Get
            Return mvarLambda0
        End Get
    End Property

    Public ReadOnly Property EBeta() As Double
        Get
            Return mvarEBeta
        End Get
    End Property

    Public ReadOnly Property cBeta() As Double
        Get
            Return mvarCBeta
        End Get
    End Property

    ''' <summary>
    ''' UBound equals the point count because element 0 is unused; 0 before any concentrations are
    ''' built.
    ''' </summary>
    Public ReadOnly Property NumMu() As Integer
        Get
            If mvarMu Is Nothing Then
                Return 0
            Else
                Return UBound(mvarMu)
            End If
        End Get
    End Property

    Public ReadOnly Property NumBeta() As Integer
        Get
            If mvarBeta Is Nothing Then
                Return 0
            Else
                Return UBound(mvarBeta)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Default indexed access to the Mu points, valid for 1..NumMu.
    ''' </summary>
    Default Public ReadOnly Property Mu(ByVal index As Integer) As ProbabilityConcentration
        Get
            Return mvarMu(index)
        End Get
    End Property

    ''' <summary>
    ''' Passes order 1, the first moment of the Mu point set.
    ''' </summary>
    Public ReadOnly Property EMuTrunc() As Double
        Get
            Return ProbabilityConcentration.MomentosDeConcentraciones(mvarMu, 1)
        End Get
    End Property

    Public ReadOnly Property Beta(ByVal index As Integer) As ProbabilityConcentration
        Get
            Return mvarBeta(index)
        End Get
    End Property

    ''' <summary>
    ''' Integrates CteC*exp(CteD*m) times the truncated exponential density between M0 and EMu,
    ''' scaled by Lambda0. t1 is the density's normalizing factor times CteC*Lambda0.
    ''' </summary>
    Public ReadOnly Property MomentRate() As Double
        Get

            Dim Tasa As Double = 0.0#
            Dim t1 As Double
            t1 = Seismicity.CteC * Me.Lambda0 * Me.EBeta / (Math.Exp(-Me.EBeta * Me.M0) - Math.Exp(-Me.EBeta * Me.EMu))
            ' With EBeta ≠ CteD the integral of exp((CteD-EBeta)m) is closed-form; at exact
            ' equality the integrand is constant, so the integral is just the interval length,
            ' which avoids dividing by zero.
            If Me.EBeta <> Seismicity.CteD Then
                Tasa = t1 / (Me.EBeta - Seismicity.CteD) * (Math.Exp((-Me.EBeta + Seismicity.CteD) * Me.M0) - Math.Exp((-Me.EBeta + Seismicity.CteD) * Me.EMu))
            Else
                Tasa = t1 * (Me.EMu - Me.M0)
            End If
            Return Tasa

        End Get
    End Property

    ''' <summary>
    ''' Exceedance rate of the doubly truncated exponential: Lambda0 at mag = M0, 0 at mag = Emu.
    ''' Defaults (Lambda0 1, beta 2, M0 4, Emu 7) give Lambda(5) = (e^-10 - e^-14)/(e^-8 - e^-14) ≈
    ''' 0.133.
    ''' </summary>
    Public Function Lambda(ByVal mag As Double) As Double

        Dim F_emu As Double = Math.Exp(-mvarEBeta * mvarEmu)
        Dim F_em0 As Double = Math.Exp(-mvarEBeta * mvarM0)
        Dim F_emag As Double = Math.Exp(-mvarEBeta * mag)

        Return mvarLambda0 * (F_emag - F_emu) / (F_em0 - F_emu)

    End Function

    ''' <summary>
    ''' Copies only the six parameters; the concentration arrays are left as they were and must be
    ''' rebuilt by the caller.
    ''' </summary>
    Public Sub Iguala(ByVal old As SeismicityGR)
        With old
            mvarLambda0 = .mvarLambda0
            mvarEBeta = .mvarEBeta
            mvarCBeta = .mvarCBeta
            mvarEmu = .mvarEmu
            mvarDMu = .mvarDMu
            mvarM0 = .mvarM0
        End With
    End Sub

    ''' <summary>
    ''' Collects one message per failed check through AgregaError, with k naming the source in each
    ''' message.
    ''' </summary>
    Public Function Valida(ByVal k As String) As String()
        Dim outstring As String
        Dim OutErrors(0) As String

        If Me.mvarLambda0 <= 0 Then
            outstring = "The Lambda(0) value cannot be less or equal than zero, in source " & k
            AgregaError(outstring, OutErrors)
        End If
        If Me.mvarEBeta <= 0.0# Then
            outstring = "The beta value cannot be less or equal to zero, in source " & k
            AgregaError(outstring, OutErrors)
        End If
        If Me.mvarCBeta < 0.0# Then
            outstring = "The coeficient of variation of beta cannot be less than zero, in source " & k
            AgregaError(outstring, OutErrors)
        End If
        If Me.mvarM0 >= Me.mvarEmu Then
            outstring = "The threshold magnitude cannot be grater or equal than the expected value of the maximum magnitude, in source " & k
            AgregaError(outstring, OutErrors)
        End If

        ' The Mu points reach below Emu by up to about 0.84*DMu, so Emu - DMu must not fall under
        ' M0 or some points would lie below the threshold.
        Dim MuMin As Double
        MuMin = Me.mvarEmu - Me.mvarDMu
        If MuMin < Me.mvarM0 Then
            outstring = "The minimum possible value of Mu is smaller than M0 in source " & k
            AgregaError(outstring, OutErrors)
        End If

        Return OutErrors
    End Function

    ''' <summary>
    ''' Discretizes the uncertain beta: a single point when the coefficient of variation is small,
    ''' otherwise two Gauss-type points for a gamma distribution with mean EBeta.
    ''' </summary>
    Public Sub SacaConcentracionesBeta()

        ' With a zero mean no distribution is built and mvarBeta keeps its previous contents.
        If Me.mvarEBeta = 0.0# Then Exit Sub

        Dim n As Integer = 2

        If Me.mvarCBeta <= 0.1 Then
            'Si el coeficiente de variacion es menor que 10% ponemos solo una concentracion en el valor medio
            ReDim mvarBeta(1)
            mvarBeta(1).Value = mvarEBeta
            mvarBeta(1).Weight = 1.0#
        Else
            'Si hay apreciable dispersion en Beta, sacamos las concentraciones de probabilidades
            'aproximando la distribucion con una gamma,
            'Para resolver las raices de la funcion de laguerre, aprovechamos que esta funcion
            'es casi igual a la de Legendre, entonces despejamos del caso Leguendre
            'se puede ver mas amplicaciones en la rutina de laguerre
            ReDim mvarBeta(n)
            ' For a gamma distribution the coefficient of variation is 1/sqrt(shape), so AK =
            ' 1/CBeta^2 is the shape and L = AK/EBeta the rate, giving mean AK/L = EBeta. Example:
            ' CBeta 0.5 and EBeta 2 give AK 4, L 2.
            Dim AK As Double
            AK = 1.0# / mvarCBeta / mvarCBeta
            Dim L As Double
            L = AK / Me.mvarEBeta
            mvarBeta = LAGUER(n, AK, L)

        End If

    End Sub

    ''' <summary>
    ''' Builds an NCON-point rule: the roots of a degree-NCON polynomial built by COEFI become the
    ''' point values, and the weights come from two degree NCON-1 polynomials evaluated at those
    ''' roots.
    ''' </summary>
    Private Function LAGUER(ByRef NCON As Integer, ByRef AK As Double, ByRef L As Double) As ProbabilityConcentration()
        Dim COEF(30) As Double
        Dim referencias(30) As Double
        Dim derivada(30) As Double
        Dim Ier As Integer
        Dim i As Integer, N As Integer, F0 As Double, SUM As Double, XN As Double
        Dim XI(NCON) As Double
        Dim W(NCON) As Double

        'Sacamos los coeficientes del polinomio de Laguerre
        N = NCON
        COEFI(COEF, N, N + 1, AK, L)

        ' Multiplies every coefficient by the sign of the leading one, so the leading coefficient
        ' is positive; the roots are unchanged.
        F0 = COEF(N + 1) / Math.Abs(COEF(N + 1))
        For i = 1 To N + 1
            COEF(i) = COEF(i) * F0
        Next i

        'Sacamos las raices del polinomio aproximando sucesivamente por Newton
        XN = (AK / L)
        ' The root search starts from AK/L, which equals the mean EBeta.
        RAIZ(COEF, N, N + 1, XI, XN, Ier)

        'Sacamos los pesos de cada concentracion
        'estamos evaluando
        'W(i)=1/F'(xi)/F''(xi)
        'donde F es la distribucion
        'F=(-1)^n L^-n (1-t/L)^(alfa-1) e^(t-alfa) D(n) (t^(n+alfa-1)e^-t/L) alfa=1+ak
        N = NCON - 1
        ' Rebuilds COEF at degree NCON-1 for the first weight factor; the roots in XI are kept.
        COEFI(COEF, N, N + 1, AK, L)
        For i = 1 To NCON
            EVALUA(XI(i), referencias(i), COEF, N, N + 1)
        Next i
        ' Raising AK by one gives the second weight factor; this changes the caller's AK because
        ' it is passed ByRef.
        AK = AK + 1.0#
        COEFI(COEF, N, N + 1, AK, L)
        For i = 1 To NCON
            EVALUA(XI(i), derivada(i), COEF, N, N + 1)
        Next i

        ' Each weight is the reciprocal of the two polynomial values, then all are scaled so they
        ' sum to 1.
        SUM = 0.0#
        For i = 1 To NCON
            W(i) = 1.0# / (referencias(i) * derivada(i))
            SUM = SUM + W(i)
        Next i
        For i = 1 To NCON
            W(i) = W(i) / SUM
        Next i

        Dim Out(NCON) As ProbabilityConcentration
        For i = 1 To NCON
            Out(i).Value = XI(i)
            Out(i).Weight = W(i)
        Next i

        Return Out

    End Function

    ''' <summary>
    ''' Fills COEF(1..N+1) with the coefficient of x^(j) at index j+1, sign (-1)^j, dividing by
    ''' L^(N-j). Combining the GAMMLN terms in log space and exponentiating once keeps the large
    ''' factorial-type factors from overflowing.
    ''' </summary>
    Private Sub COEFI(ByRef COEF() As Double, ByRef N As Integer, ByRef n1 As Integer, _
                        ByRef AK As Double, ByRef L As Double)

        'Evalua D(k),k=0,N. D(k) es la derivada k-esima de x^(n+AK)*EXP(-L*x)

        Dim j As Integer, SUM As Double, y As Double
        SUM = VariableAleatoria.GAMMLN(N + AK)
        For j = 0 To N
            y = SUM
            y = y - VariableAleatoria.GAMMLN(N - j + 1)
            y = y + VariableAleatoria.GAMMLN(N + 1)
            y = y - VariableAleatoria.GAMMLN(j + AK)
            y = y - VariableAleatoria.GAMMLN(j + 1)
            y = ((-1.0#) ^ j) * Math.Exp(y)
            COEF(j + 1) = y / L ^ (N - j)
        Next j

    End Sub

    ''' <summary>
    ''' Evaluates the polynomial whose constant term is COEF(1) as a plain power sum up to degree N.
    ''' </summary>
    Private Sub EVALUA(ByRef X As Double, ByRef Y As Double, ByRef COEF() As Double, _
                        ByRef N As Integer, ByRef n1 As Integer)

        Y = COEF(1)
        Dim i As Integer
        For i = 1 To N
            Y = Y + COEF(i + 1) * X ^ i
        Next i

    End Sub

    ''' <summary>
    ''' The fixed scratch arrays of 20 bound the degree: DE(N+1) is read, so KN must stay at or
    ''' below 19.
    ''' </summary>
    Private Sub RAIZ(ByRef A() As Double, ByRef KN As Integer, ByRef n1 As Integer, _
                        ByRef X() As Double, ByRef Pt As Double, ByRef Ier As Integer)

        'Busca las raices de un polinomio utilizando el metodo de newton
        Dim FD(20) As Double, DE(20) As Double, QQ(20) As Double

        Dim HH As Double, JJ As Integer, JI As Integer, K As Integer, XK As Double
        Dim RR As Double, W1 As Double, U As Double, X1 As Double, XN As Double
        Dim L1 As Integer, M As Integer, TI As Double, ITER As Integer
        Dim KS As Integer, N As Integer, KI As Integer, RI As Double

        'Variables
        'KN polynomial degree
        'X() X( i) is the i_th root of the polynomial
        'Pt initial point for the newton method to find the roots
        'Ier number of roots found, 100 plus that number if a root was not found,
        '98 if the last two roots could not be found

        'A(j) is the coeficient of x^(j-1)

        Ier = 0

        N = KN
        XK = Pt
        KS = N
        KI = N + 1

        ' Peels off one root per pass until a quadratic remains. For KN = 2, the only degree
        ' LAGUER uses, this loop does not run and both roots come from the quadratic formula
        ' below.
        For M = 1 To N - 2
            For JI = 1 To N
                ' DE holds the first-derivative coefficients and QQ, built from DE, the
                ' second-derivative coefficients, in the same index layout as A.
                DE(JI) = A(JI + 1) * JI
            Next JI
            For JI = 1 To N
                QQ(JI) = DE(JI + 1) * JI
            Next JI
            ITER = 0
            L1 = 0
            Do
                ITER = ITER + 1
                W1 = 0.0#
                U = 0.0#
                X1 = 0.0#
                ' One pass computes the polynomial value W1, first derivative U and second
                ' derivative X1 at XK.
                For JI = 1 To N + 1
                    K = JI - 1
                    W1 = W1 + A(JI) * XK ^ K
                    If (JI <= N) Then
                        U = U + DE(JI) * XK ^ K
                        If (JI <= N - 1) Then
                            X1 = X1 + QQ(JI) * XK ^ K
                        End If
                    End If
                Next JI
                JJ = N - 1
                ' A negative discriminant means the step would need a complex square root; the
                ' search stops and 100 is added to Ier.
                RR = (N - 1) * ((N - 1) * U * U - N * W1 * X1)
                If (RR < 0.0#) Then
                    Ier = 100 + Ier
                    Exit Sub
                End If
                ' The step uses value, first and second derivatives and the degree together,
                ' adding the square root to U in the denominator.
                HH = XK - N * W1 / (U + Math.Sqrt(RR))
                TI = Math.Abs((HH - XK) / XK)
                ' Converged when the relative step is below 1e-5 or the polynomial value is below
                ' 0.001; the relative test divides by XK, so a start at zero gives no finite
                ' ratio.
                If (TI < 0.00001) Or (Math.Abs(W1) < 0.001) Then Exit Do
                ' After 200 iterations the search restarts once from Pt; a second failure adds 100
                ' to Ier and returns.
                If (ITER <= 200) Then
                    XK = HH
                    W1 = 0.0#
                    U = 0.0#
                    X1 = 0.0#
                Else
                    If (L1 = 1) Then
                        Ier = 100 + Ier
                        Exit Sub
                    End If
                    L1 = 1
                    XK = Pt
                    ITER = 0
                End If
            Loop
            X(M) = HH
            Ier = Ier + 1
            N = N - 1
            XK = HH
            XN = N - M + 1
            KI = KI - 1
            ' Synthetic division by (x - HH) deflates A to one degree lower, so the next pass
            ' finds a different root.
            FD(KI) = A(KI + 1)
            For JI = 1 To KI - 1
                FD(KI - JI) = FD(KI + 1 - JI) * HH + A(KI + 1 - JI)
            Next JI
            For JI = 1 To KI
                A(JI) = FD(JI)
            Next JI
        Next M

        ' Remaining quadratic A(1) + A(2)x + A(3)x^2: a negative discriminant sets Ier to 98 and
        ' leaves the last two roots unset.
        RI = A(2) * A(2) - 4.0# * A(3) * A(1)
        If (RI < 0.0#) Then
            Ier = 98
        Else
            RI = Math.Sqrt(RI)
            JJ = KS - 1
            X(JJ) = (RI - A(2)) / 2.0# / A(3)
            X(KS) = (-RI - A(2)) / 2.0# / A(3)
            Ier = Ier + 2
        End If

    End Sub

    Public Sub SacaConcentracionesMuOld()

        Dim i As Integer
        Const NMU As Integer = 10

        'Vector de valores tipificados
        Dim Z() As Double = {0.0#, -4.859, -3.581, -2.484, -1.466, -0.4849, _
                                    0.4849, 1.466, 2.484, 3.581, 4.859}
        'Vector de pesos correspondientes
        Dim W() As Double = {0.0#, 0.000004311, 0.0007581, 0.01911, 0.1355, 0.3446, _
                                    0.3446, 0.1355, 0.01911, 0.0007581, 0.000004311}
        Dim e As Double
        Dim sigma As Double
        Dim a As Double
        Dim b As Double
        Dim s As Double
        Dim limInf As Integer
        Dim limSup As Integer

        Dim mu(NMU) As Double
        Dim p(NMU) As Double

        e = Me.mvarEmu

        If a = b Or (sigma = 0.0#) Then
            ReDim mvarMu(1)
            mvarMu(1).Weight = 1.0#
            mvarMu(1).Value = e
            Exit Sub
        End If

        s = 0.0#
        For i = 1 To NMU
            mu(i) = Z(i) * sigma + e
            If (mu(i) < a) Or (mu(i) > b) Or (mu(i) < Me.mvarM0) Then
                p(i) = 0.0#
            Else
                p(i) = W(i)
            End If
            s = s + p(i)
        Next i

        'Reajustar los pesos para que sumen 1.0
        For i = 1 To NMU
            p(i) = p(i) / s
        Next i

        For i = 1 To NMU
            If p(i) > 0.0# Then
                limInf = i
                Exit For
            End If
        Next i

        For i = NMU To 1 Step -1
            If p(i) > 0.0# Then
                limSup = i
                Exit For
            End If
        Next i

        'Reformateamos el array para los valores elegidos
        ReDim mvarMu(limSup - limInf + 1)
        For i = 1 To Me.NumMu
            mvarMu(i).Value = mu(i + limInf - 1)
            mvarMu(i).Weight = p(i + limInf - 1)
        Next i

    End Sub


    ''' <summary>
    ''' Discretizes the uncertain maximum magnitude. DMu below 0.05 gives a single point at Emu with
    ''' weight 1.
    ''' </summary>
    Public Sub SacaConcentracionesMuNew()

        Dim CotaDmu As Double = 0.05
        Dim Dmu As Double

        If mvarDMu < CotaDmu Then
            ReDim mvarMu(1)
            mvarMu(1).Weight = 1.0#
            mvarMu(1).Value = mvarEmu
        Else
            ' Five points symmetric about Emu with offsets 0, ±0.22496 and ±0.41774 times 2*DMu;
            ' the fixed second arguments sum to about 1. Example: DMu 0.5 and Emu 7 give points at
            ' 7, 7 ± 0.225 and 7 ± 0.418.
            Dmu = 2.0# * mvarDMu
            ReDim mvarMu(5)
            mvarMu(1).Fill(mvarEmu, 0.417737)
            mvarMu(2).Fill(mvarEmu + 0.22496 * Dmu, 0.23947)
            mvarMu(3).Fill(mvarEmu - 0.22496 * Dmu, 0.23947)
            mvarMu(4).Fill(mvarEmu + 0.41774 * Dmu, 0.05166)
            mvarMu(5).Fill(mvarEmu - 0.41774 * Dmu, 0.05166)
        End If

    End Sub

End Class

''' <summary>
''' Parameters of the characteristic model: magnitude is normal with mean EMag and standard
''' deviation SMt, truncated to M0..Mu, and EMt scales the rate. Defaults give EMag = 7.
''' </summary>
<Serializable()> Public Class SeismicityCharacteristic

    Friend mvarEMt As Double = 30.0#
    Friend mvarSMt As Double = 0.5#
    Friend mvarT0 As Double = 1.0#
    Friend mvarD As Double = 7.0#
    Friend mvarF As Double = 0.0#
    Friend mvarM0 As Double = 7.0#
    Friend mvarMu As Double = 8.0#

    Public ReadOnly Property Emt() As Double
        Get
            Return mvarEMt
        End Get
    End Property

    Public ReadOnly Property D() As Double
        Get
            Return mvarD
        End Get
    End Property

    Public ReadOnly Property F() As Double
        Get
            Return mvarF
        End Get
    End Property

    Public ReadOnly Property M0() As Double
        Get
            Return mvarM0
        End Get
    End Property

    Public ReadOnly Property Mu() As Double
        Get
            Return mvarMu
        End Get
    End Property

    Public ReadOnly Property SMt() As Double
        Get
            Return mvarSMt
        End Get
    End Property

    Public ReadOnly Property T0() As Double
        Get
            Return mvarT0
        End Get
    End Property

    ''' <summary>
    ''' D + F*ln(T0): at T0 = 1 the log term vanishes and the expected magnitude is D. T0 ≤ 0 gives
    ''' no finite value, which Valida rejects.
    ''' </summary>
    Public ReadOnly Property EMag() As Double
        Get
            Return mvarD + mvarF * Math.Log(mvarT0)
        End Get
    End Property

    ''' <summary>
    ''' Integrates CteC*exp(CteD*m) against the truncated normal magnitude density and divides by
    ''' EMt. rt1 normalizes by the probability mass between M0 and Mu.
    ''' </summary>
    Public ReadOnly Property MomentRate() As Double
        Get

            Dim rt1 As Double
            Dim emagkd As Double
            Dim caux As Double
            Dim tva As New VariableAleatoria(TipoDistribucion.Normal)
            tva.Central = EMag
            tva.Dispersion = SMt
            rt1 = 1 / Emt / (tva.ProbNoEx(Mu) - tva.ProbNoEx(M0))

            ' Multiplying a normal density by exp(CteD*m) gives another normal density with mean
            ' shifted by CteD*SMt^2, times a constant factor.
            emagkd = tva.Central + Seismicity.CteD * SMt ^ 2

            Dim tvaaux As New VariableAleatoria(TipoDistribucion.Normal)
            tvaaux.Central = emagkd
            tvaaux.Dispersion = tva.Dispersion

            ' The exponent equals CteD*EMag + CteD^2*SMt^2/2, the constant from that completed
            ' square; the shifted distribution's mass between M0 and Mu finishes the integral.
            caux = rt1 * Seismicity.CteC * Math.Exp((emagkd ^ 2 - tva.Central ^ 2) / 2 / tva.Dispersion ^ 2) * (tvaaux.ProbNoEx(Mu) - tvaaux.ProbNoEx(M0))
            Return caux

        End Get
    End Property

    Public Sub Iguala(ByVal old As SeismicityCharacteristic)
        With old
            mvarEMt = .mvarEMt
            mvarSMt = .mvarSMt
            mvarT0 = .mvarT0
            mvarD = .mvarD
            mvarF = .mvarF
            mvarM0 = .mvarM0
            mvarMu = .mvarMu
        End With
    End Sub

    ''' <summary>
    ''' Scales the exceedance probability of the truncated normal magnitude by 1/EMt. Example: an
    ''' exceedance probability of 0.5 with EMt 30 gives about 0.0167.
    ''' </summary>
    Public Function Lambda(ByVal Mag As Double) As Double
        'Poisson rate per year
        Dim tva As New VariableAleatoria(TipoDistribucion.Normal)
        Dim e As Double = Me.EMag
        tva.Llena(e, Me.mvarSMt, Me.mvarM0, Me.mvarMu, 0.0#, TipoDistribucion.Normal, True)
        Return tva.ProbEx(Mag) / Me.mvarEMt
    End Function

    ''' <summary>
    ''' Collects messages for each failed check, naming source k in each.
    ''' </summary>
    Public Function Valida(ByVal k As String) As String()
        Dim outstring As String
        Dim OutErrors(0) As String

        If Me.mvarEMt <= 0.0# Then
            outstring = "The median value of the time between characteristic earthquakes, can´t be less or equal to zero, in source " & k
            AgregaError(outstring, OutErrors)
        End If
        If Me.mvarT0 <= 0.0# Then
            outstring = "The time elapsed since the last ocurrence of a characteristic earthquake, can´t be less or equal to zero, in source " & k
            AgregaError(outstring, OutErrors)
        End If
        If Me.mvarSMt <= 0.0# Then
            outstring = "Standard deviation of the magnitude of a characteristic earthquake can´t be less or equal to zero, in source " & k
            AgregaError(outstring, OutErrors)
        End If
        If Me.mvarM0 >= Me.mvarMu Then
            outstring = "Minimum possible magnitude of a CE can´t be grater or equal than maximum magnitude, of the CE in source " & k
            AgregaError(outstring, OutErrors)
        End If

        Dim magEsperada As Double
        If Me.mvarT0 <> 0.0# Then
            ' magEsperada holds the expected magnitude, the same value as the EMag property,
            ' not mvarEMt.
            magEsperada = Me.mvarD + Me.mvarF * Math.Log(Me.mvarT0)
        Else
            magEsperada = Me.mvarD
        End If

        Dim Mc As Double

        ' The magnitude checked against Mu is the larger of the expected magnitude and M0, so an
        ' expected value below M0 is tested as M0.
        If magEsperada > Me.mvarM0 Then
            Mc = magEsperada
        Else
            Mc = Me.mvarM0
        End If

        If Mc > Me.mvarMu Then
            outstring = "Expected magnitude of a CE can´t be grater than maximum magnitude of the CE in source " & k & "Modify function parameters"
            AgregaError(outstring, OutErrors)
        End If

        Return OutErrors
    End Function

End Class
