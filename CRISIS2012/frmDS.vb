' A Windows Forms dialog for viewing and editing the seismicity model of each region held in HM.
' Arreglo_a_Pantalla copies the active region's seismicity parameters into the text boxes on the
' tab named after its class, validates them, and shows a preview image and a moment-rate table.
' Pantalla_a_Arreglo reads the boxes back, builds a new seismicity object through
' SeismicityFactory, validates it and stores it in the region. Scrolling to another region and
' closing both run Pantalla_a_Arreglo first, and file buttons build and store a seismicity
' straight from a chosen file. Controls are found by name as a class prefix from Prefijos plus a
' parameter name, and cargando holds back redraws and commits while the form loads.
Option Strict Off
Option Explicit On

Imports Crisis.Geometry
Imports Crisis.Graph2
Imports Crisis2008.Seismicity
Imports Crisis2008.GeneralClasses
Imports Crisis2008.Parametros.Interfases

Friend Class frmDS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removed from a full class name to get the tab name, and put back in front of a tab name in
    ''' SeleccionaTab, so tab names must equal the class names without it.
    ''' </summary>
    Private mvarNomBase As String = "Crisis2008.Seismicity."
    ''' <summary>
    ''' Chart from the last Dibujar call; Paint uses its bitmap and MouseMove uses its pixel-to-map
    ''' scale.
    ''' </summary>
    Private G_PicPois As New GraficaWELTEZO
    ''' <summary>
    ''' 1-based index into HM.Reg of the region being edited.
    ''' </summary>
    Private regActiva As Short
    Private cargando As Boolean = True
    ''' <summary>
    ''' Full seismicity class name to control-name prefix, filled once in frmLoad.
    ''' </summary>
    Private Prefijos As New Hashtable


    Public Sub Arreglo_a_Pantalla()

        Dim maskType As String = HM.Reg(regActiva).SeismicityClass

        'SE MUESTRA EL TAB DE ESA TÉCNICA DE SEPARACIÓN
        Dim clase As String = maskType.Replace(mvarNomBase, "")
        Me.tbcProceso.SelectTab(clase)
        Dim tabName As String

        'TRASLADO DE LOS VALORES DE LOS PARÁMETROS A LOS TEXT BOXES
        For Each p As IParameter In HM.Reg(regActiva).getSeismicityParameters()
            ' A ModifiedGR parameter named P is shown in the control "GR_P", so every parameter
            ' needs a control with that name on its tab; the string indexer returns Nothing when
            ' none exists.
            tabName = Me.Prefijos(maskType).ToString + p.Name
            Me.tbcProceso.SelectedTab.Controls(tabName).Text = p.Value.ToString
        Next
        tabName = Me.Prefijos(maskType).ToString + "Description"
        ' Not every tab has a description box, so it is checked before use.
        If Me.tbcProceso.SelectedTab.Controls.ContainsKey(tabName) Then
            Me.tbcProceso.SelectedTab.Controls(tabName).Text = HM.Reg(regActiva).getSeismicityDescription
        End If


        Dim BM As Bitmap = Nothing
        Dim G As Graphics = Me.picImage.CreateGraphics
        ' Only a model with no validation errors gets a preview image and moment rates.
        Dim lErrConf = HM.Reg(regActiva).ValidateSeismicity(HM.TimeFrames)
        If lErrConf.Count = 0 Then
            BM = HM.Reg(regActiva).getSeismicityImage(picImage.Width, picImage.Height)
            EscribeMomRate()
        Else
            ' On errors a blank bitmap replaces the preview and the table is emptied, so values
            ' from the previous region are not left on screen.
            BM = New Bitmap(picImage.Width, picImage.Height)
            Me.dgMomRate.RowCount = 0
            MsgBox(Crisis2008.Text.Text.ConvierteArrayListEnCadena(lErrConf), MsgBoxStyle.Critical, "Region " & regActiva.ToString)
        End If

        ' The new image is assigned before the old one is disposed, so the picture box never holds
        ' a disposed image; the identity check keeps a reused bitmap alive.
        Dim oldImage As Image = Me.picImage.Image
        Me.picImage.Image = BM
        If oldImage IsNot Nothing AndAlso oldImage IsNot BM Then oldImage.Dispose()
        ' Draws at once through CreateGraphics, and DoEvents lets pending paint messages run
        ' before returning.
        G.DrawImage(BM, 0, 0)
        G.Dispose()
        My.Application.DoEvents()


    End Sub

    Public Function Pantalla_a_Arreglo() As Boolean
        Dim maskType As String = HM.Reg(regActiva).SeismicityClass
        'SE SACA DE PANTALLA LA TÉCNICA DE SEPARACIÓN
        Dim clase As String = maskType.Replace(mvarNomBase, "")
        Me.tbcProceso.SelectTab(clase)
        Dim tabName As String
        ' Values stay as raw text keyed by parameter name; SetParameters does the parsing, and a
        ' parse failure shows up as the exception caught below.
        Dim thParams As New Hashtable
        'LECTURA DE LOS PARAMETROS EN PANTALLA
        For Each p As IParameter In HM.Reg(regActiva).getSeismicityParameters()
            tabName = Me.Prefijos(maskType).ToString + p.Name
            thParams.Add(p.Name, Me.tbcProceso.SelectedTab.Controls(tabName).Text)
        Next

        Try
            ' A fresh object is configured so the region keeps its old seismicity unless
            ' validation passes.
            Dim seismicity As ISeismicity = SeismicityFactory.getSeismicityFromName(maskType)
            DirectCast(seismicity, IOutterSeismicity).SetParameters(HM.DataFilePath, thParams)
            Dim errores As ArrayList = DirectCast(seismicity, IInnerSeismicity).Validate(HM.TimeFrames)
            If errores.Count <= 0 Then
                HM.Reg(regActiva).SetSeismicity(seismicity)
                Pantalla_a_Arreglo = True
            Else
                Dim msgError As String = Crisis2008.Text.Text.ConvierteArrayListEnCadena(errores)
                MsgBox(msgError, MsgBoxStyle.Critical, "Region " & regActiva.ToString)
                ' Validation errors are shown but the model is not stored, and True is still
                ' returned, so callers go ahead; only an exception gives False.
                Pantalla_a_Arreglo = True
            End If

        Catch ex As Exception
            Dim sMsg As String = ex.Message
            MsgBox(sMsg, MsgBoxStyle.Critical, "Errors in seismicity parameters")
            ' Scrolling then stays on the current region and Exit leaves the form open.
            Pantalla_a_Arreglo = False
        End Try

    End Function

    Private Sub SeleccionMapa(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Checkmap.CheckStateChanged
        If Not cargando Then
            Dibujar(cmdDraw, New System.EventArgs())
        End If

    End Sub

    Private Sub SeleccionaActual(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Optactual.CheckedChanged
        ' Each option handler acts only for the button that becomes checked, so switching options
        ' draws once, not twice.
        If Optactual.Checked And Not cargando Then
            Dibujar(cmdDraw, New System.EventArgs())
        End If

    End Sub

    Private Sub SeleccionaTodas(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Optall.CheckedChanged
        If Optall.Checked And Not cargando Then
            Dibujar(cmdDraw, New System.EventArgs())
        End If

    End Sub

    ''' <summary>
    ''' Builds drawing settings from the map check box and the source option, draws the model into a
    ''' new chart, and keeps that chart in G_PicPois so Paint and MouseMove use the same scale.
    ''' </summary>
    Private Sub Dibujar(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDraw.Click
        lblxm.Visible = True
        lblym.Visible = True
        lbllong.Visible = True
        lbllat.Visible = True

        Dim DCP As New MapDrawingSettings
        DCP.SetSimpleSettings(True, False, Checkmap.Checked, False)
        If Optactual.Checked Then
            DCP.drawSources = SourcesToDraw.Active
            DCP.activeRegion = regActiva
        Else
            DCP.drawSources = SourcesToDraw.All
            DCP.activeRegion = regActiva
        End If
        Dim BB As BoundingBox = BoundingBox.Null

        G_PicPois = FuncionesDibujo.DibujaModelo(BB, PicPois.Width, PicPois.Height, HM, DCP, GS)

        G_PicPois.DibujaAPictureBox(PicPois)
    End Sub

    ''' <summary>
    ''' Order matters: Prefijos must be filled and regActiva set before Arreglo_a_Pantalla, and
    ''' cargando stays True until the controls are set, so their change events fired here do not
    ''' redraw.
    ''' </summary>
    Private Sub frmLoad(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim i As Short, Nreg As Short
        cargando = True

        ' The guard stops a second Load from adding duplicate keys, which Hashtable.Add would
        ' reject.
        If Prefijos.Count = 0 Then
            Prefijos.Add("Crisis2008.Seismicity.ModifiedGR", "GR_")
            Prefijos.Add("Crisis2008.Seismicity.CharacteristicEarthquake", "CE_")
            Prefijos.Add("Crisis2008.Seismicity.GeneralizedNP", "NP_")
            Prefijos.Add("Crisis2008.Seismicity.GeneralizedPoisson", "GP_")
            Prefijos.Add("Crisis2008.Seismicity.GriddedSeismicity", "GS_")
        End If


        Me.dgMomRate.RowCount = HM.NumTimeFrames

        hlp.HelpNamespace = HELPNAMESPACE
        hlp.SetHelpKeyword(Me, ContextIds.PeligroSismicidad)
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetShowHelp(Me, True)


        ' Every region is marked selected for drawing.
        For i = 1 To HM.NumRegions
            HM.Reg(i).IsSelected = True
        Next
        cmdDraw.Visible = False


        lbltotal.Text = Format(HM.NumRegions, "##0 ")
        Me.Text = "SEISMICITY - " + NOMBRE_VER

        regActiva = 1

        Txtregactiva.Text = Format(regActiva, "##0 ")
        Txtname.Text = HM.Reg(regActiva).NombreReg

        Call Arreglo_a_Pantalla()

        vSCROLL1.Minimum = 1
        ' A scroll bar's Value reaches only Maximum - LargeChange + 1; with 5 regions and
        ' LargeChange 10, Maximum is 14 and the top Value is 14 - 10 + 1 = 5.
        vSCROLL1.Maximum = HM.NumRegions + vSCROLL1.LargeChange - 1


        lblxm.Visible = False
        lblym.Visible = False
        lbllong.Visible = False
        lbllat.Visible = False
        Optactual.Checked = True
        If HM.Mapa.IsEmpty Then
            Checkmap.Enabled = False
        Else
            Checkmap.Enabled = True
            ' A CheckState of 1 is Checked.
            Checkmap.CheckState = 1
        End If

        cargando = False

        ' The single initial draw, made after cargando is cleared.
        If HM.NumRegions > 0 Then Dibujar(cmdDraw, New System.EventArgs())

    End Sub

    Private Sub Picpois_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicPois.MouseMove
        Dim xm, ym As Double
        ' Converts mouse pixels to map coordinates with the last chart's scale.
        xm = G_PicPois.PixToLogX(eventArgs.X)
        ym = G_PicPois.PixToLogY(eventArgs.Y)

        Me.lblxm.Text = xm
        Me.lblym.Text = ym

    End Sub

    Private Sub VScroll1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles vSCROLL1.Scroll
        ' Only EndScroll is handled, so dragging does not commit at every step; the current region
        ' is committed before the index changes.
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.EndScroll
                If cargando Then Exit Sub
                If Pantalla_a_Arreglo() Then

                    regActiva = eventArgs.NewValue

                    Call Arreglo_a_Pantalla()
                    Txtregactiva.Text = Format(regActiva, "##0 ")
                    Txtname.Text = HM.Reg(regActiva).NombreReg
                    Dibujar(cmdDraw, New System.EventArgs())

                Else
                    ' When the commit throws, the bar and the region number go back to the region
                    ' still being edited.
                    eventArgs.NewValue = regActiva
                    vSCROLL1.Value = regActiva
                    Txtregactiva.Text = Format(regActiva, "##0 ")

                End If
        End Select
    End Sub

    Private Sub PicPois_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicPois.Paint
        ' Nothing is painted before the first draw; afterwards only the clipped area is copied
        ' from the cached bitmap.
        If G_PicPois.BM Is Nothing Then Exit Sub
        e.Graphics.DrawImage(G_PicPois.BM, e.ClipRectangle, e.ClipRectangle, GraphicsUnit.Pixel)

    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        'PASA DE PANTALLA AL STRUCT
        If Pantalla_a_Arreglo() Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Loads a GeneralizedNP model from the chosen file and, if it validates, stores it in the
    ''' active region at once, without going through the text boxes, then shows its description.
    ''' </summary>
    Private Sub lblFileNP_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNP_FileName.Click

        Dial1.CheckFileExists = True
        Dial1.Filter = "NPS files|*.nps|All files|*.*"
        Dial1.FileName = "*.nps"

        Select Case Dial1.ShowDialog
            Case DialogResult.OK, DialogResult.Yes
            Case Else : Exit Sub
        End Select

        'CREACIÓN DEL OBJETO CON LOS DATOS DE LA SEPARACIÓN LEÍDOS EN PANTALLA
        Dim seismicity As ISeismicity = SeismicityFactory.getSeismicityFromName("Crisis2008.Seismicity.GeneralizedNP")
        Dim thParams As New Hashtable
        thParams.Add("FileName", Dial1.FileName) 'El nombre

        Try
            DirectCast(seismicity, IOutterSeismicity).SetParameters(HM.DataFilePath, thParams)
            Dim errores As ArrayList = DirectCast(seismicity, IInnerSeismicity).Validate(HM.TimeFrames)
            If errores.Count > 0 Then
                Dim msgError As String = Crisis2008.Text.Text.ConvierteArrayListEnCadena(errores)
                MsgBox(msgError, MsgBoxStyle.Critical, "Errors reading non-Poisson seismicity")
                ' The file name is cleared after validation errors; after an exception the box
                ' keeps its previous text.
                Me.NP_FileName.Text = ""
            Else
                HM.Reg(regActiva).SetSeismicity(seismicity)
                Me.NP_FileName.Text = Dial1.FileName
                'TOMA LA DESCRIPCIÓN Y LA MUESTRA EN PANTALLA
                NP_Description.Text = HM.Reg(regActiva).getSeismicityDescription()

            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Errors reading non-Poisson seismicity")

        End Try

    End Sub

    ''' <summary>
    ''' Same flow as the NP file button for GeneralizedPoisson; here both the error branch and the
    ''' exception path clear the file name.
    ''' </summary>
    Private Sub lblGPFile_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGPFileName.Click

        Dial1.CheckFileExists = True
        Dial1.Filter = "GPS files|*.gps|All files|*.*"
        Dial1.FileName = "*.gps"

        Select Case Dial1.ShowDialog
            Case DialogResult.OK, DialogResult.Yes
            Case Else : Exit Sub
        End Select
        Dim seismicity As ISeismicity = SeismicityFactory.getSeismicityFromName("Crisis2008.Seismicity.GeneralizedPoisson")
        Dim thParams As New Hashtable
        thParams.Add("FileName", Dial1.FileName) 'El nombre

        Try
            DirectCast(seismicity, IOutterSeismicity).SetParameters(HM.DataFilePath, thParams)
            Dim errores As ArrayList = DirectCast(seismicity, IInnerSeismicity).Validate(HM.TimeFrames)
            If errores.Count > 0 Then
                Dim msgError As String = Crisis2008.Text.Text.ConvierteArrayListEnCadena(errores)
                MsgBox(msgError, MsgBoxStyle.Critical, "Errors reading  generalized Poisson seismicity")
                Me.GP_FileName.Text = ""
            Else
                HM.Reg(regActiva).SetSeismicity(seismicity)
                Me.GP_FileName.Text = Dial1.FileName
                'TOMA LA DESCRIPCIÓN Y LA MUESTRA EN PANTALLA
                GP_Description.Text = HM.Reg(regActiva).getSeismicityDescription()
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Errors reading  generalized Poisson seismicity")
            Me.GP_FileName.Text = ""
        End Try

    End Sub

    ''' <summary>
    ''' One handler for three path buttons, told apart by the sender's name; the chosen path goes
    ''' into its box, then a GriddedSeismicity is rebuilt from all three path boxes and M0 as they
    ''' stand and stored if it validates.
    ''' </summary>
    Private Sub Path_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGSEBPath.Click, btnGSL0Path.Click, btnGSMUPath.Click


        Dial1.FileName = "*.grd"
        Dial1.CheckFileExists = True
        Dial1.DefaultExt = "*.grd"
        Dial1.Filter = "GRD files|*.grd"

        Select Case Dial1.ShowDialog
            Case DialogResult.OK, DialogResult.Yes
            Case Else : Exit Sub
        End Select
        Dim clickedButton As String = DirectCast(sender, Button).Name
        If clickedButton = "btnGSL0Path" Then GS_L0Path.Text = Dial1.FileName
        If clickedButton = "btnGSEBPath" Then GS_EBPath.Text = Dial1.FileName
        If clickedButton = "btnGSMUPath" Then GS_MUPath.Text = Dial1.FileName

        Dim seismicity As ISeismicity = SeismicityFactory.getSeismicityFromName("Crisis2008.Seismicity.GriddedSeismicity")
        Dim thParams As New Hashtable
        thParams.Add("L0Path", Me.GS_L0Path.Text)
        thParams.Add("EBPath", Me.GS_EBPath.Text)
        thParams.Add("MUPath", Me.GS_MUPath.Text)
        thParams.Add("M0", Me.GS_M0.Text)
        Try
            DirectCast(seismicity, IOutterSeismicity).SetParameters(HM.DataFilePath, thParams)
            Dim errores As ArrayList = DirectCast(seismicity, IInnerSeismicity).Validate(HM.TimeFrames)
            If errores.Count > 0 Then
                Dim msgError As String = Crisis2008.Text.Text.ConvierteArrayListEnCadena(errores)
                MsgBox(msgError, MsgBoxStyle.Critical, "Errors reading gridded seismicity")
            Else
                HM.Reg(regActiva).SetSeismicity(seismicity)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Errors reading gridded seismicity")
        End Try

    End Sub
    ''' <summary>
    ''' Each of these handlers sets the tooltip to the box's current full text.
    ''' </summary>
    Private Sub lblFileNP_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NP_FileName.MouseMove

        ToolTip1.SetToolTip(Me.NP_FileName, NP_FileName.Text)

    End Sub

    Private Sub lblGPFile_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GP_FileName.MouseMove
        ToolTip1.SetToolTip(Me.GP_FileName, GP_FileName.Text)

    End Sub

    Private Sub GS_L0Path_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GS_L0Path.MouseMove
        ToolTip1.SetToolTip(Me.GS_L0Path, GS_L0Path.Text)

    End Sub

    Private Sub GS_EBPath_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GS_EBPath.MouseMove
        ToolTip1.SetToolTip(Me.GS_EBPath, GS_EBPath.Text)
    End Sub

    Private Sub GS_MUPath_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GS_MUPath.MouseMove
        ToolTip1.SetToolTip(Me.GS_MUPath, GS_MUPath.Text)
    End Sub

    ''' <summary>
    ''' Fills one table row per time frame: frame value, moment rate and slip rate from the region's
    ''' moment rates.
    ''' </summary>
    Private Sub EscribeMomRate()
        ' ME DEVUELVE EL MOMENTO SISMICO ACUMULADO PARA CADA PERIODO DE TIEMPO
        Dim MomRates As Double()

        Dim cm2tom2 As Double = 1.0E+11

        MomRates = HM.Reg(regActiva).getMomentRate(HM.TimeFrames)
        ' The moment-rate array is read from index 1, so its upper bound is the number of time
        ' frames and row i-1 shows frame i.
        Me.dgMomRate.RowCount = UBound(MomRates)

        For i As Integer = 1 To Me.dgMomRate.RowCount
            Dim slip_rate As Double = Double.NaN
            Dim sourceSize As Double = HM.Reg(regActiva).SourceSizeForMomentRate
            ' Slip rate needs a positive source size, otherwise it stays NaN; with size 1 and
            ' moment rate 1E+21 it is 1E+21 / 1E+10 / 1E+11 * 10 = 10.
            If sourceSize > 0 Then
                Dim area As Double = sourceSize * 10000000000.0
                slip_rate = MomRates(i) / area / cm2tom2 * 10
            End If
            Me.dgMomRate("SlipRate", i - 1).Value = Format(slip_rate, "scientific")
            Me.dgMomRate("TimeFrame", i - 1).Value = Format(HM.TimeFrame(i), "0.0")
            Me.dgMomRate("MomRate", i - 1).Value = Format(MomRates(i), "scientific")

        Next

    End Sub

    ''' <summary>
    ''' Recalculates by redisplaying the stored model, which writes the stored values back over any
    ''' edits in the boxes that were not committed.
    ''' </summary>
    Private Sub CalcularMr(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If cargando Then Exit Sub
        Me.Arreglo_a_Pantalla()

    End Sub

    Public Sub SeleccionaTab(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tbcProceso.Selecting
        ' The user can't move to another tab: selection is cancelled unless the prefix plus the
        ' tab name equals the active region's seismicity class.
        If Me.mvarNomBase & Me.tbcProceso.SelectedTab.Name <> HM.Reg(regActiva).SeismicityClass Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Lets the user choose another seismicity class; picking the current one changes nothing,
    ''' otherwise a new object from the factory is stored in the region at once and redisplayed,
    ''' replacing its previous parameters.
    ''' </summary>
    Private Sub ChangeSeismicityClass(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click

        If frmClaseSismicidad.Inicializar(HM.Reg(regActiva).SeismicityShortName, HM.Reg(regActiva), HM.AttMod) Then
            If frmClaseSismicidad.ShowDialog = DialogResult.OK Then
                Dim selclass As String = frmClaseSismicidad.selectedClass
                If selclass <> "" Then
                    If selclass = HM.Reg(regActiva).SeismicityShortName Then Exit Sub
                    Dim seismicity As ISeismicity = SeismicityFactory.getSeismicity(selclass)
                    HM.Reg(regActiva).SetSeismicity(seismicity)
                    Me.Arreglo_a_Pantalla()
                End If
            End If
        End If

    End Sub

End Class
