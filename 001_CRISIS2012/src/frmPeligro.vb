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
    ''' Writes one file (or -map/-sca bitmap pair) per period and exceedance probability chosen in
    ''' F_Salvar, for the current time frame, named &lt;file&gt;_T&lt;period&gt;_PE&lt;probability&gt;.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        F_Salvar.Tag = "0"
        F_Salvar.Inicia(HM.ComputationalGrid.TipoSites)
        Dim tipo As String = CStr(F_Salvar.Tag)
        If tipo = "0" Then Exit Sub
        If tipo = "4" Then
            MsgBox("Bing tiles cannot be written", MsgBoxStyle.Information, "Saving map file")
            Exit Sub
        End If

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
                        End Select
                    End If
                Next k
            End If
        Next iPer
        Me.Cursor = Cursors.Default

        If mLog.Count > 0 Then MsgBox(Crisis2008.Text.Text.ConvierteArrayListEnCadena(mLog), MsgBoxStyle.Critical, "Saving map file")

    End Sub

    Private Sub Salir(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

End Class
