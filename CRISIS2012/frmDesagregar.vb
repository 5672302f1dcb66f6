' Lets the user pick a site, spectral period, time frame, epsilon, magnitude and distance ranges
' and a target exceedance probability or intensity, then has HM compute a hazard disaggregation
' chart shown in picGra, with its colour scale in picScale and a clickable model map in picMap.
' Load validates the model, fills every control from HM, picks a first site inside the
' grid-reduction polygons, clears IsInitializing and draws the map and chart. After that, combo
' and spinner changes, Enter in a text box and map clicks all lead to DrawDisTable, which reads
' the controls through the private properties, while the layer checkboxes lead only to DrawMap.
' IsInitializing keeps the handlers from computing while Load is still filling controls.
Option Strict Off
Option Explicit On

Imports WELTEZO.AtenuacionDF
Imports WELTEZO.FileTypes
Imports Crisis2008.GeneralClasses
Imports Crisis.Geometry
Imports Crisis.Graph2
Imports Crisis2008.Text
Imports Crisis2008.Enumeraciones.Enumeraciones
Partial Public Class frmDesagregar
    ''' <summary>
    ''' Map drawn by the last DrawMap call; the mouse handlers convert pixel positions to map
    ''' coordinates through it.
    ''' </summary>
    Dim G_PicMap As GraficaWELTEZO
    ''' <summary>
    ''' Chart graph, replaced on each DrawDisTable call, filled by WriteDissagregatedHazardJPG and
    ''' painted in picGra_Paint.
    ''' </summary>
    Dim G_PicGra As WELTEZO.MiniGraph.MiniGRAPH
    ''' <summary>
    ''' Starts True so that events raised while Load fills the controls return early; Load sets it
    ''' False just before the first drawing.
    ''' </summary>
    Private IsInitializing As Boolean = True

