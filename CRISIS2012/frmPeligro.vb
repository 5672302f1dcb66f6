Imports Crisis.Geometry
Imports Crisis.Graph2
Imports Crisis2008.GeneralClasses

''' <summary>
''' Hazard-map viewer over the .B&lt;n&gt; results: map for a spectral ordinate, time frame and a
''' fixed exceedance probability or intensity; a click on the map draws the site's uniform
''' hazard spectrum and hazard curve; Save writes the maps chosen in F_Salvar.
''' </summary>
Public Class frmPeligro
    Dim G_PicMap As GraficaWELTEZO
    ''' <summary>
    ''' Limits of the map last drawn; the saved bitmaps use them.
    ''' </summary>
    Dim Limites As BoundingBox
    Private IsInitializing As Boolean = True

#Region "Properties"

    ''' <summary>
    ''' The level in the text box: an exceedance probability, or an intensity when optIntensity
    ''' is checked. F_Salvar takes it as the first exceedance probability to save.
    ''' </summary>
    Public ReadOnly Property SelectedLevel() As Double
        Get
            Return CDbl(txtLevel.Text)
        End Get
    End Property

    Private ReadOnly Property SelectedPeriod() As Integer
        Get
            Return ComboPeriodos.SelectedIndex + 1
        End Get
    End Property

    Private ReadOnly Property SelectedTimeFrame() As Integer
        Get
            Return ComboTF.SelectedIndex + 1
        End Get
    End Property

