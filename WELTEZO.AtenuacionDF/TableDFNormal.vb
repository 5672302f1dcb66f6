' Reads a ground-motion attenuation table from the text file named by the "Attenuation Table"
' parameter and returns intensities as lognormal random variables. LeeTablaAtenuacion parses the
' header, the magnitude and distance grids, and one block per period, storing intensities as
' natural logs. Validate calls it, so validating also loads the table and reports its problems.
' getAcceleration finds the two bracketing periods and asks getAccelerationIndexedPeriod for each,
' which interpolates in magnitude and log distance. It then blends the two periods, applies the
' shared site-effect curve and the units coefficient, and truncates at an interpolated maximum.
#Region "Imports"
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports WELTEZO.MiniGraph
Imports Crisis.Geometry
Imports Crisis2008.Seismicity
Imports WELTEZO.RandomFunctions
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports System.IO
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.Text
Imports Crisis2008.NewAttenuation
Imports Crisis2008.Parametros
Imports System.Math

#End Region

''' <summary>
''' Generic attenuation table
''' </summary>
<Serializable()> Public Class TableDFNormal
    Inherits BaseAttenuation
    Implements IAttenuationModel

    ''' <summary>
    ''' Distance measure passed to Hypocenter.GetDistance; set from the optional fourth field of the
    ''' distance line and Focal when that field is absent.
    ''' </summary>
    Private mvarTipoDis As TipoDistancia = TipoDistancia.Focal
    Private mvarMagMin As Double
    Private mvarDMag As Double
    Private mvarNMag As Integer
    ''' <summary>
    ''' Holds the natural log of the minimum distance once the table is read, so the distance grid
    ''' is uniform in log distance, not in distance.
    ''' </summary>
    Private mvarRMin As Double
    Private mvarDr As Double
    Private mvarNr As Integer
    ''' <summary>
    ''' One table per period, indexed from 1; Value(j, i) is the log intensity for magnitude row j
    ''' and distance column i, both counted from 1, so row and column 0 stay unused.
    ''' </summary>
    Private mvarAcel() As Tabla2d
    ''' <summary>
    ''' Per period, Value(0, 0) is either one positive sigma for all magnitudes or a value of zero
    ''' or less, meaning per-magnitude sigmas are in Value(j, 0).
    ''' </summary>
    Private mvarSla() As Tabla2d
    ''' <summary>
    ''' Per-period depth coefficient; it is multiplied by the absolute depth and added in log space,
    ''' so it scales the intensity by Exp(coef * |depth|).
    ''' </summary>
    Private mvarCoefH() As Double
    ''' <summary>
    ''' Per-period maximum passed to Trunca after being interpolated to the requested period; 0 when
    ''' the period line omits it.
    ''' </summary>
    Private mvarWAmax() As Double

    'Esta parte va casi jugando :-)'
    Private Shared mvarSiteEffects As Curva

    ''' <summary>
    ''' Builds the period-to-factor curve shared by all instances; getAcceleration multiplies every
    ''' central value by its ordinate at the requested period. Entries are filled from index 1 to
    ''' 41.
    ''' </summary>
    Shared Sub New()
        Dim Period() As Double = New Double(41) {}
        Dim SE() As Double = New Double(41) {}

        Period(1) = 0
        SE(1) = 2.11135518816432
        Period(2) = 0.132245
        SE(2) = 2.37888423818011
        Period(3) = 0.25449
        SE(3) = 2.62775070392934
        Period(4) = 0.376735
        SE(4) = 2.38052338710408
        Period(5) = 0.49898
        SE(5) = 2.43519728167889
        Period(6) = 0.621224
        SE(6) = 2.43715417630849
        Period(7) = 0.743469
        SE(7) = 2.51606254031354
        Period(8) = 0.865714
        SE(8) = 2.80306085586279
        Period(9) = 0.987959
        SE(9) = 2.68963582783247
        Period(10) = 1.1102
        SE(10) = 2.34165787125518
        Period(11) = 1.23245
        SE(11) = 2.05595311238711
        Period(12) = 1.35469
        SE(12) = 1.96515558760658
        Period(13) = 1.47694
        SE(13) = 2.08166420610115
        Period(14) = 1.59918
        SE(14) = 2.15632882401923
        Period(15) = 1.72143
        SE(15) = 2.03809893932496
        Period(16) = 1.84367
        SE(16) = 2.18270774831977
        Period(17) = 1.96592
        SE(17) = 2.13505715331904
        Period(18) = 2.08816
        SE(18) = 2.18549765506341
        Period(19) = 2.21041
        SE(19) = 2.03947795085098
        Period(20) = 2.33265
        SE(20) = 1.80330949393363
        Period(21) = 2.4549
        SE(21) = 1.65170554212411
        Period(22) = 2.57714
        SE(22) = 1.65427565796006
        Period(23) = 2.69939
        SE(23) = 1.69907364897107
        Period(24) = 2.82163
        SE(24) = 1.84656707821585
        Period(25) = 2.94388
        SE(25) = 1.91790381005829
        Period(26) = 3.06612
        SE(26) = 1.96366236303511
        Period(27) = 3.18837
        SE(27) = 2.12230198068547
        Period(28) = 3.31061
        SE(28) = 2.212732486325
        Period(29) = 3.43286
        SE(29) = 2.23514989960904
        Period(30) = 3.5551
        SE(30) = 2.15206534428989
        Period(31) = 3.67735
        SE(31) = 1.9860310425201
        Period(32) = 3.79959
        SE(32) = 1.85836563585343
        Period(33) = 3.92184
        SE(33) = 1.81960998853428
        Period(34) = 4.04408
        SE(34) = 1.75508239327552
        Period(35) = 4.16633
        SE(35) = 1.71386114885288
        Period(36) = 4.28857
        SE(36) = 1.66633302809148
        Period(37) = 4.41082
        SE(37) = 1.71425263564837
        Period(38) = 4.53306
        SE(38) = 1.74334667903525
        Period(39) = 4.65531
        SE(39) = 1.70025038535649
        Period(40) = 4.77755
        SE(40) = 1.64231755472171
        Period(41) = 5.0
        SE(41) = 1.62664887578522
        mvarSiteEffects = New Curva(1, Drawing.Color.Azure())
        Call mvarSiteEffects.SetValues(Period, SE, 0)
    End Sub


    ''' <summary>
    ''' Residual distribution; LogNormal unless the header gives a DISTRIBUTION entry, which is
    ''' converted with CInt to the enumeration.
    ''' </summary>
    Private mvarResDis As TipoDistribucion = TipoDistribucion.LogNormal

    ''' <summary>
    ''' Wrapper so each period can own a separately sized two-dimensional array inside a growable
    ''' array.
    ''' </summary>
    <Serializable()> Private Structure Tabla2d
        Public Value(,) As Double
    End Structure

    Private mvarDescription As String = "Not available"

    Private mvarUnits As String = "Not available"

    Private mvarDimension As Dimensione = New Acceleration


    ''' <summary>
    ''' Registers the table-file parameter, accepting *.atn and *.asc, and removes the base
    ''' sigma-truncation parameter, since getAcceleration truncates with the per-period maximum from
    ''' the table instead.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mvarUserName = ""
        Dim elFile As Parameters.ParFile
        Dim Ext As New ArrayList
        Ext.Add("*.atn")
        Ext.Add("*.asc")
        elFile = New Parameters.ParFile("Attenuation Table", "Empty", "Attenuation Table", Ext, False)
        Me.mvarParameters.Add(elFile.Name, elFile)
        Me.mvarParameters.Remove(SigmaTruncationName)
    End Sub


    ''' <summary>
    ''' Adds each message from reading the table to the base validation list; an empty result means
    ''' both passed.
    ''' </summary>
    Public Overrides Function Validate() As System.Collections.ArrayList
        Dim Result As ArrayList

        Result = MyBase.Validate
        Dim Errores As ArrayList
        Errores = Me.LeeTablaAtenuacion
        For i As Integer = 0 To Errores.Count - 1
            Result.Add(Errores.Item(i).ToString)
        Next
        Return Result
    End Function


    Public ReadOnly Property TectonicRegion() As TectonicRegime Implements AttenuationInterfaces.IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Active_Shallow_Crustal
        End Get
    End Property

    Public ReadOnly Property ShortName() As String Implements AttenuationInterfaces.IAttenuationModel.ShortName
        Get
            Return "Table DF Normal"
        End Get
    End Property

    Public ReadOnly Property DistanceType() As TipoDistancia Implements AttenuationInterfaces.IAttenuationModel.DistanceType
        Get
            Return mvarTipoDis
        End Get
    End Property

    ''' <summary>
    ''' Result is the lognormal intensity at Period, built from the one or two tabulated periods
    ''' that SacaPeriodosInterpolacion returns as indices H0 and H1.
    ''' </summary>
    Public Overrides Function getAcceleration(ByVal Period As Double, ByVal Site As PointType, ByVal SiteInDegrees As PointType, ByVal hypocenter As Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria Implements AttenuationInterfaces.IAttenuationModel.getAcceleration
        Dim H0 As Integer
        Dim H1 As Integer

        Dim VA1 As New VariableAleatoria(TipoDistribucion.LogNormal)
        Dim VA2 As New VariableAleatoria(TipoDistribucion.LogNormal)
        Dim VAF As New VariableAleatoria(TipoDistribucion.LogNormal)

        Dim Per0 As Double
        Dim Per1 As Double
        Call Me.SacaPeriodosInterpolacion(Period, Per0, Per1, H0, H1)
        VA1 = getAccelerationIndexedPeriod(H0, Site, hypocenter)

        ' When both indices match, the single table is used as is and no period interpolation is
        ' done.
        If H0 = H1 Then
            VAF = VA1
        Else
            VA2 = getAccelerationIndexedPeriod(H1, Site, hypocenter)
            VAF = Me.InterExtraPolate(Period, VA1, Per0, VA2, Per1)
        End If

        ' The site factor is applied after period interpolation, then the value is divided by the
        ' "Units coefficient" parameter to convert from the table's units.
        VAF.Central = VAF.Central * mvarSiteEffects.GetY(Period)

        VAF.Central = VAF.Central / Parameter("Units coefficient").Value

        Dim Amax As Double

        'We take the value of the interpolating value instead the interpolated value.
        If Per0 = Per1 Then
            Amax = mvarWAmax(H0)
        Else
            Amax = mvarWAmax(H0) + (Period - Per0) * (mvarWAmax(H1) - mvarWAmax(H0)) / (Per1 - Per0)
        End If

        Return Trunca(VAF, Amax)


    End Function


    Public ReadOnly Property MinimumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
        Get
            ' Distances are stored as logs, so the bound is converted back with Exp.
            Return Exp(mvarRMin)
        End Get
    End Property

    Public ReadOnly Property MaximumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
        Get
            Return Exp(mvarRMin + (mvarNr - 1) * mvarDr)
        End Get
    End Property

    Public ReadOnly Property MaximumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
        Get
            ' Example: MagMin 5, DMag 1, NMag 4 gives 8, the maximum read from the file.
            Return mvarMagMin + (mvarNMag - 1) * mvarDMag
        End Get
    End Property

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
            Return Me.mvarDescription & ". Includes site efects for CU station in Mexico City, to be used inconjunction with Table ATProf"
        End Get
    End Property

    Public ReadOnly Property ResidualDistribution() As WELTEZO.RandomFunctions.TipoDistribucion Implements AttenuationInterfaces.IAttenuationModel.ResidualDistribution
        Get
            Return mvarResDis
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension() As DimensionClasses.Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            Return mvarDimension
        End Get
    End Property

    ''' <summary>
    ''' Returns a list of error messages and fills the grid fields as a side effect; the grids are
    ''' only valid after a call that reports no errors.
    ''' </summary>
    Public Function LeeTablaAtenuacion() As ArrayList
        Dim j As Integer
        Dim k As Integer
        Dim i As Integer
        Dim Arg As String
        Dim Result As New ArrayList
        Dim Arch As String
        Arch = Me.Parameter("Attenuation Table").Value
        Dim F1 As Integer = FreeFile()
        Try
            Dim linea As String
            Dim strs() As String
            ReDim strs(100)
            ' The file number from FreeFile is closed on every early return and on failure.
            If Arch = "" Then
                Result.Add("Blank file for attenuation model")
                FileClose(F1)

                Return Result
            End If
            If My.Computer.FileSystem.FileExists(Arch) = False Then
                Result.Add("File " & Arch & " does not exist")
                FileClose(F1)
                Return Result
            End If
            FileOpen(F1, Arch, OpenMode.Input)
            ' Header lines have the form "# : KEY : value"; keys are matched without regard to
            ' case, only the text between the second and third colon is kept, and the first
            ' non-blank line not starting with "#" ends the header and becomes the magnitude line.
            Do
                linea = LineInput(F1)
                If linea.Trim <> "" Then
                    Dim Def() As String
                    Def = linea.Split(":")
                    If Def(0).Trim = "#" Then
                        Select Case UCase(Def(1).Trim)
                            Case "DESCRIPTION"
                                mvarDescription = Def(2).Trim
                            Case "UNITS"
                                mvarUnits = Def(2).Trim
                            Case "DISTRIBUTION"
                                mvarResDis = CInt(Def(2).Trim)
                            Case "DIMENSION"
                                Dim dim1 As DimensionClasses.Dimensione
                                dim1 = DimensionClassFactory.getDimension(Def(2).Trim)
                                If dim1 Is Nothing Then
                                    Result.Add(Def(2).Trim & " is not a valid dimension for the intensities of GM models")
                                Else
                                    Me.mvarDimension = dim1
                                End If
                        End Select
                    Else
                        Exit Do
                    End If
                End If
            Loop
            Dim mj As Integer = 0
            ' Fields from Descifra are read from index 1 on: minimum magnitude, maximum magnitude,
            ' number of magnitudes. Its returned count is checked against field positions below.
            mj = Descifra(linea, strs)
            mvarMagMin = Val(strs(1))
            Dim MagMax As Double = Val(strs(2))
            mvarNMag = strs(3)
            ' Example: 5 to 8 with 4 magnitudes gives DMag = 1, so rows 1..4 stand for 5, 6, 7, 8.
            mvarDMag = (MagMax - mvarMagMin) / (mvarNMag - 1)
            If mvarNMag < 2 Then _
    Result.Add("Wrong number of magnitudes in attenuation model " & Arch & ". Number of magnitudes must be equal or greater than 2")
            Arg = LineInput(F1)
            mj = Descifra(Arg, strs)
            mvarRMin = Val(strs(1))
            Dim rmax As Double = Val(strs(2))
            mvarNr = strs(3)
            ' Lo ponemos aquí como un if para que si no viene el 4º parámetro seguir funcionando como siempre.
            If mj = 4 Then
                ' Codes 0 and 1 mean focal, 2 epicentral, 3 rupture, 4 JyB; any other code leaves
                ' the type as it was before this read.
                Select Case CInt(strs(4))
                    Case 0, 1
                        mvarTipoDis = TipoDistancia.Focal
                    Case 2
                        mvarTipoDis = TipoDistancia.Epicentral
                    Case 3
                        mvarTipoDis = TipoDistancia.Rrup
                    Case 4
                        mvarTipoDis = TipoDistancia.JyB
                End Select
            Else
                mvarTipoDis = TipoDistancia.Focal
            End If
            mvarRMin = Log(mvarRMin)
            rmax = Log(rmax)
            ' Computed after the log conversion, so Dr is the step in log distance.
            mvarDr = (rmax - mvarRMin) / (mvarNr - 1)
            If mvarNr < 2 Then _
        Result.Add("Wrong number of distances in attenuation model " & Arch & ". Number of distances must be greater or equal than 2")
            ' Resets the period tables; index 0 stays unused and k counts periods read from 1.
            ReDim mvarAcel(0)
            k = 0
            Do
                ' Blank lines before a period line are skipped, and only blank text left at the
                ' end of the file ends the read.
                Arg = LineInput(F1)
                Do While Arg.Trim = "" AndAlso Not EOF(F1)
                    Arg = LineInput(F1)
                Loop
                If Arg.Trim = "" Then Exit Do
                k = k + 1
                ReDim Preserve mvarAcel(k)
                ' ReDim makes bounds 0..NMag by 0..Nr, one larger than needed, because row and
                ' column 0 are not used.
                ReDim mvarAcel(k).Value(mvarNMag, mvarNr)
                ReDim Preserve mvarSla(k)
                ReDim mvarSla(k).Value(mvarNMag, 0)
                ' Period values go into mvarPeriodo at the same index k as their tables and
                ' coefficients.
                ReDim Preserve mvarPeriodo(k)
                ReDim Preserve mvarCoefH(k)
                ReDim Preserve mvarWAmax(k)
                ' Period line fields: period, sigma, then optional maximum and optional depth
                ' coefficient, each defaulting to 0 when missing.
                mj = Descifra(Arg, strs)
                mvarPeriodo(k) = Val(strs(1))
                mvarSla(k).Value(0, 0) = Val(strs(2))
                If mj >= 3 Then
                    mvarWAmax(k) = Val(strs(3))
                Else
                    mvarWAmax(k) = 0
                End If
                If mj >= 4 Then
                    mvarCoefH(k) = Val(strs(4))
                Else
                    mvarCoefH(k) = 0
                End If

                ' Values are read magnitude row by magnitude row, all distances in order for each
                ' row; Input reads across line breaks, so layout within lines does not matter.
                For j = 1 To mvarNMag
                    For i = 1 To mvarNr
                        Input(F1, mvarAcel(k).Value(j, i))
                        ' Intensities are stored as natural logs. A zero or negative value is
                        ' flagged and replaced by the log of a tiny value.
                        If mvarAcel(k).Value(j, i) <= 0 Then
                            Result.Add("Null acceleration value found for element " & k & "," & j & "," & i & "in file " & Arch)
                            mvarAcel(k).Value(j, i) = Log(1.0E-20)
                        Else

                            mvarAcel(k).Value(j, i) = Log(mvarAcel(k).Value(j, i))
                        End If
                    Next
                Next
                ' A non-positive sigma on the period line means NMag sigmas, one per magnitude,
                ' follow the intensity grid.
                If mvarSla(k).Value(0, 0) <= 0 Then
                    For j = 1 To mvarNMag
                        Input(F1, mvarSla(k).Value(j, 0))
                        If mvarSla(k).Value(j, 0) <= 0 Then _
                    Result.Add("Negative sigma value found in element " & k & "," & j & " of file " & Arch)
                    Next
                End If
                ' End of file right after a block ends the read without needing a trailing blank
                ' line.
                If EOF(F1) Then Exit Do
            Loop
            FileClose(F1)
            ' Marks the freshly read table as unchanged.
            Me.mvarHasChanged = False
            Return Result
        Catch ex As Exception
            ' Any exception, such as a short or non-numeric file, becomes one message; fields
            ' already filled keep their partial values.
            Result.Add(ex.Message & "  " & Arch)
            FileClose(F1)
            Return Result
        End Try
    End Function

    ''' <summary>
    ''' Bilinearly interpolates the log intensity of period table It in magnitude and log distance,
    ''' then adds the depth term and picks the sigma.
    ''' </summary>
    Public Overrides Function getAccelerationIndexedPeriod(ByVal It As Integer, ByVal Sitio As PointType, ByVal Foco As Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria
        Dim Ac As Double
        Dim R As Double
        R = Foco.GetDistance(Sitio, mvarTipoDis)
        Dim Prof As Double
        Prof = Foco.GetProf(Sitio)
        Dim M As Double
        M = Foco.Magnitud
        Dim Rx As Double
        Dim i As Integer, j As Integer
        Dim h As Double, k As Double
        ' Distances below the grid are raised to the minimum, so the intensity stays at the
        ' nearest-distance value; distances above the grid are not clamped.
        If R < Exp(mvarRMin) Then
            Rx = Exp(mvarRMin)
        Else
            Rx = R
        End If

        ' Cell indices are clamped to 1..N-1 so that i + 1 and j + 1 exist; outside the grid Cx or
        ' Cz go below 0 or above 1 and the value is linearly extrapolated from the edge cell.
        ' Example: MagMin 5, DMag 1, M 6.5 gives i = 2, M1 = 6, Cx = 0.5.
        i = Int((M - mvarMagMin) / mvarDMag) + 1
        i = Math.Max(i, 1)
        i = Math.Min(i, mvarNMag - 1)
        h = Log(Rx)
        j = Int((h - mvarRMin) / mvarDr) + 1
        j = Math.Max(j, 1)
        j = Math.Min(j, mvarNr - 1)
        Dim M1 As Double
        Dim R1 As Double
        Dim Cx As Double
        Dim Cz As Double
        M1 = mvarMagMin + (i - 1) * mvarDMag
        R1 = mvarRMin + (j - 1) * mvarDr
        Cx = (M - M1) / mvarDMag
        Cz = (h - R1) / mvarDr
        ' Weights sum to 1; interpolating logs and exponentiating below gives a geometric-type
        ' blend of the four corner intensities.
        Ac = (1 - Cx) * (1 - Cz) * mvarAcel(It).Value(i, j) _
       + Cx * (1 - Cz) * mvarAcel(It).Value(i + 1, j) _
       + Cx * Cz * mvarAcel(It).Value(i + 1, j + 1) _
       + (1 - Cx) * Cz * mvarAcel(It).Value(i, j + 1)
        Ac = Ac + mvarCoefH(It) * Math.Abs(Prof)
        Dim Resultado As New VariableAleatoria(TipoDistribucion.LogNormal)
        Resultado.Central = Math.Exp(Ac)

        ' Per-magnitude sigmas are blended with the same Cx weight used for magnitude above.
        If mvarSla(It).Value(0, 0) > 0 Then
            Resultado.Dispersion = mvarSla(It).Value(0, 0)
        Else
            Resultado.Dispersion = (1 - Cx) * mvarSla(It).Value(i, 0) + Cx * mvarSla(It).Value(i + 1, 0)
        End If
        Return Resultado
    End Function

End Class
