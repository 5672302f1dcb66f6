Imports Crisis2008.GeneralClasses.HazardModel
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.Seismicity
Imports Crisis.Geometry
Imports WELTEZO.SiteEffects
Imports WELTEZO.FileTypes
Imports WELTEZO.RandomFunctions


Partial Public Class HazardModel


    ''' <summary>
    ''' Evento que se lanza cuando se ha calculado la peligrosidad en un punto determinado.
    ''' </summary>
    Public Event SiteIsFinished As SiteIsFinishedEventHandler
    ''' <summary>
    ''' Se lanza con el tanto por ciento completado de posibles fuentes (clases de distancia) que han generado una Rk en un cálculo discrecionalizado.
    ''' </summary>
    Public Event DisRegionIsFinished As DisRegionIsFinishedEventHandler

    ''' <summary>
    ''' Curva que almacena el tiempo estimado de cómputo para cada punto del mallado
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public CTimeEstimated As WELTEZO.MiniGraph.Curva


    Private mvarIsRunning As Boolean
    Private mvarTimeElapsed As Double
    Private mvarTimeRemaining As Double
    ''' <summary>
    ''' This is polled after each grid site. The run stops only between sites, never in the
    ''' middle of one.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public KillProcess As Boolean

    Private mvarFACT_MIN As Double
    Private mvarDIST_MIN As Double
    Private mvarRMAX As Double

    Private mvarCurrentNTf As Integer
    Private mvarOspec() As Ordenadas        'Array implementado La primera componente (0), no se utiliza (para consitencia entre el IS y la clase)

    ''' <summary>
    ''' Modelos predictivos de movimiento fuerte de tierra (peso de cada modelo)
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public AttMod() As NewAttenuation.AttenuationInterfaces.IAttenuationModel
    ''' <summary>
    ''' Malla computacional.
    ''' </summary>
    Public ComputationalGrid As MallaCalculo
    ''' <summary>
    ''' Regiones sismotectónicas que componen este modelo. 
    ''' </summary>
    Public Reg() As RegionSismo

    ''' <summary>
    ''' This is shared by all instances, so changing it affects every model.
    ''' </summary>
    Public Shared SmxPercentiles() As Double

