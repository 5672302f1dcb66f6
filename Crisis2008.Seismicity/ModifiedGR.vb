' Implements a seismicity model in which earthquakes above a threshold magnitude occur at a given
' rate, with magnitudes following a truncated exponential law whose slope (Beta) and upper bound
' (Mu) are uncertain. The six parameters live in the base class's parameter table, and the fields
' below copy them. SetParameters refreshes those fields and then rebuilds the discrete probability
' concentrations for Beta and Mu. Every rate, probability and maximum-magnitude result is built
' from those concentrations, so they must be rebuilt after any parameter change. Shapefile
' records, dat files and result files each read or write the same six values in their own fixed
' order.
Imports Crisis2008.Parametros
Imports WELTEZO.RandomFunctions.VariableAleatoria
Imports Crisis2008.Text
Imports WELTEZO.FileTypes
Imports WELTEZO.MiniGraph
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Parametros.Interfases
Imports System.Drawing

<Serializable()> _
Public Class ModifiedGR
    Inherits BaseSeismicity
    Implements ISeismicity

    'General parameters
    Dim mvarM0 As Double = 4
    Dim mvarLambda0 As Double = 1
    'two parameters for the distribution of Beta
    Dim mvarEbeta As Double = 2
    Dim mvarCbeta As Double = 0
    'two parameters for the distribution of Mu (Mu-max)
    Dim mvarEmu As Double = 8
    Dim mvarDmu As Double = 0

    'Concentrations of probability for Beta and Mu
    Dim mvarBeta() As ProbabilityConcentration
    ''' <summary>
    ''' Both concentration arrays are filled from index 1, and index 0 is never used, so UBound
    ''' gives the number of concentrations (see NumBeta and NumMu).
    ''' </summary>
    Dim mvarMu() As ProbabilityConcentration


    ''' <summary>
    ''' The base class stores the new values first, and the fields are then read back from it by
    ''' name. The concentrations are rebuilt only after all six fields are set, because Beta depends
    ''' on EB and CB, and Mu depends on EMU and DMU.
    ''' </summary>
    Public Overrides Sub SetParameters(ByVal datfilePath As String, ByVal newParameters As System.Collections.Hashtable)

        MyBase.SetParameters(datfilePath, newParameters)

        mvarM0 = Parameter("M0").Value
        mvarLambda0 = Parameter("L0").Value
        mvarEbeta = Parameter("EB").Value
        mvarCbeta = Parameter("CB").Value
        mvarEmu = Parameter("EMU").Value
        mvarDmu = Parameter("DMU").Value

        SacaConcentracionesBeta()
        SacaConcentracionesMuNew()

    End Sub


    ''' <summary>
    ''' Writes the values as strings into consecutive fields in Parameters() order, so InitialField
    ''' = 10 puts M0 in field 10 and DMU in field 15. LoadParametersFromShape reads the fields back
    ''' in the same order.
    ''' </summary>
    Public Sub WriteToShape(ByVal InitialField As Integer, _
        ByRef DBRec As DBFRecord) Implements ISeismicity.WriteToShape

        Dim k As Integer = InitialField

        For Each p As Interfases.IParameter In Parameters()
            DBRec.Valor(k) = p.Value.ToString
            k += 1
        Next

    End Sub

    ''' <summary>
    ''' Plots the exceedance rate from M0 up to just below the expected maximum magnitude, using
    ''' only the expected values of Beta and Mu.
    ''' </summary>
    Public Function GetImage(ByVal width As Integer, _
        ByVal height As Integer) As Drawing.Bitmap _
         Implements ISeismicity.GetImage

        Dim cte As Double
        Dim deltaM As Double
        'get a new magnitude graph (see the MiniGraph library)
        Dim mg As New MiniGRAPH(2, Color.Firebrick, _
            Color.Beige, "0.0", "0E+00", "Magnitude", "L0")
        Dim ndivisiones As Integer = 20
        ' 20 points span M0 to Emu - 0.05. With M0 = 4 and Emu = 8, the step is 3.95 / 19 ≈ 0.208,
        ' so the last point is 7.95, where the rate is still above zero.
        deltaM = (mvarEmu - 0.05 - mvarM0) / (ndivisiones - 1)
        Dim Mag(ndivisiones) As Double
        Dim Lambda(ndivisiones) As Double

        ' Normalises the curve so that Lambda(M0) = L0, and the rate would fall to zero exactly at
        ' Emu.
        cte = mvarLambda0 / (Math.Exp(-mvarEbeta * mvarM0) - _
         Math.Exp(-mvarEbeta * mvarEmu))

        ' Element 0 of both arrays is left at zero, and the points are stored in elements 1 to 20.
        For i As Integer = 1 To ndivisiones
            Mag(i) = mvarM0 + (i - 1) * deltaM
            Lambda(i) = cte * (Math.Exp(-mvarEbeta * Mag(i)) - Math.Exp(-mvarEbeta * mvarEmu))
        Next

        Dim c As New Curva(2, Color.Red)
        c.SetValues(Mag, Lambda, 0)
        mg.AddCurva(c)

        'draw the graph
        Using f As New Font(FontFamily.GenericSansSerif, 8)
            mg.DibujaEnBM(width, height, f, True, True, False, True)
        End Using
        Return mg.BM

    End Function

    ''' <summary>
    ''' Builds a name-to-text table from consecutive DBF fields in Parameters() order, trimming each
    ''' value. SetParameters then parses and applies the table, so this must stay in step with
    ''' WriteToShape.
    ''' </summary>
    Public Sub LoadParametersFromShape(ByVal kini As Integer, _
        ByVal dbrec As DBFRecord, _
        ByVal datFilePath As String) Implements ISeismicity.LoadParametersFromShape

        Dim hp As New Hashtable
        Dim k As Integer = kini

        For Each p As Interfases.IParameter In Parameters()
            hp.Add(p.Name, dbrec.Valor(k).ToString.Trim)
            k += 1
        Next

        SetParameters(datFilePath, hp)

    End Sub


    Public ReadOnly Property Description() As String Implements ISeismicity.Description
        Get
            Return "Modified G-R curve"
        End Get
    End Property


    ''' <summary>
    ''' Gives fixed-width columns of 8 characters with two spaces after each. L0 is written in
    ''' scientific notation. The order starts with M0, which is not the dat-file order.
    ''' </summary>
    Public Function GetParametersForResFile() As String Implements ISeismicity.GetParametersForResFile

        Dim cadena As String = ""
        cadena = NumberRightJustified(mvarM0, "#0.000", 8) & "  "
        cadena &= NumberRightJustified(mvarLambda0, "scientific", 8) & "  "

        cadena &= NumberRightJustified(mvarEbeta, "#0.000", 8) & "  "
        cadena &= NumberRightJustified(mvarCbeta, "#0.000", 8) & "  "
        cadena &= NumberRightJustified(mvarEmu, "#0.000", 8) & "  "
        cadena &= NumberRightJustified(mvarDmu, "#0.000", 8) & "  "

        Return cadena

    End Function

    ''' <summary>
    ''' The result is CteC times L0·EB/(e^(−EB·M0) − e^(−EB·Emu)) times the integral of
    ''' e^((CteD−EB)·M) from M0 to Emu. It uses only the expected values of Beta and Mu.
    ''' </summary>
    Public Function GetMomentRate(ByVal Tf() As Double) As Double() Implements ISeismicity.GetMomentRate
        '_________________________________________________________________
        '   Sets the  ML , expected moment rate,
        '   associated with a seismic source during its TF time-span,
        '   according to a modified Gutenberg-Richter equation for the
        '   distribution of the magnitude of the earthquakes
        '_________________________________________________________________

        Dim ML As Double
        Dim I As Integer
        Dim salida() As Double

        '1.1220184543019652e+16 aproximadamente son 7 Mt en kg.m^2
        'Es el factor de normalización
        ML = SeismicityFactory.CteC * mvarLambda0 * mvarEbeta / (Math.Exp(-mvarEbeta * mvarM0) - Math.Exp(-mvarEbeta * mvarEmu))
        '*************************************************************

        If mvarEbeta <> SeismicityFactory.CteD Then
            ' Closed form of that integral when the exponent is nonzero: (e^((CteD−EB)·Emu) −
            ' e^((CteD−EB)·M0)) / (CteD − EB), written here with both signs flipped.
            ML = ML / (mvarEbeta - SeismicityFactory.CteD) * (Math.Exp((-mvarEbeta + SeismicityFactory.CteD) * mvarM0) - Math.Exp((-mvarEbeta + SeismicityFactory.CteD) * mvarEmu))
        Else
            ' When EB equals CteD, the integrand is 1, so the integral is just the width Emu − M0.
            ML = ML * (mvarEmu - mvarM0)
        End If

        'Sets the moment rate for each of the time-frames
        ReDim salida(UBound(Tf))
        ' Every time frame from index 1 up gets the same rate, because nothing here depends on
        ' Tf's values. Element 0 stays at zero.
        For I = 1 To UBound(Tf)
            salida(I) = ML
        Next

        Return salida

    End Function


    Public Function GetParametersForDatFile() As String Implements ISeismicity.GetParametersForDatFile
        Dim cadena As String
        ' This order must match the six-field branch of LoadFromDatFile. The numbers use "."
        ' (invariant); the reader (Descifra) turns it into the culture's separator.
        Dim ic As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        cadena = mvarLambda0.ToString(ic) & "," & _
             mvarEbeta.ToString(ic) & "," & _
             mvarCbeta.ToString(ic) & "," & _
             mvarEmu.ToString(ic) & "," & _
             mvarDmu.ToString(ic) & "," & _
             mvarM0.ToString(ic)
        Return cadena
    End Function

    Public Sub LoadFromDatFile(ByVal sr As System.IO.StreamReader, _
        ByVal DatFilePath As String) Implements ISeismicity.LoadFromDatFile

        ' Each source occupies one line. Descifra splits it into coleccion from index 1 and
        ' returns the field count, and the string fields are converted to Double when assigned.
        Dim mizona As String = sr.ReadLine
        Dim md As Double, mdmu As Double, mdbeta As Double
        Dim mLambda0 As Double, mEbeta As Double, mCbeta As Double
        Dim mEmu As Double
        Dim m0 As Double


        Dim N As Integer
        Dim coleccion(0) As String
        N = Descifra(mizona, coleccion)
        Dim hcf As Hashtable

        ' Eight-field layout: field 5 is read but then replaced, field 6 goes to a local, field 7
        ' is M0, and field 8 is an upper magnitude bound.
        If (N = 8) Then
            mLambda0 = coleccion(1)
            mEbeta = coleccion(2)
            mCbeta = coleccion(3)
            mEmu = coleccion(4)
            mdmu = coleccion(5)
            md = coleccion(6)
            m0 = coleccion(7)
            mdbeta = coleccion(8)
            ' DMU becomes the distance from Emu up to field 8, floored at zero. Emu = 7.5 with
            ' field 8 = 8.0 gives 0.5, and a field 8 below Emu gives 0.
            mdmu = Math.Max(mdbeta - mEmu, 0)
        Else
            ' Any count other than 8 is read as the six-field layout that GetParametersForDatFile
            ' writes.
            mLambda0 = coleccion(1)
            mEbeta = coleccion(2)
            mCbeta = coleccion(3)
            mEmu = coleccion(4)
            mdmu = coleccion(5)
            m0 = coleccion(6)
        End If

        hcf = New System.Collections.Hashtable
        hcf.Add("M0", m0)
        hcf.Add("L0", mLambda0)
        hcf.Add("EB", mEbeta)
        hcf.Add("CB", mCbeta)
        hcf.Add("EMU", mEmu)
        hcf.Add("DMU", mdmu)

        ' A failure while applying the values is rethrown as an InvalidCastException whose message
        ' keeps the original text.
        Try
            SetParameters(DatFilePath, hcf)
        Catch ex As Exception
            Throw New InvalidCastException("Error reading from dat file: " & vbNewLine & ex.Message)
        End Try

    End Sub

    Public ReadOnly Property MaximumMagnitude() As Double Implements ISeismicity.MaximumMagnitude
        Get
            ' Takes the largest Mu concentration. With Emu = 8 and DMU = 0.5, that is 8 +
            ' 0.41774·1 = 8.41774. It needs mvarMu to be filled, which the constructor does.
            Dim m As Double = mvarMu(1).Value
            For i As Integer = 2 To NumMu
                m = Math.Max(m, mvarMu(i).Value)
            Next
            Return m
        End Get
    End Property

    Public ReadOnly Property MinimumMagnitude() As Double Implements ISeismicity.MinimumMagnitude
        Get
            Return mvarM0
        End Get
    End Property

    ''' <summary>
    ''' Returns one message per failed check, so an empty list means the parameters passed all five
    ''' checks. TimeFrames is not consulted.
    ''' </summary>
    Public Function Validate(ByVal TimeFrames() As Double) As System.Collections.ArrayList _
        Implements ISeismicity.Validate

        Dim col As New ArrayList
        Dim sigma As Double

        '1) Check if Lambda0 >= 0
        If mvarLambda0 < 0 Then
            col.Add("The Lambda(0) value must be >= 0")
        End If

        '2) Ebeta >= 0
        If mvarEbeta < 0 Then
            col.Add("Expected value of Beta must >= 0")
        End If

        '3) Cbeta >= 0
        If mvarCbeta < 0 Then
            col.Add("Coeficient of variation of Beta must be >= 0|")
        End If

        '4) M0 < Mu1
        If mvarM0 >= mvarEmu Then
            col.Add("The threshold magnitude must be smaller than the expected value of the maximum magnitude")
        End If

        '5) M0 < mu3 = mu1 - sgima_mu
        sigma = mvarEmu - mvarDmu
        If sigma < mvarM0 Then
            col.Add("The minimum possible value of Mu is smaller than M0")
        End If

        Return col


    End Function

    ''' <summary>
    ''' For each Mu concentration, splits [M0, Mu] into NMagCal equal bins and gives each bin's
    ''' centre a probability. The list has NumMu·NMagCal entries, grouped by Mu in concentration
    ''' order.
    ''' </summary>
    Public Function GetMagnitudesAndProbabilities(ByVal NMagCal As Integer, _
        ByVal LocationParameter As Object) As List(Of MagProbs) _
        Implements ISeismicity.GetMagnitudesAndProbabilities

        Dim lista As New List(Of MagProbs)
        Dim Mmin, Mmax, deltaM As Double
        Dim dLambda, prob As Double
        Dim mp As MagProbs
        Dim M1, M2, Mc As Double

        'Loop over the different Mu concentrations
        For Nmu As Integer = 1 To NumMu

            Mmin = MinimumMagnitude
            Mmax = mvarMu(Nmu).Value
            ' With M0 = 4, Mu = 8 and NMagCal = 4, deltaM = 1, the centres are 4.5, 5.5, 6.5 and
            ' 7.5, and the bins are [4,5] through [7,8].
            deltaM = (Mmax - Mmin) / NMagCal
            Mmin += deltaM / 2

            For NM As Integer = 1 To NMagCal
                Mc = Mmin + (NM - 1) * deltaM
                M1 = Mc - deltaM / 2
                M2 = Mc + deltaM / 2
                dLambda = GetAverageDeltaLambda(M1, M2, Nmu)
                ' The bin's rate, averaged over the Beta concentrations, is weighted by the
                ' probability of this Mu. The bins for one Mu add up to L0 times that weight.
                prob = dLambda * mvarMu(Nmu).Weight
                mp = New MagProbs
                mp.Magnitude = Mc
                mp.Probabilities = New ProbabilityInfo(True, prob, Nothing)
                lista.Add(mp)
            Next

        Next

        Return lista

    End Function


    Public ReadOnly Property ShortName() As String Implements ISeismicity.ShortName
        Get
            Return "Modified GR"
        End Get
    End Property

    ''' <summary>
    ''' This order (M0, L0, EB, CB, EMU, DMU) fixes the field layout for WriteToShape and
    ''' LoadParametersFromShape.
    ''' </summary>
    Public Function Parameters() As System.Collections.Generic.IList(Of Interfases.IParameter) Implements ISeismicity.Parameters
        Dim lista As New List(Of Interfases.IParameter)
        lista.Add(Parameter("M0"))
        lista.Add(Parameter("L0"))
        lista.Add(Parameter("EB"))
        lista.Add(Parameter("CB"))
        lista.Add(Parameter("EMU"))
        lista.Add(Parameter("DMU"))
        Return lista
    End Function

    ''' <summary>
    ''' Registers the six parameters with the field defaults and allowed ranges, under the same
    ''' names SetParameters and Parameters() use.
    ''' </summary>
    Public Sub New()

        Dim p1, p2, p3, p4, p5 As Parameters.ParPrimitive
        Dim p6 As New Parameters.ParPrimitive("M0", TipoParametro.TDouble, _
            mvarM0, -1000, 1000, "Threshold magnitude (M0)")
        MyBase.mvarParameters.Add(p6.Name, p6)
        p5 = New Parameters.ParPrimitive("L0", TipoParametro.TDouble, _
                    mvarLambda0, 0, Double.MaxValue, "Lambda(M0)")
        MyBase.mvarParameters.Add(p5.Name, p5)
        p4 = New Parameters.ParPrimitive("EB", TipoParametro.TDouble, _
                    mvarEbeta, 0, Double.MaxValue, "Expected value of Beta")
        MyBase.mvarParameters.Add(p4.Name, p4)
        p1 = New Parameters.ParPrimitive("CB", TipoParametro.TDouble, _
                    mvarCbeta, 0, Double.MaxValue, "Coefficient of variation of Beta")
        MyBase.mvarParameters.Add(p1.Name, p1)
        p2 = New Parameters.ParPrimitive("EMU", TipoParametro.TDouble, _
                    mvarEmu, -1000, 1000, "Expected value of Mu")
        MyBase.mvarParameters.Add(p2.Name, p2)
        p3 = New Parameters.ParPrimitive("DMU", TipoParametro.TDouble, _
                    mvarDmu, 0, Double.MaxValue, "Uncertainty range of Mu (+/-)")
        MyBase.mvarParameters.Add(p3.Name, p3)

        'now build its own variables
        SacaConcentracionesBeta()
        ' Building the concentrations from the defaults means NumMu and NumBeta are nonzero before
        ' any SetParameters call. Without this, MaximumMagnitude would index a Nothing array.
        SacaConcentracionesMuNew()

    End Sub


    '=================================================================
    '           DECLARACION DE "Concentraciones de Probabilidad"
    '=================================================================

    Private ReadOnly Property NumBeta() As Integer
        Get
            ' Returns 0 when the array hasn't been built, so loops from 1 to NumBeta then do
            ' nothing.
            If mvarBeta Is Nothing Then
                Return 0
            Else
                Return UBound(mvarBeta)
            End If
        End Get
    End Property


    Private ReadOnly Property NumMu() As Integer
        Get
            If mvarMu Is Nothing Then
                Return 0
            Else
                Return UBound(mvarMu)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Discretises Mu as a symmetric set of points around Emu. The weights add up to about 1
    ''' (0.417737 + 2·0.23947 + 2·0.05166 ≈ 0.999997).
    ''' </summary>
    Private Sub SacaConcentracionesMuNew()

        'This function sets the concentrations for the mu-max variable
        'First of all, verify that the two parameters for Mu are correct
        Dim lim As Double = 0.05
        Dim d As Double

        ' A DMU below 0.05 collapses Mu to the single value Emu with weight 1.
        If mvarDmu < lim Then
            'just one concentration
            ReDim mvarMu(1)
            mvarMu(1).Weight = 1
            mvarMu(1).Value = mvarEmu
        Else
            ' d is the full width of the ± range. Emu = 8 with DMU = 0.5 gives points 8, 8 ±
            ' 0.22496 and 8 ± 0.41774.
            d = 2 * mvarDmu
            'five concentrations
            ReDim mvarMu(5)
            'concentration 1
            mvarMu(1).Fill(mvarEmu, 0.417737)
            mvarMu(2).Fill(mvarEmu + 0.22496 * d, 0.23947)
            mvarMu(3).Fill(mvarEmu - 0.22496 * d, 0.23947)
            mvarMu(4).Fill(mvarEmu + 0.41774 * d, 0.05166)
            mvarMu(5).Fill(mvarEmu - 0.41774 * d, 0.05166)
        End If

    End Sub


    ''' <summary>
    ''' Discretises Beta as a gamma variable with mean EB and coefficient of variation CB, using one
    ''' point when the spread is small or EB is zero.
    ''' </summary>
    Private Sub SacaConcentracionesBeta()

        '_________________________________________________________________
        ' RUTINA DE CALULO DE LAS CONCENTRACIONES DE PROBABILIDAD
        ' PARA LA DISTRIBUCION B, DADAS LAS DISTRIBUCIONES DE PROBABILIDA
        ' DE LAS VARIABLES ALEATORIAS PARA LOS PARAMETROS DEL MODELO
        '_________________________________________________________________

        Dim NCon As Integer
        Dim AK, L As Double


        'if Ebeta = 0 then just one value required
        If (mvarEbeta = 0) Then
            ' A zero EB gives the single value 0, which GetAverageDeltaLambda handles as a uniform
            ' magnitude distribution.
            ReDim mvarBeta(1)
            mvarBeta(1).Value = mvarEbeta
            mvarBeta(1).Weight = 1
            Exit Sub
        End If

        'In other case, verify the number of concentrations required
        NCon = 2

        'Fill the concentration variables
        If (mvarCbeta <= 0.1) Then
            ReDim mvarBeta(1)
            mvarBeta(1).Value = mvarEbeta
            mvarBeta(1).Weight = 1
        Else
            ' This array is replaced by the one LAGUER returns.
            ReDim mvarBeta(NCon)
            ' Gamma shape 1/CB² and rate shape/EB give mean EB and coefficient of variation CB. CB
            ' = 0.5 and EB = 2 give AK = 4 and L = 2.
            AK = 1 / mvarCbeta / mvarCbeta
            L = AK / mvarEbeta
            mvarBeta = LAGUER(NCon, AK, L)
        End If

    End Sub

    ''' <summary>
    ''' Returns NCON points and weights whose moments match the gamma distribution's. With NCON = 2,
    ''' AK = 4 and L = 2, the polynomial is x² − 5x + 5, the points are 3.618 and 1.382, and the
    ''' weights are 0.2764 and 0.7236, which give mean 2 and variance 1. AK is ByRef, so the
    ''' caller's variable ends one higher.
    ''' </summary>
    Private Function LAGUER(ByRef NCON As Integer, _
        ByRef AK As Double, _
        ByRef L As Double) As ProbabilityConcentration()


        'this function calculates the concentration 
        'of probabilities for a random variables that follows
        'a Negative exponential distribution.
        'See Keefer & Bodily 1983
        '


        Dim B(30) As Double, COEF(30) As Double, B1(30) As Double
        Dim X(NCON) As Double, Pr(NCON) As Double
        Dim salida() As ProbabilityConcentration
        Dim N, J, Ier As Integer
        Dim Signo, SumaPr As Double

        ' B gets the degree-NCON coefficients, constant term first, in elements 1 to NCON+1.
        COEFI(B, NCON, NCON + 1, AK, L)
        ' Makes the leading coefficient positive so that RAIZ works on a consistently signed
        ' polynomial.
        Signo = B(NCON + 1) / Math.Abs(B(NCON + 1))
        For J = 1 To NCON + 1
            B(J) = B(J) * Signo
        Next J

        ' The search starts from the gamma mean AK/L, which equals EB. RAIZ deflates B while it
        ' works, so B is rebuilt below.
        RAIZ(B, NCON, NCON + 1, X, AK / L, Ier)

        N = NCON - 1

        ' The weights use the degree NCON−1 polynomial at each root, for shape AK and then AK+1.
        COEFI(B, N, N + 1, AK, L)

        For J = 1 To NCON
            EVALUA(X(J), COEF(J), B, N, N + 1)
        Next J


        AK = AK + 1
        COEFI(B, N, N + 1, AK, L)


        For J = 1 To NCON
            EVALUA(X(J), B1(J), B, N, N + 1)
        Next J

        SumaPr = 0
        For J = 1 To NCON
            ' Each weight is proportional to 1/(p(x)·q(x)). Normalising makes the weights add up
            ' to 1. In the example above, the raw values are 0.553 and 1.447.
            Pr(J) = 1 / (COEF(J) * B1(J))
            SumaPr = SumaPr + Pr(J)
        Next J
        For J = 1 To NCON
            Pr(J) = Pr(J) / SumaPr
        Next J

        ReDim salida(NCON)
        For J = 1 To NCON
            salida(J).Value = X(J)
            salida(J).Weight = Pr(J)
        Next J

        Return salida

    End Function

    ''' <summary>
    ''' Fills COEF(I+1) = (−1)^I·exp(GAMMLN(N+AK) − GAMMLN(N−I+1) + GAMMLN(N+1) − GAMMLN(I+AK) −
    ''' GAMMLN(I+1)) / L^(N−I). With GAMMLN as log-gamma, this is a constant times the generalized
    ''' Laguerre polynomial of degree N with parameter AK−1, evaluated at L·x.
    ''' </summary>
    Private Sub COEFI(ByRef COEF() As Double, ByRef N As Integer, _
        ByRef n1 As Integer, ByRef AK As Double, ByRef L As Double)


        Dim I As Integer
        Dim SUMAGAMP, SUMAGAM As Double


        SUMAGAMP = GAMMLN(N + AK)
        For I = 0 To N

            SUMAGAM = SUMAGAMP
            SUMAGAM = SUMAGAM - GAMMLN(N - I + 1)
            SUMAGAM = SUMAGAM + GAMMLN(N + 1)
            SUMAGAM = SUMAGAM - GAMMLN(I + AK)
            SUMAGAM = SUMAGAM - GAMMLN(I + 1)
            SUMAGAM = ((-1) ^ I) * Math.Exp(SUMAGAM)
            COEF(I + 1) = SUMAGAM / (L ^ (N - I))

        Next I

    End Sub

    ''' <summary>
    ''' Evaluates the degree-N polynomial whose constant term is COEF(1) at X, summing explicit
    ''' powers.
    ''' </summary>
    Private Sub EVALUA(ByRef X As Double, _
        ByRef Y As Double, _
        ByRef COEF() As Double, _
        ByRef N As Integer, _
        ByRef n1 As Integer)


        Dim I As Integer
        Y = COEF(1)
        For I = 1 To N
            Y = Y + COEF(I + 1) * (X ^ I)
        Next I

    End Sub



    ''' <summary>
    ''' Finds the KN real roots of A: the first KN−2 by Laguerre's iteration with deflation, and the
    ''' last two from the remaining quadratic. Ier counts the roots found, with 100 added on failure
    ''' or 98 set for a negative discriminant.
    ''' </summary>
    Private Sub RAIZ(ByRef A() As Double, ByRef KN As Integer, _
        ByRef n1 As Integer, ByRef X() As Double, ByRef Pt As Double, ByRef Ier As Integer)


        Dim t As Integer
        Dim k, K1 As Integer
        Dim JJ As Integer, Kn2 As Integer, Kp As Integer, m As Integer, Itni As Integer
        Dim Plus, ErrS, B As Double
        Dim p, Xi, Xip, Xip2, Xip1 As Double
        Dim B1(20), C(20), D(20) As Double


        Ier = 0
        p = Pt

        Kn2 = KN
        JJ = KN + 1

        ' C and D hold the coefficients of the first and second derivatives of the current,
        ' deflated polynomial.
        For t = 1 To KN - 2
            For k = 1 To Kn2
                C(k) = A(k + 1) * k
            Next k
            For k = 1 To Kn2
                D(k) = C(k + 1) * k
            Next k

            m = 0
            Itni = 0
Again:
            m = m + 1
            Xip = 0
            Xip1 = 0
            Xip2 = 0

            For k = 1 To Kn2 + 1
                Kp = k - 1
                Xip = Xip + A(k) * p ^ Kp
                If (k > Kn2) Then GoTo 1100
                Xip1 = Xip1 + C(k) * p ^ Kp
                If (k > Kn2 - 1) Then GoTo 1100
                Xip2 = Xip2 + D(k) * p ^ Kp
1100:
            Next k
            K1 = Kn2 - 1
            Plus = (Kn2 - 1) * ((Kn2 - 1) * Xip1 * Xip1 - Kn2 * Xip * Xip2)
            If (Plus < 0) Then
                Ier = 100 + Ier
                Exit Sub
            End If
            ' Laguerre's step x − n·p/(p' + √((n−1)((n−1)p'² − n·p·p''))), taken with the + branch
            ' only. A negative radicand aborts the search.
            Xi = p - (Kn2 * Xip / (Xip1 + Math.Sqrt(Plus)))

            ErrS = Math.Abs((Xi - p) / p)
            ' Convergence means a relative step below 1e-5 or a residual below 0.001.
            If (ErrS < 0.00001) Or Math.Abs(Xip) < 0.001 Then GoTo Positivos
            ' After 200 iterations the search restarts once from Pt, and a second run of 200 gives
            ' up.
            If (m > 200) Then
                If (Itni = 1) Then
                    Ier = 100 + Ier
                    Exit Sub
                End If
                Itni = 1
                p = Pt
                m = 0
                GoTo After1
            End If
            p = Xi
            Xip = 0
            Xip1 = 0
            Xip2 = 0

