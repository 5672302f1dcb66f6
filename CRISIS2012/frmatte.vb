' Lets the user give each source region a general attenuation model, stored as model number
' Imo(0), and give special polygons inside the region their own model, stored as Imo(k) for
' polygon k. The form also edits polygon vertices, imports polygons from shape files and previews
' both the region map and the selected model's curve or spectrum. ArregloApantalla copies HM data
' for RegActiva and PolActivo into the controls, and PantallaAarreglo writes the controls back
' into HM. Handlers that switch region or polygon save with PantallaAarreglo, then change the
' index, then reload and redraw. CargandoForma stops redraw handlers while the form loads or a
' dialog is open.
Option Explicit On

Imports Crisis2008.GeneralClasses
Imports Crisis.Geometry
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports WELTEZO

Friend Class frmatte
    Inherits System.Windows.Forms.Form

    ' ====================================================================
    ' VARIABLES DE LA FORMA
    ' ===================================================================
    Dim G_PicFuente As Crisis.Graph2.GraficaWELTEZO = New Crisis.Graph2.GraficaWELTEZO
    ''' <summary>
    ''' Holds the bitmap of the attenuation curve or spectrum. DrawAttenuation fills it and
    ''' PicAtt_Paint repaints it.
    ''' </summary>
    Dim G_PicAtt As Crisis.Graph2.GraficaWELTEZO = New Crisis.Graph2.GraficaWELTEZO
    Dim G_PicEscH As Crisis.Graph2.GraficaWELTEZO = New Crisis.Graph2.GraficaWELTEZO
    Dim G_PicEscV As Crisis.Graph2.GraficaWELTEZO = New Crisis.Graph2.GraficaWELTEZO
    Dim GMalla As New WELTEZO.FileTypes.ModGRN(0) 'PARA EL MODELO DE RLs
    ''' <summary>
    ''' One-based index of the region being edited. It follows numRegActiva and indexes HM.Reg.
    ''' </summary>
    Dim RegActiva As Short
    ''' <summary>
    ''' True while the form loads, while the model dialog is open and after closing. Draw handlers
    ''' return at once while it is set, so control changes made in code do not trigger redraws.
    ''' </summary>
    Dim CargandoForma As Boolean = True
    ''' <summary>
    ''' One-based index of the active polygon in the active region, or 0 when the region has none.
    ''' Combonom shows polygon k at item k-1.
    ''' </summary>
    Dim PolActivo As Short

    ' ============================================================
    ' CMDNewName_CLICK
    ' ============================================================
    Private Sub ComNewname_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Comnewname.Click

        ' With no polygons listed there is nothing to rename, and PolActivo would be 0.
        If Combonom.Items.Count <= 0 Then Exit Sub

        Dim oldname As String = HM.Reg(RegActiva).AttenuationPolygon(PolActivo).NombrePol
        ' The current name is offered as the default. An empty answer is treated as cancel.
        Dim newname As String = InputBox("Give the particular region name: ", "Naming region", HM.Reg(RegActiva).AttenuationPolygon(PolActivo).NombrePol)
        If newname = "" Then Exit Sub
        Dim st As Integer = InStr(1, newname, ",")
        ' A name containing a comma is rejected. The rename still runs with the old name, so
        ' nothing changes.
        If st <> 0 Then
            MsgBox("Please enter the name of the region without the comma sign (,)", MsgBoxStyle.Critical, "Important")
            newname = oldname
        End If
        HM.Reg(RegActiva).RenameAttenuationPolygon(PolActivo, newname)
        'Actualizar el nombre de la región
        ' Replaced in place: removing the selected item makes Mono raise SelectedIndexChanged
        ' with no polygon selected.
        Combonom.Items(PolActivo - 1) = HM.Reg(RegActiva).AttenuationPolygon(PolActivo).NombrePol
        ' Selecting the same index again makes Combonom_SelectedIndexChanged find NewPolActivo
        ' equal to PolActivo and return, so no save or reload happens.
        Combonom.SelectedIndex = PolActivo - 1

    End Sub

    ' =================================================================
    ' PICFUENTE_MOUSEMOVE
    ' =================================================================
    Private Sub Picfuente_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicFuente.MouseMove
        Dim X, Y As Double


        ' Converts the mouse pixel to map coordinates through the current graph's transform, which
        ' Draw_Click replaces on each redraw.
        X = G_PicFuente.PixToLogX(eventArgs.X)
        Y = G_PicFuente.PixToLogY(eventArgs.Y)
        Me.ToolTip1.SetToolTip(PicFuente, "X= " & CStr(X) & ", Y=" & CStr(Y))
        'Dibuja Lista de Objetos
        If Checkcity.CheckState = CheckState.Checked Then
            ' The text returned by DibujaLista for the cursor position goes to lblciudad. The call
            ' also draws into G_PicFuente, which is why the picture box is refreshed afterwards.
            Me.lblciudad.Text = FuncionesDibujo.DibujaLista(HM.CityList, X, Y, G_PicFuente, GS.Ciudad, GS.Ciudad_Activa, 0)
        End If

        G_PicFuente.DibujaAPictureBox(PicFuente)

    End Sub

    ' =================================================================
    ' SUB: ARREGLOPANTALLA
    ' =================================================================
    Sub ArregloApantalla()
        Dim i, Imo As Integer
        Dim itemGrid As DataGridViewRow
        Dim nRow As Integer

        ' The combos are rebuilt from HM, so combo index i-1 always matches model number i. That
        ' mapping is what the later SelectedIndex assignments rely on.
        comboParticularModel.Items.Clear()
        comboGeneralModel.Items.Clear()
        comboAvailable.Items.Clear()
        For i = 1 To HM.NumAttModels
            comboParticularModel.Items.Add(CType(HM.AttMod(i), IOuterAttenuationModel).UserName)
            comboGeneralModel.Items.Add(CType(HM.AttMod(i), IOuterAttenuationModel).UserName)
            comboAvailable.Items.Add(CType(HM.AttMod(i), IOuterAttenuationModel).UserName)

        Next i

        TxtRegActiva.Text = HM.Reg(RegActiva).NombreReg

        If HM.NumAttModels > 0 Then
            ' Imo(0) is the region's general model number. It is clamped so a negative value
            ' behaves like 0, meaning unassigned. For example, Imo(0)=3 shows "3" and selects item
            ' 2.
            Imo = Math.Max(HM.Reg(RegActiva).Imo(0), 0) 'Checar este valor
            If Imo > 0 Then
                lblGeneralModel.Text = CStr(Imo)
                nRow = Imo - 1
                If nRow > comboGeneralModel.Items.Count Then nRow = 0
                comboGeneralModel.SelectedIndex = Imo - 1  'OJO
                comboAvailable.SelectedIndex = Imo - 1
            Else
                ' When no general model is assigned, the label shows 1, so the first model is
                ' written back by the next PantallaAarreglo.
                lblGeneralModel.Text = CStr(1)
                comboGeneralModel.SelectedIndex = 0
                comboAvailable.SelectedIndex = Imo - 1
            End If
        Else
            lblGeneralModel.Text = CStr(0)
        End If
        lblPolActivo.Text = CStr(PolActivo)
        lblNoSpecialRegions.Text = CStr(HM.Reg(RegActiva).Npolate)
        If HM.Reg(RegActiva).Npolate > 0 Then
            comboParticularModel.Enabled = True
            Combonom.Enabled = True
            Combonom.Items.Clear()
            For i = 1 To HM.Reg(RegActiva).Npolate
                Combonom.Items.Add(HM.Reg(RegActiva).AttenuationPolygon(i).NombrePol)
            Next i
            ' The selection triggers Combonom_SelectedIndexChanged, which returns because the
            ' index already matches PolActivo.
            Combonom.SelectedIndex = PolActivo - 1
            lblAssignedSpecialModel.Text = CStr(HM.Reg(RegActiva).Imo(PolActivo))
            ' Selecting here fires comboParticularModel_SelectedIndexChanged, which rewrites
            ' lblAssignedSpecialModel with the same number.
            comboParticularModel.SelectedIndex = HM.Reg(RegActiva).Imo(PolActivo) - 1
            If PolActivo > 0 Then
                lblNV.Text = CStr(HM.Reg(RegActiva).AttenuationPolygon(PolActivo).Nver)
                ' The grid gets one row per vertex, with vertex k in row k-1. This is the same
                ' mapping PantallaAarreglo uses to read vertices back.
                Grid.RowCount = HM.Reg(RegActiva).AttenuationPolygon(PolActivo).Nver
                For Each itemGrid In Me.Grid.Rows
                    itemGrid.Cells("Longitude").Value = HM.Reg(RegActiva).AttenuationPolygon(PolActivo).Vertice(itemGrid.Index + 1).x
                    itemGrid.Cells("Latitude").Value = HM.Reg(RegActiva).AttenuationPolygon(PolActivo).Vertice(itemGrid.Index + 1).y
                Next
            End If
        Else
            ' Without polygons, the special-model controls are disabled and the grid is emptied.
            ' This keeps PantallaAarreglo from reading stale vertices.
            lblAssignedSpecialModel.Text = CStr(0)
            Combonom.Items.Clear()
            Combonom.Enabled = False
            comboParticularModel.Enabled = False
            lblNV.Text = CStr(0)
            Grid.RowCount = 0
        End If
    End Sub

    ' ============================================================
    ' PANTALLAAARREGLO: Asignar modelo a región activa
    ' ============================================================
    Sub PantallaAarreglo()
        Dim p As Poligono
        Dim itemGrid As DataGridViewRow
        Dim nue, Imo As Short


        ' The general model is read from the label rather than the combo.
        ' comboGeneralModel_SelectedIndexChanged keeps that label in step with the combo.
        Imo = CShort(lblGeneralModel.Text)
        HM.Reg(RegActiva).SetImo(0, Imo)
        ' Only the general model is saved when the region has no polygons or none is active.
        If (HM.Reg(RegActiva).Npolate <= 0) Or (PolActivo = 0) Then Exit Sub
        nue = CShort(lblAssignedSpecialModel.Text)

        HM.Reg(RegActiva).SetImo(PolActivo, nue)
        ' lblNV is kept equal to the row count by ArregloApantalla, InsertRow_Click and
        ' DeleteRow_Click, so this resize normally leaves the rows as they are.
        Me.Grid.RowCount = CInt(lblNV.Text)
        p = New Poligono(Grid.RowCount)

        ' p is first matched to the stored polygon through IgualaCon. Its vertices are then
        ' overwritten one by one from grid rows, with row index i giving vertex i+1.
        p.IgualaCon(HM.Reg(RegActiva).AttenuationPolygon(PolActivo))

        'Agregamos el valor
        For Each itemGrid In Me.Grid.Rows
            p.SetVertex(itemGrid.Index + 1, New PointType(CDbl(itemGrid.Cells("Longitude").Value), CDbl(itemGrid.Cells("Latitude").Value), 0))
        Next
        ' The rebuilt polygon replaces the stored one and keeps the special model number set just
        ' above.
        HM.Reg(RegActiva).SetAttenuationPolygon(PolActivo, p, HM.Reg(RegActiva).Imo(PolActivo))
    End Sub

    ' ============================================================
    ' CMDDELETE_CLICK
    ' ============================================================
    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteModel.Click
        Dim nmod As Integer
        If HM.NumAttModels <= 0 Then Exit Sub
        ' Combo index 0 means model 1. A selected index of -1 gives 0 and is rejected by the range
        ' check.
        nmod = comboAvailable.SelectedIndex + 1
        If nmod <= 0 Or nmod > HM.NumAttModels Then Exit Sub
        HM.DeleteAttMod(nmod)
        ' The combos are rebuilt so their indices match the renumbered model list.
        ArregloApantalla()

    End Sub

    ' ==================================================================
    ' SALIR: Salida
    ' ==================================================================
    Private Sub Salir(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        Dim i As Integer

        Dim strMsg As String

        'Revisa si hay regiones sin modelos
        PantallaAarreglo()
        If HM.NumAttModels > 0 Then frmBas.cmdGMPE.Enabled = True
        Dim NoModels As New ArrayList
        ' Regions whose general model is still 0 are listed, for example "Region 2 : North".
        For i = 1 To HM.NumRegions("", False)
            If HM.Reg(i).Imo(0) = 0 Then NoModels.Add("Region " & CStr(i) & " : " & HM.Reg(i).NombreReg.Trim)
        Next i
        If NoModels.Count > 0 Then
            strMsg = "The following regions have not been assigned an attenuation model:" & vbNewLine & Crisis2008.Text.Text.ConvierteArrayListEnCadena(NoModels) + vbNewLine & "Exit anyway?"
            ' Any answer other than Yes keeps the form open.
            If MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "Important") <> MsgBoxResult.Yes Then Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub Draw_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Draw.Click
        ' Skipped while loading, because the controls do not yet reflect HM.
        If CargandoForma Then Exit Sub
        ' Commits the grid first, so the map shows the vertices as currently typed.
        PantallaAarreglo()
        If Checkcity.Checked = True Then
            Me.lblciudad.Visible = True
        Else
            Me.lblciudad.Visible = False
        End If
        Dim drawingSettings As MapDrawingSettings = New MapDrawingSettings
        drawingSettings.SetSimpleSettings(False, Checkgrid.Checked, Checkmap.Checked, Checkcity.Checked)
        If CheckSE.Checked Then
            drawingSettings.drawSiteEffects = HM.SiteEffectsGridNames
            drawingSettings.drawTsGrid = False
        Else
            drawingSettings.drawSiteEffects = New ArrayList
        End If

        ' Both branches pass the active region. Only the choice between active and all sources
        ' differs.
        If Me.OptActive.Checked Then
            drawingSettings.drawSources = SourcesToDraw.Active
            drawingSettings.activeRegion = RegActiva
        Else
            drawingSettings.drawSources = SourcesToDraw.All
            drawingSettings.activeRegion = RegActiva
        End If
        ' Attenuation polygons are drawn unless the tab named "General" is selected.
        If Me.tabModelos.SelectedTab.Name = "General" Then
            drawingSettings.drawAttenuationPolYgons = False
        Else
            drawingSettings.drawAttenuationPolYgons = True
        End If

        Dim bbRegion As BoundingBox = BoundingBox.Null

        ' DibujaModelo returns a new graph object. Replacing G_PicFuente also changes the
        ' pixel-to-map transform used by Picfuente_MouseMove.
        G_PicFuente = FuncionesDibujo.DibujaModelo(bbRegion, PicFuente.Width, PicFuente.Height, _
                                            HM, drawingSettings, GS)

        G_PicFuente.DibujaAPictureBox(PicFuente)
    End Sub

    Private Sub frmatte_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        ' Setting numIt and numRegActiva below fires their ValueChanged handlers, which return
        ' early while this flag is set.
        CargandoForma = True

        hlp.HelpNamespace = HelpConstants.HELPNAMESPACE
        hlp.SetHelpKeyword(Me, CStr(1))
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetShowHelp(Me, True)
        Me.Text = "ATTENUATION DATA - " & Declaraciones.NOMBRE_VER

        ' The period count must be positive, because numIt needs a valid range and indexes
        ' HM.Ospec.
        If HM.NumPeriods <= 0 Then
            MsgBox("Please give first the number of spectral ordinates", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, )
            Me.Close()
            Exit Sub
        End If
        lblNT.Text = CStr(HM.NumPeriods)
        numIt.Minimum = 1
        ' The selector range is 1 to NumPeriods, so numIt.Value can be used directly as an
        ' HM.Ospec index.
        numIt.Maximum = HM.NumPeriods
        numIt.Value = 1

        OptActive.Checked = True
        If HM.CityList.IsEmpty Then
            Checkcity.Enabled = False
            Checkcity.Checked = False
        Else
            Checkcity.Enabled = True
        End If
        If HM.Mapa.IsEmpty Then
            Checkmap.Enabled = False
            Checkmap.Checked = False
        Else
            Checkmap.Enabled = True
        End If

        If HM.NumSiteEffectsGrids > 0 Then
            CheckSE.Enabled = True
        Else
            CheckSE.Enabled = False
            CheckSE.Checked = False
        End If

        TxtNMOD.Text = CStr(HM.NumAttModels)
        comboGeneralModel.Items.Clear()
        comboParticularModel.Items.Clear()
        If HM.NumAttModels > 0 Then

            For i = 1 To HM.NumAttModels
                comboGeneralModel.Items.Add(CType(HM.AttMod(i), IOuterAttenuationModel).UserName)
                comboParticularModel.Items.Add(CType(HM.AttMod(i), IOuterAttenuationModel).UserName)
                comboAvailable.Items.Add(CType(HM.AttMod(i), IOuterAttenuationModel).UserName)
            Next i
        Else
            ' With no models, there is nothing to delete.
            cmdDeleteModel.Enabled = False
        End If

        ' Closing happens before any region index is used, since numRegActiva needs at least one
        ' region.
        If HM.NumRegions("", False) = 0 Then
            MsgBox("There are no sources to which assign attenuation models", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, )
            Me.Close()
            Exit Sub
        End If

        ' Every region is marked selected.
        For i = 1 To HM.NumRegions("", False)
            HM.Reg(i).IsSelected = True
        Next
        lblNREG.Text = CStr(HM.NumRegions("", False))
        RegActiva = 1
        numRegActiva.Minimum = 1
        numRegActiva.Maximum = HM.NumRegions("", False)
        numRegActiva.Value = 1

        ' Starts on the first polygon of region 1, or on 0 when it has none.
        If HM.Reg(RegActiva).Npolate > 0 Then
            PolActivo = 1
        Else
            PolActivo = 0
        End If

        ArregloApantalla()
        ' The flag is cleared before drawing, since Draw_Click and DrawAttenuation return while it
        ' is set.
        CargandoForma = False
        Draw_Click(Draw, New System.EventArgs())
        DrawAttenuation(Me.Draw, New System.EventArgs())
    End Sub


    Private Sub frmatte_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' The main form's menus and buttons are re-enabled only once both models and spectral
        ' periods exist.
        If HM.NumAttModels = 0 Or HM.NumPeriods = 0 Then Exit Sub

        frmBas.mnuGeometry.Enabled = True
        frmBas.mnuGrid.Enabled = True

        frmBas.mnuGlobal.Enabled = True
        frmBas.mnuMapa.Enabled = True
        frmBas.cmdMap.Enabled = True
        frmBas.cmdGrid.Enabled = True
        frmBas.cmdGeometry.Enabled = True
        frmBas.cmdGlobal.Enabled = True

        ' Set again so handlers fired while the form is torn down do nothing.
        CargandoForma = True

    End Sub

    Private Sub AñadirEditaModelos(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddModel.Click, cmdEditModel.Click
        Dim editF As frmAttSelection

        ' Blocks redraw handlers while the dialog changes the model list.
        CargandoForma = True

        PantallaAarreglo()

        Dim nmod As Integer = 0
        Dim cmd As Button = CType(sender, Button)
        ' The clicked button decides the mode. Add passes 0 to frmAttSelection, and Edit passes
        ' the one-based selected model number.
        Select Case cmd.Name
            Case cmdAddModel.Name
                nmod = 0
            Case cmdEditModel.Name
                nmod = comboAvailable.SelectedIndex + 1
                If nmod < 0 Then nmod = 0
        End Select
        editF = New frmAttSelection(nmod)
        editF.ShowDialog()
        editF.Dispose()

        ' The lists are rebuilt after the dialog, since models may have been added or changed.
        ArregloApantalla()
        CargandoForma = False

    End Sub

    Private Sub InsertRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertRow.Click
        ' A blank row goes after the current row. Its empty cells are read as vertex coordinates
        ' by PantallaAarreglo.
        If Grid.CurrentRow IsNot Nothing Then Grid.Rows.Insert(Grid.CurrentRow.Index + 1)
        ' lblNV must follow the row count, because PantallaAarreglo resizes the grid from it.
        Me.lblNV.Text = CStr(Grid.RowCount)
    End Sub

    Private Sub DeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteRow.Click
        ' At least one row is kept, so the polygon always has a vertex.
        If Grid.RowCount = 1 OrElse Grid.CurrentRow Is Nothing Then Exit Sub
        Grid.Rows.Remove(Grid.CurrentRow)
        Me.lblNV.Text = CStr(Grid.RowCount)
    End Sub

    Private Sub PicFuente_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicFuente.Paint
        If G_PicFuente.BM Is Nothing Then Exit Sub
        ' Only the invalidated rectangle is copied. The same rectangle is used for source and
        ' target because the bitmap was drawn at the picture box's size.
        e.Graphics.DrawImage(G_PicFuente.BM, e.ClipRectangle, e.ClipRectangle, System.Drawing.GraphicsUnit.Pixel)
    End Sub

    Private Sub PicAtt_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicAtt.Paint
        If G_PicAtt.BM Is Nothing Then Exit Sub
        e.Graphics.DrawImage(G_PicAtt.BM, e.ClipRectangle, e.ClipRectangle, System.Drawing.GraphicsUnit.Pixel)

    End Sub

    Private Sub CambiaPeriodo(ByVal sender As Object, ByVal e As System.EventArgs) Handles numIt.ValueChanged
        ' Redraws the curve for the newly chosen spectral period.
        DrawAttenuation("Desde numIT.ValueChanged", New System.EventArgs())
    End Sub

    Private Sub Grid_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid.MouseClick
        ' Only a right click opens the row edit menu, at the click point.
        If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub
        Me.mnuEditar.Show(CType(Grid, Control), e.Location)
    End Sub

    Private Sub numRegActiva_ValueChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles numRegActiva.ValueChanged
        If CargandoForma = True Then Exit Sub
        ' Edits are saved to the old region before RegActiva changes. Reversing this order would
        ' write the old grid into the new region.
        PantallaAarreglo()
        RegActiva = CType(Me.numRegActiva.Value, Short)
        ' The new region starts on its first polygon, or on 0 when it has none.
        If HM.Reg(RegActiva).Npolate > 0 Then
            PolActivo = 1
        Else
            PolActivo = 0
        End If
        ArregloApantalla()
        Draw_Click(Draw, New System.EventArgs())

    End Sub

    Private Sub CambiaChecks(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckSE.CheckStateChanged, _
        Checkgrid.CheckedChanged, Checkmap.CheckedChanged, Checkcity.CheckedChanged
        ' Map options redraw only after loading has finished.
        If CargandoForma Then Exit Sub
        Draw_Click(Draw, New System.EventArgs())
    End Sub

    Private Sub cmdAddPol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddPol.Click

        Dim i As Integer
        Dim p As Poligono


        ' The new polygon's index is taken before saving. For example, with 2 polygons the new one
        ' is 3 and is named "Special region 3".
        i = HM.Reg(RegActiva).Npolate + 1
        PantallaAarreglo()
        ' The placeholder has a single vertex at (0,0,0) and model 0, so it starts unassigned
        ' until the user edits it.
        p = New Poligono(1)
        p.NombrePol = "Special region " + CStr(i)
        p.SetVertex(1, New PointType(0, 0, 0))
        HM.Reg(RegActiva).SetAttenuationPolygon(i, p, 0)
        ' The new polygon becomes the active one.
        PolActivo = HM.Reg(RegActiva).Npolate
        ArregloApantalla()

    End Sub

    Private Sub cmdDelPol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelPol.Click

        Dim Opcion As MsgBoxResult
        If HM.Reg(RegActiva).Npolate = 0 Then Exit Sub
        Opcion = MsgBox("Do you really want to delete the active attenuation polygon?", vbYesNo, "Confirmation")
        ' Only an explicit No cancels.
        If Opcion = MsgBoxResult.No Then Exit Sub
        PantallaAarreglo()

        HM.Reg(RegActiva).RemoveAttenuationPolygon(PolActivo)

        ' After removal, the last remaining polygon becomes active, or 0 when none are left.
        PolActivo = HM.Reg(RegActiva).Npolate
        If PolActivo < 0 Then PolActivo = 0
        ArregloApantalla()
        Draw_Click("Desde cmdSHP", New System.EventArgs())

    End Sub

    Private Sub DrawAttenuation(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDrawAttenuation.Click

        Dim nmod, npers As Integer
        Dim desc As ArrayList
        Dim j As Integer
        Dim s, Mag, Dprof As Double
        Dim Dist As Double
        Dim vdesc() As String
        Dim errs As ArrayList

        If CargandoForma Then Exit Sub
        ' The curve always shows the model selected in comboAvailable, not the one assigned to the
        ' region.
        nmod = comboAvailable.SelectedIndex + 1
        If nmod <= 0 Then Exit Sub

        'SACA LA INFORMACION DE DESCRIPTION EN EL FORMATO DE STRINGGRID
        desc = CType(HM.AttMod(nmod), IOuterAttenuationModel).Description
        dgDescription.RowCount = desc.Count
        j = 0
        For Each item As Object In desc
            vdesc = item.ToString.Split(":"c)
            dgDescription.Item("Topic", j).Value = vdesc(0)
            dgDescription.Item("Info", j).Value = vdesc(1)
            j += 1
        Next

        npers = CInt(numIt.Value)
        Mag = CType(Me.txtMag.Text, Double)
        ' s is the structural period T of the chosen spectral ordinate. It is used only by the
        ' attenuation curve.
        s = HM.Ospec(npers).T
        Dprof = CType(Me.txtDepth.Text, Double)
        Dist = CType(Me.txtDistance.Text, Double)
        errs = New ArrayList
        ' Attenuation mode draws intensity against distance for the chosen period. Spectrum mode
        ' draws intensity against period at the given distance.
        If optAtt.Checked Then
            G_PicAtt.BM = CType(HM.AttMod(nmod), IOuterAttenuationModel).DrawModelCurve(Mag, s, Dprof, PicAtt.Width, PicAtt.Height, errs, "", Nothing, 0, CType(HM.AttMod(nmod), IInnerAttenuationModel).DistanceType)
            lblIntensity.Text = "Intensity in " + HM.Units + " for T=" + Format(HM.Ospec(npers).T, "0.000")
        End If
        If optSpectrum.Checked Then
            G_PicAtt.BM = CType(HM.AttMod(nmod), IOuterAttenuationModel).DrawSpectrum(Mag, Dist, Dprof, HM.StructuralPeriods, PicAtt.Width, PicAtt.Height, errs, "", Nothing, 0)
            lblIntensity.Text = "Intensity in " + HM.Units
        End If

        Dim g As System.Drawing.Graphics
        ' The bitmap is painted straight away only when the model reported no errors. Otherwise
        ' the errors are listed, and the stored bitmap still shows on the next Paint.
        If errs.Count <= 0 Then
            g = PicAtt.CreateGraphics
            g.DrawImage(G_PicAtt.BM, 0, 0)
            g.Dispose()
        Else
            MsgBox(Crisis2008.Text.Text.ConvierteArrayListEnCadena(errs), MsgBoxStyle.Critical, "Errors plotting attenuation model")
        End If
        Me.Enabled = True


    End Sub

    Private Sub Combonom_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Combonom.MouseMove
        Me.ToolTip1.SetToolTip(Combonom, CStr(Combonom.SelectedItem))
    End Sub

    Private Sub Combonom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Combonom.SelectedIndexChanged
        Dim NewPolActivo As Short

        NewPolActivo = CShort(Combonom.SelectedIndex + 1)
        ' Equal indices mean the change came from code, such as ArregloApantalla. Returning here
        ' prevents a save and reload loop.
        If NewPolActivo = PolActivo Then Exit Sub
        ' Saves the old polygon before PolActivo moves to the new one.
        PantallaAarreglo()
        PolActivo = NewPolActivo
        ArregloApantalla()
        Draw_Click(Me.Draw, New System.EventArgs())

    End Sub

    Private Sub comboParticularModel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles comboParticularModel.MouseMove
        ToolTip1.SetToolTip(comboParticularModel, CStr(comboParticularModel.SelectedItem))
    End Sub

    Private Sub OptActive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptActive.CheckedChanged, optAll.CheckedChanged
        Draw_Click("Desde active-all", New System.EventArgs())
    End Sub

    Private Sub comboGeneralModel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboGeneralModel.SelectedIndexChanged
        ' Stores the one-based model number that PantallaAarreglo reads, for example index 2 gives
        ' "3".
        lblGeneralModel.Text = CStr(comboGeneralModel.SelectedIndex + 1)
    End Sub

    Private Sub comboParticularModel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboParticularModel.SelectedIndexChanged

        ' Same one-based mapping, for the active polygon's special model.
        lblAssignedSpecialModel.Text = CStr(comboParticularModel.SelectedIndex + 1)
    End Sub

    Private Sub cmdSHP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSHP.Click

        Dim Nerr As String() = New String(0) {}
        Dim opcion As DialogResult
        cmdialog2Open.CheckFileExists = True
        cmdialog2Open.Filter = "Shape files|*.shp|All files|*.*"
        cmdialog2Open.FileName = "*.shp"
        opcion = cmdialog2Open.ShowDialog()
        ' The dialog counts as accepted on either OK or Yes.
        If opcion <> Windows.Forms.DialogResult.OK And opcion <> Windows.Forms.DialogResult.Yes Then Exit Sub
        Nerr = HM.Reg(RegActiva).LoadAttenuationPolygonsFromShape(cmdialog2Open.FileName, 0)
        ' Entries beyond slot 0 of the returned array are read as error messages, and the form is
        ' not refreshed when there are any.
        If UBound(Nerr) > 0 Then
            MsgBox(Crisis2008.Text.Text.ConvierteArregloEnCadena(Nerr), MsgBoxStyle.Critical, "Importing shape file")
            Exit Sub
        End If
        ' The last polygon, which after the import is the newest one, becomes active.
        PolActivo = HM.Reg(RegActiva).Npolate

        ArregloApantalla()
        Draw_Click("Desde cmdSHP", New System.EventArgs())

    End Sub

    Private Sub comboAvailable_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboAvailable.SelectedIndexChanged
        ' Shows the one-based model number and redraws its curve. DrawAttenuation itself returns
        ' while loading.
        lblCurrentModel.Text = CStr(comboAvailable.SelectedIndex + 1)
        DrawAttenuation("From selected index changed", New System.EventArgs())
    End Sub

    Private Sub CambiaCurvaEspectro(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAtt.CheckedChanged
        ' Switching between curve and spectrum redraws only after loading has finished.
        If CargandoForma Then Exit Sub
        DrawAttenuation("Desde cambio de curva", New System.EventArgs())

    End Sub

End Class
