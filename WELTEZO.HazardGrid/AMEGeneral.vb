' Provides a base for hazard models whose data come as numbered scenarios, each with a name and an
' occurrence frequency; subclasses load a scenario with ReadScenario and answer point and grid
' queries through GetIntensidad and CurrentScenarioGridHeader. mvarCurrentScenarioNumber is the
' shared state that picks which scenario the frequency and name accessors read. Methods that take
' a scenario number call ReadScenario only when that number differs from it, so the reload is
' skipped only if ReadScenario keeps the field up to date. ComputeHazardMaps reads every scenario
' in turn and sums frequency-weighted exceedance probabilities on a computation grid, then
' interpolates one intensity map per return period. The drawing methods turn a scenario's moment
' grid into a ModGRN, and the long loops report progress as a percentage through
' TerminoEscenarioAmenaza.
Imports WELTEZO
Imports WELTEZO.RandomFunctions
Imports WELTEZO.FileTypes
Imports WELTEZO.MetadatosCAPRA
Imports WELTEZO.SiteEffects
Imports Crisis.Geometry
Imports Crisis.Attenuation
Imports Crisis.Graph2
Imports Crisis.GeneralClasses
Imports Crisis.GeneralFunctions

Public MustInherit Class AMEGeneral
    Implements IAMEGeneral

    ''' <summary>
    ''' Starts as Vacia; ComputeHazardMaps applies site effects only when this is Sismo.
    ''' </summary>
    Protected mvarHazardType As TipoAmenaza = TipoAmenaza.Vacia
    Protected mvarNumIntensities As Integer = 0
    Protected mvarNumMoments As Integer = 0
    Protected mvarNumScenarios As Integer = 0
    Protected mvarRandomType As WELTEZO.RandomFunctions.TipoDistribucion
    Protected mvarMetaDatos As New WELTEZO.MetadatosCAPRA.MetaDatosCAPRA

    ''' <summary>
    ''' Name and frequency arrays are read by scenario number; Frequency and ScenarioName accept
    ''' only 1 to mvarNumScenarios, so slot 0 is never reached through them.
    ''' </summary>
    Protected mvarNombreEscenarios() As String
    Protected mvarFrecuencias() As Double
    Protected mvarFileName As String = ""
    ''' <summary>
    ''' Zero until a scenario is read; the current-scenario accessors index the arrays with this
    ''' value directly.
    ''' </summary>
    Protected mvarCurrentScenarioNumber As Integer = 0
    Private mvarActive As Boolean = True

    ''' <summary>
    ''' The argument is the percentage of scenarios processed so far, from 0 to 100.
    ''' </summary>
    Public Event TerminoEscenarioAmenaza As IAMEGeneral.TerminoEscenarioAmenazaEventHandler Implements IAMEGeneral.TerminoEscenarioAmenaza
    ''' <summary>
    ''' Loads one scenario's data so the Current* members and GetIntensidad answer for it.
    ''' </summary>
    Public MustOverride Sub ReadScenario(ByVal NumScenario As Integer) Implements IAMEGeneral.ReadScenario

    Public Overridable ReadOnly Property MyClassName() As String Implements IAMEGeneral.MyClassName
        Get
            Return Me.ToString
        End Get
    End Property

    Public Overridable Property Active As Boolean Implements IAMEGeneral.Active
        Get
            Return mvarActive
        End Get
        Set(value As Boolean)
            mvarActive = value
        End Set
    End Property

    ''' <summary>
    ''' Taken from the metadata bounds rather than from any scenario grid, so it does not change
    ''' when another scenario is read.
    ''' </summary>
    Public Overridable ReadOnly Property BoundsXY() As BoundingBox Implements IAMEGeneral.BoundsXY
        Get
            Return New BoundingBox(Me.mvarMetaDatos.WestBound, Me.mvarMetaDatos.EastBound, Me.mvarMetaDatos.SouthBound, Me.mvarMetaDatos.NorthBound)
        End Get
    End Property

    Public Overridable Sub DisplayMetadata() Implements IAMEGeneral.DisplayMetadata
        Me.mvarMetaDatos.Display(False)
    End Sub

    Public ReadOnly Property HazardType() As TipoAmenaza Implements IAMEGeneral.HazardType
        Get
            Return Me.mvarHazardType
        End Get
    End Property

    Public ReadOnly Property Metadata() As MetadatosCAPRA.MetaDatosCAPRA Implements IAMEGeneral.Metadata
        Get
            Return Me.mvarMetaDatos
        End Get
    End Property

    Public ReadOnly Property NumIntensities() As Integer Implements IAMEGeneral.NumIntensities
        Get
            Return Me.mvarNumIntensities
        End Get
    End Property

    Public ReadOnly Property NumMoments() As Integer Implements IAMEGeneral.NumMoments
        Get
            Return Me.mvarNumMoments
        End Get
    End Property

    Public ReadOnly Property NumScenarios() As Integer Implements IAMEGeneral.NumScenarios
        Get
            Return Me.mvarNumScenarios
        End Get
    End Property

    Public ReadOnly Property RandomVariableType() As TipoDistribucion Implements IAMEGeneral.RandomVariableType
        Get
            Return Me.mvarRandomType
        End Get
    End Property

    Public ReadOnly Property FileName() As String Implements IAMEGeneral.FileName
        Get
            Return Me.mvarFileName
        End Get
    End Property

    ''' <summary>
    ''' Has no range check, unlike Frequency, so it reads whichever slot the current scenario number
    ''' points to.
    ''' </summary>
    Public ReadOnly Property currentScenarioFrequency() As Double Implements IAMEGeneral.currentScenarioFrequency
        Get
            Return mvarFrecuencias(mvarCurrentScenarioNumber)
        End Get
    End Property

    Public ReadOnly Property currentScenarioName() As String Implements IAMEGeneral.currentScenarioName
        Get
            Return mvarNombreEscenarios(mvarCurrentScenarioNumber)
        End Get
    End Property

    Public ReadOnly Property CurrentScenarioNumber() As Integer Implements IAMEGeneral.CurrentScenarioNumber
        Get
            Return Me.mvarCurrentScenarioNumber
        End Get
    End Property

    Public ReadOnly Property Frequency(ByVal index As Integer) As Double Implements IAMEGeneral.Frequency
        Get
            ' Valid numbers run from 1 to NumScenarios; with 3 scenarios, an index of 0 or 4
            ' throws.
            If index > 0 And index <= Me.mvarNumScenarios Then
                Return Me.mvarFrecuencias(index)
            Else
                Throw New IndexOutOfRangeException("An attempt has been made to retrieve an unexistent scenario frequency, number " & CStr(index))
            End If
        End Get
    End Property

    Public ReadOnly Property ScenarioName(ByVal index As Integer) As String Implements IAMEGeneral.ScenarioName
        Get
            If index > 0 And index <= Me.NumScenarios Then
                Return Me.mvarNombreEscenarios(index)
            Else
                Throw New IndexOutOfRangeException("An attempt has been made to retrieve an unexistent scenario name, number " & CStr(index))
            End If
        End Get
    End Property

    ''' <summary>
    ''' Describes the grid of one intensity and moment for the scenario most recently read.
    ''' </summary>
    Public MustOverride ReadOnly Property CurrentScenarioGridHeader(ByVal NumIntensity As Integer, ByVal NumMoment As Integer) As GridHeader Implements IAMEGeneral.CurrentScenarioGridHeader

    Public MustOverride Function GetOnlyScenarioGridHeader(ByVal numScenario As Integer) As GridHeader Implements IAMEGeneral.GetOnlyScenarioGridHeader
    Public MustOverride Function GetIntensidad(ByVal NumScenario As Integer, ByVal NumInt As Integer, ByVal NumMoment As Integer, ByVal Posicion As PointType, ByVal Argumentos() As Double) As Double Implements IAMEGeneral.GetIntensidad

    ''' <summary>
    ''' Samples GetIntensidad at every node of the current scenario's grid header, with no extra
    ''' arguments, so the result follows the subclass's point evaluation.
    ''' </summary>
    Public Overridable Sub GetIntensityGrid(ByRef Grid(,) As Double, ByVal numScenario As Integer, ByVal numIntensity As Integer, ByVal numMoment As Integer) Implements IAMEGeneral.GetIntensityGrid

        If numScenario <> Me.mvarCurrentScenarioNumber Then
            Call ReadScenario(numScenario)
        End If

        Dim gridIn As GridHeader = CurrentScenarioGridHeader(numIntensity, numMoment)

        ' VB upper bounds are inclusive, so the array is (Nx+1) by (Ny+1) and row 0 and column 0
        ' stay zero; ReDim also drops whatever the caller passed in.
        ReDim Grid(gridIn.Nx, gridIn.Ny)

        For i As Integer = 1 To gridIn.Nx
            For j As Integer = 1 To gridIn.Ny
                Dim punto As PointType = gridIn.GetCoordinates(i, j)
                Grid(i, j) = GetIntensidad(numScenario, numIntensity, numMoment, punto, Nothing)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Copies the sampled grid into a ModGRN with the same header and writes NaN nodes as 0, so
    ''' maps drawn from it show gaps as zero intensity.
    ''' </summary>
    Public Overridable Function GetIntensityGRN(ByVal numScenario As Integer, ByVal numIntensity As Integer, ByVal numMoment As Integer) As ModGRN Implements IAMEGeneral.GetIntensityGRN

        If numScenario <> Me.mvarCurrentScenarioNumber Then
            Call ReadScenario(numScenario)
        End If

        Dim res As New ModGRN(TipoVariable.Intensidad, CurrentScenarioGridHeader(numIntensity, numMoment))
        ' Only a placeholder: GetIntensityGrid gets it ByRef and replaces it through ReDim.
        Dim gridin(,) As Double = {{0.0}}
        Call GetIntensityGrid(gridin, numScenario, numIntensity, numMoment)

        For i As Integer = 1 To res.Nx
            For j As Integer = 1 To res.Ny
                If Not Double.IsNaN(gridin(i, j)) Then
                    res.SetZValue(i, j, gridin(i, j))
                Else
                    res.SetZValue(i, j, 0)
                End If
            Next
        Next
        Return res
    End Function

    Public Overridable Function ComputeHazardMaps(ComputationGrid As Crisis2008.GeneralClasses.MallaCalculo, NumIntensity As Integer, _
                              ReturnPeriod() As Double, ByVal NumIntensityPoints As Integer, Zini As Double, Zfin As Double, SiteEffects() As MallaEfectosSitioSismo) As ModGRN() Implements IAMEGeneral.ComputeHazardMaps

        ' Site effects count only when the array reaches index 1 or more, because the loop below
        ' starts at 1 and ignores element 0.
        Dim installedSiteEffects As Boolean = True
        If SiteEffects Is Nothing Then
            installedSiteEffects = False
        Else
            If UBound(SiteEffects) <= 0 Then
                installedSiteEffects = False
            Else
                installedSiteEffects = True
            End If
        End If

        ' Index 0 of pcl and pk is left unused; levels go from 1 to NumIntensityPoints.
        Dim pcl(NumIntensityPoints) As Double, pk(NumIntensityPoints) As Double
        Dim k As Integer, in1 As Double, fn1 As Double
        Dim zz As Ordenadas = New Ordenadas
        ' Holds, for each computation node and intensity level, the exceedance probabilities
        ' summed over scenarios and weighted by frequency.
        Dim ProbAcum_Curve_Intensity2(,,) As Double = New Double(ComputationGrid.Nlo, ComputationGrid.Nla, NumIntensityPoints) {}

        Call System.Array.Clear(ProbAcum_Curve_Intensity2, 0, ProbAcum_Curve_Intensity2.Length)

        Dim nPeriodRet As Integer = UBound(ReturnPeriod)

        ' At least ReturnPeriod(1) is needed, and Zfin must be positive because its base-10
        ' logarithm is taken next.
        If nPeriodRet <= 0 Then Return Nothing
        If Zfin <= 0.0 Then Return Nothing

        'Curve of Acumulated Probabilities of exceedence.
        fn1 = 10 ^ (CInt(Math.Log10(Zfin)) + 1)
        ' The upper bound is a power of ten one decade past Zfin's rounded logarithm; for Zfin =
        ' 350, Log10 gives 2.54, CInt gives 3, so fn1 = 10^4. A positive Zini goes one decade down
        ' instead; for Zini = 5, CInt(0.70) - 1 = 0 gives in1 = 1, and a non-positive Zini gives
        ' fn1/10000.
        in1 = Zini
        If in1 <= 0 Then
            in1 = fn1 / 10000
        Else
            in1 = 10 ^ (CInt(Math.Log10(Zini)) - 1)
        End If

        ' Sets the in1 to fn1 range that IntensityLevel(kp, NumIntensityPoints) samples below;
        ' those levels must be positive because their logarithm is taken later.
        zz.Fill(in1, fn1, 1.0#)
        ' Scenarios whose moment-1 grid does not overlap this box are skipped, though they still
        ' report progress.
        Dim boundingCurve As New BoundingBox(ComputationGrid.Loi, ComputationGrid.Lof, ComputationGrid.Lai, ComputationGrid.Laf)

        Dim PointCalcGrid As New PointType

        Dim varAleat_Escenario As New VariableAleatoria
        varAleat_Escenario.Tipo = Me.RandomVariableType

        'Computing Hazard in Zones For each exceedence curve
        For NumScenario As Integer = 1 To Me.NumScenarios

            ' Every scenario is read in order, so the last one stays current when the method
            ' returns.
            Call ReadScenario(NumScenario)
            'checks exceedence curve and computational grid intersects

            If boundingCurve.Intersects(CurrentScenarioGridHeader(NumIntensity, 1).ToBoundingBox()) Then

                For i As Integer = 1 To ComputationGrid.Nlo
                    For j As Integer = 1 To ComputationGrid.Nla

                        PointCalcGrid = ComputationGrid.LongLat(i, j)

                        ' Moment 1 supplies the central value and moment 2 the dispersion; a node
                        ' whose central value is not above zero (NaN included) adds nothing.
                        varAleat_Escenario.Central = GetIntensidad(NumScenario, NumIntensity, 1, PointCalcGrid, Nothing)

                        If varAleat_Escenario.Central > 0 Then
                            varAleat_Escenario.Dispersion = GetIntensidad(NumScenario, NumIntensity, 2, PointCalcGrid, Nothing)

                            'Modifying intensity by Site Effects
                            If Me.HazardType = TipoAmenaza.Sismo And installedSiteEffects = True Then
                                ' Only the first site-effect grid that contains the node is used;
                                ' its factor comes from the intensity-1, moment-1 value at the
                                ' node and scales the central value, while the dispersion is left
                                ' as is.
                                Dim Fact As Double = 1.0
                                For s As Integer = 1 To UBound(SiteEffects)
                                    If SiteEffects(s).ContainsSite(PointCalcGrid) Then
                                        Dim varSiteEffect As VariableAleatoria = New VariableAleatoria
                                        varSiteEffect.Central = GetIntensidad(NumScenario, 1, 1, PointCalcGrid, Nothing)
                                        Fact = SiteEffects(s).getFTInterLevel(PointCalcGrid, 0, varSiteEffect.Central, NumIntensity)
                                        varAleat_Escenario.Central = varAleat_Escenario.Central * Fact
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Each level adds ProbEx times the scenario frequency; two scenarios
                            ' with frequencies 0.01 and 0.02 and ProbEx 0.5 and 0.1 give 0.005 +
                            ' 0.002 = 0.007 at that level.
                            For kp As Integer = 1 To NumIntensityPoints
                                in1 = zz.IntensityLevel(kp, NumIntensityPoints)
                                ProbAcum_Curve_Intensity2(i, j, kp) += varAleat_Escenario.ProbEx(in1) * Me.currentScenarioFrequency
                            Next
                        End If
                    Next
                Next
            End If

            ' VB's "/" divides as floating point, so scenario 2 of 8 reports 25.
            RaiseEvent TerminoEscenarioAmenaza(NumScenario / Me.NumScenarios * 100)
        Next

        'Hazard Map for Return Period
        Dim GrillaTemp(nPeriodRet) As ModGRN

        ' Index 0 of the result is never filled, and a return period that is not positive leaves
        ' its slot as Nothing.
        For iPer As Integer = 1 To nPeriodRet
            If ReturnPeriod(iPer) > 0 Then
                GrillaTemp(iPer) = New ModGRN(TipoVariable.Intensidad, ComputationGrid.Nlo, ComputationGrid.Nla, ComputationGrid.Loi, ComputationGrid.Lof, _
                                             ComputationGrid.Lai, ComputationGrid.Laf, 0, 0)
                'To Interpolate
                For i As Integer = 1 To ComputationGrid.Nlo
                    For j As Integer = 1 To ComputationGrid.Nla
                        For kp As Integer = 1 To NumIntensityPoints
                            pcl(kp) = ProbAcum_Curve_Intensity2(i, j, kp)
                            ' Intensities enter the interpolation as natural logarithms, paired
                            ' with the accumulated exceedance values at each level.
                            pk(kp) = Math.Log(zz.IntensityLevel(kp, NumIntensityPoints))
                        Next
                        ' Looks up the intensity whose accumulated exceedance equals 1/T; T = 475
                        ' looks for about 0.0021. The k output is not used afterward.
                        in1 = Interpolation.AInterpola(pk, pcl, NumIntensityPoints, 1.0 / ReturnPeriod(iPer), k)
                        GrillaTemp(iPer).SetZValue(i, j, in1)
                    Next
                Next
            Else
                GrillaTemp(iPer) = Nothing
            End If
        Next
        Return GrillaTemp
    End Function

    ''' <summary>
    ''' Builds the union of every scenario's grid extent and Z range for the given intensity and
    ''' moment; Nx and Ny are the largest counts seen, not counts that match the union's spacing.
    ''' </summary>
    Public Overridable Function GetBoundsXYZ(ByVal NumIntensity As Integer, ByVal NumMoment As Integer) As GridHeader Implements IAMEGeneral.GetBoundsXYZ

        Dim currScen As Integer = Me.mvarCurrentScenarioNumber
        'Computo de lados máximos todos los escenarios
        Dim gridOut As GridHeader = New GridHeader
        ' The opposite-signed ±1E20 starting values let the first scenario's bounds replace them
        ' at once.
        Dim Xg1 As Double = 1.0E+20
        Dim Xg2 As Double = -1.0E+20
        Dim Yg1 As Double = 1.0E+20
        Dim Yg2 As Double = -1.0E+20
        Dim Zg1 As Double = 1.0E+20
        Dim Zg2 As Double = -1.0E+20
        Dim Nx As Short = 0
        Dim Ny As Short = 0

        For k As Integer = 1 To Me.NumScenarios
            Call ReadScenario(k)
            Dim gridIn As GridHeader = CurrentScenarioGridHeader(NumIntensity, NumMoment)

            Xg1 = Math.Min(Xg1, gridIn.Xlo)
            Yg1 = Math.Min(Yg1, gridIn.Ylo)
            Xg2 = Math.Max(Xg2, gridIn.Xhi)
            Yg2 = Math.Max(Yg2, gridIn.Yhi)
            Zg1 = Math.Min(Zg1, gridIn.Zlo)
            Zg2 = Math.Max(Zg2, gridIn.Zhi)

            Nx = Math.Max(Nx, gridIn.Nx)
            Ny = Math.Max(Ny, gridIn.Ny)

            RaiseEvent TerminoEscenarioAmenaza(k / Me.NumScenarios * 100)
        Next

        ' Reads the scenario that was current on entry again, because the loop left the last
        ' scenario loaded.
        Call ReadScenario(currScen)
        Return New GridHeader(Nx, Ny, Xg1, Xg2, Yg1, Yg2, Zg1, Zg2)

    End Function

    ''' <summary>
    ''' Draws the scenario's intensity grid onto a new white canvas of the given size limited to the
    ''' zoom box, and returns that canvas's bitmap.
    ''' </summary>
    Public Overridable Function DrawPureBitMap(ByVal width As Integer, ByVal height As Integer, ByVal zoom As BoundingBox, ByVal numEscenario As Integer, ByVal numIntensity As Integer, ByVal numMoment As Integer, ByVal ce As ColorStructure) As System.Drawing.Bitmap Implements IAMEGeneral.DrawPureBitMap

        If numEscenario <> mvarCurrentScenarioNumber Then
            Call ReadScenario(numEscenario)
        End If

        Dim grafWELTEZO As New GraficaWELTEZO(zoom, width, height, System.Drawing.Color.White, New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point))
        grafWELTEZO.DibujaGRN(GetIntensityGRN(numEscenario, numIntensity, numMoment), ce, 0)
        Return grafWELTEZO.BM
    End Function

    ''' <summary>
    ''' Draws into the caller's existing graphic instead of making a new one, so the caller's zoom
    ''' and size apply.
    ''' </summary>
    Public Overridable Sub DrawBitMap(ByRef grafWELTEZO As GraficaWELTEZO, ByVal numEscenario As Integer, ByVal numIntensity As Integer, ByVal numMoment As Integer, ByVal ce As ColorStructure) Implements IAMEGeneral.DrawBitMap
        If numEscenario <> mvarCurrentScenarioNumber Then
            Call ReadScenario(numEscenario)
        End If

        Dim matGrid As New ModGRN
        Dim grid As ModGRN = GetIntensityGRN(numEscenario, numIntensity, numMoment)

        grafWELTEZO.DibujaGRN(GetIntensityGRN(numEscenario, numIntensity, numMoment), ce, 0)

    End Sub

    ''' <summary>
    ''' VB lets only the declaring class raise its events, so subclasses and callers report progress
    ''' through this method.
    ''' </summary>
    Public Sub disparaEvento(porcentaje As Double)
        RaiseEvent TerminoEscenarioAmenaza(porcentaje)
    End Sub

End Class
