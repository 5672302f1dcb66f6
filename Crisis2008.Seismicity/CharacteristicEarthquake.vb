' Models characteristic earthquakes as a normal magnitude distribution cut to the range M0 to MU,
' with an expected magnitude of D + F·ln(T0), a dispersion of SMT and a mean rate of 1/EMT. The
' constructor registers seven named parameters in the base parameter table. SetParameters copies
' them back into the fields that every calculation reads, and both the dat-file and shape-record
' loaders build a Hashtable and route it through SetParameters. Lambda, an exceedance rate, drives
' the magnitude bins and the preview curve. The moment rate is computed in closed form from the
' same distribution.
Imports Crisis2008.Parametros.Parameters
Imports Crisis2008.Parametros.Interfases
Imports System.Drawing
Imports System.Globalization

''' <summary>
''' Poisson Process for large earthquakes magnitudes (Mag > m0)
''' </summary>
<Serializable()> Public Class CharacteristicEarthquake
    Inherits BaseSeismicity
    Implements ISeismicity
    'Los coeficientes por defecto son los que hay en el libro Seismic Hazard Analysis, Ian McGuire (""1995"")
    Friend mvarEMt As Double = 30 'Tmedio que separa eventos
    ''' <summary>
    ''' Dispersion of the magnitude around EMag; Validate rejects values of zero or less.
    ''' </summary>
    Friend mvarSMt As Double = 0.5
    ''' <summary>
    ''' Elapsed time since the last event; EMag takes its natural log, so it must be positive.
    ''' </summary>
    Friend mvarT0 As Double = 1
    Friend mvarD As Double = 7 'Primer término
    Friend mvarF As Double = 0 'por d y f se define el Mag esperado
    Friend mvarM0 As Double = 7 'Mag mínima
    Friend mvarMu As Double = 8 'Mag máxima

    Public Sub New()
        ' The current field values become the parameter defaults. The lower bound keeps EMT
        ' strictly positive because Lambda and the moment rate divide by it.
        Dim EMT As New ParPrimitive("EMT", TipoParametro.TDouble, mvarEMt, 0.00000000000000000001, Double.MaxValue, "Median time between CE")
        Me.mvarParameters.Add(EMT.Name, EMT)

        Dim smt As New ParPrimitive("SMT", TipoParametro.TDouble, mvarSMt, 0.0, Double.MaxValue, "Standard deviation of the magnitude of CE")
        Me.mvarParameters.Add(smt.Name, smt)

        ' The positive lower bound keeps Math.Log(T0) in EMag finite.
        Dim t0 As New ParPrimitive("T0", TipoParametro.TDouble, mvarT0, 0.00000000000000000001, Double.MaxValue, "Time elapsed since last CE")
        Me.mvarParameters.Add(t0.Name, t0)

        Dim d As New ParPrimitive("D", TipoParametro.TDouble, mvarD, Double.MinValue, Double.MaxValue, "Coefficient D")
        Me.mvarParameters.Add(d.Name, d)

        Dim f As New ParPrimitive("F", TipoParametro.TDouble, mvarF, Double.MinValue, Double.MaxValue, "Coefficient F")
        Me.mvarParameters.Add(f.Name, f)

        Dim M0 As New ParPrimitive("M0", TipoParametro.TDouble, mvarM0, Double.MinValue, Double.MaxValue, "Minimum magnitude of CE")
        Me.mvarParameters.Add(M0.Name, M0)

        Dim MU As New ParPrimitive("MU", TipoParametro.TDouble, mvarMu, Double.MinValue, Double.MaxValue, "Maximum magnitude of CE")
        Me.mvarParameters.Add(MU.Name, MU)

    End Sub

    ''' <summary>
    ''' Median magnitude
    ''' </summary>
    Public ReadOnly Property EMag() As Double
        Get
            ' Natural log. With the defaults (D=7, F=0, T0=1) this gives 7. With F=0.5 and T0=30
            ' it gives 7 + 0.5·3.401 ≈ 8.70.
            EMag = mvarD + mvarF * Math.Log(mvarT0)
        End Get
    End Property
    ''' <summary>
    ''' Seismic moment rate
    ''' </summary>
    Public ReadOnly Property MomentRate() As Double
        Get
            Dim k As Double
            Dim MR As Double
            Dim normalSMT As New WELTEZO.RandomFunctions.VariableAleatoria(WELTEZO.RandomFunctions.TipoDistribucion.Normal)

            normalSMT.Central = EMag
            normalSMT.Dispersion = mvarSMt
            ' Scales 1/EMT by the reciprocal of the ProbNoEx difference over [M0, MU], so the rate
            ' is spread over the truncated range only.
            k = 1 / mvarEMt / (normalSMT.ProbNoEx(mvarMu) - normalSMT.ProbNoEx(mvarM0))
            Dim central As Double = normalSMT.Central + SeismicityFactory.CteD * mvarSMt ^ 2
            Dim NormalMZ As New WELTEZO.RandomFunctions.VariableAleatoria(WELTEZO.RandomFunctions.TipoDistribucion.Normal)
            NormalMZ.Central = central
            NormalMZ.Dispersion = normalSMT.Dispersion

            ' The exponent (central² − EMag²)/(2·SMT²) equals CteD·EMag + CteD²·SMT²/2, which is
            ' the factor left after shifting the normal's centre by CteD·SMT². The bracket is then
            ' taken on that shifted normal.
            MR = k * SeismicityFactory.CteC * Math.Exp((central ^ 2 - normalSMT.Central ^ 2) / 2 / normalSMT.Dispersion ^ 2) * (NormalMZ.ProbNoEx(mvarMu) - NormalMZ.ProbNoEx(mvarM0))
            Return MR
        End Get
    End Property

    ''' <summary>
    ''' Rate of occcurrence
    ''' </summary>
    Public Function Lambda(ByVal Mag As Double) As Double
        Dim L As Double
        ' Built from EMag, SMT and the bounds M0 and MU, so each call reflects the current fields.
        Dim LogNormal As New WELTEZO.RandomFunctions.VariableAleatoria(WELTEZO.RandomFunctions.TipoDistribucion.Normal, EMag, mvarSMt, 1, True, mvarM0, mvarMu)

        ' Dividing by EMT scales the exceedance by the mean rate. For example, EMT=30 gives
        ' ProbEx/30.
        L = LogNormal.ProbEx(Mag) / mvarEMt

        Return L
    End Function
    Public Overrides Sub SetParameters(ByVal datFilePath As String, ByVal newParameters As Hashtable)
        ' The base call stores the new values first. The fields are then refreshed from the
        ' parameter table, so later calls to Lambda, EMag and the moment rate see them.
        Call MyBase.SetParameters(datFilePath, newParameters)
        mvarM0 = CDbl(Me.Parameter("M0").Value)
        mvarEMt = CDbl(Me.Parameter("EMT").Value)
        mvarSMt = CDbl(Me.Parameter("SMT").Value)
        mvarD = CDbl(Me.Parameter("D").Value)
        mvarF = CDbl(Me.Parameter("F").Value)
        mvarMu = CDbl(Me.Parameter("MU").Value)
        mvarT0 = CDbl(Me.Parameter("T0").Value)

    End Sub
    ''' <summary>
    ''' Writes parameters to shape register
    ''' </summary>
    Public Sub WriteToShape(ByVal InitialField As Integer, ByRef DBRec As WELTEZO.FileTypes.DBFRecord) Implements ISeismicity.WriteToShape
        ' Writes consecutive record fields from InitialField in the order given by Parameters().
        ' LoadParametersFromShape reads them back in that same order.
        Dim k As Integer = InitialField
        For Each p As IParameter In Me.Parameters
            DBRec.Valor(k) = p.Value.ToString
            k += 1
        Next
    End Sub

    Public Function Parameters() As System.Collections.Generic.IList(Of Crisis2008.Parametros.Interfases.IParameter) Implements Crisis2008.Seismicity.ISeismicity.Parameters
        ' This order (M0, EMT, D, F, T0, SMT, MU) fixes the shape-record field layout. Changing it
        ' would misread existing records.
        Dim IList As New List(Of IParameter)
        IList.Add(Parameter("M0"))
        IList.Add(Parameter("EMT"))
        IList.Add(Parameter("D"))
        IList.Add(Parameter("F"))
        IList.Add(Parameter("T0"))
        IList.Add(Parameter("SMT"))
        IList.Add(Parameter("MU"))
        Return IList
    End Function


    Public Function GetImage(ByVal width As Integer, ByVal height As Integer) As System.Drawing.Bitmap Implements Crisis2008.Seismicity.ISeismicity.GetImage
        Dim graph As New WELTEZO.MiniGraph.MiniGRAPH(2, Color.Firebrick, Color.Beige, "0.0", "0E+00", "Magnitude", "L0")
        Dim nmuestras As Integer = 20
        ' Samples 20 magnitudes from M0 up to MU − 0.05. For M0=7 and MU=8, dm = 0.95/19 = 0.05,
        ' so x runs from 7.00 to 7.95.
        Dim dm As Double = (Me.mvarMu - 0.05 - Me.mvarM0) / (nmuestras - 1)
        Dim xvalues(nmuestras) As Double
        Dim yvalues(nmuestras) As Double
        ' The arrays are declared with upper bound nmuestras, and the loop fills indexes 1 to 20.
        For i As Integer = 1 To nmuestras
            xvalues(i) = Me.mvarM0 + (i - 1) * dm
            yvalues(i) = Me.Lambda(xvalues(i))
        Next
        Dim lambdacurva As New WELTEZO.MiniGraph.Curva(2, Color.Red)
        lambdacurva.SetValues(xvalues, yvalues, 0)
        graph.AddCurva(lambdacurva)
        ' The font is disposed once drawing is done. The bitmap stays with the graph and is
        ' returned.
        Using fnt As New Font(FontFamily.GenericSansSerif, 8)
            graph.DibujaEnBM(width, height, fnt, True, True, False, True)
        End Using

        Return graph.BM
    End Function

    Public Sub LoadParametersFromShape(ByVal kini As Integer, ByVal dbrec As WELTEZO.FileTypes.DBFRecord, ByVal datFilePath As String) Implements Crisis2008.Seismicity.ISeismicity.LoadParametersFromShape

        Dim dict As New Hashtable
        Dim k As Integer = kini
        For Each p As Parametros.Interfases.IParameter In Me.Parameters
            ' Values are passed as trimmed strings keyed by parameter name, and SetParameters
            ' converts them with CDbl.
            dict.Add(p.Name, dbrec.Valor(k).ToString.Trim)
            k += 1
        Next

        SetParameters(datFilePath, dict)


    End Sub

    Public ReadOnly Property Description() As String Implements Crisis2008.Seismicity.IInnerSeismicity.Description
        Get
            Return "Characteristic earthquake model"
        End Get
    End Property


    Function GetParametersForResFile() As String Implements Crisis2008.Seismicity.IInnerSeismicity.GetParametersForResFile
        Dim res As String = ""

        ' Each value is right-justified in 9 characters with three decimals, in the order EMT, T0,
        ' D, F, SMT, M0, MU, followed by two spaces.
        res = Text.Text.NumberRightJustified(Me.mvarEMt, "#0.000", 9)
        res += Text.Text.NumberRightJustified(Me.mvarT0, "#0.000", 9)
        res += Text.Text.NumberRightJustified(Me.mvarD, "#0.000", 9)
        res += Text.Text.NumberRightJustified(Me.mvarF, "#0.000", 9)
        res += Text.Text.NumberRightJustified(Me.mvarSMt, "#0.000", 9)
        res += Text.Text.NumberRightJustified(Me.mvarM0, "#0.000", 9)
        res += Text.Text.NumberRightJustified(Me.mvarMu, "#0.000", 9) + "  "
        Return res
    End Function

    Function GetMagnitudesAndProbabilities(ByVal NMagCal As Integer, ByVal LocationParameter As Object) As System.Collections.Generic.List(Of MagProbs) Implements Crisis2008.Seismicity.ISeismicity.GetMagnitudesAndProbabilities
        Dim MyList As List(Of MagProbs) = New List(Of MagProbs)

        Dim magprob As MagProbs

        Dim deltaMag As Double
        Dim Magmin As Double
        Dim Magmax As Double

        Magmin = MinimumMagnitude
        Magmax = MaximumMagnitude

        ' Splits [M0, MU] into NMagCal equal bins. If NMagCal is 0, deltaMag becomes infinite, the
        ' loop does not run and the list is empty.
        deltaMag = (Magmax - Magmin) / NMagCal

        ' Moves the start to the first bin centre. For M0=7, MU=8 and NMagCal=10, the centres run
        ' 7.05, 7.15, … 7.95.
        Magmin = Magmin + deltaMag / 2

        Dim i As Integer

        Dim prob As Double, mag As Double, MagI As Double, MagS As Double

        For i = 1 To NMagCal
            mag = Magmin + (i - 1) * deltaMag
            MagI = mag - deltaMag / 2
            MagS = mag + deltaMag / 2
            ' The exceedance rate at the lower edge minus that at the upper edge gives the rate of
            ' events inside the bin. For the first bin that is Lambda(7.0) − Lambda(7.1).
            prob = Lambda(MagI) - Lambda(MagS)
            magprob = New MagProbs
            magprob.Magnitude = mag
            magprob.Probabilities = New ProbabilityInfo(True, prob, Nothing)
            MyList.Add(magprob)
        Next
        Return MyList

    End Function

    Function GetMomentRate(ByVal Tf() As Double) As Double() Implements Crisis2008.Seismicity.IInnerSeismicity.GetMomentRate
        Dim k As Double
        Dim MR As Double
        Dim normalSMT As New WELTEZO.RandomFunctions.VariableAleatoria(WELTEZO.RandomFunctions.TipoDistribucion.Normal)

        normalSMT.Central = EMag
        normalSMT.Dispersion = mvarSMt
        k = 1 / mvarEMt / (normalSMT.ProbNoEx(mvarMu) - normalSMT.ProbNoEx(mvarM0))
        Dim central As Double = normalSMT.Central + SeismicityFactory.CteD * mvarSMt ^ 2
        Dim NormalMZ As New WELTEZO.RandomFunctions.VariableAleatoria(WELTEZO.RandomFunctions.TipoDistribucion.Normal)
        NormalMZ.Central = central
        NormalMZ.Dispersion = normalSMT.Dispersion

        ' Same closed form as the MomentRate property; the result does not depend on the time
        ' frames.
        MR = k * SeismicityFactory.CteC * Math.Exp((central ^ 2 - normalSMT.Central ^ 2) / 2 / normalSMT.Dispersion ^ 2) * (NormalMZ.ProbNoEx(mvarMu) - NormalMZ.ProbNoEx(mvarM0))


        ' The result has the same upper bound as Tf, and entries 1 to N each get the same rate.
        Dim N As Integer = UBound(Tf, 1)
        Dim MomRate(N) As Double, i As Integer
        For i = 1 To N
            MomRate(i) = MR
        Next


        GetMomentRate = MomRate
    End Function

    Function GetParametersForDatFile() As String Implements Crisis2008.Seismicity.IInnerSeismicity.GetParametersForDatFile
        Dim StrParameters As String
        Dim ic As CultureInfo = CultureInfo.InvariantCulture
        ' Invariant culture keeps "." as the decimal mark, so the commas only separate values. The
        ' order matches the indexes read back in LoadFromDatFile.
        StrParameters = mvarEMt.ToString(ic) & "," & mvarT0.ToString(ic) & "," & mvarD.ToString(ic) & "," & mvarF.ToString(ic) & "," _
         & mvarSMt.ToString(ic) & "," & mvarM0.ToString(ic) & "," & mvarMu.ToString(ic)
        Return StrParameters
    End Function

    Sub LoadFromDatFile(ByVal sr As System.IO.StreamReader, ByVal DatFilePath As String) Implements Crisis2008.Seismicity.IInnerSeismicity.LoadFromDatFile
        Dim separators(1) As Char
        separators(0) = " "c
        separators(1) = ","c

        ' Splits on spaces and commas and drops empty entries, so comma-separated and
        ' space-separated lines both parse.
        Dim values() As String = sr.ReadLine.Split(separators, StringSplitOptions.RemoveEmptyEntries)
        ' The file always has "." decimals (GetParametersForDatFile); as in Descifra they are turned into the culture's.
        If Crisis2008.Text.Text.OurDecimalSeparator() = "," Then values = Array.ConvertAll(values, Function(v) v.Replace(".", ","))
        Dim dict As New Hashtable

        ' A line with fewer than seven values fails here, outside the Try, so that error is not
        ' rewrapped.
        dict.Add("EMT", values(0))
        dict.Add("T0", values(1))
        dict.Add("D", values(2))
        dict.Add("F", values(3))
        dict.Add("SMT", values(4))
        dict.Add("M0", values(5))
        dict.Add("MU", values(6))

        Dim err As String

        Try
            ' Any failure while setting the values is rethrown as InvalidCastException, carrying
            ' the original message after a fixed prefix.
            Call SetParameters(DatFilePath, dict)
        Catch ex As Exception
            err = "Error reading from dat file: " + vbCrLf + ex.Message
            Throw New InvalidCastException(err)
        End Try

    End Sub


    ''' <summary>
    ''' Together with MinimumMagnitude, this sets the range GetMagnitudesAndProbabilities divides
    ''' into bins.
    ''' </summary>
    Public ReadOnly Property MaximumMagnitude() As Double Implements Crisis2008.Seismicity.IInnerSeismicity.MaximumMagnitude
        Get
            MaximumMagnitude = mvarMu
        End Get
    End Property

    Public ReadOnly Property MinimumMagnitude() As Double Implements Crisis2008.Seismicity.IInnerSeismicity.MinimumMagnitude
        Get
            MinimumMagnitude = mvarM0
        End Get
    End Property

    Function Validate(ByVal TimeFrames() As Double) As System.Collections.ArrayList Implements Crisis2008.Seismicity.IInnerSeismicity.Validate
        ' Collects messages instead of throwing; an empty list means every check passed.
        Dim values As New ArrayList
        Dim EMaxMag, EMaxMagbis As Double

        If mvarEMt <= 0 Then values.Add("The median value of the time between characteristic earthquakes, can´t be less or equal to zero")
        If mvarT0 <= 0 Then values.Add("The time elapsed since the last ocurrence of a characteristic earthquake, can´t be less or equal to zero")
        If mvarSMt <= 0 Then values.Add("Standard deviation of the magnitude of a characteristic earthquake can´t be less or equal to zero")
        If mvarM0 >= mvarMu Then values.Add("Minimum possible magnitude of a CE can´t be grater or equal than maximum magnitude")

        If mvarT0 <> 0 Then
            ' Same expected-magnitude formula as EMag.
            EMaxMagbis = mvarD + mvarF * Math.Log(mvarT0)
        Else
            EMaxMagbis = mvarD
        End If
        ' The expected magnitude is raised to M0 before it is compared with MU. With D=7, F=0.5
        ' and T0=30, 8.70 > MU=8 gives a message. With D=6.5 and F=0 it becomes 7, so no message.
        If EMaxMagbis > mvarM0 Then EMaxMag = EMaxMagbis Else EMaxMag = mvarM0
        If EMaxMag > mvarMu Then values.Add("Expected magnitude of a CE can´t be grater than maximum magnitude")

        Validate = values

    End Function

    ''' <summary>
    ''' A shorter label than Description, which returns "Characteristic earthquake model".
    ''' </summary>
    Public ReadOnly Property ShortName() As String Implements Crisis2008.Seismicity.IInnerSeismicity.ShortName
        Get
            Return "Characteristic Earthquake"
        End Get
    End Property
End Class