After1:
            GoTo Again


Positivos:
            X(t) = Xi
            Ier = Ier + 1
            Kn2 = Kn2 - 1
            p = Xi

            JJ = JJ - 1

            ' Synthetic division by (x − Xi) leaves the quotient in B1, which then replaces A.
            ' Each later search starts from the previous root.
            B1(JJ) = A(JJ + 1)

            For k = 1 To JJ - 1
                B1(JJ - k) = B1(JJ + 1 - k) * Xi + A(JJ + 1 - k)
            Next k
            For k = 1 To JJ
                A(k) = B1(k)
            Next k

        Next t

        ' With NCON = 2 the loop above does nothing, and both roots come from this formula, larger
        ' first when A(3) > 0.
        B = A(2) * A(2) - 4 * A(3) * A(1)

        If (B < 0) Then
            Ier = 98
        Else
            B = Math.Sqrt(B)
            K1 = KN - 1
            X(K1) = (B - A(2)) / 2 / A(3)
            X(KN) = (-B - A(2)) / 2 / A(3)
            Ier = Ier + 2
        End If

    End Sub




    ''' <summary>
    ''' Returns L0 times the weighted sum, over the Beta concentrations, of the truncated
    ''' exponential probability that a magnitude in [M0, Mu] falls within [M1, M2].
    ''' </summary>
    Private Function GetAverageDeltaLambda(ByVal M1 As Double, _
        ByVal M2 As Double, _
        ByVal Nmu As Integer) As Double
        'This function gets the summation
        'sum{Beta=Bj}p(Beta)*exp(-Beta*M0)*[exp(-Beta*M1)-exp(-Beta*M2)]

        Dim mum As Double = mvarMu(Nmu).Value
        Dim suma As Double = 0
        Dim Bj As ProbabilityConcentration
        Dim P0, delta As Double

        'Loop over the different beta concentrations
        For NBeta As Integer = 1 To NumBeta
            'Pick the concentration
            Bj = mvarBeta(NBeta)
            'calculate the summation variable (see N. Abrahamson & Uriel Cornell (1998)
            P0 = (Math.Exp(-Bj.Value * mvarM0) - Math.Exp(-Bj.Value * mum))
            delta = Math.Exp(-Bj.Value * M1) - Math.Exp(-Bj.Value * M2)
            ' Beta = 0 (EB = 0): the limit of delta / P0 is the uniform share (M2 - M1) / (mum - M0).
            If Bj.Value = 0 Then delta = M2 - M1 : P0 = mum - mvarM0
            ' For one Beta, the bins from M0 to Mu telescope, so their delta values add up to P0
            ' and the ratios add up to 1.
            suma += delta / P0 * Bj.Weight
        Next

        'multiply by the expected value of lambda
        GetAverageDeltaLambda = suma * mvarLambda0

    End Function
End Class