#Region "Peligrosidad en un punto"

    ''' <summary>
    ''' Devuelve la división en clases de distancia y magnitud del mapa de peligrosidad que sufre en un sitio dado (mapa de desagregación del peligro sísmico)
    ''' </summary>
    ''' <param name="probLevel">Probabilidad de no excedencia cuando fixedProbability es True, 
    ''' o probabilidad de excedencia (hazard level) cuando fixedProbability es False</param>
    ''' <param name="intLevel">Nivel de intensidad cuando fixedProbability es True, o probabilidad de excedencia (hazard level) cuando fixedProbability es False</param>
    ''' <param name="fixedProbability">True si se fija Pne (para la que se calcula la intensidad) o se False si se fija hl, para la que se calcula la intensidad</param>
    ''' <param name="Ptot">Peligrosidad total, calculada en el intervalo de magnitudes y distancias introducido</param>
    ''' <param name="epsilon">Percentil de la dispersión devuelto al sumar a ln(intLevel) eps*sigma_tot </param>
    ''' <param name="NRdes">Número de clases de distancia</param>
    ''' <param name="Mmin">Magnitud mínima del intervalo (se redefine en el caso de que sea menor que la mínima de la región)</param>
    ''' <param name="Mmax">Magnitud máxima del intervalo (se redefine en el caso de que sea mayor que la de la región)</param>
    ''' <param name="NMDes">Número de clases de magnitud</param>
    ''' <param name="Rmin">Distancia mínima del intervalo</param>
    ''' <param name="Rmax">Distancia máxima del intervalo</param>
    ''' <returns>Lista de errores; vacía si el cálculo ha sido satisfactorio</returns>
    <Runtime.CompilerServices.MethodImplAttribute(Runtime.CompilerServices.MethodImplOptions.NoOptimization Or Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function WriteDissagregatedHazardJPG(ByVal Sitio As Crisis.Geometry.PointType, ByRef probLevel As Double, ByRef intLevel As Double, ByVal fixedProbability As Boolean, ByVal numPeriod As Integer, ByVal numTimeFrame As Integer, ByVal epsilon As Double, ByVal Mmin As Double, ByVal Mmax As Double, ByVal NmDes As Integer, ByVal Rmin As Double, ByVal Rmax As Double, ByVal NRdes As Integer, ByRef Ptot As Double, ByVal width As Integer, ByVal height As Integer, ByVal colorStru As Crisis.Graph2.ColorStructure, ByVal scaleWidth As Integer, ByVal scaleHeight As Integer, ByRef autoScale As Boolean, ByRef Pmin As Double, ByRef Pmax As Double, ByRef g As WELTEZO.MiniGraph.MiniGRAPH, ByVal bmpBaseName As String, Optional ByVal desFileName As String = "") As ArrayList

        ' Validation fills in the level that was not fixed (intLevel when fixedProbability is
        ' True, otherwise probLevel). Both values are ByRef, so the caller gets the computed
        ' one back. On a list-type model it also moves Sitio to the nearest listed site.
        Dim errors As ArrayList = ValidateDataForDIS(numPeriod, numTimeFrame, epsilon, fixedProbability, probLevel, intLevel, Sitio, Mmin, Mmax, NmDes, Rmin, Rmax, NRdes)

        If errors.Count > 0 Then Return errors
        errors.Clear()

        ' The interval is clipped to the model's range. For example, a requested Mmin of 4.0
        ' with a model minimum of 4.5 becomes 4.5, and Rmin is never negative.
        Dim Mmin2 As Double = Math.Max(Mmin, Me.MinimumMagnitude)
        Dim Mmax2 As Double = Math.Min(Mmax, Me.MaximumMagnitude)
        Dim Rmin2 As Double = Math.Max(Rmin, 0)
        Dim Rmax2 As Double = Math.Min(Rmax, Me.MaximumIntegrationDistance)

        'Creamos el fichero de discretización en magnitud y distancia
        Dim g2 As WELTEZO.FileTypes.ModGRN = Me.GetDisGrid(numPeriod, numTimeFrame, intLevel, NRdes, NmDes, Rmin2, Rmax2, Mmin2, Mmax2, epsilon, Sitio, Ptot)

        ' With autoScale the grid's own range is returned through Pmin and Pmax. Otherwise the
        ' caller's bounds set the colour range.
        If autoScale Then
            Pmin = g2.Zlo
            Pmax = g2.Zhi
        End If

        g2.SetZlo(CDbl(Pmin))
        g2.SetZhi(CDbl(Pmax))

        g = New WELTEZO.MiniGraph.MiniGRAPH(2, Drawing.Color.Brown, Drawing.Color.White, "0", "0.00", DisaggregationDistance.ToString & " distance (Km)", "Magnitude")
        g.SetScale(g2.Xlo, g2.Xhi, g2.Nx, g2.Ylo, g2.Yhi, g2.Ny)

        Dim malla As New WELTEZO.MiniGraph.Malla(g2, colorStru)
        g.AddMalla(malla)

        ' Images are written only when a base name is given. The map goes to "-dhm.bmp" and
        ' its colour scale to "-dhs.bmp".
        If bmpBaseName <> "" Then
            g.DibujaEnBM(width, height, New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 8, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point), False, False, False, False)
            g.BM.Save(bmpBaseName & "-dhm.bmp", Drawing.Imaging.ImageFormat.Bmp)
            Dim g3 As Crisis.Graph2.GraficaWELTEZO = FuncionesDibujo.DibujaEscalaMapaPeligro(scaleWidth, scaleHeight, Pmin, Pmax)
            g3.BM.Save(bmpBaseName & "-dhs.bmp", Drawing.Imaging.ImageFormat.Bmp)
        End If


        ' Write errors are added to the returned list rather than thrown. The file is always
        ' closed in Finally.
        If desFileName <> "" Then

            Dim numFile As Integer

            numFile = FreeFile()
            Dim i, j As Integer

            Try

                FileOpen(numFile, desFileName, OpenMode.Output)

                PrintLine(numFile, My.Application.Info.ProductName & "  Version " & My.Application.Info.Version.ToString)
                PrintLine(numFile, My.Computer.Clock.LocalTime)
                PrintLine(numFile, "  ")
                PrintLine(numFile, Me.TitGen)
                PrintLine(numFile, "  ")
                PrintLine(numFile, "  ")

                If Me.ComputationalGrid.TipoSites = Crisis2008.Enumeraciones.Enumeraciones.TipoSitios.Lista Then
                    Dim ii As Drawing.Point
                    ii = Me.ComputationalGrid.SacaIndices(Sitio, TipoInterpolacion.BILINEAL)

                    PrintLine(numFile, "Site: " & Text.NumberRightJustified(Sitio.x, "#0.0000", 10) & "   " & Text.NumberRightJustified(Sitio.y, "#0.0000", 10))
                    ' Only the X component of the indices is used to pick the site's city and
                    ' state.
                    PrintLine(numFile, "   " & Me.ComputationalGrid.Site_List(ii.X).Ciudad & "  " & Me.ComputationalGrid.Site_List(ii.X).Estado)
                    PrintLine(numFile, "Period No.        : " & Text.NumberRightJustified(numPeriod, "#", 9))
                    PrintLine(numFile, "Period            : " & Text.NumberRightJustified(Periods(numPeriod), "0.000", 9))
                    PrintLine(numFile, "Time frame No.    : " & Text.NumberRightJustified(numTimeFrame, "#", 9))
                    PrintLine(numFile, "Intensity level   : " & Text.NumberRightJustified(intLevel, "0.000E+00", 9))
                    PrintLine(numFile, "Probabilitiy level: " & Text.NumberRightJustified(probLevel, "0.000E+00", 9))
                    PrintLine(numFile, "  ")

                Else
                    PrintLine(numFile, "Site: " & Text.NumberRightJustified(Sitio.x, "#0.0000", 10) & "   " & Text.NumberRightJustified(Sitio.y, "#0.0000", 10))
                    PrintLine(numFile, "Period No.        : " & Text.NumberRightJustified(numPeriod, "#", 9))
                    PrintLine(numFile, "Period            : " & Text.NumberRightJustified(Periods(numPeriod), "0.000", 9))
                    PrintLine(numFile, "Time frame No.    : " & Text.NumberRightJustified(numTimeFrame, "#", 9))
                    PrintLine(numFile, "Intensity level   : " & Text.NumberRightJustified(intLevel, "0.000E+00", 9))
                    PrintLine(numFile, "Probabilitiy level: " & Text.NumberRightJustified(probLevel, "0.000E+00", 9))
                    PrintLine(numFile, "  ")
                End If

                ' The header row holds the distance class coordinates. Each following row
                ' starts with a magnitude and then gives one exceedance value per distance
                ' class.
                Print(numFile, "           ")
                For i = 1 To g2.Nx
                    Dim p As Crisis.Geometry.PointType = g2.GetCoordinates(i, 1)
                    Print(numFile, Format(p.x, "  0.000E+00"))
                Next
                PrintLine(numFile, "  ")

                For j = 1 To g2.Ny
                    Dim p As Crisis.Geometry.PointType = g2.GetCoordinates(1, j)
                    Print(numFile, Format(p.y, "  0.000E+00"))
                    For i = 1 To g2.Nx
                        Print(numFile, Format(g2.GetZ(i, j), "  0.000E+00"))
                    Next
                    PrintLine(numFile, "  ")
                Next
            Catch ex As Exception
                errors.Add(ex.Message)
            Finally
                FileClose(numFile)
            End Try

        End If

        Return errors

    End Function



    ''' <summary>
    ''' Calcula el mapa de peligrosidad dividido en clases de distancia y magnitud en una banda espectral y para un incremento de tiempo determinados
    ''' </summary>
    ''' <param name="numPeriod">Número de la banda espectral</param>
    ''' <param name="numTimeFrame">Número de la evolución temporal</param>
    ''' <param name="intLevel">Nivel de intensidad (o probabilidad)</param>
    ''' <param name="NRdes">Número de clases de distancia</param>
    ''' <param name="NMDes">Número de clases de magnitud</param>
    ''' <param name="Rmin">Radio mínimo</param>
    ''' <param name="Rmax">Radio máximo</param>
    ''' <param name="Mmin">Magnitud mínima</param>
    ''' <param name="Mmax">Magnitud máxima</param>
    ''' <param name="epsilon">Percentil de la dispersión devuelto al sumar a ln(intLevel) eps*sigma_tot</param>
    ''' <param name="sitio">Punto del mallado donde se calcula la desagregación</param>
    ''' <param name="Ptot">Devuelve la peligrosidad total, calculada dentro del intervalo</param>
    ''' <returns>Un fichero en el que se ha discretizado el mapa de peligrosidad en magnitud y distancia, con la probabilidad de excedencia de cada clase</returns>
    Public Function GetDisGrid(ByVal numPeriod As Integer, ByVal numTimeFrame As Integer, ByVal intLevel As Double, ByVal NRdes As Integer, ByVal NMDes As Integer, ByVal Rmin As Double, ByVal Rmax As Double, ByVal Mmin As Double, ByVal Mmax As Double, ByVal epsilon As Double, ByVal sitio As PointType, ByRef Ptot As Double) As WELTEZO.FileTypes.ModGRN

        Dim g As WELTEZO.FileTypes.ModGRN, Pex, Pnex As Double


        Dim siteEffects As FTSitioSismo = Nothing
        Dim siteSigmas As FTSitioSismo = Nothing

        Dim effectsGrid As WELTEZO.SiteEffects.MallaEfectosSitioSismo = Me.SiteEffectsGridForSite(sitio)

        If effectsGrid Is Nothing Then
            siteEffects = Nothing
            siteSigmas = Nothing
        Else
            siteEffects = effectsGrid.GetSiteEffects(sitio, Periods)
            siteSigmas = effectsGrid.GetSigmas(sitio, Periods)
            ' Both the effects and the sigmas are read before the grid is closed.
            effectsGrid.Close()
        End If


        g = New WELTEZO.FileTypes.ModGRN(WELTEZO.FileTypes.Enumeraciones.TipoVariable.PROBABILIDAD, NRdes, NMDes, Rmin, Rmax, Mmin, Mmax, 0, 0)


        For i As Integer = 1 To g.Nx
            For j As Integer = 1 To g.Ny
                ' Every cell starts at 1 because it accumulates a product of non-exceedance
                ' probabilities, one factor per event that falls in it. It is turned into
                ' exceedance only after all regions are done.
                g.SetZValue(i, j, 1.0)
            Next
        Next

        Ptot = 1
        For ireg As Integer = 1 To Me.NumRegions
            If Reg(ireg).Activa Then

                Dim r As PointType = sitio.KiloNormaliza(Reg(ireg).KNPoint)
                Dim nmod As Integer = Reg(ireg).GetAttenuationModel(sitio, Me.AttMod)

                Dim epicentralNeighbourhood As List(Of Seismicity.Hypocenter) = Reg(ireg).GetCRISISEventSet(r, sitio, 9, mvarRMAX, mvarFACT_MIN, mvarDIST_MIN, Me.AttMod(nmod))

                'Esto devuelve el conjunto de epicentros que contribuyen a la peligrosidad de e-Rdes
                For Each eve As Seismicity.Hypocenter In epicentralNeighbourhood

                    Dim rockSiteEffectsSet As Double = 0
                    ' This rock value is computed only when the site has effects, and it is
                    ' taken at the model's minimum valid period.
                    If Not siteEffects Is Nothing Then
                        Dim meanT As Double = Me.AttMod(nmod).MinValidPeriod
                        rockSiteEffectsSet = Me.AttMod(nmod).getAcceleration(meanT, r, sitio, eve).Central
                    End If


                    ' The distance uses the DisaggregationDistance measure, which is the same
                    ' one named on the horizontal axis of the plot.
                    Dim x As Double = eve.GetDistance(r, Me.DisaggregationDistance)
                    Dim p As New PointType(x, eve.Magnitud, 0)

                    If g.InsideGrid(p) Then

                        ' Each event is assigned to the nearest class centre, not spread
                        ' between classes.
                        Dim idx As Drawing.Point = g.SacaIndices(p, TipoInterpolacion.VecinoMasCercano)

                        Dim rock_earthquake_accel = Me.AttMod(nmod).getAcceleration(Me.mvarOspec(numPeriod).T, r, sitio, eve)
                        Dim accel = getAccelerationWithSiteEffects(rock_earthquake_accel, numPeriod, rockSiteEffectsSet, siteEffects, siteSigmas)

                        Dim u As Double
                        ' Any other distribution type leaves u at its default of 0.
                        Select Case accel.Tipo

                            Case TipoDistribucion.LogNormal
                                ' For the lognormal case epsilon scales the median
                                ' multiplicatively. For example, Central 0.2, Dispersion 0.5
                                ' and epsilon 1 give 0.2 * e^0.5 ≈ 0.33.
                                u = accel.Central * Math.Exp(epsilon * accel.Dispersion)

                            Case TipoDistribucion.Normal
                                u = accel.Central + epsilon * accel.Dispersion
                                ' This result is kept non-negative.
                                u = Math.Max(u, 0)

                            Case TipoDistribucion.Beta
                                u = accel.Central + epsilon * accel.Dispersion
                                ' Beta PERT values are kept within [0,1].
                                u = Math.Max(u, 0)
                                u = Math.Min(u, 1)

                            Case TipoDistribucion.NORMAL
                                u = accel.Central + epsilon * accel.Dispersion

                        End Select

                        Dim Fu As Double = accel.ProbEx(u)
                        Dim FuMenosDU As Double = accel.ProbEx(intLevel)

                        ' Pne is the chance that intensity exceeds intLevel but not u, so only
                        ' the part of the distribution up to the epsilon-shifted value is
                        ' counted. For example, ProbEx(intLevel) = 0.30 and ProbEx(u) = 0.10
                        ' give 0.20. When u is at or below intLevel the difference is negative
                        ' and is clipped to 0.
                        Dim Pne As Double = Math.Max(FuMenosDU - Fu, 0)
                        Dim tau() As Double = eve.NonExccedanceProbabilityInTExpo(Me.TimeFrames, Pne)
                        ' tau is indexed by numTimeFrame, which validation keeps within
                        ' 1..NumTimeFrames.
                        Dim Pn As Double = CDbl(g.GetZ(idx.X, idx.Y)) * tau(numTimeFrame)

                        g.SetZValue(idx.X, idx.Y, Pn)
                        ' Ptot multiplies only events inside the magnitude-distance grid, so
                        ' the total covers just the requested interval.
                        Ptot = Ptot * tau(numTimeFrame)

                    End If

                Next

            End If

            ' This is also raised for inactive regions, so the percentage always reaches 100.
            ' For example, region 3 of 12 reports 25.
            RaiseEvent DisRegionIsFinished(ireg / Me.NumRegions * 100)

        Next

        g.SetZhi(-10 ^ 20)
        g.SetZlo(10 ^ 20)
        For i As Integer = 1 To g.Nx
            For j As Integer = 1 To g.Ny
                ' Here each cell changes from non-exceedance to exceedance. For example, a
                ' cell product of 0.98 becomes 0.02.
                Pnex = CDbl(g.GetZ(i, j))
                Pex = 1 - Pnex
                g.SetZValue(i, j, Pex)
            Next
        Next
        ' This uses the same conversion as the cells, so Ptot is the exceedance for the whole
        ' interval.
        Ptot = 1 - Ptot

        Return g

    End Function


    ''' <summary>
    ''' Valida si se puede calcular el mapa de peligrosidad
    ''' </summary>
    Private Function ValidateDataForDIS(ByVal numPeriod As Integer, ByVal numTimeFrame As Integer, ByVal epsilon As Double, ByVal fixedProbability As Boolean, ByRef probLevel As Double, ByRef intLevel As Double, ByVal Sitio As PointType, ByVal Mmin As Double, ByVal Mmax As Double, ByVal NMDes As Integer, ByVal RMin As Double, ByVal RMax As Double, ByVal NRdes As Integer) As ArrayList
        Dim salida As New ArrayList
        salida.Clear()

        ' Each validation stage replaces the list and returns early, so only the first failing
        ' stage is reported.
        salida = Me.ValidateData()

        If salida.Count > 0 Then Return salida
        salida.Clear()

        salida = Me.ValidateCanCreateHazardMaps()
        If salida.Count > 0 Then Return salida
        salida.Clear()

        If numTimeFrame < 1 Or numTimeFrame > Me.NumTimeFrames Then
            salida.Add("Selected time frame is out of range")
        End If
        ' Epsilon is accepted in the closed range 0 to 5.
        If epsilon < 0 Or epsilon > 5 Then
            salida.Add("Epsilon value is outside the valid range (0-5)")
        End If

        If numPeriod < 1 Or numPeriod > Me.NumPeriods Then
            salida.Add("Selected period index is out of range")
        Else
            If fixedProbability Then
                ' A probability of exactly 0 or 1 is rejected.
                If probLevel <= 0 Or probLevel >= 1 Then
                    salida.Add("Pobability level must be within (0,1), not including the limits")
                End If
            Else
                ' Ospec is indexed only after numPeriod has been checked to lie within range.
                If intLevel < Me.Ospec(numPeriod).Amin Then salida.Add("Intensity level must be greater or equal than the minimum value given for this spectral ordinate")
                If intLevel > Me.Ospec(numPeriod).Amax Then salida.Add("Intensity level must be smaller or equal than the maximum value given for this spectral ordinate")
            End If
        End If

        ' This stops here so that the site lookup and level computation below run only with
        ' valid period and time frame indices.
        If salida.Count > 0 Then Return salida

        'Errores sobre el punto
        If Me.ComputationalGrid.TipoSites = Crisis2008.Enumeraciones.Enumeraciones.TipoSitios.Lista Then
            ' On list-type models the site is moved to the closest listed site before the check
            ' and the level computation.
            Dim mid As Integer = Me.ComputationalGrid.Site_List.ClosestSiteIndex(Sitio)
            Sitio.IgualaCon(Me.ComputationalGrid.Site_List(mid).Posicion)
        End If
        If Not Me.ComputationalGrid.PuntoFueCalculado(Sitio) Then salida.Add("Requested site is outside the computational grid")

        If Mmin >= Mmax Then salida.Add("Minimum magnitude must be smaller than maximum magnitude")
        If NMDes < 2 Then salida.Add("Number of magnitude classes must be at least 2")
        If RMin >= RMax Then salida.Add("Minimum distance must be smaller than maximum distance")
        If NRdes < 2 Then salida.Add("Number of distance classes must be at least 2")

        Dim extrap As Integer = 0
        If fixedProbability Then
            intLevel = Me.GetIntensityForFixedProbability(Sitio, probLevel, numPeriod, numTimeFrame, extrap)
        Else
            probLevel = Me.GetProbabilityForFixedIntensity(Sitio, intLevel, numPeriod, numTimeFrame, extrap)
        End If
        ' Any extrapolated or uncomputable value rejects the whole request.
        If extrap > 0 Then
            salida.Add("Some probability or intensity values were extrapolated or could not be computed")
            Return salida
        End If

        Return salida

    End Function
    ''' <summary>
    ''' Peligrosidad en un sitio: para cada fuente activa, sus focos alrededor del sitio con las
    ''' tasas de cada magnitud (GetCRISISEventSet, con el modelo de atenuación que toca al sitio,
    ''' polígonos especiales incluidos) y, para cada ordenada espectral y nivel de intensidad, la
    ''' probabilidad de no excedencia en cada marco de tiempo. La fuente 0 es el total. También
    ''' guarda, por ordenada y percentil de SmxPercentiles, la mayor intensidad de los eventos.
    ''' </summary>
    Private Function ComputeHazardForSite(ByVal sitio As PointType) As HazardResults

        Dim results As New HazardResults(NumRegions, NumIntensityPoints, NumPeriods, NumTimeFrames, SmxNeps, False)

        Dim siteEffects As FTSitioSismo = Nothing
        Dim siteSigmas As FTSitioSismo = Nothing
        Dim effectsGrid As MallaEfectosSitioSismo = Me.SiteEffectsGridForSite(sitio)
        If Not effectsGrid Is Nothing Then
            siteEffects = effectsGrid.GetSiteEffects(sitio, Periods)
            siteSigmas = effectsGrid.GetSigmas(sitio, Periods)
            effectsGrid.Close()
        End If

        For ireg As Integer = 1 To Me.NumRegions
            If Not Reg(ireg).Activa Then Continue For

            Dim r As PointType = sitio.KiloNormaliza(Reg(ireg).KNPoint)
            Dim nmod As Integer = Reg(ireg).GetAttenuationModel(sitio, Me.AttMod)
            Dim distanceType As Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia = CType(Me.AttMod(nmod), IInnerAttenuationModel).DistanceType

            ' Nine magnitudes per source, as GetDisGrid and frmEventSet take them, so the
            ' deaggregation adds up to this result.
            For Each eve As Seismicity.Hypocenter In Reg(ireg).GetCRISISEventSet(r, sitio, 9, mvarRMAX, mvarFACT_MIN, mvarDIST_MIN, Me.AttMod(nmod))

                Dim rockSiteEffectsSet As Double = 0
                If Not siteEffects Is Nothing Then
                    rockSiteEffectsSet = Me.AttMod(nmod).getAcceleration(Me.AttMod(nmod).MinValidPeriod, r, sitio, eve).Central
                End If

                For it As Integer = 1 To NumPeriods
                    Dim rock_earthquake_accel = Me.AttMod(nmod).getAcceleration(Me.mvarOspec(it).T, r, sitio, eve)
                    Dim accel As VariableAleatoria = getAccelerationWithSiteEffects(rock_earthquake_accel, it, rockSiteEffectsSet, siteEffects, siteSigmas)

                    For ia As Integer = 1 To NumIntensityPoints
                        Dim tau() As Double = eve.NonExccedanceProbabilityInTExpo(Me.TimeFrames, accel.ProbEx(Me.mvarOspec(it).IntensityLevel(ia, NumIntensityPoints)))
                        For itf As Integer = 1 To NumTimeFrames
                            results.NONExceedanceProb(ireg, ia, it, itf) *= tau(itf)
                            results.NONExceedanceProb(0, ia, it, itf) *= tau(itf)
                        Next
                    Next

                    For s As Integer = 1 To SmxNeps
                        Dim a As Double = accel.InverseCDF(SmxPercentiles(s))
                        If a > results.SisMaxAce(it, s) Then
                            results.SisMaxAce(it, s) = a
                            results.SisMaxSrc(it, s) = ireg
                            results.SisMaxMag(it, s) = eve.Magnitud
                            results.SisMaxDis(it, s) = eve.GetDistance(r, distanceType)
                        End If
                    Next
                Next
            Next
        Next

        Return results

    End Function

    ''' <summary>
    ''' Intensidad en el sitio: la de roca con la mediana amplificada por la función de
    ''' transferencia del sitio en el nivel de referencia rockLevel (la intensidad en roca). En la
    ''' lognormal la sigma de la amplificación se suma en cuadratura. Sin efectos de sitio
    ''' devuelve la de roca.
    ''' </summary>
    Private Function getAccelerationWithSiteEffects(ByVal rockAccel As VariableAleatoria, ByVal numPeriod As Integer, ByVal rockLevel As Double, ByVal siteEffects As FTSitioSismo, ByVal siteSigmas As FTSitioSismo) As VariableAleatoria
        If siteEffects Is Nothing Then Return rockAccel
        Dim amp As Double = siteEffects.getFTInterLevel(rockLevel, numPeriod)
        Dim dispersion As Double = rockAccel.Dispersion * amp
        If rockAccel.Tipo = TipoDistribucion.LogNormal Then
            Dim sigma As Double = 0
            If Not siteSigmas Is Nothing Then sigma = siteSigmas.getFTInterLevel(rockLevel, numPeriod)
            dispersion = Math.Sqrt(rockAccel.Dispersion ^ 2 + sigma ^ 2)
        End If
        Return New VariableAleatoria(rockAccel.Tipo, rockAccel.Central * amp, dispersion, rockAccel.Peso, rockAccel.Truncada, rockAccel.Xmin * amp, rockAccel.Xmax * amp)
    End Function

    ''' <summary>Número de percentiles del fichero .smx (SmxPercentiles 1..n); 0 mientras no haya.</summary>
    Public Shared ReadOnly Property SmxNeps() As Integer
        Get
            If SmxPercentiles Is Nothing Then Return 0
            Return UBound(SmxPercentiles)
        End Get
    End Property

#End Region

#Region "Cálculo de los mapas de peligrosidad"

    ''' <summary>
    ''' Calcula la peligrosidad en todos los puntos de la malla y escribe los ficheros de resultados
    ''' </summary>
    ''' <param name="ExceptionIfB1Exists">Lanza una excepción si ya existe un fichero resultados, para no sobreescribir los resultados. Este 
    ''' parámetro es útil por ejemplo en caso de que se quiera reanudar una coomputación que se ha interrumpido.</param>
    ''' <returns>Devuelve el tiempo de computación, en minutos; -2 si los datos no son válidos y -1 si se ha detenido el cálculo</returns>
    <Runtime.CompilerServices.MethodImplAttribute(Runtime.CompilerServices.MethodImplOptions.NoOptimization Or Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Function ComputeHazardForGrid(ByVal ExceptionIfB1Exists As Boolean) As Double

        Dim numFileFue, numFileGra, numFileMap, numFileSmx As Integer

        ' This check runs before validation and before any file is opened, so no existing
        ' results are touched.
        If ExceptionIfB1Exists Then
            Dim b1File As String = DataFileWithoutExtension & ".b1"
            If IO.File.Exists(b1File) Then Throw New Exception("File " & b1File & " already exists")
        End If

        Dim errors As ArrayList = ValidateData()
        If errors.Count > 0 Then Return -2

        CTimeEstimated.ClearPoints()
        Dim site As New PointType()
        Dim siteString As String = ""
        Dim startTicks As Double = My.Computer.Clock.TickCount
        Dim startTime As DateTime = Now
        mvarIsRunning = True
        ' Files are indexed from 1, so element 0 is unused.
        Dim binFiles(NumPeriods) As Integer

        Try
            If FileSmx = 1 Then
                numFileSmx = OpenCRISISFile("SMX")
                Dim header As String = "    "
                ' There is one column per percentile. SmxPercentiles is read from index 1 and
                ' printed as a percentage, so 0.5 shows as "50.000".
                For s As Integer = 1 To SmxNeps
                    header &= String.Format(" --------Pct {0}---------- ", Format(SmxPercentiles(s) * 100, "00.000"))
                Next
                PrintLine(numFileSmx, header)
                PrintLine(numFileSmx, "")
            End If

            numFileGra = OpenCRISISFile("GRA")
            numFileFue = OpenCRISISFile("FUE")
            numFileMap = OpenCRISISFile("MAP")

            Dim binBaseName As String = DataFileWithoutExtension & ".b"
            For iPer As Integer = 1 To NumPeriods
                binFiles(iPer) = FreeFile()
                Dim binName As String = binBaseName & iPer
                ' The old file is deleted first because binary mode does not truncate, and
                ' leftover bytes would otherwise remain past the new data.
                If IO.File.Exists(binName) Then IO.File.Delete(binName)
                FileOpen(binFiles(iPer), binBaseName & iPer, OpenMode.Binary, OpenAccess.Write, OpenShare.LockWrite)
            Next

            For iMod As Integer = 1 To NumAttModels
                AttMod(iMod).Validate()
            Next

            Dim nSites As Integer = 0
            For ix As Integer = 1 To ComputationalGrid.Nx
                For iy As Integer = 1 To ComputationalGrid.Ny
                    site = ComputationalGrid.LongLat(ix, iy)
                    Dim results As HazardResults
                    ' Sites outside the reducing polygons still get an empty HazardResults
                    ' written below. This way the binary files hold one record per grid site,
                    ' in ix, iy order.
                    If ComputationalGrid.DentroPoligonosReductores(site) <> 0 Then
                        results = ComputeHazardForSite(site)
                        siteString = ComputationalGrid.SitioToString(ix, iy)
                        If FileGra > 0 Then PrintGraResults(siteString, results, numFileGra)
                        If FileFue > 0 Then PrintFueResults(siteString, results, numFileFue)
                        If FileMap > 0 Then PrintMapResults(siteString, results, numFileMap)
                        If FileSmx > 0 Then results.WriteSMXFIle(numFileSmx, siteString)
                    Else
                        results = New HazardResults(NumRegions, NumIntensityPoints, NumPeriods, NumTimeFrames, SmxNeps, False)
                    End If
                    results.WriteToBinaryFiles(binFiles)

                    nSites += 1
                    Dim fraction As Double = nSites / ComputationalGrid.TotalNumberOfSites
                    mvarTimeElapsed = (My.Computer.Clock.TickCount - startTicks) / 1000
                    ' The remaining time is extrapolated linearly. For example, 25 of 100
                    ' sites in 30 s gives 0.75 / 0.25 * 30 = 90 s.
                    mvarTimeRemaining = (1 - fraction) / fraction * mvarTimeElapsed
                    RaiseEvent SiteIsFinished(100 * fraction, mvarTimeElapsed, mvarTimeRemaining, KillProcess)
                    If KillProcess Then
                        ' The flag is cleared before returning -1 so that the next run does
                        ' not start with a pending stop.
                        KillProcess = False
                        Return -1
                    End If
                Next
            Next

            ' The elapsed milliseconds are returned in minutes, and the Finally block passes
            ' the elapsed milliseconds to GetRESFile in every case. For example, 90000 ms
            ' returns 1.5 minutes.
            Return (My.Computer.Clock.TickCount - startTicks) / 1000 / 60

        Finally
            ' The RES file is written in Finally, so it is produced on normal completion, on a
            ' stop and on an exception.
            Dim numFileRes As Integer = OpenCRISISFile("RES")
            Dim resFile As ResResults = GetRESFile(startTime, My.Computer.Clock.TickCount - startTicks)
            For iLine As Integer = 0 To resFile.Count - 1
                PrintLine(numFileRes, resFile.Line(iLine))
            Next
            FileClose(numFileRes)
            FileClose(numFileSmx)
            FileClose(numFileGra)
            FileClose(numFileFue)
            FileClose(numFileMap)
            For iPer As Integer = 1 To NumPeriods
                FileClose(binFiles(iPer))
            Next
            mvarIsRunning = False
            ' The running state is reset even when the loop ends early.
            mvarCurrentNTf = 0
        End Try

    End Function

#End Region

End Class