#Region "Properties"

    Private ReadOnly Property SelectedEpsilon() As Double
        Get
            If txtEps.Text.Length > 0 Then
                ' Option Strict Off converts the text to Double implicitly, so non-numeric text
                ' throws here; an empty box gives 0.
                Return txtEps.Text
            Else
                Return 0
            End If
        End Get
    End Property

    Private ReadOnly Property SelectedSite() As PointType
        Get
            ' Coordinates come from the text boxes by implicit conversion, with the third
            ' coordinate fixed at 0.
            Return New PointType(txtX.Text, txtY.Text, 0)
        End Get
    End Property

    Private ReadOnly Property SelectedPeriod() As Integer
        Get
            ' Combo indices are 0-based while HM periods are 1-based, so index 0 maps to
            ' HM.Ospec(1), matching the order Load adds the items.
            Return ComboPeriodos.SelectedIndex + 1
        End Get
    End Property

    Private ReadOnly Property SelectedTimeFrame() As Integer
        Get
            ' Same 0-to-1-based shift for time frames, matching HM.TimeFrame(1) as the first item.
            Return ComboTimeFrames.SelectedIndex + 1
        End Get
    End Property

    Private Property MinimumProbability() As Double
        Get
            If txtPmin.Text.Length > 0 Then
                Return txtPmin.Text
            Else
                ' An empty box leaves the lower plot bound at 0; the setter writes back in
                ' scientific format so values returned by the chart routine show in the box.
                Return 0.0#
            End If
        End Get
        Set(ByVal value As Double)
            txtPmin.Text = Format(value, "scientific")
        End Set
    End Property

    Private Property MaximumProbability() As Double
        Get
            If txtPmax.Text.Length > 0 Then
                Return txtPmax.Text
            Else
                ' An empty box gives an upper plot bound of 1.
                Return 1
            End If
        End Get
        Set(ByVal value As Double)
            txtPmax.Text = Format(value, "scientific")
        End Set
    End Property

    Private Property Distancia() As TipoDistancia
        Get
            Dim valores As Array = System.Enum.GetValues(GetType(TipoDistancia))

            For Each value As Object In valores

                Dim item As TipoDistancia = CType(value, TipoDistancia)
                ' The combo holds enum names as strings (see Load), so the match is by name. If
                ' nothing matches, the result is JyB.
                If (item.ToString = comboDistance.SelectedItem.ToString) Then
                    Return item
                End If
            Next

            Return TipoDistancia.JyB
        End Get
        Set(ByVal value As TipoDistancia)
            ' Both selections use the enum name, matching the strings Load adds to the combo.
            comboDistance.SelectedText = value.ToString
            comboDistance.SelectedItem = value.ToString
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Shared by both radio buttons; only the box for the chosen input stays editable, and
    ''' optRP.Checked later tells the chart routine whether the return-period box or the intensity
    ''' box is the target.
    ''' </summary>
    Private Sub optIntensity_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optIntensity.CheckedChanged, optRP.CheckedChanged

        If optRP.Checked Then
            txtRP.Enabled = True
            txtInt.Enabled = False
        End If

        If optIntensity.Checked Then
            txtRP.Enabled = False
            txtInt.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string on success after writing the derived value into the other box, or an
    ''' error message otherwise. In intensity mode it reads txtInt, asks HM for the matching
    ''' exceedance probability and writes it to txtRP as, for example, 1.234E-02; the other mode
    ''' does the reverse.
    ''' </summary>
    Public Function GetIntensidadObjetivo() As String

        Dim I As Double
        Dim P As Double
        Dim IERR As Integer

        GetIntensidadObjetivo = ""

        If (optIntensity.Checked) Then
            I = CType(txtInt.Text, Double)
            P = HM.GetProbabilityForFixedIntensity(SelectedSite, I, SelectedPeriod, SelectedTimeFrame, IERR)
            ' On a nonzero error flag it returns before touching txtRP, so the box keeps its
            ' previous value.
            If IERR <> 0 Then : Return "Exceedance probability for this intensity is zero" : End If
            txtRP.Text = Format(P, "0.000E+00")

        Else
            P = CType(txtRP.Text, Double)
            I = HM.GetIntensityForFixedProbability(SelectedSite, P, SelectedPeriod, SelectedTimeFrame, IERR)
            If IERR <> 0 Then : Return "Intensity for this exceedance rate cannot be computed" : End If
            txtInt.Text = Format(I, "0.000E+00")

        End If
    End Function

    Private Sub DrawMap()

        ' Skipped during Load, which calls it itself once the controls are filled.
        If IsInitializing Then Exit Sub

        Dim drawingSettings As MapDrawingSettings = New MapDrawingSettings
        drawingSettings.SetSimpleSettings(chkSources.Checked, True, chkMap.Checked, chkCities.Checked)

        Dim rectangulo As BoundingBox = BoundingBox.Null

        G_PicMap = FuncionesDibujo.DibujaModelo(rectangulo, picMap.Width, picMap.Height, HM, drawingSettings, GS)

        G_PicMap.DibujaAPictureBox(picMap)

        ' The axis labels show the bounds held in rectangulo after the model has been drawn.
        lblXmin.Text = Format(rectangulo.Xmin, "0.00")
        lblXmax.Text = Format(rectangulo.Xmax, "0.00")
        lblYmin.Text = Format(rectangulo.Ymin, "0.00")
        lblYmax.Text = Format(rectangulo.Ymax, "0.00")

    End Sub

    ''' <summary>
    ''' Recomputes the chart from the current controls. PMINPLOT, PMAXPLOT, INTLOC, RPTMP and
    ''' normFactor are handed to WriteDissagregatedHazardJPG and their values afterwards are written
    ''' back to the boxes and the message label, so the form shows what the computation used.
    ''' </summary>
    Private Sub DrawDisTable()

        Dim PMINPLOT As Double
        Dim PMAXPLOT As Double
        Dim RPTMP As Double
        Dim INTLOC As Double
        Dim normFactor As Double = 1.0
        Dim mLog As New ArrayList

        G_PicGra = New WELTEZO.MiniGraph.MiniGRAPH
        ProgressBar1.Value = 0

        'definiciones para HM.WriteDissagregatedHazard
        HM.DisaggregationDistance = Distancia

        ' Both values are read whatever the mode; optRP.Checked in the call decides which one is
        ' the target.
        INTLOC = CType(txtInt.Text, Double)
        RPTMP = CType(txtRP.Text, Double)

        PMINPLOT = Me.MinimumProbability
        PMAXPLOT = Me.MaximumProbability

        ' The empty last argument is where cmdSave_Click passes the output file name.
        ' picGra.Height \ 2 is integer division, so an odd height rounds down.
        mLog = HM.WriteDissagregatedHazardJPG(SelectedSite, RPTMP, INTLOC, optRP.Checked, SelectedPeriod, SelectedTimeFrame, SelectedEpsilon, CType(txtMmin.Text, Double), CType(txtMmax.Text, Double), CType(NumMag.Value, Integer), CType(txtRmin.Text, Double), CType(txtRmax.Text, Double), CType(NumDist.Value, Integer), normFactor, picGra.Width, picGra.Height, ColorStructure.DefaultStructure(255), picGra.Height \ 2, picGra.Height, chkAutoScale.Checked, PMINPLOT, PMAXPLOT, G_PicGra, "", "")

        ProgressBar1.Value = 100

        'Show errors
        If mLog.Count > 0 Then
            ' Exits before updating the boxes, the scale and the picture, so the previous chart
            ' stays on screen.
            MsgBox(Crisis2008.Text.Text.ConvierteArrayListEnCadena(mLog), MsgBoxStyle.Critical, "Impossible to compute disaggregation")
            Exit Sub
        End If

        ' Written back so the range the chart actually used appears in the boxes, which matters
        ' when autoscaling chose it.
        MinimumProbability = PMINPLOT
        MaximumProbability = PMAXPLOT

        Dim scaleGraph As GraficaWELTEZO
        scaleGraph = FuncionesDibujo.DibujaEscalaMapaPeligro(picScale.Width, picScale.Height, PMINPLOT, PMAXPLOT)
        scaleGraph.DibujaAPictureBox(picScale)

        txtInt.Text = Format(INTLOC, "0.000E+00")
        txtRP.Text = Format(RPTMP, "0.000E+00")
        ' Share of the target probability covered by the chart: with normFactor 0.05 and txtRP
        ' 1.000E-01 it is 0.5, shown as 50.00%. txtRP was just rounded to four significant digits,
        ' so the division uses that rounded value.
        Dim fact As Double = normFactor / txtRP.Text
        lblMensaje.Text = "Total probability in chart: " + Format(normFactor, "0.000E+00") + " (" + Format(fact, "0.00%") + " of total)"

        G_PicGra.DibujaENPictureBox(picGra, False, False, False, False)

    End Sub

    Private Sub Salir(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Order matters: help setup, model validation, LTC warning, initial site, ranges, combos and
    ''' distance type are set while IsInitializing is True, and only then are the map and chart
    ''' drawn.
    ''' </summary>
    Private Sub Cargar(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim site As New PointType
        Dim datLog As ArrayList
        Dim mLog As ArrayList
        Dim valor As String
        Dim I As Integer
        Dim J As Integer

        'ayuda
        hlp.HelpNamespace = HelpConstants.HELPNAMESPACE
        hlp.SetHelpKeyword(Me, 9)
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetShowHelp(Me, True)

        'Validate, Do we have all the information?
        datLog = HM.ValidateData
        ' Each validation message gets its own box, then the form closes without drawing anything.
        If (datLog.Count > 0) Then
            For I = 1 To datLog.Count
                MsgBox(datLog(I - 1), MsgBoxStyle.Critical, "Errores validating hazard model")
            Next I
            Me.Close()
            Exit Sub
        End If

        'Can I draw disaggregation plots?
        mLog = HM.ValidateCanCreateHazardMaps
        If (mLog.Count > 0) Then
            MsgBox(Crisis2008.Text.Text.ConvierteArrayListEnCadena(mLog), MsgBoxStyle.Critical, "Problems displaying disaggregation charts")
            Me.Close()
            Exit Sub
        End If

        'if this is a LTC-result, we should warn the user
        If HM.MightBeLTCResult Then
            ' Only a warning; loading carries on.
            MsgBox("Warning: this dat file might be the result of a logic-tree combination. If this is the case, disaggregation results are, very likely, incorrect", MsgBoxStyle.Information)
        End If

        'Start form fill
        IsInitializing = True

        'Locacion
        Dim Imax, Jmax As Integer
        ' For a site list, the first site inside the grid-reduction polygons fills the city, X and
        ' Y boxes; if none is inside, those boxes keep their previous contents.
        If (HM.ComputationalGrid.TipoSites = TipoSitios.lista) Then

            Imax = 1
            Jmax = HM.ComputationalGrid.Site_List.NumberOfSites
            ' An upper bound above 0 in the array returned by ReadListFile is taken as the list
            ' file being missing, and the form closes.
            If (UBound(HM.ComputationalGrid.Site_List.ReadListFile("MySelf")) > 0) Then
                MsgBox("Cannot find the file with the list of computation sites", MsgBoxStyle.OkOnly)
                Me.Close()
                Exit Sub
            End If

            For J = 1 To Jmax
                If HM.ComputationalGrid.DentroPoligonosReductores(HM.ComputationalGrid.Site_List.Sitio(J).Posicion) <> 0 Then
                    txtCiudad.Text = HM.ComputationalGrid.Site_List.Sitio(J).Ciudad + ", " + HM.ComputationalGrid.Site_List.Sitio(J).Estado
                    txtX.Text = HM.ComputationalGrid.Site_List.Sitio(J).Posicion.x
                    txtY.Text = HM.ComputationalGrid.Site_List.Sitio(J).Posicion.y
                    Exit For
                End If
            Next J

        Else


            ' For a grid, rows run over Ny and columns over Nx, and LongLat takes the column index
            ' first. The esta flag stops the outer loop once the first node inside the polygons,
            ' scanning row by row, has been taken.
            Imax = HM.ComputationalGrid.Ny
            Jmax = HM.ComputationalGrid.Nx


            Dim esta As Boolean = False
            For I = 1 To Imax
                If esta Then : Exit For : End If
                For J = 1 To Jmax
                    site = HM.ComputationalGrid.LongLat(J, I)
                    If HM.ComputationalGrid.DentroPoligonosReductores(site) <> 0 Then
                        txtX.Text = site.x
                        txtY.Text = site.y
                        esta = True
                        Exit For
                    End If
                Next J
            Next I

        End If

        'magnitudes y distancias
        txtMmin.Text = Format(HM.MinimumMagnitude, "0.00")
        txtMmax.Text = Format(HM.MaximumMagnitude, "0.00")
        ' The distance range starts at 0 and runs to the model's maximum integration distance.
        txtRmin.Text = "0"
        txtRmax.Text = Format(HM.MaximumIntegrationDistance, "0.00")

        'Time-Frames
        ComboTimeFrames.Items.Clear()
        For I = 1 To HM.NumTimeFrames
            ComboTimeFrames.Items.Add("Tf= " + Format(HM.TimeFrame(I), "0.0"))
        Next I
        ' IsInitializing is still True, so the SelectedIndexChanged this raises returns without
        ' drawing.
        ComboTimeFrames.SelectedIndex = 0
        ComboTimeFrames.Text = ComboTimeFrames.Items(0)

        'Periodos
        ComboPeriodos.Items.Clear()
        For I = 1 To HM.NumPeriods
            ComboPeriodos.Items.Add("T= " + Format(HM.Ospec(I).T, "0.000"))
        Next I
        ComboPeriodos.SelectedItem = 1
        ComboPeriodos.Text = ComboPeriodos.Items(0)

        txtEps.Text = "5.00"
        ' Starts in return-period mode with target 0.1; the intensity box holds the first period's
        ' Amin.
        txtInt.Text = HM.Ospec(1).Amin
        txtRP.Text = "0.1"
        optRP.Checked = True

        ' Layer checkboxes are disabled when the model has no city list or base map to draw.
        If HM.CityList.IsEmpty Then : chkCities.Enabled = False : End If
        If HM.Mapa.IsEmpty Then : chkMap.Enabled = False : End If

        'tipos de distancias
        comboDistance.Items.Clear()

        Dim source() As String = System.Enum.GetNames(GetType(TipoDistancia))
        For Each valor In source
            ' Focal is never offered as a disaggregation distance.
            If valor <> TipoDistancia.Focal.ToString Then : comboDistance.Items.Add(valor) : End If
        Next

        'theDistance
        Me.Distancia = HM.DisaggregationDistance

        IsInitializing = False

        'Dibujo
        DrawMap()
        DrawDisTable()

    End Sub

    Private Sub picGra_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picGra.Paint
        ' Until a chart bitmap exists nothing is painted; afterwards only the clip rectangle is
        ' copied from the cached bitmap.
        If G_PicGra.BM Is Nothing Then : Return : End If
        e.Graphics.DrawImage(G_PicGra.BM, e.ClipRectangle, e.ClipRectangle, System.Drawing.GraphicsUnit.Pixel)
    End Sub

    Private Sub picMap_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMap.MouseMove
        Dim tmpX As Double
        Dim tmpY As Double

        tmpX = G_PicMap.PixToLogX(e.X)
        tmpY = G_PicMap.PixToLogY(e.Y)

        ' Shows the logical coordinates under the cursor to six decimals.
        ToolTip1.SetToolTip(picMap, "X=" + Format(tmpX, "0.000000") + ", Y=" + Format(tmpY, "0.000000"))
    End Sub

    Private Sub picMap_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picMap.Paint
        If G_PicMap.BM Is Nothing Then : Return : End If
        e.Graphics.DrawImage(G_PicMap.BM, e.ClipRectangle, e.ClipRectangle, System.Drawing.GraphicsUnit.Pixel)
    End Sub

    ''' <summary>
    ''' Clamps the entered intensity to the selected period's [Amin, Amax]; with a range of 1 to
    ''' 1000, an entry of 2000 becomes 1000. An entry inside the range is left as typed.
    ''' </summary>
    Private Sub ValidaIntensidad()

        Dim I As Double
        Dim P As Integer
        If IsInitializing = True Then Exit Sub

        I = txtInt.Text
        P = SelectedPeriod

        If I < HM.Ospec(P).Amin Then txtInt.Text = HM.Ospec(P).Amin
        If I > HM.Ospec(P).Amax Then txtInt.Text = HM.Ospec(P).Amax

    End Sub

    Private Sub ValidaReturnPeriod()
        Dim Rp As Double
        If IsInitializing = True Then Exit Sub

        Rp = txtRP.Text
        ' Any zero or negative return-period entry becomes 0.001; there is no upper bound.
        If Rp <= 0 Then : txtRP.Text = "0.001" : End If

    End Sub

    ''' <summary>
    ''' Puts a reversed magnitude range in order, then clamps it to the model. With Mmin 8, Mmax 5
    ''' and a model range of 4.5 to 7.5, Mw is 5 and Mmax 8, giving Mmin = max(5, 4.5) = 5 and Mmax
    ''' = min(8, 7.5) = 7.5. Distances are only clamped to [0, maximum integration distance] and are
    ''' not swapped.
    ''' </summary>
    Private Sub ValidaGrid()

        Dim Mmin As Double
        Dim Mmax As Double
        Dim Rmin As Double
        Dim Rmax As Double
        Dim Mw As Double

        If IsInitializing Then Exit Sub

        Mmin = CType(txtMmin.Text, Double)
        Mmax = CType(txtMmax.Text, Double)
        Rmin = CType(txtRmin.Text, Double)
        Rmax = CType(txtRmax.Text, Double)

        Mw = Math.Min(Mmin, Mmax)
        Mmax = Math.Max(Mmin, Mmax)
        Mmin = Math.Max(Mw, HM.MinimumMagnitude)
        Mmax = Math.Min(Mmax, HM.MaximumMagnitude)

        Rmin = Math.Max(Rmin, 0)
        Rmax = Math.Min(Rmax, HM.MaximumIntegrationDistance)

        txtMmin.Text = Mmin.ToString
        txtMmax.Text = Mmax.ToString
        txtRmin.Text = Rmin.ToString
        txtRmax.Text = Rmax.ToString

    End Sub

    Private Sub picMap_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMap.MouseClick

        Dim pt1 As Point

        Dim tmpX As Double
        Dim tmpY As Double
        Dim tmpSite As PointType

        If IsInitializing Then Exit Sub

        tmpX = G_PicMap.PixToLogX(e.X)
        tmpY = G_PicMap.PixToLogY(e.Y)
        tmpSite = New PointType(tmpX, tmpY, 0)

        ' Clicks outside the grid-reduction polygons are rejected and change neither the site nor
        ' the chart.
        If HM.ComputationalGrid.DentroPoligonosReductores(tmpSite) = 0 Then
            MsgBox("This point is not inside the grid-reduction polygons", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' Snaps the click to the nearest computation node. With a site list, pt1.X is the index
        ' of the closest site, used below.
        pt1 = HM.ComputationalGrid.SacaIndices(tmpSite, TipoInterpolacion.Weighted)
        tmpSite = HM.ComputationalGrid.LongLat(pt1.X, pt1.Y)
        txtX.Text = tmpSite.x
        txtY.Text = tmpSite.y

        If HM.ComputationalGrid.TipoSites = TipoSitios.malla Then
            ' For a grid, the city box shows the node indices instead of a city name.
            txtCiudad.Text = pt1.X.ToString + " , " + pt1.Y.ToString
        Else
            txtCiudad.Text = HM.ComputationalGrid.Site_List.Sitio(pt1.X).Ciudad + ", " + HM.ComputationalGrid.Site_List.Sitio(pt1.X).Estado
        End If
        DrawDisTable()

    End Sub

    Private Sub ComboEps_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboTimeFrames.SelectedIndexChanged, ComboPeriodos.SelectedIndexChanged, comboDistance.SelectedIndexChanged
        If IsInitializing = True Then Exit Sub
        ' Lets pending UI messages run before the chart computation starts.
        My.Application.DoEvents()
        DrawDisTable()
    End Sub

    ''' <summary>
    ''' Changing the number of magnitude or distance bins recomputes the chart.
    ''' </summary>
    Private Sub CambiaNumero() Handles NumMag.ValueChanged, NumDist.ValueChanged
        If IsInitializing Then Exit Sub
        DrawDisTable()
    End Sub

    Private Sub CambiaAutoScale(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoScale.CheckStateChanged
        If IsInitializing Then Exit Sub

        ' Turning autoscale on locks the probability boxes and redraws; turning it off only
        ' unlocks them, and the chart redraws on the next Enter.
        If chkAutoScale.Checked Then
            txtPmax.Enabled = False
            txtPmin.Enabled = False
            DrawDisTable()
        Else
            txtPmax.Enabled = True
            txtPmin.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Only Enter triggers work; which validation runs depends on the chosen input mode, and the
    ''' magnitude and distance grid is always validated before the redraw.
    ''' </summary>
    Private Sub CambiaValores(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtEps.KeyDown, txtPmax.KeyDown, txtPmin.KeyDown, txtMmin.KeyDown, txtMmax.KeyDown, txtRmin.KeyDown, txtRmax.KeyDown, txtInt.KeyDown, txtRP.KeyDown
        If IsInitializing Then Exit Sub

        'Enter
        If (e.KeyCode = Keys.Return) Then
            If optIntensity.Checked Then ValidaIntensidad()
            If optRP.Checked Then ValidaReturnPeriod()
            ValidaGrid()
            My.Application.DoEvents()
            DrawDisTable()
        End If
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim E_L As System.Windows.Forms.DialogResult
        DialSave.FileName = "*.des"
        E_L = DialSave.ShowDialog
        ' Either Yes or OK is taken as confirmation.
        If (E_L = System.Windows.Forms.DialogResult.Yes) Or (E_L = System.Windows.Forms.DialogResult.OK) Then

            'guarda el grafico
            Dim PMINPLOT As Double
            Dim PMAXPLOT As Double
            Dim RPTMP As Double
            Dim INTLOC As Double
            Dim normFactor As Double
            Dim mLog As ArrayList

            mLog = New ArrayList
            ProgressBar1.Value = 0

            'definiciones para HM.WriteDissagregatedHazard
            INTLOC = CType(txtInt.Text, Double)
            RPTMP = CType(txtRP.Text, Double)
            PMINPLOT = Me.MinimumProbability
            PMAXPLOT = Me.MaximumProbability

            ' Same computation as DrawDisTable with the chosen file name, but normFactor starts at
            ' 0 instead of 1.0, HM.DisaggregationDistance stays as the last DrawDisTable left it,
            ' and the text boxes, scale and label are not refreshed from the values returned.
            mLog = HM.WriteDissagregatedHazardJPG(SelectedSite, RPTMP, INTLOC, optRP.Checked, SelectedPeriod, SelectedTimeFrame, SelectedEpsilon, CType(txtMmin.Text, Double), CType(txtMmax.Text, Double), CType(NumMag.Value, Integer), CType(txtRmin.Text, Double), CType(txtRmax.Text, Double), CType(NumDist.Value, Integer), normFactor, picGra.Width, picGra.Height, ColorStructure.DefaultStructure(255), picGra.Height \ 2, picGra.Height, chkAutoScale.Checked, PMINPLOT, PMAXPLOT, G_PicGra, "", DialSave.FileName)
            ProgressBar1.Value = 100
            If mLog.Count > 0 Then
                MsgBox(Crisis2008.Text.Text.ConvierteArrayListEnCadena(mLog), MsgBoxStyle.Critical, "Impossible to save disaggregation")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Layer toggles redraw only the map; the chart is unchanged.
    ''' </summary>
    Private Sub chkMap_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMap.CheckedChanged, chkCities.CheckedChanged, chkSources.CheckedChanged
        If IsInitializing Then Exit Sub
        DrawMap()
    End Sub

End Class
