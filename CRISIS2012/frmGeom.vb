Imports Crisis.Graph2
Imports WELTEZO.RandomFunctions

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmGeom
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' ToolTip1 is not WithEvents, so no Handles clause can attach to its events.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these fields. Assigning a new control to one of them
    ''' moves those handlers to the new instance. Public exposes the controls to any code that holds
    ''' the form.
    ''' </summary>
    Public WithEvents chkViva As System.Windows.Forms.CheckBox
    Public WithEvents Optselection As System.Windows.Forms.RadioButton
    Public WithEvents Optrange As System.Windows.Forms.RadioButton
    Public WithEvents Optregactiva As System.Windows.Forms.RadioButton
    Public WithEvents TxtNRF As System.Windows.Forms.TextBox
    Public WithEvents TxtNRI As System.Windows.Forms.TextBox
    Public WithEvents Rangeframe As System.Windows.Forms.GroupBox
    Public WithEvents Checkcity As System.Windows.Forms.CheckBox
    Public WithEvents Checkmap As System.Windows.Forms.CheckBox
    Public WithEvents Checkgrid As System.Windows.Forms.CheckBox
    Public WithEvents checkTrian As System.Windows.Forms.CheckBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Combonom As System.Windows.Forms.ComboBox
    Public WithEvents Newdraw As System.Windows.Forms.Button
    Public WithEvents cmdExit As System.Windows.Forms.Button
    Public WithEvents TxtNreg As System.Windows.Forms.Label
    Public WithEvents txtNV As System.Windows.Forms.Label
    Public WithEvents Txtregactiva As System.Windows.Forms.Label
    Friend WithEvents btnGridChoose As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lbl28 As System.Windows.Forms.Label
    Friend WithEvents GA_Behavior As System.Windows.Forms.ComboBox
    Friend WithEvents btnDelGridZ As System.Windows.Forms.Button
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents GG_AnglePathZ As System.Windows.Forms.TextBox
    Friend WithEvents btnDelGridY As System.Windows.Forms.Button
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents GG_AnglePathY As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblCiudad As System.Windows.Forms.Label
    Friend WithEvents chkEventSet As System.Windows.Forms.CheckBox
    Friend WithEvents AreaPlanes As System.Windows.Forms.TabPage
    Friend WithEvents btnGAPChoose As System.Windows.Forms.Button
    Friend WithEvents GAP_Vertex As System.Windows.Forms.DataGridView
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents comboSourceTypes As System.Windows.Forms.ComboBox
    Friend WithEvents Area_Long As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Area_Lat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Area_Prof As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Line_Long As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Line_Lat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Line_Depth As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Five GraficaWELTEZO objects, one named after each of the five picture boxes. Each is created
    ''' once with the form and lives as long as it does.
    ''' </summary>
    Dim G_PicFuente As New GraficaWELTEZO
    Dim G_PicActual As New GraficaWELTEZO
    Dim G_PicGlobal As New GraficaWELTEZO
    Dim G_PicHx As New GraficaWELTEZO
    Dim G_PicHy As New GraficaWELTEZO

    ''' <summary>
    ''' A class-level Dim is Private. Both values start at 0 and, as Short, can hold only -32768 to
    ''' 32767.
    ''' </summary>
    Dim regActiva, cargaforma As Short


    ''' <summary>
    ''' The Hashtable is non-generic, so its keys and values are Object with no compile-time type
    ''' check. Reading a key that is absent returns Nothing instead of throwing.
    ''' </summary>
    Dim Prefijos As New Hashtable

    ''' <summary>
    ''' ShortName of the active source's geometry, which is also the name of its tab. ArregloApantalla
    ''' sets it before selecting the tab, and TabGeometry_Selecting lets only that tab be shown.
    ''' </summary>
    Dim TipoFuente As String = ""

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this constructor by default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' Field initializers, including the five GraficaWELTEZO objects and the Hashtable, run right
        ' after this base call, so they already exist when InitializeComponent runs.
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only on an explicit Dispose call. On the finalizer path the contained
        ' components may already have been finalized, so they are left alone.
        If Disposing Then
            ' The container may be Nothing, and calling Dispose on it would then throw a
            ' NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's own window handle and child controls are
        ' released either way.
        MyBase.Dispose(Disposing)
    End Sub

    Private Sub frmGeom_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        cargaforma = 0
        If Prefijos.Count = 0 Then
            Prefijos.Add("Area", "GA_")
            Prefijos.Add("Line", "GL_")
            Prefijos.Add("SSG", "SS_")
            Prefijos.Add("Grid", "GG_")
            Prefijos.Add("AreaPlanes", "GAP_")
        End If
        Me.Text = "GEOMETRY OF THE SEISMIC SOURCES - " & NOMBRE_VER
        ' A new source can be of any geometry that has a tab here and a class in the factory.
        comboSourceTypes.Items.Clear()
        For Each pagina As TabPage In TabGeometry.TabPages
            If GeometryFactory.ClasesIncluidas.ContainsKey(pagina.Name) Then comboSourceTypes.Items.Add(pagina.Name)
        Next
        If comboSourceTypes.Items.Count > 0 Then comboSourceTypes.SelectedIndex = 0
        regActiva = CShort(Math.Min(1, HM.NumRegions))
        TxtNRI.Text = ""
        TxtNRF.Text = ""
        ArregloApantalla()
        cargaforma = 1
        Dibuja()
    End Sub

    ''' <summary>
    ''' Builds a new geometry from the active source's screen and, if it validates, stores it in the
    ''' source. As in frmDS, validation errors are shown and the source keeps its geometry, but True
    ''' is returned; False only when the screen cannot be read (the caller then stays on the source).
    ''' </summary>
    Private Function PantallaAArreglo() As Boolean
        If regActiva < 1 Or regActiva > HM.NumRegions Then Return True
        Dim geo As String = HM.Reg(regActiva).GeometryShortName
        Dim pagina As TabPage = TabGeometry.TabPages(geo)
        Dim valores As New Hashtable
        Try
            For Each par As IParameter In HM.Reg(regActiva).getGeometryParameters
                Dim ctrl As Control = pagina.Controls(Prefijos(geo).ToString & par.Name), clas As IParameterClass = par.getParameterClass
                If clas.isBoolean Then
                    valores.Add(par.Name, CType(ctrl, CheckBox).Checked)
                ElseIf clas.isPolygon Then
                    ' Grid row 0 becomes vertex 1.
                    Dim pol As New Poligono(0)
                    For Each fila As DataGridViewRow In CType(ctrl, DataGridView).Rows
                        pol.AddVertex(New PointType(CDbl(fila.Cells(0).Value), CDbl(fila.Cells(1).Value), CDbl(fila.Cells(2).Value)))
                    Next
                    valores.Add(par.Name, pol)
                ElseIf clas.isEnumerated Then
                    ' The combo shows the option texts; the value is the key of the chosen text.
                    For Each opc As DictionaryEntry In CType(par, ParEnumerated).getOptions
                        If opc.Value.ToString = ctrl.Text Then valores.Add(par.Name, opc.Key)
                    Next
                Else
                    valores.Add(par.Name, ctrl.Text)
                End If
            Next
            Dim geometria As IGeometry = GeometryFactory.getGeometry(geo)
            geometria.LoadData(valores, HM.DataFilePath)
            Dim errores As ArrayList = geometria.Validate
            If errores.Count > 0 Then
                MsgBox(Crisis2008.Text.Text.ConvierteArrayListEnCadena(errores), MsgBoxStyle.Critical, "Source " & regActiva.ToString)
            Else
                HM.Reg(regActiva).SetGeometry(geometria)
                ' SetGeometry leaves HasChanged alone; without it File > Open would not offer to save.
                HM.Reg(regActiva).HasChanged = True
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Errors in geometry parameters")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Draws the pictures of the plane tab on show: the Long-Lat plane with the chosen sources, map,
    ''' cities and grid; or the active source, the chosen sources and their two depth sections.
    ''' </summary>
    Private Sub Dibuja()
        Dim opciones As New MapDrawingSettings
        opciones.SetSimpleSettings(True, Checkgrid.Checked, Checkmap.Checked, Checkcity.Checked)
        opciones.drawTriangles = checkTrian.Checked
        opciones.activeRegion = regActiva
        If Optregactiva.Checked Then opciones.drawSources = SourcesToDraw.Active
        If Optselection.Checked Then opciones.drawSources = SourcesToDraw.Selection
        If Optrange.Checked Then
            opciones.drawSources = SourcesToDraw.Range
            opciones.initialRegion = CShort(Val(TxtNRI.Text))
            opciones.finalRegion = CShort(Val(TxtNRF.Text))
        End If
        lblCiudad.Visible = Checkcity.Checked
        If tabPlanes.SelectedTab Is tpLonLat Then
            Dim bb As BoundingBox = BoundingBox.Null
            G_PicFuente = FuncionesDibujo.DibujaModelo(bb, PicFuente.Width, PicFuente.Height, HM, opciones, GS)
            G_PicFuente.DibujaAPictureBox(PicFuente)
            Txtxi.Text = Format(bb.Xmin, "###0.0## ")
            Txtxs.Text = Format(bb.Xmax, "###0.0## ")
            txtyi.Text = Format(bb.Ymin, "###0.0## ")
            txtys.Text = Format(bb.Ymax, "###0.0## ")
        Else
            G_PicGlobal = DibujaPlano(Picglobal, opciones)
            ' Map, cities and grid are geographic: the sections and the active source go without them.
            opciones.drawMap = False
            opciones.drawCities = False
            opciones.drawGrid = False
            opciones.plane = TipoPlano.planoXZ
            G_PicHx = DibujaPlano(Pichx, opciones)
            opciones.plane = TipoPlano.planoYZ
            G_PicHy = DibujaPlano(Pichy, opciones)
            opciones.plane = TipoPlano.planoXY
            opciones.drawSources = SourcesToDraw.Active
            G_PicActual = DibujaPlano(Picactual, opciones)
        End If
    End Sub

    Private Function DibujaPlano(ByVal pic As PictureBox, ByVal opciones As MapDrawingSettings) As GraficaWELTEZO
        Dim G As GraficaWELTEZO = FuncionesDibujo.DibujaModelo(BoundingBox.Null, pic.Width, pic.Height, HM, opciones, GS)
        G.DibujaAPictureBox(pic)
        Return G
    End Function

    Private Function GraficaDe(ByVal pic As Object) As GraficaWELTEZO
        If pic Is Picactual Then Return G_PicActual
        If pic Is Picglobal Then Return G_PicGlobal
        If pic Is Pichx Then Return G_PicHx
        If pic Is Pichy Then Return G_PicHy
        Return G_PicFuente
    End Function

    Private Sub Newdraw_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Newdraw.Click
        PantallaAArreglo()
        Dibuja()
    End Sub

    Private Sub Redibuja(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Checkcity.CheckStateChanged, _
        Checkmap.CheckStateChanged, Checkgrid.CheckStateChanged, checkTrian.CheckStateChanged, tabPlanes.Click
        If cargaforma = 0 Then Exit Sub
        Dibuja()
    End Sub

    Private Sub FuentesADibujar(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Optregactiva.CheckedChanged, _
        Optrange.CheckedChanged, Optselection.CheckedChanged
        ' Unchecking the previous option raises the event too; only the checked one acts.
        If cargaforma = 0 Or Not CType(eventSender, RadioButton).Checked Then Exit Sub
        If eventSender Is Optselection Then frmSelfuentes.ShowDialog()
        Dibuja()
    End Sub

    Private Sub Combonom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Combonom.SelectedIndexChanged
        Dim nueva As Short = CShort(Combonom.SelectedIndex + 1)
        ' ArregloApantalla empties the combo (index -1) and then selects the active source again.
        If nueva < 1 Or nueva = regActiva Then Exit Sub
        ' The screen still holds the old source, so it is saved before regActiva changes.
        If Not PantallaAArreglo() Then
            Combonom.SelectedIndex = regActiva - 1
            Exit Sub
        End If
        regActiva = nueva
        ArregloApantalla()
        Dibuja()
    End Sub

    Private Sub TabGeometry_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabGeometry.Selecting
        If e.TabPage IsNot Nothing AndAlso e.TabPage.Name <> TipoFuente Then e.Cancel = True
    End Sub

    Private Sub chkViva_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkViva.CheckStateChanged
        If cargaforma = 0 Or regActiva = 0 Then Exit Sub
        HM.Reg(regActiva).Activa = chkViva.Checked
        Dibuja()
    End Sub

    Private Sub btnActivas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivas.Click
        frmActiveSelection.ShowDialog()
        If regActiva = 0 Then Exit Sub
        cargaforma = 0
        chkViva.Checked = HM.Reg(regActiva).Activa
        cargaforma = 1
        Dibuja()
    End Sub

    Private Sub btnAddSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSource.Click
        If Not comboSourceTypes.Items.Contains(comboSourceTypes.Text) Then
            MsgBox("Please select the type of the new source", MsgBoxStyle.Information, "Add new source")
            Exit Sub
        End If
        If Not PantallaAArreglo() Then Exit Sub
        ' The new source has the default parameters of its geometry class; it becomes the active one.
        Dim fuente As New RegionSismo
        fuente.NombreReg = "Source " & CStr(HM.NumRegions + 1)
        fuente.SetGeometry(GeometryFactory.getGeometry(comboSourceTypes.Text))
        HM.AddRegion(fuente)
        regActiva = CShort(HM.NumRegions)
        ArregloApantalla()
        Dibuja()
    End Sub

    Private Sub cmdDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDel.Click
        If MsgBox("Do you really want to delete the active source?", MsgBoxStyle.YesNo, "Confirmation") <> MsgBoxResult.Yes Then Exit Sub
        HM.RemoveRegion(regActiva)
        If regActiva > HM.NumRegions Then regActiva = CShort(HM.NumRegions)
        ArregloApantalla()
        Dibuja()
    End Sub

    Private Sub cmdRename_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRename.Click
        Dim nuevo As String = InputBox("Give the source name: ", "Naming source", HM.Reg(regActiva).NombreReg)
        If nuevo = "" Then Exit Sub
        If InStr(1, nuevo, ",") <> 0 Then
            MsgBox("Please enter the name of the source without the comma sign (,)", MsgBoxStyle.Critical, "Important")
            Exit Sub
        End If
        HM.Reg(regActiva).NombreReg = nuevo
        Combonom.Items(regActiva - 1) = nuevo
    End Sub

    ''' <summary>
    ''' K1 and K2 of R = K1 * exp(K2 * M) chosen from the relations for the source's rupture type;
    ''' they go to the boxes of the active tab and are stored with the rest of the screen.
    ''' </summary>
    Private Sub EscogeK1K2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAreaChoose.Click, _
        btnLineChoose.Click, btnSSGChoose.Click, btnGridChoose.Click, btnGAPChoose.Click
        If regActiva = 0 Then Exit Sub
        frmRuptureParameters.Initialize(HM.Reg(regActiva).RuptureType)
        frmRuptureParameters.ShowDialog()
        If frmRuptureParameters.cancelo Then Exit Sub
        Dim prefijo As String = Prefijos(TipoFuente).ToString
        TabGeometry.SelectedTab.Controls(prefijo & "K1").Text = CStr(frmRuptureParameters.K1)
        TabGeometry.SelectedTab.Controls(prefijo & "K2").Text = CStr(frmRuptureParameters.K2)
    End Sub

    Private Sub EscogeArchivo(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SS_FileName.DoubleClick, _
        GG_ShapeFile.DoubleClick, GG_AnglePathX.DoubleClick, GG_AnglePathY.DoubleClick, GG_AnglePathZ.DoubleClick
        If regActiva = 0 Then Exit Sub
        Dial1.CheckFileExists = True
        If sender Is SS_FileName Then
            Dial1.Filter = "SSG files|*.ssg|All files|*.*"
        ElseIf sender Is GG_ShapeFile Then
            Dial1.Filter = "Shape files|*.shp|All files|*.*"
        Else
            Dial1.Filter = "GRD files|*.grd|All files|*.*"
        End If
        Dial1.FileName = ""
        If Dial1.ShowDialog() <> DialogResult.OK Then Exit Sub
        CType(sender, TextBox).Text = Dial1.FileName
        ' The description of an SSG source is the header of its file, read when it validates.
        If sender Is SS_FileName AndAlso PantallaAArreglo() Then SS_Description.Text = HM.Reg(regActiva).GeometryDescription
    End Sub

    ''' <summary>
    ''' "Empty" is the value the grid geometry takes for no file.
    ''' </summary>
    Private Sub BorraArchivo(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelShape.Click, _
        btnDelGridX.Click, btnDelGridY.Click, btnDelGridZ.Click
        If sender Is btnDelShape Then GG_ShapeFile.Text = "Empty"
        If sender Is btnDelGridX Then GG_AnglePathX.Text = "Empty"
        If sender Is btnDelGridY Then GG_AnglePathY.Text = "Empty"
        If sender Is btnDelGridZ Then GG_AnglePathZ.Text = "Empty"
    End Sub

    Private Sub Vertex_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GA_Vertex.MouseClick, _
        GL_Vertex.MouseClick, GAP_Vertex.MouseClick
        If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub
        Me.mnuEditar.Show(CType(sender, Control), e.Location)
    End Sub

    ''' <summary>
    ''' The vertex grid of the shown tab (the menu's SourceControl is not set by Show under Mono).
    ''' </summary>
    Private Function GridVertices() As DataGridView
        Return CType(TabGeometry.SelectedTab.Controls(Prefijos(TipoFuente).ToString & "Vertex"), DataGridView)
    End Function

    Private Sub InsertRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertRow.Click
        Dim grid As DataGridView = GridVertices()
        grid.Rows.Insert(grid.CurrentRow.Index + 1)
        Me.txtNV.Text = CStr(grid.RowCount)
    End Sub

    Private Sub DeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteRow.Click
        Dim grid As DataGridView = GridVertices()
        If grid.RowCount = 1 Then Exit Sub
        grid.Rows.Remove(grid.CurrentRow)
        Me.txtNV.Text = CStr(grid.RowCount)
    End Sub

    Private Sub Pic_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicFuente.Paint, _
        Picactual.Paint, Picglobal.Paint, Pichx.Paint, Pichy.Paint
        Dim G As GraficaWELTEZO = GraficaDe(sender)
        If G.BM Is Nothing Then Exit Sub
        e.Graphics.DrawImage(G.BM, e.ClipRectangle, e.ClipRectangle, GraphicsUnit.Pixel)
    End Sub

    Private Sub Pic_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicFuente.MouseMove, _
        Picactual.MouseMove, Picglobal.MouseMove, Pichx.MouseMove, Pichy.MouseMove
        Dim G As GraficaWELTEZO = GraficaDe(sender)
        If G.BM Is Nothing Then Exit Sub
        Dim X As Double = G.PixToLogX(e.X), Y As Double = G.PixToLogY(e.Y)
        ' The sections plot -depth upwards; the Lat-depth one has latitude across.
        If sender Is Pichx Then
            ToolTip1.SetToolTip(Pichx, "Longitude= " & CStr(X) & ", Depth= " & CStr(-Y))
        ElseIf sender Is Pichy Then
            ToolTip1.SetToolTip(Pichy, "Latitude= " & CStr(X) & ", Depth= " & CStr(-Y))
        Else
            ToolTip1.SetToolTip(CType(sender, Control), "X= " & CStr(X) & ", Y=" & CStr(Y))
        End If
        If sender Is PicFuente And Checkcity.Checked Then
            lblCiudad.Text = FuncionesDibujo.DibujaLista(HM.CityList, X, Y, G_PicFuente, GS.Ciudad, GS.Ciudad_Activa)
            G_PicFuente.DibujaAPictureBox(PicFuente)
        End If
    End Sub

    ''' <summary>
    ''' With "Show event set on click", the foci that the active source generates for the clicked site
    ''' (as frmEventSet computes them) are drawn over the Long-Lat plane.
    ''' </summary>
    Private Sub PicFuente_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicFuente.MouseClick
        If Not chkEventSet.Checked Or regActiva = 0 Or G_PicFuente.BM Is Nothing Then Exit Sub
        Dim sitio As New PointType(G_PicFuente.PixToLogX(e.X), G_PicFuente.PixToLogY(e.Y), 0)
        Dim nmod As Integer = HM.Reg(regActiva).GetAttenuationModel(sitio, HM.AttMod)
        ' The event set needs the source's attenuation model (its distance type).
        ' The foci come from what the geometry's validation builds, as before a run.
        If nmod < 1 OrElse HM.Reg(regActiva).ValidateGeometry.Count > 0 Then Exit Sub
        Dim focos As List(Of Hypocenter) = HM.Reg(regActiva).GetCRISISEventSet(sitio.KiloNormaliza(HM.Reg(regActiva).KNPoint), sitio, 9, _
            HM.MaximumIntegrationDistance, HM.DistanceSizeRatio, HM.MinimumTriangleSize, HM.AttMod(nmod))
        Dibuja()
        For Each foco As Hypocenter In focos
            Dim p As PointType = foco.CentroKn.DesKiloNormaliza(HM.Reg(regActiva).KNPoint)
            G_PicFuente.DibujaCirculo(p.x, p.y, Color.Blue, 4)
        Next
        G_PicFuente.DibujaCirculo(sitio.x, sitio.y, GS.Ciudad_Activa, 6)
        G_PicFuente.DibujaAPictureBox(PicFuente)
    End Sub

    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        If Not PantallaAArreglo() Then Exit Sub
        ' As after adding sources from a shape file, a model with sources enables the "Open" items.
        If HM.NumRegions > 0 Then frmBas.InicializaBotones("Open")
        Me.Close()
    End Sub

End Class
