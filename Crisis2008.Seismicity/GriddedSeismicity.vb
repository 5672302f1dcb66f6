' Provides seismicity defined cell by cell by three grids: L0, Beta (EB) and Mu. A single
' threshold magnitude M0 applies to every cell. Magnitudes follow an exponential law truncated
' between M0 and the local Mu, and DLambda and DLambdaBis give the rate for a magnitude interval
' under that law. Validate reads the three grid files into the grid fields and checks that their
' bounding boxes match. Probabilities, moment rate, the image and MaximumMagnitude all depend on
' Validate having run. The dat, res and shape members write and read the same four parameters.
Imports Crisis2008.Enumeraciones
Imports Crisis2008.Text
Imports Crisis2008.Parametros.Parameters
Imports System.Drawing

Imports Crisis.Graph2
Imports Crisis.Geometry
Imports WELTEZO.FileTypes

<Serializable()> _
Public Class GriddedSeismicity
    Inherits BaseSeismicity
    Implements ISeismicity

    ''' <summary>
    ''' Filled by Validate. The L0 grid also supplies the header used for cell area and image
    ''' extent.
    ''' </summary>
    Friend mvarMallaL0 As New ModGRN(WELTEZO.FileTypes.Enumeraciones.TipoVariable.L0dimensionless)
    Friend mvarMallaEB As New ModGRN(WELTEZO.FileTypes.Enumeraciones.TipoVariable.L0dimensionless)
    Friend mvarMallaMU As New ModGRN(WELTEZO.FileTypes.Enumeraciones.TipoVariable.L0dimensionless)

    Public Sub New()
        Dim ListExt As New ArrayList()
        ListExt.Add("*.grd")
        Dim mivarPar1 As New ParFile("L0Path", "Empty", "Lambda0 grid file name", ListExt, True)
        Dim mivarPar2 As New ParFile("EBPath", "Empty", "Beta grid file name", ListExt, True)
        Dim mivarPar3 As New ParFile("MUPath", "Empty", "Mu grid file name", ListExt, True)

        mvarParameters.Add(mivarPar1.Name, mivarPar1)
        mvarParameters.Add(mivarPar2.Name, mivarPar2)
        mvarParameters.Add(mivarPar3.Name, mivarPar3)

        Dim mivarPar4 As Parametros.Parameters.ParPrimitive
        ' The threshold magnitude defaults to 4.5 and must lie between -20 and 20. It is the lower
        ' magnitude limit in every cell.
        mivarPar4 = New Parametros.Parameters.ParPrimitive("M0", Parametros.Interfases.TipoParametro.TDouble, 4.5, -20, 20, "Threshold magnitude (M0)")
        mvarParameters.Add(mivarPar4.Name, mivarPar4)
    End Sub
    Public ReadOnly Property GridL0() As String
        Get
            Return DirectCast(Parameter("L0Path").Value.ToString, String)
        End Get
    End Property
    Public ReadOnly Property GridEB() As String
        Get
            Return DirectCast(Parameter("EBPath").Value.ToString, String)
        End Get
    End Property
    Public ReadOnly Property GridMU() As String
        Get
            Return DirectCast(Parameter("MUPath").Value.ToString, String)
        End Get
    End Property
    Public ReadOnly Property GrHeader() As GridHeader
        Get
            Return Me.mvarMallaL0.MyGridHeader
        End Get
    End Property
    Private ReadOnly Property M0() As Double
        Get
            Return CDbl(Parameter("M0").Value)
        End Get
    End Property
    ''' <summary>
    ''' Returns L0*(exp(-EB*M1)-exp(-EB*M2))/(exp(-EB*M0)-exp(-EB*MU)) at node (Ix, Jy), so the
    ''' interval [M0, MU] returns exactly L0. Example: L0 2, EB 1, M0 4, MU 6, interval [4, 5] gives
    ''' 2*(0.01832-0.00674)/(0.01832-0.00248) = about 1.46. A node whose L0 or EB is not positive,
    ''' or whose MU is not above M0, gives 0.
    ''' </summary>
    Public Function DLambda(ByVal M1 As Double, ByVal M2 As Double, ByVal Ix As Integer, ByVal Jy As Integer) As Double
        Dim L0 As Double = CDbl(mvarMallaL0.GetZ(Ix, Jy))
        Dim EB As Double = CDbl(mvarMallaEB.GetZ(Ix, Jy))
        Dim MU As Double = CDbl(mvarMallaMU.GetZ(Ix, Jy))
        If L0 > 0.0 And EB > 0.0 And MU > M0 Then
            Dim C, CM1, CM2, CM0 As Double
            C = Math.Exp(-EB * MU)
            CM0 = Math.Exp(-EB * M0)
            CM1 = Math.Exp(-EB * M1)
            CM2 = Math.Exp(-EB * M2)
            DLambda = L0 * (CM1 - CM2) / (CM0 - C)
        Else
            Return 0.0
        End If
    End Function
    ''' <summary>
    ''' Uses the same formula as DLambda, but the caller supplies L0, Beta and Mu, for example
    ''' values interpolated at a point instead of read at a node.
    ''' </summary>
    Public Function DLambdaBis(ByVal M1 As Double, ByVal M2 As Double, ByVal L0 As Double, ByVal Beta As Double, ByVal Mu As Double) As Double
        If L0 > 0.0 And Beta > 0.0 And Mu > M0 Then
            Dim CMU, CM1, CM2, CM0 As Double
            CMU = Math.Exp(-Beta * Mu)
            CM0 = Math.Exp(-Beta * M0)
            CM1 = Math.Exp(-Beta * M1)
            CM2 = Math.Exp(-Beta * M2)
            Return L0 * (CM1 - CM2) / (CM0 - CMU)
        Else
            Return 0.0
        End If
    End Function
    ''' <summary>
    ''' Draws only the L0 grid, zoomed to fit the requested bitmap size.
    ''' </summary>
    Public Function GetImage(ByVal width As Integer, ByVal height As Integer) As Bitmap Implements ISeismicity.GetImage
        Dim mivarGraficaer As GraficaWELTEZO = New GraficaWELTEZO(Me.mvarMallaL0.MyGridHeader.ToBoundingBox.AjustaZoom(width, height), width, height, Color.White, New Font(FontFamily.GenericSansSerif, 8))
        mivarGraficaer.DibujaGRN(Me.mvarMallaL0, ColorStructure.DefaultStructure(255), 0)
        Return mivarGraficaer.BM
    End Function
    ''' <summary>
    ''' Field order follows Parameters: M0, L0Path, EBPath, MUPath, from kini upward.
    ''' </summary>
    Public Sub LoadParametersFromShape(ByVal kini As Integer, _
                                       ByVal dbrec As WELTEZO.FileTypes.DBFRecord, _
                                       ByVal datFilePath As String) _
    Implements ISeismicity.LoadParametersFromShape
        Dim hsh As New Hashtable()
        Dim k As Integer = kini
        For Each item As Parametros.Interfases.IParameter In Me.Parameters
            hsh.Add(item.Name, dbrec.Valor(k).ToString.Trim)
            k = k + 1
        Next
        Me.SetParameters(datFilePath, hsh)
    End Sub

    Public ReadOnly Property Description() As String Implements ISeismicity.Description
        Get
            Return "Gridded seismicity" 'Los archivos de grillas no se usan porque nos interesan los puntos en particular
        End Get
    End Property
    Public Function GetParametersForResFile() As String Implements ISeismicity.GetParametersForResFile
        Return Crisis2008.Text.Text.NumberRightJustified(Me.M0, "#0.000", 8) & "  " & Me.GridL0 & "  " & Me.GridEB & "  " & Me.GridMU
    End Function
    ''' <summary>
    ''' Interpolates L0, Beta and Mu at the point and splits [M0, Mu] into NMagCal equal bins. Each
    ''' bin centre gets the DLambdaBis rate divided by the L0 grid's cell area Dx*Dy. Example: M0
    ''' 4.5, Mu 7.5, NMagCal 3 give width 1, centres 5, 6, 7 and bins [4.5,5.5], [5.5,6.5],
    ''' [6.5,7.5]. The bins tile [M0, Mu], so their rates sum to L0/CellArea. With NMagCal 0 the
    ''' loop does not run and the list is empty.
    ''' </summary>
    Public Function GetMagnitudesAndProbabilities(ByVal NMagCal As Integer, ByVal LocationParameter As Object) As List(Of MagProbs) Implements ISeismicity.GetMagnitudesAndProbabilities
        'LocationParameter debe ser un punto del tipo Crisis.Geometry.PointType... 
        'Estima las probabilidades (Asumiendo una distribución de Poisson para la tasa lambda bidimensional,
        'correspondiente al intervalo de magnitudes [MjMinEst,MjMaxEst]...
        Dim Prob As List(Of MagProbs) = New List(Of MagProbs)
        Dim MjIni As Double
        Dim IntervalDeltaM, CellArea, Lambda As Double
        Dim Mj As Double
        '***** Define areas
        CellArea = Me.GrHeader.Dx * Me.GrHeader.Dy
        With Me
            Dim MjMinEst, MjMaxEst As Double
            ' LocationParameter must be a PointType, or DirectCast throws.
            Dim pt As PointType = DirectCast(LocationParameter, PointType)
            MjMinEst = Me.M0
            ' The interpolated Mu is the upper bound. If it is not above M0, DLambdaBis returns 0
            ' for every bin.
            MjMaxEst = CDbl(Me.mvarMallaMU.GetZValue(pt, TipoInterpolacion.Deltas))
            Dim L0 As Double = CDbl(Me.mvarMallaL0.GetZValue(pt, TipoInterpolacion.Deltas))
            Dim EB As Double = CDbl(Me.mvarMallaEB.GetZValue(pt, TipoInterpolacion.Deltas))

            IntervalDeltaM = (MjMaxEst - MjMinEst) / NMagCal
            MjIni = MjMinEst + IntervalDeltaM / 2.0
            For j As Integer = 1 To NMagCal
                Mj = MjIni + (j - 1) * IntervalDeltaM
                Dim MjMinLocal As Double = Mj - IntervalDeltaM / 2.0
                Dim MjMaxLocal As Double = Mj + IntervalDeltaM / 2.0
                Lambda = Me.DLambdaBis(MjMinLocal, MjMaxLocal, L0, EB, MjMaxEst) / CellArea
                Dim MP As New MagProbs()
                MP.Magnitude = Mj
                MP.Probabilities = New ProbabilityInfo(True, Lambda, Nothing)
                Prob.Add(MP)
            Next
        End With
        Return Prob
    End Function
    ''' <summary>
    ''' Sums the moment rate of every node of the L0 grid. Node density is N0*exp(-EB*m), with N0
    ''' including CteC and scaled so the count between M0 and MU is L0. The moment of a magnitude m
    ''' is exp(CteD*m), and the closed-form integral over [M0, MU] is
    ''' N0/(EB-CteD)*(exp((CteD-EB)*M0)-exp((CteD-EB)*MU)). Nodes with L0 or EB not positive, or MU
    ''' not above M0, are left out.
    ''' </summary>
    Public Function GetMomentRate(ByVal Tf() As Double) As Double() Implements ISeismicity.GetMomentRate
        Dim M0Rate As Double = 0.0
        For i As Integer = 1 To Me.mvarMallaL0.Nx
            For j As Integer = 1 To Me.mvarMallaL0.Ny
                Dim L0 As Double = CDbl(Me.mvarMallaL0.GetZ(i, j))
                Dim EB As Double = CDbl(Me.mvarMallaEB.GetZ(i, j))
                Dim MU As Double = CDbl(Me.mvarMallaMU.GetZ(i, j))
                If EB > 0.0 And L0 > 0.0 And MU > M0 Then
                    Dim N0 As Double
                    N0 = SeismicityFactory.CteC * L0 * EB / (Math.Exp(-EB * M0) - Math.Exp(-EB * MU))
                    Dim M0Local As Double = 0.0
                    ' When EB equals CteD the exponents cancel and the integrand is constant. The
                    ' general form would divide by zero, so the integral is N0 times the magnitude
                    ' span.
                    If EB <> SeismicityFactory.CteD Then
                        M0Local = N0 / (EB - SeismicityFactory.CteD) * (Math.Exp((-EB + SeismicityFactory.CteD) * M0) - Math.Exp((-EB + SeismicityFactory.CteD) * MU))
                    Else
                        M0Local = N0 * (MU - M0)
                    End If
                    M0Rate = M0Rate + M0Local
                End If
            Next
        Next

        ' The grid total is copied to indices 1..UBound(Tf) and does not vary with the time frame.
        Dim n As Integer = UBound(Tf)
        Dim RetVal(n) As Double
        For i As Integer = 1 To n
            RetVal(i) = M0Rate
        Next
        Return RetVal
    End Function
    ''' <summary>
    ''' Writes the four-field comma form that LoadFromDatFile reads back. Invariant culture keeps a
    ''' period as M0's decimal separator.
    ''' </summary>
    Public Function GetParametersForDatFile() As String Implements ISeismicity.GetParametersForDatFile
        Return GridL0 & ", " & GridEB & ", " & GridMU & ", " & M0.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
    ''' <summary>
    ''' Accepts two comma-separated forms. "folder, M0" takes L0.grd, EB.grd and MU.grd from that
    ''' folder. "L0, EB, MU, M0" gives each grid path explicitly. M0 is parsed with invariant
    ''' culture.
    ''' </summary>
    Public Sub LoadFromDatFile(ByVal sr As System.IO.StreamReader, ByVal DatFilePath As String) Implements ISeismicity.LoadFromDatFile
        Dim sep(0) As Char
        sep(0) = CChar(",")
        Dim linesep() As String = sr.ReadLine.Split(sep, StringSplitOptions.RemoveEmptyEntries)
        Dim xM0 As Double = 0.0
        Dim L0Path As String = ""
        Dim EBPath As String = ""
        Dim MUPath As String = ""
        If linesep.Length = 2 Then
            xM0 = Double.Parse(linesep(1), System.Globalization.CultureInfo.InvariantCulture)
            ' Each double quote becomes a space before trimming, so a quoted path loses its outer
            ' quotes.
            Dim line As String = linesep(0).Replace(ControlChars.Quote, " ").Trim
            L0Path = line & "\L0.grd"
            EBPath = line & "\EB.grd"
            MUPath = line & "\MU.grd"
        Else
            L0Path = linesep(0).Replace(ControlChars.Quote, " ").Trim
            EBPath = linesep(1).Replace(ControlChars.Quote, " ").Trim
            MUPath = linesep(2).Replace(ControlChars.Quote, " ").Trim
            xM0 = Double.Parse(linesep(3), System.Globalization.CultureInfo.InvariantCulture)
        End If
        Dim hsh As New Hashtable()
        hsh.Add("L0Path", L0Path)
        hsh.Add("EBPath", EBPath)
        hsh.Add("MUPath", MUPath)
        hsh.Add("M0", xM0)
        Try
            Me.SetParameters(DatFilePath, hsh)

        Catch ex As Exception
            Dim msg As String = "Error reading from dat file: " & vbCrLf & ex.Message
            Throw New InvalidCastException(msg)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the Zhi value from the MU grid's header, not a per-point Mu.
    ''' </summary>
    Public ReadOnly Property MaximumMagnitude() As Double Implements ISeismicity.MaximumMagnitude
        Get
            Return Me.mvarMallaMU.MyGridHeader.Zhi
        End Get
    End Property
    Public ReadOnly Property MinimumMagnitude() As Double Implements ISeismicity.MinimumMagnitude
        Get
            Return Me.M0
        End Get
    End Property
    ''' <summary>
    ''' Reads all three grids and returns at once if any read reports an error text. Otherwise it
    ''' compares the EB and MU bounding boxes against L0 and collects both mismatch messages, not
    ''' just the first.
    ''' </summary>
    Public Function Validate(ByVal TimeFrames() As Double) As System.Collections.ArrayList Implements ISeismicity.Validate
        Dim ListaErrores As New ArrayList()
        Dim L0Path As String = GridL0
        Dim EBPath As String = GridEB
        Dim MUPath As String = GridMU

        Dim s1 As String = Me.mvarMallaL0.ReadGRNFromFile(L0Path, VersionesGRNSoportadas.GrillasL0YSC)
        Dim s2 As String = Me.mvarMallaEB.ReadGRNFromFile(EBPath, VersionesGRNSoportadas.GrillasL0YSC)
        Dim s3 As String = Me.mvarMallaMU.ReadGRNFromFile(MUPath, VersionesGRNSoportadas.GrillasL0YSC)
        If s1 <> "" Then ListaErrores.Add("Error reading L0 grid: " & s1)
        If s2 <> "" Then ListaErrores.Add("Error reading EB grid: " & s2)
        If s3 <> "" Then ListaErrores.Add("Error reading MU grid: " & s3)
        If ListaErrores.Count > 0 Then Return ListaErrores
        If Me.mvarMallaL0.MyGridHeader.ToBoundingBox <> Me.mvarMallaEB.MyGridHeader.ToBoundingBox Then
            ListaErrores.Add("Bounding boxes of L0 and EB grids are incoherent")
        End If
        If Me.mvarMallaL0.MyGridHeader.ToBoundingBox <> Me.mvarMallaMU.MyGridHeader.ToBoundingBox Then
            ListaErrores.Add("Bounding boxes of L0 and MU grids are incoherent")
        End If
        Return ListaErrores
    End Function

    Public ReadOnly Property ShortName() As String Implements ISeismicity.ShortName
        Get
            Return "Gridded Seismicity"
        End Get
    End Property

    ''' <summary>
    ''' This order fixes the DBF field order used by WriteToShape and LoadParametersFromShape.
    ''' </summary>
    Public Function Parameters() As System.Collections.Generic.IList(Of Parametros.Interfases.IParameter) Implements ISeismicity.Parameters
        Dim lst As New List(Of Parametros.Interfases.IParameter)
        lst.Add(Parameter("M0"))
        lst.Add(Parameter("L0Path"))
        lst.Add(Parameter("EBPath"))
        lst.Add(Parameter("MUPath"))
        Return lst
    End Function
    Public Sub WriteToShape(ByVal InitialField As Integer, ByRef DBRec As WELTEZO.FileTypes.DBFRecord) Implements ISeismicity.WriteToShape
        Dim k As Integer = InitialField
        For Each item As Parametros.Interfases.IParameter In Me.Parameters
            DBRec.Valor(k) = item.Value.ToString
            k = k + 1
        Next
    End Sub
End Class
