' Loads a ground-motion model given as tables of intensity against magnitude and distance for a
' set of periods, and evaluates it for a site and a hypocenter. LeeTablaAtenuacion parses the text
' file named by the "Attenuation Table" parameter. It fills per-period grids of natural-log
' intensities, dispersions, depth coefficients and truncation values, all held in shared fields.
' WriteTablaBinaria and ReadTablaBinaria move the same state through a binary stream in one fixed
' field order. getAcceleration brackets the requested period, has SacaAceleracion interpolate over
' magnitude and log distance at each bracketing period, interpolates between the two, scales the
' result and truncates it. The grids must be loaded by one of the two readers before any
' evaluation.
Option Strict On
Option Explicit On 
Imports Crisis.Geometry
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.Seismicity
Imports Crisis2008.NewAttenuation.Parameters
Imports Crisis2008.Text
Imports WELTEZO.RandomFunctions
Imports System.IO
Imports Crisis2008.NewAttenuation.DimensionClasses

Namespace AttenuationClasses
''' <summary>
''' Attenuation using tables. Input intensity is SA(g)
''' </summary>
<Serializable> _
Public Class AttenuationTable
    Inherits BaseAttenuation
    Implements AttenuationInterfaces.IAttenuationModel

    ''' <summary>
    ''' Marked serializable because the serializable class holds arrays of this structure, and
    ''' binary serialization needs every field type to be serializable too.
    ''' </summary>
    <Serializable> _
    Private Structure Tabla2d
        Public Value(,) As Double
    End Structure

    ''' <summary>
    ''' Distance measure handed to Hypocenter.GetDistance; set from the optional fourth value of the
    ''' distance line, or from the binary stream.
    ''' </summary>
    Private mvarTipoDis As TipoDistancia = TipoDistancia.Epicentral
    ''' <summary>
    ''' Magnitude grid: row j (1-based) sits at mvarMagMin + (j - 1) * mvarDMag.
    ''' </summary>
    Private mvarMagMin, mvarDMag As Double
    Private mvarNMag As Integer
    ''' <summary>
    ''' Distance grid in natural logarithms: column m sits at ln r = mvarRMin + (m - 1) * mvarDr, so
    ''' the columns are evenly spaced in log distance.
    ''' </summary>
    Private mvarRMin, mvarDr As Double
    Private mvarNr As Integer
    ''' <summary>
    ''' One entry per period, 1-based with entry 0 unused. mvarAcel(k).Value(j, m) holds ln of the
    ''' tabulated intensity. For mvarSla(k), Value(0, 0) &gt; 0 is a constant dispersion; otherwise
    ''' Value(j, 0) holds one dispersion per magnitude row.
    ''' </summary>
    Private mvarAcel(), mvarSla() As Tabla2d
    ''' <summary>
    ''' Per-period coefficient multiplied by the absolute depth and added to the log intensity.
    ''' </summary>
    Private mvarCoefH() As Double
    ''' <summary>
    ''' Per-period truncation values, interpolated in period and passed to Trunca; they default to 0
    ''' when a period line gives none.
    ''' </summary>
    Private mvarWAmax() As Double
    Private mvarResDis As TipoDistribucion = TipoDistribucion.lognormal
    Private mvarDescription As String = "Not available"
    Private mvarUnits As String = "Not available"
    Private mvarDimension As DimensionClasses.Dimensione = New DimensionClasses.Acceleration
  

    ''' <summary>
    ''' Creates a new instance of AttenuationTable
    ''' </summary>
    ''' <remarks>Initializes also all the parameters. </remarks>
    Public Sub New()
        ' The table file is the only user input, kept as a file parameter that accepts .atn and
        ' .asc files.
        mvarUserName = ""
        Dim param As ParFile
        Dim fil As New ArrayList
        fil.Add("*.atn")
        fil.Add("*.asc")
        param = New ParFile("Attenuation Table", "Empty", "Attenuation Table", fil)
        mvarParameters.Add(param.Name, param)
        ' The sigma truncation parameter inherited from the base class is dropped, so this model
        ' exposes only the table file and the inherited parameters.
        mvarParameters.Remove(SigmaTruncationName)
       
    End Sub
    ''' <summary>
    ''' Validates the object
    ''' </summary>
    Public Overrides Function Validate() As System.Collections.ArrayList
        Dim al, alretorno As ArrayList
        alretorno = MyBase.Validate
        ' Validation also loads the table, so a successful Validate leaves the grids ready for
        ' getAcceleration; read problems are returned as messages rather than thrown.
        al = LeeTablaAtenuacion()
        For i As Integer = 0 To al.Count - 1
            alretorno.Add(al(i).ToString)
        Next
        Return alretorno
    End Function

    ''' <summary>
    ''' Gets the tectonic region where the attenuation model applies
    ''' </summary>
    Public ReadOnly Property TectonicRegion() As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements AttenuationInterfaces.IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.CRISIS_Models
        End Get
    End Property
    Public ReadOnly Property ShortName() As String Implements AttenuationInterfaces.IAttenuationModel.ShortName
        Get
            Return "Attenuation Table"
        End Get
    End Property
    ''' <summary>
    ''' Gets the type of distanc used as input for the attenuation model
    ''' </summary>
    Public ReadOnly Property DistanceType() As TipoDistancia Implements AttenuationInterfaces.IAttenuationModel.DistanceType
        Get
            Return mvarTipoDis
        End Get
    End Property
    ''' <summary>
    ''' Gets the acceleration response for the attenuation model
    ''' </summary>
    ''' <param name="Period">Period</param>
    ''' <param name="Site">Point where we want to calculate the response</param>
    ''' <param name="SiteInDegrees">Point where we want to calculate the response in degrees. It is not used.</param>
    ''' <returns>The acceleration response for the attenuation model</returns>
    ''' <remarks>The response is in g's, not in cms/sq sec.</remarks>
    Public Function getAcceleration(ByVal Period As Double, ByVal Site As PointType, ByVal SiteInDegrees As PointType, ByVal hypocenter As Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria Implements AttenuationInterfaces.IAttenuationModel.getAcceleration

        Dim IT1, IT2 As Integer
        Dim T1, T2 As Double
        Dim Saz1 As WELTEZO.RandomFunctions.VariableAleatoria = Nothing
        Dim Saz2 As WELTEZO.RandomFunctions.VariableAleatoria = Nothing
        Dim Sa As WELTEZO.RandomFunctions.VariableAleatoria
        Dim WAm As Double

        Sa = New VariableAleatoria
        ' The base class picks the two bracketing periods T1 and T2 and their indices into the
        ' per-period arrays.
        SacaPeriodosInterpolacion(Period, T1, T2, IT1, IT2)

        Saz1 = SacaAceleracion(IT1, Site, hypocenter)
        Saz2 = SacaAceleracion(IT2, Site, hypocenter)
        ' Each bracketing period gives a full random variable, and the two are then combined at
        ' the requested period.
        Sa = InterExtraPolate(Period, Saz1, T1, Saz2, T2)
        ' Divides only the central value, so the table's intensities are converted by the
        ' user-supplied "Units coefficient" while the dispersion is left as it is.
        Sa.Central /= CDbl(Parameter("Units coefficient").Value)
        ' Equal bracketing periods would make the interpolation divide by zero, so the first
        ' period's value is used directly.
        If T1 = T2 Then
            WAm = mvarWAmax(IT1)
        Else
            ' Linear in period, e.g. T1 = 0.1 with 3 and T2 = 0.2 with 5 give 4 at Period = 0.15;
            ' outside the bracket the same line extrapolates.
            WAm = mvarWAmax(IT1) + (Period - T1) * (mvarWAmax(IT2) - mvarWAmax(IT1)) / (T2 - T1)
        End If
        Return Trunca(Sa, WAm)
    End Function
    ''' <summary>
    ''' Gets the minimum distance of the  applicability of the attenuation model
    ''' </summary>
    Public ReadOnly Property MinimumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
        Get
            ' mvarRMin is stored as a natural log, so it is exponentiated back to a distance.
            Return Math.Exp(mvarRMin)
        End Get
    End Property
    ''' <summary>
    ''' Gets the maxmum distance of the  applicability of the attenuation model
    ''' </summary>
    Public ReadOnly Property MaximumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
        Get
            ' The last distance column, e.g. ln 1 = 0 with Dr = 2.3026 and Nr = 4 gives e^6.9078 =
            ' 1000.
            Return Math.Exp(mvarRMin + (mvarNr - 1) * mvarDr)
        End Get
    End Property
    ''' <summary>
    ''' Gets the maxmum magnitude of the  applicability of the attenuation model
    ''' </summary>
    Public ReadOnly Property MaximumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
        Get
            ' The last magnitude row of the grid, e.g. 5 + (9 - 1) * 0.5 = 9.
            Return mvarMagMin + (mvarNMag - 1) * mvarDMag
        End Get
    End Property

    ''' <summary>
    ''' Gets the minimum magnitude of the  applicability of the attenuation model
    ''' </summary>
    Public ReadOnly Property MinimumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
        Get
            Return mvarMagMin
        End Get
    End Property
    Public ReadOnly Property OriginalUnits() As String Implements AttenuationInterfaces.IAttenuationModel.OriginalUnits
        Get
            Return mvarUnits
        End Get
    End Property
   

    Public ReadOnly Property BriefDescription() As String Implements AttenuationInterfaces.IAttenuationModel.BriefDescription
        Get
            Return mvarDescription
        End Get
    End Property
    Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements AttenuationInterfaces.IAttenuationModel.ResidualDistribution
        Get
            Return mvarResDis
        End Get
    End Property
    ''' <summary>
    ''' Gets the physical dimension of the model
    ''' </summary>
    Public ReadOnly Property PhysicalDimension() As DimensionClasses.Dimensione Implements AttenuationInterfaces.IAttenuationModel.PhysicalDimension
        Get
            Return mvarDimension
        End Get
    End Property
    ''' <summary>
    ''' Grives the correction coeffs to WAMax values in order to get the truncation
    ''' </summary>
    Public ReadOnly Property TruncationCoefficients() As String Implements AttenuationInterfaces.IAttenuationModel.TruncationCoefficients
        Get
            Dim str As String = ""

            ' Builds values separated by slashes, with a trailing slash, for the 1-based periods;
            ' e.g. 3 and 5 give "3/5/".
            For i As Integer = 1 To Me.NumPeriods
                str &= CStr(mvarWAmax(i)) & "/"
            Next
            Return str
        End Get
    End Property

    ''' <summary>
    ''' Reads the arguments os the attenuation model
    ''' </summary>
    Public Function LeeTablaAtenuacion() As ArrayList
        Dim retorno As New ArrayList
        Dim nf As Integer

        Dim NomTab As String = CStr(Parameter("Attenuation Table").Value)

        ' The file number is taken before any checks, so each early return and the Catch close it
        ' with FileClose.
        nf = FreeFile()
        Try

            Dim resq As String
            Dim MagMax As Double
            Dim contador2, k As Integer
            Dim RMax As Double

            Dim linea As String
            Dim parametros() As String

            ReDim parametros(0)
            If NomTab = "" Then
                retorno.Add("Blank file for attenuation model")
                FileClose(nf)
                Return retorno
            End If
            If Not My.Computer.FileSystem.FileExists(NomTab) Then
                retorno.Add("File " & NomTab & " does not exist")
                FileClose(nf)
                Return retorno
            End If
            FileOpen(nf, NomTab, OpenMode.Input)
            Do
                linea = LineInput(nf)
                If linea.Trim <> "" Then
                    ' Only text between the second and third colons is kept as the value, and a
                    ' line whose first field is not exactly "#" ends the header.
                    Dim lin() As String = linea.Split(CChar(":"))
                    If lin(0).Trim() = "#" Then
                        Select Case UCase(lin(1).Trim)
                            Case "DESCRIPTION"
                                mvarDescription = lin(2).Trim
                            Case "UNITS"
                                mvarUnits = lin(2).Trim
                            Case "DISTRIBUTION"
                                ' The value is read as an integer and cast to the distribution
                                ' enumeration.
                                mvarResDis = CType(CInt(lin(2).Trim), TipoDistribucion)
                            Case "DIMENSION"
                                Dim DD As Dimensione = DimensionClasses.DimensionClassFactory.getDimension(CStr(lin(2).Trim))
                                ' An unknown dimension name is reported, and the earlier
                                ' dimension, acceleration by default, is kept.
                                If DD Is Nothing Then
                                    retorno.Add(lin(2).Trim & " is not a valid dimension for the intensities of GM models")
                                Else
                                    Me.mvarDimension = DD
                                End If
                        End Select
                        
                    Else
                        Exit Do
                    End If
                End If
            Loop
          
            ' The line that ended the header loop is the magnitude line: minimum, maximum and
            ' count in fields 1 to 3.
            contador2 = Crisis2008.Text.Text.Descifra(linea, parametros)
            mvarMagMin = Val(parametros(1))
            MagMax = Val(parametros(2))
            mvarNMag = CInt(parametros(3))
            ' Spacing between rows, e.g. 4.5 to 8.5 with 9 magnitudes gives 0.5. It is computed
            ' before the count is checked, so a count below 2 is only reported as a message.
            mvarDMag = (MagMax - mvarMagMin) / (mvarNMag - 1)
            If mvarNMag < 2 Then
                retorno.Add("Wrong number of magnitudes in attenuation model " & NomTab & ". Number of magnitudes must be equal or greater than 2")
            End If

            resq = LineInput(nf)
            ' Distance line: minimum, maximum, count and an optional distance-type code.
            contador2 = Crisis2008.Text.Text.Descifra(resq, parametros)

            mvarRMin = Val(parametros(1))
            RMax = Val(parametros(2))
            mvarNr = CInt(parametros(3))
            ' Codes 0 and 1 select epicentral, 2 and 3 focal, and 4 JyB. Any other code leaves the
            ' current type, and without exactly four fields epicentral is used.
            If contador2 = 4 Then
                Select Case CInt(parametros(4))
                    Case 0, 1
                        mvarTipoDis = TipoDistancia.Epicentral

                    Case 2
                        mvarTipoDis = TipoDistancia.Focal
                    Case 3
                        mvarTipoDis = TipoDistancia.Focal
                    Case 4
                        mvarTipoDis = TipoDistancia.JyB
                End Select
            Else
                mvarTipoDis = TipoDistancia.Epicentral
            End If
            'logarimos de las distancias
            mvarRMin = Math.Log(mvarRMin)
            RMax = Math.Log(RMax)

            ' Log spacing, e.g. 1 to 1000 km with 4 distances gives Dr = 6.9078 / 3 = 2.3026, so
            ' the columns are 1, 10, 100 and 1000 km.
            mvarDr = (RMax - mvarRMin) / (mvarNr - 1)

            If mvarNr < 2 Then
                retorno.Add("Wrong number of distances in attenuation model " & NomTab & ". Number of distances must be greater or equal than 2")
            End If

            ' Entry 0 is a placeholder, and each period found extends the arrays by one with ReDim
            ' Preserve.
            ReDim mvarAcel(0)

            k = 0
            Do
                ' Blank lines before a period line are skipped, and only blank text left at the
                ' end of the file ends the read.
                resq = LineInput(nf)
                Do While resq.Trim = "" AndAlso Not EOF(nf)
                    resq = LineInput(nf)
                Loop
                If resq.Trim = "" Then Exit Do
                k = k + 1
                ReDim Preserve mvarAcel(k)
                ' Grids are sized from 0 but filled from index 1, so row and column 0 stay unused,
                ' except Sla(k).Value(0, 0).
                ReDim mvarAcel(k).Value(mvarNMag, mvarNr)
                ReDim Preserve mvarSla(k)
                ReDim mvarSla(k).Value(mvarNMag, 0)
                ReDim Preserve mvarPeriodo(k)
                ReDim Preserve mvarCoefH(k)
                ReDim Preserve mvarWAmax(k)
                ' Period line: period, dispersion, optional truncation value and optional depth
                ' coefficient. A dispersion of 0 or less means per-magnitude values follow the
                ' grid.
                contador2 = Crisis2008.Text.Text.Descifra(resq, parametros)
                mvarPeriodo(k) = Val(parametros(1))
                mvarSla(k).Value(0, 0) = Val(parametros(2))
                If contador2 >= 3 Then
                    mvarWAmax(k) = Val(parametros(3))
                Else
                    mvarWAmax(k) = 0
                End If
                If contador2 >= 4 Then
                    mvarCoefH(k) = Val(parametros(4))
                Else
                    mvarCoefH(k) = 0
                End If
                Dim j, m As Integer

                ' Values are read row by row, magnitude outer and distance inner, through the
                ' free-format Input call. MagMax is reused as the read buffer because the maximum
                ' magnitude is no longer needed.
                For j = 1 To mvarNMag
                    For m = 1 To mvarNr
                        Input(nf, MagMax)
                        ' Zero and negative values are reported, so Math.Log only receives
                        ' positive values.
                        If MagMax <= 0 Then
                            retorno.Add("Null acceleration value found for element " & CStr(k) & "," & CStr(j) & "," & CStr(m) & " in file " & NomTab)
                            ' A non-positive value is replaced by ln 1e-20, so the grid stays
                            ' finite while the message is returned.
                            mvarAcel(k).Value(j, m) = Math.Log(0.00000000000000000001)
                        Else
                            mvarAcel(k).Value(j, m) = Math.Log(MagMax)
                        End If
                    Next m
                Next j
                ' Only when the period line set no constant dispersion are NMag more values read,
                ' one per magnitude row.
                If mvarSla(k).Value(0, 0) <= 0 Then
                    For j = 1 To mvarNMag
                        Input(nf, mvarSla(k).Value(j, 0))
                        If mvarSla(k).Value(j, 0) <= 0 Then
                            retorno.Add("Negative sigma value found in element " & CStr(k) & "," & CStr(j) & " of file " & NomTab)

                        End If
                    Next
                End If
                ' A file that ends right after a block stops here; otherwise the next pass looks
                ' for another period line.
                If EOF(nf) Then
                    Exit Do
                End If
            Loop
            FileClose(nf)

            ' The table now matches the parameter, so the change flag is cleared, but only on this
            ' path that reads to the end.
            mvarHasChanged = False

            Return retorno
        Catch ex As Exception
            ' Any read or parse failure, such as a missing field or a non-numeric value, becomes
            ' one message with the file name attached.
            retorno.Add(ex.Message & "  " & NomTab)
            FileClose(nf)
            Return retorno

        End Try
    End Function
    ''' <summary>
    ''' Computes the intensity at one tabulated period: bilinear interpolation of ln intensity over
    ''' magnitude and ln distance, plus a depth term, then exponentiated.
    ''' </summary>
    Private Function SacaAceleracion(ByVal IT As Integer, ByVal Sitio As PointType, _
     ByVal Foco As Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria

        Dim r, prof, magnitud, sis As Double
        Dim imagnitud, ir As Integer
        Dim tmpmag, tmpr, difmag, difr As Double
        Dim Aceleracion As WELTEZO.RandomFunctions.VariableAleatoria
        Aceleracion = New VariableAleatoria
        
        r = Foco.GetDistance(Sitio, mvarTipoDis)
        prof = Foco.GetProf(Sitio)

        magnitud = Foco.Magnitud

        ' Distances below the first column are raised to it, so the value is held constant there;
        ' there is no upper clamp, so large distances extrapolate.
        If r < Math.Exp(mvarRMin) Then
            tmpr = Math.Exp(mvarRMin)
        Else
            tmpr = r
        End If


        ' Int rounds down, so the row is the grid cell holding the magnitude, e.g. MagMin 5, DMag
        ' 0.5 and M 6.3 give Int(2.6) + 1 = 3.
        imagnitud = CInt(Int((magnitud - mvarMagMin) / mvarDMag) + 1)

        imagnitud = Math.Max(imagnitud, 1)
        ' Clamping to 1 through NMag - 1 keeps imagnitud + 1 inside the grid; outside the range
        ' the edge cell is used and AM1 leaves 0 to 1, so the result extrapolates linearly.
        imagnitud = Math.Min(imagnitud, mvarNMag - 1)

        tmpmag = Math.Log(tmpr)
        ' The same cell search is done along ln distance, clamped to 1 through Nr - 1 so ir + 1
        ' stays valid.
        ir = CInt(Int((tmpmag - mvarRMin) / mvarDr) + 1)
        ir = Math.Max(ir, 1)

        ir = Math.Min(ir, mvarNr - 1)

        difmag = mvarMagMin + (imagnitud - 1) * mvarDMag
        difr = mvarRMin + (ir - 1) * mvarDr

        Dim AM1, AM2 As Double

        ' Fractional position inside the cell, e.g. (6.3 - 6.0) / 0.5 = 0.6, which weights row 3
        ' by 0.4 and row 4 by 0.6.
        AM1 = (magnitud - difmag) / mvarDMag
        AM2 = (tmpmag - difr) / mvarDr

        ' Standard bilinear weights on the four corners of the cell, all in log space, so the
        ' interpolation is log-linear in intensity.
        sis = (1.0# - AM1) * (1.0# - AM2) * mvarAcel(IT).Value(imagnitud, ir) + _
        AM1 * (1.0# - AM2) * mvarAcel(IT).Value(imagnitud + 1, ir) + _
        AM1 * AM2 * mvarAcel(IT).Value(imagnitud + 1, ir + 1) + _
        (1.0# - AM1) * AM2 * mvarAcel(IT).Value(imagnitud, ir + 1)
        ' Depth enters the log intensity linearly through the period's coefficient, which is 0
        ' when the file gives none.
        sis = sis + mvarCoefH(IT) * Math.Abs(prof)
        Aceleracion.Central = Math.Exp(sis)
      
        If mvarSla(IT).Value(0, 0) > 0 Then
            Aceleracion.Dispersion = mvarSla(IT).Value(0, 0)

        Else
            ' Per-magnitude dispersions are interpolated with the same magnitude weight AM1,
            ' including extrapolation beyond the grid.
            Aceleracion.Dispersion = (1.0# - AM1) * mvarSla(IT).Value(imagnitud, 0) + AM1 * mvarSla(IT).Value(imagnitud + 1, 0)
        End If
        Aceleracion.Tipo = Me.ResidualDistribution
        Return Aceleracion

    End Function
    ''' <summary>
    ''' Writes in an IO file the parameters of the attenuation model
    ''' </summary>
    ''' <param name="bw">IO stream to save the parameters</param>
    Public Sub WriteTablaBinaria(ByVal bw As BinaryWriter)
        Dim i, j, k As Integer
       
        bw.Write(mvarMagMin)
        bw.Write(mvarNMag)
        bw.Write(mvarDMag)
        bw.Write(mvarRMin)
        bw.Write(mvarNr)
        bw.Write(mvarDr)
        bw.Write(CInt(mvarTipoDis))
        bw.Write(Me.NumPeriods)

        For i = 1 To Me.NumPeriods
            bw.Write(mvarPeriodo(i))
            bw.Write(mvarSla(i).Value(0, 0))
            bw.Write(mvarWAmax(i))
            bw.Write(mvarCoefH(i))
            For j = 1 To mvarNMag
                For k = 1 To mvarNr
                    bw.Write(mvarAcel(i).Value(j, k))
                Next k
            Next j
            ' The per-magnitude dispersions are written only when the constant dispersion is 0 or
            ' less, the same test the reader uses to decide whether to read them.
            If mvarSla(i).Value(0, 0) <= 0 Then
                For j = 1 To mvarNMag
                    bw.Write(mvarSla(i).Value(j, 0))
                Next
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Reads from a binary IO file the parameters of the attenuation model
    ''' </summary>
    ''' <param name="br">binary IO stream to read the parameters</param>
    Public Sub ReadTablaBinaria(ByVal br As BinaryReader)
        Dim i, j, k, Nper As Integer
        
        mvarMagMin = br.ReadDouble
        mvarNMag = br.ReadInt32
        mvarDMag = br.ReadDouble
        mvarRMin = br.ReadDouble
        mvarNr = br.ReadInt32
        mvarDr = br.ReadDouble
        Nper = br.ReadInt32
        ' Nper first holds the distance-type code and is then reused for the period count.
        mvarTipoDis = CType(Nper, TipoDistancia)
        Nper = br.ReadInt32

        ' Arrays are sized for 1-based periods with an unused entry 0, as in the text reader.
        ReDim mvarPeriodo(Nper)
        ReDim mvarWAmax(Nper)
        ReDim mvarCoefH(Nper)
        ReDim mvarAcel(Nper)
        ReDim mvarSla(Nper)

        ' The period records are read NumPeriods times, so the stream stays aligned only when that
        ' count equals the Nper just read.
        For i = 1 To Me.NumPeriods
            mvarPeriodo(i) = br.ReadDouble
            ReDim mvarSla(i).Value(mvarNMag, 0)
            mvarSla(i).Value(0, 0) = br.ReadDouble
            mvarWAmax(i) = br.ReadDouble
            mvarCoefH(i) = br.ReadDouble
            ReDim mvarAcel(i).Value(mvarNMag, mvarNr)
            For j = 1 To mvarNMag
                For k = 1 To mvarNr
                    mvarAcel(i).Value(j, k) = br.ReadDouble
                Next k
            Next j
            If mvarSla(i).Value(0, 0) <= 0 Then
                ' Reallocating the array clears Value(0, 0) to 0, which still satisfies the 0 or
                ' less test that SacaAceleracion uses to pick the per-magnitude dispersions.
                ReDim mvarSla(i).Value(mvarNMag, 0)
                For j = 1 To mvarNMag
                    mvarSla(i).Value(j, 0) = br.ReadDouble
                Next
            End If
        Next i

    End Sub


End Class
End Namespace
