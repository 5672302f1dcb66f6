' Provides the shared machinery for attenuation models. It holds their parameter table, tabulated
' periods and user name, and it builds attenuation curves and spectra from a synthetic hypocenter
' and site. getAcceleration finds the tabulated periods that bracket the requested one and
' evaluates getAccelerationIndexedPeriod, which a subclass supplies, at each of them. It then
' interpolates, divides the median by the units coefficient and applies sigma truncation. The
' curve, spectrum and drawing methods all feed the same synthetic geometry into this path. Model
' facts such as distance metric, valid ranges and residual distribution are read through the
' IAttenuationModel interface, and here they only throw.
Imports Crisis.Geometry
Imports WELTEZO.MiniGraph
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.NewAttenuation.Parameters
Imports Crisis2008.Seismicity
Imports WELTEZO.RandomFunctions
Imports Crisis2008.NewSourceGeometry
Imports WELTEZO.FileTypes
Imports Crisis2008.Enumeraciones.Enumeraciones


Namespace AttenuationClasses
    ''' <summary>
    ''' Base abstract class for specific attenuation classes 
    ''' </summary>
    ''' <remarks>This class is not CSLA-compliant</remarks>
    <Serializable()> Public MustInherit Class BaseAttenuation
        Implements IOuterAttenuationModel, IAttenuationModel


        ''' <summary>
        ''' Tabulated spectral periods, read as a 1-based ascending array: element 1 is the shortest
        ''' valid period, element UBound is the longest, and element 0 is never read. Nothing until
        ''' a model file is loaded, which Description checks for.
        ''' </summary>
        Protected mvarPeriodo As Double()
        ''' <summary>
        ''' Parameter objects keyed by their Name; the constructor seeds the sigma truncation and
        ''' units coefficient entries that getAcceleration and Trunca read on every evaluation.
        ''' </summary>
        Protected mvarParameters As Hashtable
        ''' <summary>
        ''' Backing field for UserName, also quoted in SetParameters error messages.
        ''' </summary>
        Protected mvarUserName As String

        ''' <summary>
        ''' Indicates if one or more parameters has changed since its creation
        ''' </summary>
        Protected mvarHasChanged As Boolean

        ''' <summary>
        ''' Every model starts with exactly these two parameters; subclasses may add more to
        ''' mvarParameters after calling this constructor.
        ''' </summary>
        Public Sub New()
            mvarParameters = New Hashtable
            mvarHasChanged = False
            'initialize parameters sigma truncation and units coeficient
            Dim param1 As New ParPrimitive(SigmaTruncationName, TipoParametro.TDouble, 0, -1.0E+20, 1.0E+20)
            Dim param2 As New ParPrimitive(UnitsCoefficientName, TipoParametro.TDouble, 1, 1.0E-20, 1.0E+20)
            ' Keys are the parameter names, so Parameter, UnitsCoefficient and SigmaTruncation
            ' find them by the same shared name strings; a second Add with an existing name would
            ' throw.
            mvarParameters.Add(param1.Name, param1)
            mvarParameters.Add(param2.Name, param2)
        End Sub

#Region " Methods that implement IAttenuation Model interface"

        ''' <summary>
        ''' Returns a 1-based array of Nr points (element 0 left Nothing) whose distances are spaced
        ''' evenly in log between the model's valid bounds. Each point holds the random intensity at
        ''' that distance for the given magnitude, depth and period.
        ''' </summary>
        Public Overridable Function GetProbAttenuationCurve(ByVal Period As Double, ByVal Mag As Double, ByVal depth As Double, ByVal Nr As Integer, Optional ByVal NormalVector As PointType = Nothing, Optional ByVal RuptureSize As Double = 0, Optional ByVal XDistance As TipoDistancia? = Nothing) As ProbCurve() Implements AttenuationInterfaces.IOuterAttenuationModel.GetProbAttenuationCurve

            ' The members that supply DistanceType, MaximumValidDistance and similar are private
            ' in this class, so they are reached only through this interface reference.
            Dim MyModel As IAttenuationModel = Me

            ' Set number of points of which the curve will consist

            Dim NPTOS As Integer = Nr

            ' Sized Nr + 1 because the loop fills indices 1 to Nr and index 0 is never used.
            Dim ProbAttenCurva(NPTOS) As ProbCurve

            ' Define values for R (Hypocentral distance) or Rjb (Joyner & Boore distance)

            Dim LogR1 As Double
            Dim LogR2 As Double

            ' The bounds end up as horizontal site offsets, not log values yet. For the Joyner &
            ' Boore and rupture metrics, a slant distance d from a hypocenter at this depth is
            ' reached at offset sqrt(d^2 - depth^2), so the model bounds are converted. For
            ' example, max 100 at depth 10 gives about 99.5.
            Select Case MyModel.DistanceType
                Case TipoDistancia.Focal, TipoDistancia.Epicentral
                    LogR1 = MyModel.MinimumValidDistance + 0.001
                    LogR2 = MyModel.MaximumValidDistance
                Case TipoDistancia.JyB, TipoDistancia.RRup
                    ' A minimum inside the depth is met at offset zero, so a small positive offset
                    ' is used instead, keeping the later Math.Log finite.
                    If MyModel.MinimumValidDistance > depth Then
                        LogR1 = (MyModel.MinimumValidDistance ^ 2 - depth ^ 2) ^ 0.5
                    Else
                        LogR1 = 0.001
                    End If
                    ' When the whole valid range lies above the depth, the upper offset collapses
                    ' to 0.001, and the log spacing can then run downward.
                    If MyModel.MaximumValidDistance < depth Then
                        LogR2 = 0.001
                    Else
                        LogR2 = (MyModel.MaximumValidDistance ^ 2 - depth ^ 2) ^ 0.5
                    End If
            End Select


            ' Equal bounds (for example both 0.001 when the maximum is shallower than the depth)
            ' would give a zero step, so the upper bound is widened by 0.001.
            If LogR1 = LogR2 Then
                LogR2 = LogR1 + 0.001
            End If

            ' From here on the two variables hold natural logs. For Focal with minimum 0 and
            ' maximum 100 they are ln 0.001 = -6.908 and ln 100 = 4.605.
            LogR1 = Math.Log(LogR1)
            LogR2 = Math.Log(LogR2)

            ' Log step between consecutive points; with the bounds above and Nr = 30 it is 11.513
            ' / 29, about 0.397, so offsets grow by a factor of about 1.49 per point.
            Dim Iint As Double = (LogR2 - LogR1) / (NPTOS - 1)

            'define a geometry to have to call getDistance
            Dim tr As New Crisis.Geometry.Triangulo
            ' A unit triangle serves only as a geometry object, which FillHypoGeometry needs for a
            ' point rupture.
            tr = Triangulo.LlenaConVertices(New PointType(1, 0, 0), New PointType(0, 1, 0), New PointType(0, 0, 1))
            Dim ipcenter As New PointType(0, 0, depth)

            'creates the hypocenter
            Dim ptHypo As New Hypocenter
            ' Without a normal vector the rupture is a point at (0,0,depth); with one, an area
            ' rupture oriented by the unit vectors derived from the normal, whose extent comes
            ' from RuptureSize.
            If NormalVector Is Nothing Then
                ptHypo.FillHypoGeometry(tr, ipcenter, 1, TipoRuptura.Point, 0, 0)
            Else
                ptHypo.FillHypoGeometry(NormalVector.GetUnitVectorsFromNormal(), ipcenter, 1, TipoRuptura.Area, 0, 1)
            End If

            ptHypo.SetMagnitude(Mag) 'Magnitude
            ptHypo.SetRuptureSize(RuptureSize) 'Wells & Coopersmith

            ' Each point is rebuilt with its own ProbCurve; point i sits at offset exp(LogR1 + (i
            ' - 1) * step), so point 1 is at the lower bound and point Nr at the upper one.
            For i As Integer = 1 To NPTOS

                ProbAttenCurva(i) = New ProbCurve
                ' The site lies on the x-axis at this offset and the hypocenter at depth. X comes
                ' from GetDistance in XDistance (the model's own metric if none is given), so it can
                ' differ from the offset.
                Dim ipSite As New PointType(Math.Exp(LogR1 + (i - 1) * Iint), 0, 0)
                ProbAttenCurva(i).X = ptHypo.GetDistance(ipSite, XDistance.GetValueOrDefault(MyModel.DistanceType))

                ' IsValidPeriod uses the same bounds that make SacaPeriodosInterpolacion throw, so
                ' out-of-range periods get a default random variable here instead of an exception.
                ' The site point is passed as both the Kanamori and the degrees site.
                If IsValidPeriod(Period) Then
                    ProbAttenCurva(i).A = MyModel.getAcceleration(Period, ipSite, ipSite, ptHypo)
                Else
                    ProbAttenCurva(i).A = New VariableAleatoria
                End If
            Next

            Return ProbAttenCurva
        End Function

        ''' <summary>
        ''' Returns a 1-based array with one point per period in Periods(1..N), where X is the
        ''' period. Periods(0) and Curve(0) are ignored, matching the 1-based arrays used
        ''' throughout.
        ''' </summary>
        Public Overridable Function GetProbSpectrum(ByVal Magnitude As Double, ByVal Distance As Double, ByVal Depth As Double, ByVal Periods() As Double, Optional ByVal NormalVector As PointType = Nothing, Optional ByVal RuptureSize As Double = 0) As ProbCurve() Implements AttenuationInterfaces.IOuterAttenuationModel.GetProbSpectrum
            Dim MyModel As IAttenuationModel = Me


            Dim H As New Hypocenter
            Dim SiteKn As PointType

            ' Builds the point hypocenter and site at the requested distance, clamped up to the
            ' model minimum and converted to the model's metric.
            GetHypocenterAndSite(Magnitude, Distance, Depth, MyModel.MinimumValidDistance, MyModel.DistanceType, H, SiteKn)
            ' With a normal vector, the point rupture is replaced by an area rupture centred on
            ' the same hypocenter location.
            If NormalVector IsNot Nothing Then H.FillHypoGeometry(NormalVector.GetUnitVectorsFromNormal(), H.CentroKn, 1, TipoRuptura.Area, 1, 1)
            H.SetRuptureSize(RuptureSize)

            ' UBound gives the last index, so a Periods array dimensioned (N) yields N spectral
            ' points.
            Dim N As Integer = UBound(Periods)

            Dim Curve(N) As ProbCurve

            For i As Integer = 1 To N
                Curve(i) = New ProbCurve()
                Curve(i).X = Periods(i)

                'Obtain the variable, ensuring that the period is within the valid domain of the model
                If Periods(i) >= MinValidPeriod And Periods(i) <= MaxValidPeriod Then
                    Curve(i).A = MyModel.getAcceleration(Periods(i), SiteKn, SiteKn, H)
                Else
                    Curve(i).A = New VariableAleatoria
                End If
            Next
            Return Curve

        End Function

        ''' <summary>
        ''' Shared helper that places a hypocenter on the z-axis at Depth and a site on the x-axis,
        ''' so that the site's distance fits the requested metric. Both are returned through the
        ''' ByRef arguments.
        ''' </summary>
        Public Shared Sub GetHypocenterAndSite(ByVal Magnitude As Double, ByVal Distance As Double, ByVal Depth As Double, _
                                                     ByVal minValidDistance As Double, ByVal disType As TipoDistancia, _
                                                     ByRef H As Hypocenter, ByRef SiteKn As PointType)

            'this function creates the hypocenter and the site that are compatible with the 
            'requested Magnitude and Distance metric
            'Note: if Depth >0 the site will no lay on the surface of the earth on Kanationsa's 
            '       coord, but the distance to the Hypocenter will be Rhypoc is Distance is Rhypoc

            Dim rKanamori As Double = Distance
            ' Distances below the model's valid minimum are raised to it; for example, 2 km with a
            ' minimum of 5 becomes 5.
            rKanamori = Math.Max(rKanamori, minValidDistance)

            Dim xKanamori, zKanamori As Double

            ' For Focal and Epicentral the requested distance becomes the horizontal offset
            ' directly, with the hypocenter still at Depth. A metric outside the four listed
            ' leaves both coordinates at zero.
            Select Case disType
                Case TipoDistancia.Epicentral, TipoDistancia.Focal
                    xKanamori = rKanamori
                    zKanamori = Depth
                ' For slant metrics the distance cannot be shorter than the depth, so it is raised
                ' to Depth. The offset then makes the site-to-hypocenter distance equal to it: 50
                ' km at depth 30 gives offset 40, and 20 km at depth 30 gives offset 0.
                Case TipoDistancia.JyB, TipoDistancia.RRup
                    If Depth > rKanamori Then rKanamori = Depth
                    zKanamori = Depth
                    xKanamori = Math.Sqrt(rKanamori ^ 2 - Depth ^ 2)
            End Select


            ' A new Hypocenter replaces whatever the caller passed in, so callers get fresh
            ' objects each time.
            H = New Hypocenter
            Dim HypoLoc As New PointType(0, 0, zKanamori)
            SiteKn = New PointType(xKanamori, 0, 0)


            ' Point rupture with an empty triangle geometry; rupture size 0 matches a point
            ' source, and GetProbSpectrum resets it afterwards.
            H.FillHypoGeometry(New Crisis.Geometry.Triangulo(), HypoLoc, 1, TipoRuptura.Point, 1, 1)
            H.SetMagnitude(Magnitude)
            H.SetRuptureSize(0)
        End Sub


        ''' <summary>
        ''' Code to check the coherency of Seismicity, Geometry and AttenuationModel
        ''' </summary>
        Public Overridable Function CheckCoherencyGeometrySeismicityAttenuation(ByVal source As IGeometry, ByVal seism As ISeismicity, ByVal OnlyClasses As Boolean) As ArrayList Implements AttenuationInterfaces.IOuterAttenuationModel.CheckCoherencyGeometrySeismicityAttenuation


            ' Each numSources variable receives an Object from GetSeismicityParameter or NumVertex
            ' and is converted implicitly to Integer.
            Dim errores As New ArrayList
            Dim numSources1 As Integer
            Dim numSources2 As Integer
            Dim numSources3 As Integer
            Dim numSources4 As Integer
            Dim numSources5 As Integer

            ' Returns the incompatibility messages for this pair; an empty list means the pair is
            ' accepted. Matching uses exact full class-name strings, as MyClassName gives them.
            ' A renamed class lands in a Case Else, which throws
            ' InvalidCastException instead of adding a message.
            Select Case seism.MyClassName

                ' When OnlyClasses is True, only the class pairing is judged and no parameters are
                ' read, so pairs that depend on counts add no message.
                Case "Crisis2008.Seismicity.GeneralizedPoisson"

                    Select Case source.MyClassName

                        ' Area and line sources accept Generalized Poisson only when the
                        ' seismicity describes a single source.
                        Case "Crisis2008.NewSourceGeometry.GeometryArea"
                            If OnlyClasses Then Exit Select
                            numSources1 = seism.GetSeismicityParameter("NumSources")
                            If numSources1 <> 1 Then
                                errores.Add("Area /Generalized Poisson is valid only with NumSources=1 in seismicity file")
                            End If
                        Case "Crisis2008.NewSourceGeometry.GeometryLine"
                            If OnlyClasses Then Exit Select
                            numSources2 = seism.GetSeismicityParameter("NumSources")
                            If numSources2 <> 1 Then
                                errores.Add("Line /Generalized Poisson is valid only with NumSources=1 in seismicity file")
                            End If
                        ' Smoothed geometry needs one seismicity source per geometry vertex:
                        ' NumSources must equal NumVertex.
                        Case "Crisis2008.NewSourceGeometry.GeometrySSG"
                            If OnlyClasses Then Exit Select
                            numSources4 = seism.GetSeismicityParameter("NumSources")
                            numSources5 = source.NumVertex
                            If numSources4 <> numSources5 Then
                                errores.Add("The number of sources in geometry file is not equal to the number of sources in seismicity file")
                            End If

                        ' Grid geometry is rejected whatever OnlyClasses says.
                        Case "Crisis2008.NewSourceGeometry.GeometryGrid"
                            errores.Add("Grid geometry /Generalized Poisson combination is not permitted")

                        Case Else

                            Throw New InvalidCastException("The following Seis/Geom combination has not been programed: " & _
                                                            source.MyClassName & " / " & seism.MyClassName)
                    End Select

                ' Modified Gutenberg-Richter places no count condition on areas, lines or smoothed
                ' geometry; only grids are rejected.
                Case "Crisis2008.Seismicity.ModifiedGR"

                    Select Case source.MyClassName

                        ' Empty case: area geometry is accepted with no message.
                        Case "Crisis2008.NewSourceGeometry.GeometryArea"

                        Case "Crisis2008.NewSourceGeometry.GeometryLine", "Crisis2008.NewSourceGeometry.GeometrySSG"

                        Case "Crisis2008.NewSourceGeometry.GeometryGrid"
                            errores.Add("Grid geometry / Modified GR combination is not permitted")

                        Case Else

                            Throw New InvalidCastException("The following Seis/Geom combination has not been programed: " & _
                                                            source.MyClassName & " / " & seism.MyClassName)
                    End Select

                ' Characteristic earthquake behaves like Modified GR: any geometry but a grid
                ' passes.
                Case "Crisis2008.Seismicity.CharacteristicEarthquake"
                    Select Case source.MyClassName

                        Case "Crisis2008.NewSourceGeometry.GeometryArea"

                            ' No problem

                        Case "Crisis2008.NewSourceGeometry.GeometryLine", "Crisis2008.NewSourceGeometry.GeometrySSG"

                            ' No problem

                        Case "Crisis2008.NewSourceGeometry.GeometryGrid"
                            errores.Add("Grid geometry / Characterisitic Earthquake combination is not permitted")

                        Case Else
                            Throw New InvalidCastException("The following Seis/Geom combination has not been programed: " & _
                                                            source.MyClassName & " / " & seism.MyClassName)
                    End Select

                Case "Crisis2008.Seismicity.GeneralizedNP"
                    ' Unless OnlyClasses, NumSources is read for every GeneralizedNP case, including
                    ' grid geometry, which is rejected regardless.
                    If Not OnlyClasses Then numSources3 = seism.GetSeismicityParameter("NumSources")
                    Select Case source.MyClassName
                        Case "Crisis2008.NewSourceGeometry.GeometryArea"
                            If OnlyClasses Then Exit Select
                            If numSources3 <> 1 Then

                                errores.Add("When using areas, lines or simple points, the number of probability groups (sources) in the NPS file must be 1")
                            End If
                        Case "Crisis2008.NewSourceGeometry.GeometryLine"
                            If OnlyClasses Then Exit Select
                            If numSources3 <> 1 Then
                                errores.Add("When using areas, lines or simple points, the number of probability groups (sources) in the NPS file must be 1")
                            End If

                        Case "Crisis2008.NewSourceGeometry.GeometrySSG"
                            If OnlyClasses Then Exit Select
                            If source.NumVertex <> numSources3 Then
                                errores.Add("The number of sources in geometry file is not equal to the number of sources in seismicity file")

                            End If
                        Case "Crisis2008.NewSourceGeometry.GeometryGrid"
                            errores.Add("Grid / Generalized NP combination is not permitted")
                        Case Else
                            Throw New InvalidCastException("The following Seis/Geom combination has not been programed: " & _
                                                            source.MyClassName & " / " & seism.MyClassName)
                    End Select

                ' Gridded seismicity pairs only with grid geometry; every other geometry yields a
                ' message, and a grid pair also needs matching headers.
                Case "Crisis2008.Seismicity.GriddedSeismicity"
                    Select Case source.MyClassName
                        Case "Crisis2008.NewSourceGeometry.GeometryArea"
                            errores.Add("Combination of area with gridded seismicity is not permitted")
                        Case "Crisis2008.NewSourceGeometry.GeometryLine"
                            errores.Add("Combination of line with gridded seismicity is not implemented yet")
                        Case "Crisis2008.NewSourceGeometry.GeometrySSG"
                            errores.Add("Smoothed geometry is incompatible with gridded seismicity")
                        Case "Crisis2008.NewSourceGeometry.GeometryGrid"
                            ' Header comparison needs both files loaded, so it is skipped when
                            ' only classes are checked.
                            If OnlyClasses Then Exit Select
                            Dim gh1 As GridHeader
                            Dim gh2 As GridHeader
                            gh1 = source.getParameter("GridHeader")
                            gh2 = seism.GetSeismicityParameter("GrHeader")
                            ' Headers come from the geometry parameter "GridHeader" and the
                            ' seismicity parameter "GrHeader"; a mismatch adds one message.
                            If gh1.IsEqualTo(gh2, False, 5) = False Then
                                errores.Add("Headers of gridded seismicity and geometry are not equal")
                            End If
                        Case Else
                            Throw New InvalidCastException("The following Seis/Geom combination has not been programed: " & _
                                                            source.MyClassName & " / " & seism.MyClassName)
                    End Select

                Case Else
                    Throw New InvalidCastException("The following Seis/Geom combination has not been programed: " & source.MyClassName & " / " & seism.MyClassName)
            End Select
            Return errores
        End Function

        ''' <summary>
        ''' Draws the median and the 16% and 84% quantile curves against distance for one magnitude,
        ''' period and depth. It returns the bitmap, or Nothing with the reasons left in errors.
        ''' </summary>
        Public Overridable Function DrawModelCurve(ByVal Magnitude As Double, ByVal Period As Double, ByVal Depth As Double, _
                                                   ByVal width As Integer, ByVal height As Integer, ByRef errors As ArrayList, _
                                                   ByVal fileBaseName As String, ByVal NormalVector As PointType, ByVal RuptureSize As Double, _
                                                   ByVal XDistance As TipoDistancia) As System.Drawing.Bitmap Implements AttenuationInterfaces.IOuterAttenuationModel.DrawModelCurve

            ' errors is cleared first, so on return it holds only this call's messages; an empty
            ' list means a bitmap was produced.
            errors.Clear()
            Try

                Dim MyModel As IAttenuationModel = Me

                'Checks if the period is inside range
                If Period < MyModel.MinValidPeriod Then errors.Add(String.Format("The requested period ({0}) is smaller than the minimum valid period of the model ({1})", Period, MyModel.MinValidPeriod))
                If Period > MyModel.MaxValidPeriod Then errors.Add(String.Format("The requested period ({0}) is larger than the maximum valid period of the model ({1})", Period, MyModel.MaxValidPeriod))

                ' An out-of-range period returns before any curve is computed, so
                ' GetProbAttenuationCurve never sees a period that would throw.
                If errors.Count > 0 Then Return Nothing

                ' Fixed at 30 points; arrays are 1-based like the curve, and index 0 stays zero in
                ' every series passed to the graph.
                Dim N As Integer = 30
                Dim R(N) As Double
                Dim med(N) As Double
                Dim desv(N) As Double
                Dim Disp(N) As Double
                Dim X(N) As VariableAleatoria
                Dim pDeceed As Boolean
                Dim Formato As String

                'adquires the probabilistic curve
                Dim probCurv() As ProbCurve = MyModel.GetProbAttenuationCurve(Period, Magnitude, Depth, N, NormalVector, RuptureSize, XDistance)

                ' Quantiles 0.16 and 0.84 bracket the median by about one standard deviation for a
                ' normal residual. Disp holds the lower curve and desv the upper one.
                For i As Integer = 1 To N
                    R(i) = probCurv(i).X
                    med(i) = probCurv(i).A.InverseCDF(0.5)
                    Disp(i) = probCurv(i).A.InverseCDF(0.16)
                    desv(i) = probCurv(i).A.InverseCDF(0.84)
                Next

                ' Log-type residual distributions get exponential tick labels and the last
                ' DibujaEnBM flag set; Normal gets fixed-point labels; any other type keeps
                ' exponential labels with the flag off.
                Select Case MyModel.ResidualDistribution
                    Case TipoDistribucion.LogLaplace, TipoDistribucion.LogNormal, TipoDistribucion.LogWeibull
                        pDeceed = True
                        Formato = "0E+00"
                    Case TipoDistribucion.Normal
                        pDeceed = False
                        Formato = "#.0"
                    Case Else
                        pDeceed = False
                        Formato = "0E+00"
                End Select


                ' create the graph

                Dim Graf As New MiniGRAPH(2, Color.Chocolate, Color.Beige, "0E+00", Formato, XDistance.ToString & " " & "Distance (Km)", "Intensity")

                Dim Cur1 As New Curva(2, Color.Red)
                Dim Cur2 As New Curva(1, Color.Green)
                Dim Cur3 As New Curva(1, Color.Green)

                Cur1.SetValues(R, med, 0)
                Cur2.SetValues(R, desv, 0)
                Cur3.SetValues(R, Disp, 0)

                Graf.AddCurva(Cur1)
                Graf.AddCurva(Cur2)
                Graf.AddCurva(Cur3)

                Graf.DibujaEnBM(width, height, New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular, GraphicsUnit.Point), True, True, True, pDeceed)

                ' The bitmap is written to disk only when a base name is given, with "-ATN.bmp"
                ' appended; the same bitmap is returned either way.
                If fileBaseName <> "" Then Graf.BM.Save(fileBaseName & "-ATN.bmp", System.Drawing.Imaging.ImageFormat.Bmp)

                Return Graf.BM

            Catch ex As Exception
                ' Any failure while computing or drawing, including a model member that throws,
                ' ends up as a single message here instead of propagating.
                errors.Add("Impossible to plot the attenuation curves. Reason: " & ex.Message)
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Draws the median and the 16% and 84% quantiles against period at one magnitude, distance
        ''' and depth. It returns the bitmap, or Nothing with messages in errores.
        ''' </summary>
        Public Overridable Function DrawSpectrum(ByVal Magnitude As Double, ByVal Distance As Double, ByVal depth As Double, _
                                                ByVal Periods() As Double, ByVal width As Integer, ByVal height As Integer, _
                                                 ByRef errores As ArrayList, ByVal fileBaseName As String, ByVal NormalVector As PointType, _
                                                 ByVal RuptureSize As Double) As System.Drawing.Bitmap Implements AttenuationInterfaces.IOuterAttenuationModel.DrawSpectrum

            errores.Clear()


            ' Negative depth is rejected before any geometry is built.
            If depth < 0 Then
                errores.Add("Depth must be equal or greater than 0")
            End If

            If errores.Count > 0 Then Return Nothing

            Try

                Dim MyModel As IAttenuationModel = Me

                'adquires the probabilistic espectrum curve
                Dim Curve() As ProbCurve = GetProbSpectrum(Magnitude, Distance, depth, Periods, NormalVector, RuptureSize)


                ' Curve has the same upper bound as Periods, so the Periods array can serve
                ' directly as the X series below.
                Dim N As Integer = UBound(Curve)
                Dim med(N) As Double
                Dim desv(N) As Double
                Dim Disp(N) As Double



                ' Out-of-range periods carry the default random variable from GetProbSpectrum, and
                ' their quantiles are plotted like any other.
                For i As Integer = 1 To N
                    med(i) = Curve(i).A.InverseCDF(0.5)
                    Disp(i) = Curve(i).A.InverseCDF(0.16)
                    desv(i) = Curve(i).A.InverseCDF(0.84)
                Next


                ' create the graph

                Dim Graf As New MiniGRAPH(2, Color.Chocolate, Color.Beige, "0.000", "0.0E+00", "Period", "Intensity")

                Dim Cur1 As New Curva(2, Color.Red)
                Dim Cur2 As New Curva(1, Color.Green)
                Dim Cur3 As New Curva(1, Color.Green)

                Cur1.SetValues(Periods, med, 0)
                Cur2.SetValues(Periods, desv, 0)
                Cur3.SetValues(Periods, Disp, 0)

                Graf.AddCurva(Cur1)
                Graf.AddCurva(Cur2)
                Graf.AddCurva(Cur3)

                ' The remark shows the requested distance as passed in, before any clamping to the
                ' model minimum.
                Graf.SetRemark(MyModel.DistanceType.ToString & "=" & Format(Distance, "0.0 Km"))

                Graf.DibujaEnBM(width, height, New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular, GraphicsUnit.Point), True, True, False, False)

                ' Saved only when a base name is given, with "-SPC.bmp" appended.
                If fileBaseName <> "" Then Graf.BM.Save(fileBaseName & "-SPC.bmp", System.Drawing.Imaging.ImageFormat.Bmp)

                Return Graf.BM

            Catch ex As Exception
                errores.Add("Error drawing spectrum: " & ex.Message)
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Evaluates getAccelerationIndexedPeriod at the tabulated periods around Period and
        ''' interpolates between them; then the median is divided by the units coefficient and the
        ''' result truncated with the sigma truncation parameter.
        ''' </summary>
        Public Overridable Function getAcceleration(ByVal Period As Double, ByVal SiteKn As PointType, ByVal SiteInDegrees As PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria Implements IAttenuationModel.getAcceleration
            ' T1 and T2 are the bracketing tabulated periods, and I1 and I2 their indices. They
            ' are equal when Period is tabulated, and the helper throws when Period is outside the
            ' table.
            Dim T1, T2 As Double
            Dim I1, I2 As Integer
            SacaPeriodosInterpolacion(Period, T1, T2, I1, I2)
            Dim VA As VariableAleatoria = getAccelerationIndexedPeriod(I1, SiteKn, hypocenter)
            ' Between tabulated periods the two evaluations are blended linearly in period. For
            ' example, with periods 0.2 and 0.5 and Period 0.3, the result is one third of the way
            ' from the first to the second.
            If I1 <> I2 Then VA = InterExtraPolate(Period, VA, T1, getAccelerationIndexedPeriod(I2, SiteKn, hypocenter), T2)
            ' Only the central value is scaled; dispersion is unchanged. With the default
            ' coefficient 1 the median is left as computed.
            VA.Central = VA.Central / UnitsCoefficient
            ' Truncation runs after scaling, so a positive sigma-truncation cap, which Trunca also
            ' divides by the coefficient, is in the same units as the median.
            Return Trunca(VA, SigmaTruncation)
        End Function

        ''' <summary>
        ''' Models tabulated by period override this; the others override getAcceleration.
        ''' </summary>
        Public Overridable Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria Implements IAttenuationModel.getAccelerationIndexedPeriod
            ' The base has no tabulation, so a model that overrides neither this nor
            ' getAcceleration fails here on its first evaluation.
            Throw New NotImplementedException(Me.GetType.Name & " has no getAccelerationIndexedPeriod")
        End Function

        Public ReadOnly Property BriefDescription() As String Implements IAttenuationModel.BriefDescription
            Get
                Return "Not available"
            End Get
        End Property

        ''' <summary>
        ''' The base always reports zero; GetHypocenterAndSite and the curve bounds therefore start
        ''' from the smallest offsets unless a model supplies its own value.
        ''' </summary>
        Public ReadOnly Property MinimumValidDistance() As Double Implements IAttenuationModel.MinimumValidDistance
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Reports the current sigma truncation value as text, so it follows any change made
        ''' through SetParameters.
        ''' </summary>
        Public ReadOnly Property TruncationCoefficients() As String Implements IAttenuationModel.TruncationCoefficients
            Get
                Return CStr(SigmaTruncation)
            End Get
        End Property

#End Region

#Region " Members each model class implements itself "

        ''' <summary>
        ''' Each member in this region only throws; a model must implement it for the interface, and
        ''' callers such as Description and the drawing methods catch the resulting exception.
        ''' </summary>
        Private ReadOnly Property DistanceType() As TipoDistancia Implements IAttenuationModel.DistanceType
            Get
                Throw New NotImplementedException(Me.GetType.Name & ".DistanceType")
            End Get
        End Property

        Private ReadOnly Property TectonicRegion() As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements IAttenuationModel.TectonicRegion
            Get
                Throw New NotImplementedException(Me.GetType.Name & ".TectonicRegion")
            End Get
        End Property

        Private ReadOnly Property OriginalUnits() As String Implements IAttenuationModel.OriginalUnits
            Get
                Throw New NotImplementedException(Me.GetType.Name & ".OriginalUnits")
            End Get
        End Property

        Private ReadOnly Property MaximumValidDistance() As Double Implements IAttenuationModel.MaximumValidDistance
            Get
                Throw New NotImplementedException(Me.GetType.Name & ".MaximumValidDistance")
            End Get
        End Property

        Private ReadOnly Property MinimumValidMagnitude() As Double Implements IAttenuationModel.MinimumValidMagnitude
            Get
                Throw New NotImplementedException(Me.GetType.Name & ".MinimumValidMagnitude")
            End Get
        End Property

        Private ReadOnly Property MaximumValidMagnitude() As Double Implements IAttenuationModel.MaximumValidMagnitude
            Get
                Throw New NotImplementedException(Me.GetType.Name & ".MaximumValidMagnitude")
            End Get
        End Property

        Private ReadOnly Property ShortName() As String Implements IAttenuationModel.ShortName
            Get
                Throw New NotImplementedException(Me.GetType.Name & ".ShortName")
            End Get
        End Property

        Private ReadOnly Property PhysicalDimension() As DimensionClasses.Dimensione Implements IAttenuationModel.PhysicalDimension
            Get
                Throw New NotImplementedException(Me.GetType.Name & ".PhysicalDimension")
            End Get
        End Property

        Private ReadOnly Property ResidualDistribution() As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
            Get
                Throw New NotImplementedException(Me.GetType.Name & ".ResidualDistribution")
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Returns the parameter objects themselves, in the Hashtable's enumeration order, which is
        ''' not the order they were added.
        ''' </summary>
        Public Function getParameters() As ArrayList Implements AttenuationInterfaces.IOuterAttenuationModel.getParameters
            'devuelve la lista de parámetros en un array
            Dim IE As IEnumerator
            Dim IC As ICollection = mvarParameters.Values
            IE = IC.GetEnumerator
            Dim res As New ArrayList
            IE.Reset()

            While IE.MoveNext
                res.Add(IE.Current)
            End While
            Return res
        End Function

        ''' <summary>
        ''' Unknown names throw a plain Exception instead of returning Nothing.
        ''' </summary>
        Public ReadOnly Property Parameter(ByVal key As String) As IParameter Implements IAttenuationModel.Parameter
            Get
                If mvarParameters.ContainsKey(key) Then
                    Return CType(mvarParameters(key), IParameter)
                Else
                    Throw New Exception("Parameter " & key & " does not exist")
                End If
            End Get
        End Property

        ''' <summary>
        ''' Applies each entry to the parameter of the same trimmed name and returns the messages;
        ''' an empty list means every value was accepted.
        ''' </summary>
        Public Function SetParameters(ByVal newParameters As Hashtable) As ArrayList Implements AttenuationInterfaces.IOuterAttenuationModel.SetParameters
            'asigna los parámetros de una hash table

            Dim r As New ArrayList
            For Each nd As DictionaryEntry In newParameters
                ' Keys are trimmed before lookup, so " Sigma truncation " matches the stored
                ' "Sigma truncation".
                If mvarParameters.ContainsKey(Trim(nd.Key.ToString())) Then
                    Dim existingParam As IParameter
                    existingParam = CType(mvarParameters(Trim(nd.Key.ToString())), IParameter)
                    Try
                        ' The parameter's own setter decides validity; its exception message is
                        ' collected and the loop goes on to the next entry.
                        existingParam.Value = nd.Value
                    Catch ex As Exception
                        r.Add(ex.Message)
                    End Try
                    ' Reached for every known name, including ones whose assignment threw just
                    ' above.
                    mvarHasChanged = True
                Else
                    ' Unknown names change nothing and are reported with the model's user name.
                    r.Add("Parameter " & nd.Key.ToString & " does not exist in model " & UserName)
                End If
            Next
            Return r
        End Function

        ''' <summary>
        ''' Setting the name marks the model as changed, as parameter updates do.
        ''' </summary>
        Property UserName() As String Implements AttenuationInterfaces.IOuterAttenuationModel.UserName
            Get
                Return mvarUserName
            End Get
            Set(ByVal Value As String)
                mvarUserName = Value
                mvarHasChanged = True
            End Set
        End Property

        ReadOnly Property NumParameters() As Integer Implements AttenuationInterfaces.IOuterAttenuationModel.NumParameters
            Get
                Return mvarParameters.Count
            End Get
        End Property

        ''' <summary>
        ''' Set to False only by outside code; within this class it goes only from False to True.
        ''' </summary>
        Property HasChanged() As Boolean Implements AttenuationInterfaces.IOuterAttenuationModel.HasChanged
            Get
                Return mvarHasChanged
            End Get
            Set(ByVal Value As Boolean)
                mvarHasChanged = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns one message per parameter whose current value its parameter class rejects; an
        ''' empty list means all values pass.
        ''' </summary>
        Public Overridable Function Validate() As ArrayList Implements AttenuationInterfaces.IOuterAttenuationModel.Validate
            Dim iEnum As IEnumerator
            Dim iColl As ICollection = mvarParameters.Keys
            Dim sParameter As IParameter
            Dim pClass As IParameterClass
            Dim val As ArrayList = New ArrayList
            iEnum = iColl.GetEnumerator
            iEnum.Reset()
            Do While iEnum.MoveNext
                sParameter = CType(mvarParameters(iEnum.Current), IParameter)
                pClass = sParameter.getParameterClass()
                ' The False argument is passed through unchanged to each parameter class's check.
                If Not pClass.isValidValue(sParameter.Value, False) Then
                    val.Add("Invalid value for parameter " & sParameter.Name)
                End If
            Loop
            Return val
        End Function

        ''' <summary>
        ''' Builds a new name-to-value table, so adding or removing keys in the result does not
        ''' touch the model's parameters.
        ''' </summary>
        Public Function getParameterHashTable() As Hashtable Implements AttenuationInterfaces.IOuterAttenuationModel.getParameterHashTable
            'retorna la hash table de parámetros
            Dim iEnum As IDictionaryEnumerator
            Dim nd As DictionaryEntry
            Dim res As New Hashtable
            iEnum = mvarParameters.GetEnumerator()
            While iEnum.MoveNext
                nd = CType(iEnum.Current, DictionaryEntry)
                ' Goes through Parameter for each key taken from the table itself, so the lookup
                ' cannot miss.
                res.Add(nd.Key, Me.Parameter(nd.Key.ToString).Value)
            End While

            Return res
        End Function

        ''' <summary>
        ''' The bounds are inclusive, and the same ones make SacaPeriodosInterpolacion throw outside
        ''' them; mvarPeriodo must be loaded.
        ''' </summary>
        Function IsValidPeriod(ByVal period As Double) As Boolean Implements AttenuationInterfaces.IOuterAttenuationModel.IsValidPeriod
            If period >= mvarPeriodo(1) And period <= mvarPeriodo(NumPeriods) Then
                Return True
            Else : Return False
            End If
        End Function

        ''' <summary>
        ''' Equals the count of tabulated periods because element 0 is unused.
        ''' </summary>
        ReadOnly Property NumPeriods() As Integer Implements AttenuationInterfaces.IOuterAttenuationModel.NumPeriods
            Get
                Return UBound(mvarPeriodo)
            End Get
        End Property


        Public ReadOnly Property MaxValidPeriod() As Double Implements AttenuationInterfaces.IOuterAttenuationModel.MaxValidPeriod
            'valor maximo de periodo válido
            Get
                Return mvarPeriodo(NumPeriods())
            End Get
        End Property

        Public ReadOnly Property MinValidPeriod() As Double Implements AttenuationInterfaces.IOuterAttenuationModel.MinValidPeriod
            'valor minimo de periodo valido
            Get
                Return mvarPeriodo(1)
            End Get
        End Property

        Public Overridable ReadOnly Property IsGAF() As Boolean Implements AttenuationInterfaces.IOuterAttenuationModel.IsGAF
            Get
                'por defecto los modelos provisionales devuelven false
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Finds the tabulated periods that bracket Tdeseado and returns them with their indices.
        ''' An exact match returns the same period and index twice; otherwise the indices are
        ''' consecutive, with TInicial below and TFinal above. The table must be ascending.
        ''' </summary>
        Protected Sub SacaPeriodosInterpolacion(ByVal Tdeseado As Double, ByRef TInicial As Double, ByRef TFinal As Double, ByRef MInicial As Integer, ByRef MFinal As Integer)
            'determina los periodos extremos en que debe realizarse la interpolacion logaritmica

            Dim J As Integer
            Dim I As Integer
            Dim K As Integer

            ' An exact match is found first, so a tabulated period is never interpolated even when
            ' it is the first or last entry.
            For J = 1 To NumPeriods()
                If mvarPeriodo(J) = Tdeseado Then
                    I = J
                    K = J
                    TInicial = mvarPeriodo(I)
                    TFinal = mvarPeriodo(K)
                    MInicial = I
                    MFinal = K
                    Exit Sub
                End If
            Next
            ' Periods outside the table throw here, which is why callers check IsValidPeriod or
            ' the valid period range first.
            If Tdeseado < mvarPeriodo(1) Then
                Throw New InvalidCastException("At attempt was made to compute intensity for a period too short: T=" & Tdeseado)

            ElseIf Tdeseado > mvarPeriodo(NumPeriods) Then
                Throw New InvalidCastException("At attempt was made to compute intensity for a period too long: T=" & Tdeseado)

            Else
                ' The first tabulated period above Tdeseado is the upper bracket. For the table
                ' 0.1, 0.2, 0.5 and T = 0.3 that is J = 3, giving indices 2 and 3.
                For J = 2 To NumPeriods()
                    If mvarPeriodo(J) > Tdeseado Then
                        I = J - 1
                        K = J
                        Exit For
                    End If
                Next
            End If
            TInicial = mvarPeriodo(I)
            TFinal = mvarPeriodo(K)
            MInicial = I
            MFinal = K
        End Sub

        ''' <summary>
        ''' Marks the random variable as truncated according to the sign of truncParameter and sets
        ''' its bounds; the returned variable is the same one that was passed in.
        ''' </summary>
        Protected Function Trunca(ByVal acelOriginal As VariableAleatoria, ByVal truncParameter As Double) As VariableAleatoria
            'Trunca la variable aleatoria acelOrginal de forma que:

            '-si sigmaTruncation=0 => no hay truncacion
            '-Si sigmaTruncation>0 => truncamiento unilateral
            '-si sigmaTruncation<0 => truncamiento bilateral

            Dim newAccel As VariableAleatoria = acelOriginal
            Dim sigmaTruncation As Double = truncParameter


            ' Zero means no truncation; Xmin and Xmax are left as they were.
            If sigmaTruncation = 0 Then
                newAccel.Truncada = False

                'truncamiento unilateral hacia la derecha
            ElseIf sigmaTruncation > 0 Then
                ' A positive parameter is an absolute upper cap, divided by the units coefficient
                ' so that it matches the scaled median: 2 with coefficient 1 gives Xmax = 2. The
                ' lower bound is 0 for log types and ten dispersions below the centre for Normal.
                newAccel.Truncada = True
                With newAccel
                    Select Case .Tipo
                        Case TipoDistribucion.LogLaplace _
                        , TipoDistribucion.LogNormal, TipoDistribucion.LogWeibull
                            .Xmin = 0
                        Case TipoDistribucion.Normal
                            .Xmin = acelOriginal.Central - 10 * acelOriginal.Dispersion
                    End Select
                    .Xmax = truncParameter / UnitsCoefficient
                End With

            ElseIf sigmaTruncation < 0 Then
                ' A negative parameter caps at |parameter| dispersions above the centre. A
                ' distribution type not listed below is marked truncated but keeps its bounds.
                newAccel.Truncada = True
                With newAccel
                    Select Case .Tipo
                        ' Multiplicative cap: parameter -3, dispersion 0.6 and central 0.2 give
                        ' Xmax = exp(1.8) * 0.2, about 1.21.
                        Case TipoDistribucion.LogNormal
                            .Xmin = 0
                            ' For LogNormal the cap is multiplicative, as for LogLaplace.
                            .Xmax = Math.Exp(Math.Abs(truncParameter) * acelOriginal.Dispersion) * acelOriginal.Central
                        ' LogWeibull uses an additive cap on the central value, unlike the
                        ' multiplicative one for LogNormal and LogLaplace.
                        Case TipoDistribucion.LogWeibull
                            .Xmin = 0
                            .Xmax = acelOriginal.Central + Math.Abs(truncParameter) * acelOriginal.Dispersion
                        Case TipoDistribucion.LogLaplace
                            .Xmin = 0
                            .Xmax = Math.Exp(Math.Abs(truncParameter) * acelOriginal.Dispersion) * acelOriginal.Central
                        ' For Normal, both bounds are additive around the centre: ten dispersions
                        ' below and |parameter| dispersions above.
                        Case TipoDistribucion.Normal
                            .Xmin = acelOriginal.Central - 10 * acelOriginal.Dispersion
                            .Xmax = acelOriginal.Central + Math.Abs(truncParameter) * acelOriginal.Dispersion
                    End Select
                End With
            End If
            Return newAccel
        End Function

        ''' <summary>
        ''' Combines the random variables at the bracketing periods into one at T. The result has
        ''' VA1's distribution type.
        ''' </summary>
        Protected Function InterExtraPolate(ByVal T As Double, ByVal VA1 As VariableAleatoria, ByVal T1 As Double, _
                                                   ByVal VA2 As VariableAleatoria, ByVal T2 As Double) As VariableAleatoria
            'realiza la inter/extrapolacion de los parámetros aleatorios: la primera variable VA1 corresponde al 
            'periodo más pequeño (T1), la VA2 al periodo mayor (T2)

            Dim VA As New VariableAleatoria(VA1.Tipo)

            ' Beyond the last tabulated period, the median falls off as T^-2 from VA1: with T1 = 2
            ' and T = 4 it is a quarter of VA1's, and the dispersion is kept.
            If T > mvarPeriodo(NumPeriods) Then
                'suponemos que se produce una caida como T^-2 para el valor central
                VA.Central = VA1.Central * (T1 * T1) / (T * T)
                VA.Dispersion = VA1.Dispersion
            Else
                ' Identical endpoints return VA1 itself, which also covers T1 = T2 without
                ' dividing by zero.
                If VA1.Central = VA2.Central And VA1.Dispersion = VA2.Dispersion Then
                    VA.Central = VA1.Central
                    VA.Dispersion = VA1.Dispersion
                    Return VA1
                Else
                    ' Linear in period for both median and dispersion. Centrals 0.4 at T1 = 0.2
                    ' and 0.1 at T2 = 0.5 give 0.3 at T = 0.3.
                    VA.Central = VA1.Central + (T - T1) * (VA2.Central - VA1.Central) / (T2 - T1)
                    VA.Dispersion = VA1.Dispersion + (T - T1) * (VA2.Dispersion - VA1.Dispersion) / (T2 - T1)
                End If
            End If
            Return VA
        End Function

        ''' <summary>
        ''' Lists the model's properties as labelled lines. Before the periods are loaded, it shows
        ''' placeholders for values that need the model file and marks the rest as defaults.
        ''' </summary>
        Public ReadOnly Property Description() As ArrayList Implements AttenuationInterfaces.IOuterAttenuationModel.Description
            Get

                'returns a string array with the description of the attenuation model class
                Dim theString As New ArrayList

                Try

                    Dim MyModel As IAttenuationModel = Me

                    ' No period table means no model file has been read, so period ranges and
                    ' file-dependent facts are not queried.
                    If mvarPeriodo Is Nothing Then

                        theString.Add("Brief description: Not available until reading model file")
                        theString.Add("Original units: Not available until reading model file")
                        theString.Add("Dimension (by default): " & MyModel.PhysicalDimension.name)
                        theString.Add("Spectral period range: Not available until reading model file")
                        theString.Add("Valid distance range: Not available until reading model file")
                        theString.Add("Valid magnitude range: Not available until reading model file")
                        theString.Add("Type of distance metric (by default): " & MyModel.DistanceType.ToString)
                        theString.Add("Residuals distribution (by default): " & MyModel.ResidualDistribution.ToString)
                        theString.Add("Tectonic region (by default): " & MyModel.TectonicRegion.ToString)


                    Else

                        theString.Add("Brief description: " & MyModel.BriefDescription)
                        theString.Add("Original units: " & MyModel.OriginalUnits)
                        theString.Add("Dimension: " & MyModel.PhysicalDimension.name)
                        theString.Add("Spectral period range: " & MyModel.MinValidPeriod & " to " & MyModel.MaxValidPeriod)
                        theString.Add("Valid distance range: " & MyModel.MinimumValidDistance & " to " & MyModel.MaximumValidDistance)
                        theString.Add("Valid magnitude range: " & MyModel.MinimumValidMagnitude & " to " & MyModel.MaximumValidMagnitude)
                        theString.Add("Type of distance metric: " & MyModel.DistanceType.ToString)
                        theString.Add("Residuals distribution: " & MyModel.ResidualDistribution.ToString)
                        theString.Add("Tectonic region: " & MyModel.TectonicRegion.ToString)

                    End If

                    Return theString

                Catch
                    ' A member that throws leaves the lines already added in place, and this note
                    ' is appended after them.
                    theString.Add("Object " & ToString() & " does not implement all methods of IAttenuationModel")

                    Return theString
                End Try
            End Get


        End Property

        Public Shared ReadOnly Property SigmaTruncationName() As String
            Get
                Return "Sigma truncation"
            End Get
        End Property

        Public Shared ReadOnly Property UnitsCoefficientName() As String
            Get
                Return "Units coefficient"
            End Get
        End Property

        ''' <summary>
        ''' Read by getAcceleration and Trunca on each evaluation. The parameter's Value is
        ''' converted to Double, and a model without the entry throws instead of returning a
        ''' default.
        ''' </summary>
        Public ReadOnly Property UnitsCoefficient() As Double

            Get
                If mvarParameters.ContainsKey(UnitsCoefficientName) Then
                    Return Me.Parameter(UnitsCoefficientName).Value
                Else
                    Throw New InvalidCastException("This instance of BaseAttenuation does not contain parameter Units coefficient")
                End If
            End Get
        End Property

        ''' <summary>
        ''' Zero means no truncation, a positive value is an absolute cap and a negative value is a
        ''' number of dispersions; Trunca interprets the sign.
        ''' </summary>
        Public ReadOnly Property SigmaTruncation() As Double

            Get
                If mvarParameters.ContainsKey(SigmaTruncationName) Then
                    Return Me.Parameter(SigmaTruncationName).Value
                Else
                    Throw New InvalidCastException("This instance of BaseAttenuation does not contain parameter Sigma truncation")
                End If
            End Get

        End Property

    End Class
End Namespace