#End Region

    Private Sub Cargar(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim mLog As ArrayList
        Dim I As Integer

        hlp.HelpNamespace = HelpConstants.HELPNAMESPACE
        hlp.SetHelpKeyword(Me, CStr(7))
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetShowHelp(Me, True)

        mLog = HM.ValidateData
        If mLog.Count > 0 Then
            MsgBox(Crisis2008.Text.Text.ConvierteArrayListEnCadena(mLog), MsgBoxStyle.Critical, "Errors validating hazard model")
            Me.Close()
            Exit Sub
        End If

        mLog = HM.ValidateCanCreateHazardMaps
        If mLog.Count > 0 Then
            MsgBox(Crisis2008.Text.Text.ConvierteArrayListEnCadena(mLog), MsgBoxStyle.Critical, "Problems displaying hazard maps")
            Me.Close()
            Exit Sub
        End If

        IsInitializing = True

        ComboPeriodos.Items.Clear()
        For I = 1 To HM.NumPeriods
            ComboPeriodos.Items.Add("T= " + Format(HM.Ospec(I).T, "0.000"))
        Next I
        ComboPeriodos.SelectedIndex = 0

        ComboTF.Items.Clear()
        For I = 1 To HM.NumTimeFrames
            ComboTF.Items.Add("Tf= " + Format(HM.TimeFrame(I), "0.0"))
        Next I
        ComboTF.SelectedIndex = 0

        optProbability.Checked = True
        txtLevel.Text = "0.1"
        cmdSave.Enabled = True

        chkCities.Enabled = Not HM.CityList.IsEmpty
        chkMap.Enabled = Not HM.Mapa.IsEmpty

        IsInitializing = False

        DrawMap()

    End Sub

    Private Sub DrawMap()

        If IsInitializing Then Exit Sub

        Dim drawingSettings As New MapDrawingSettings
        drawingSettings.SetSimpleSettings(chkSources.Checked, chkGrid.Checked, chkMap.Checked, chkCities.Checked)

        ' Nothing lets DibujaMapaPeligro fit the limits to the model and hand them back.
        Dim zoom As BoundingBox = Nothing
        Dim Amin, Amax As Double
        Dim errores As ArrayList = Nothing

        G_PicMap = FuncionesDibujo.DibujaMapaPeligro(zoom, picMap.Width, picMap.Height, HM, GS, SelectedPeriod, SelectedTimeFrame, SelectedLevel, optProbability.Checked, drawingSettings, Amin, Amax, True, errores)
        If G_PicMap Is Nothing Then
            MsgBox(Crisis2008.Text.Text.ConvierteArrayListEnCadena(errores), MsgBoxStyle.Critical, "Problems drawing hazard map")
            Exit Sub
        End If
        Limites = zoom
        G_PicMap.DibujaAPictureBox(picMap)

        FuncionesDibujo.DibujaEscalaMapaPeligro(picScale.Width, picScale.Height, Amin, Amax).DibujaAPictureBox(picScale)

    End Sub

    Private Sub picMap_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMap.MouseClick

        If IsInitializing Or G_PicMap Is Nothing Then Exit Sub

        Dim site As New PointType(G_PicMap.PixToLogX(e.X), G_PicMap.PixToLogY(e.Y), 0)
        Dim curva() As PointType = Nothing
        Dim espectro() As PointType = Nothing
        Dim gUHS As WELTEZO.MiniGraph.MiniGRAPH = Nothing
        Dim gCurva As WELTEZO.MiniGraph.MiniGRAPH = Nothing

        ' With a site list the site moves to the closest listed one.
        Dim mLog As ArrayList = HM.WriteHazardCurves(site, SelectedPeriod, SelectedTimeFrame, optProbability.Checked, SelectedLevel, picUHS.Width, picUHS.Height, "", curva, espectro, gUHS, gCurva)

        If gUHS Is Nothing Then
            MsgBox(Crisis2008.Text.Text.ConvierteArrayListEnCadena(mLog), MsgBoxStyle.Information, "Hazard curves")
            Exit Sub
        End If

        lblSite.Text = "Site: X= " + Format(site.x, "0.000") + ", Y= " + Format(site.y, "0.000")
        picUHS.Image = gUHS.BM
        picCurve.Image = gCurva.BM

        If mLog.Count > 0 Then MsgBox(Crisis2008.Text.Text.ConvierteArrayListEnCadena(mLog), MsgBoxStyle.Information, "Hazard curves")

    End Sub

    ''' <summary>
    ''' Switching between probability and intensity puts that kind's default level in the box.
    ''' Saving is offered for exceedance probabilities only, the levels F_Salvar works with.
    ''' </summary>
    Private Sub CambiaOpcion(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optProbability.CheckedChanged
        If IsInitializing Then Exit Sub

        If optProbability.Checked Then
            txtLevel.Text = "0.1"
        Else
            txtLevel.Text = Format(HM.Ospec(SelectedPeriod).Amin, "0.000E+00")
        End If
        cmdSave.Enabled = optProbability.Checked
        DrawMap()
    End Sub

    Private Sub CambiaCombo(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboPeriodos.SelectedIndexChanged, ComboTF.SelectedIndexChanged, chkMap.CheckedChanged, chkCities.CheckedChanged, chkSources.CheckedChanged, chkGrid.CheckedChanged
        If IsInitializing Then Exit Sub
        My.Application.DoEvents()
        DrawMap()
    End Sub

    Private Sub CambiaNivel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLevel.KeyDown
        If IsInitializing Then Exit Sub
        If e.KeyCode = Keys.Return Then DrawMap()
    End Sub

    ''' <summary>
    ''' Writes one file (a -map/-sca bitmap pair, or a folder of tiles) per period and exceedance probability chosen in
    ''' F_Salvar, for the current time frame, named &lt;file&gt;_T&lt;period&gt;_PE&lt;probability&gt;.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        F_Salvar.Tag = "0"
        F_Salvar.Inicia(HM.ComputationalGrid.TipoSites)
        Dim tipo As String = CStr(F_Salvar.Tag)
        If tipo = "0" Then Exit Sub

        ' From the box itself: the name may have been typed there rather than picked with a
        ' double click, which alone sets mvarSM_FileName.
        Dim archivo As String = F_Salvar.txtArchivo.Text
        Dim baseName As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(archivo), System.IO.Path.GetFileNameWithoutExtension(archivo))
        Dim mLog As New ArrayList
        Dim nombre As String
        Dim pe As Double

        Me.Cursor = Cursors.WaitCursor
        For iPer As Integer = 1 To HM.NumPeriods
            If CBool(F_Salvar.DGridTe.Item("Seleccion", iPer - 1).Value) Then
                For k As Integer = 0 To F_Salvar.DGridPE.RowCount - 1
                    If IsNumeric(F_Salvar.DGridPE.Item("PE", k).Value) Then
                        pe = CDbl(F_Salvar.DGridPE.Item("PE", k).Value)
                        nombre = baseName & "_T" & Format(HM.Ospec(iPer).T, "0.000") & "_PE" & Format(pe, "0.0000")
                        Select Case tipo
                            Case "1"
                                mLog.AddRange(HM.WriteHazardJPG(Limites, picMap.Width, picMap.Height, picScale.Width, picScale.Height, GS, iPer, SelectedTimeFrame, pe, True,
                                                                chkMap.Checked, chkCities.Checked, chkSources.Checked, chkGrid.Checked, nombre, True, 0, 0, Nothing))
                            Case "2"
                                HM.ComputeHazardGrd(iPer, SelectedTimeFrame, pe, True, nombre & F_Salvar.mvarSM_FileExt)
                            Case "3"
                                Dim id As Integer = FreeFile()
                                FileOpen(id, nombre & F_Salvar.mvarSM_FileExt, OpenMode.Output, OpenAccess.Write)
                                For Each P As PointType In HM.GetXYZMap(iPer, SelectedTimeFrame, pe, True)
                                    WriteLine(id, P.x, P.y, P.z)
                                Next
                                FileClose(id)
                            Case "4"
                                EscribeTeselas(nombre, iPer, pe)
                        End Select
                    End If
                Next k
            End If
        Next iPer
        Me.Cursor = Cursors.Default

        If mLog.Count > 0 Then MsgBox(Crisis2008.Text.Text.ConvierteArrayListEnCadena(mLog), MsgBoxStyle.Critical, "Saving map file")

    End Sub

    ''' <summary>
    ''' Writes the map of period iPer at exceedance probability pe as 256 x 256 PNG tiles of the
    ''' Bing Maps tile system (spherical Mercator), each named by its quadkey, in the folder carpeta;
    ''' one level, the one at which the grid is about as wide in pixels as picMap. A pixel over the
    ''' grid takes the screen map's colour for its point; the others stay transparent.
    ''' </summary>
    Private Sub EscribeTeselas(ByVal carpeta As String, ByVal iPer As Integer, ByVal pe As Double)
        Dim malla As MallaCalculo = HM.ComputationalGrid
        Dim Ruta As WELTEZO.FileTypes.ModGRN = HM.ComputeHazardGrd(iPer, SelectedTimeFrame, pe, True)
        Dim ancho As Double = (malla.Lof - malla.Loi) / 360 * 256   ' grid width in pixels at level 0
        Dim nivel As Integer = 1
        Do While nivel < 23 AndAlso Math.Abs(ancho * 2 ^ (nivel + 1) - picMap.Width) < Math.Abs(ancho * 2 ^ nivel - picMap.Width)
            nivel += 1
        Loop
        Dim n As Integer = 1 << nivel   ' tiles across the world
        ' Tile that holds a longitude or latitude (the last one for the world's edge).
        Dim teselaX = Function(lon As Double) Math.Min(CInt(Math.Floor((lon + 180) / 360 * n)), n - 1)
        Dim teselaY = Function(lat As Double) Math.Min(CInt(Math.Floor((1 - Math.Log(Math.Tan((90 + lat) * Math.PI / 360)) / Math.PI) / 2 * n)), n - 1)
        Dim P As New PointType
        System.IO.Directory.CreateDirectory(carpeta)
        For tx As Integer = teselaX(malla.Loi) To teselaX(malla.Lof)
            For ty As Integer = teselaY(malla.Laf) To teselaY(malla.Lai)
                Using bm As New Bitmap(256, 256)
                    For i As Integer = 0 To 255
                        P.x = (tx + (i + 0.5) / 256) / n * 360 - 180
                        For j As Integer = 0 To 255
                            P.y = Math.Atan(Math.Sinh(Math.PI * (1 - 2 * (ty + (j + 0.5) / 256) / n))) * 180 / Math.PI
                            If malla.PerteneceMalla(P) AndAlso malla.DentroPoligonosReductores(P) Then
                                bm.SetPixel(i, j, G_PicMap.SacaColor(Ruta.GetZValue(P, WELTEZO.FileTypes.TipoInterpolacion.Sea), Ruta.Zhi, Ruta.Zlo))
                            End If
                        Next
                    Next
                    Dim clave As String = ""
                    For k As Integer = nivel - 1 To 0 Step -1
                        clave &= CStr(((tx >> k) And 1) + 2 * ((ty >> k) And 1))
                    Next
                    bm.Save(System.IO.Path.Combine(carpeta, clave & ".png"), System.Drawing.Imaging.ImageFormat.Png)
                End Using
            Next
        Next
    End Sub

    Private Sub Salir(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

End Class
