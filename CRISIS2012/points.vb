' Edits the sites where hazard is computed and draws them. The sites are either a rectangular
' grid, built from an origin, a count and a spacing on each axis, or a list of sites read from a
' file. Auxiliary polygons can be drawn on the map with the mouse. At load, Arreglo_a_Pantalla
' copies the stored settings into the boxes. Before every redraw, Draw_Click calls
' Pantalla_A_Arreglo, which writes the boxes back into HM.ComputationalGrid and returns validation
' messages. Two shared flags steer the handlers: Dibujo is 1 while a polygon is open, and
' cargaforma is 0 while code changes controls itself, so event handlers skip redrawing.
Imports Crisis2008.GeneralClasses
Imports Crisis2008.Enumeraciones
Imports Crisis.Geometry
Imports Crisis2008.Text
Imports Crisis.Graph2

Friend Class points
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Vertices of the polygon being drawn, 1-based. StartPolygon replaces it with an empty one,
    ''' each click appends a vertex, and EndPolygon copies it into the grid's polygon list.
    ''' </summary>
    Private Pol_Temporal As New Poligono(0)
    ''' <summary>
    ''' 1 while a polygon is being drawn, otherwise 0. While it is 1, Draw_Click refuses to redraw
    ''' and mouse clicks add vertices.
    ''' </summary>
    Private Dibujo As Short
    ''' <summary>
    ''' Stays 0 until LoadForm finishes, and is set back to 0 around selections made by code, so
    ''' CambiaChecks and the combo handler do not redraw at those moments.
    ''' </summary>
    Dim cargaforma As Short = 0
    '--------------------------------------------------------------------------
    Private G_PicGrid As New GraficaWELTEZO

    ''' <summary>
    ''' On an error it returns an array whose only message is in element 1, so its upper bound is 1.
    ''' Callers treat an upper bound above 0 as failure and exactly 0 as success.
    ''' </summary>
    Function Pantalla_A_Arreglo() As String()
        Dim Sitios As Enumeraciones.TipoSitios

        HM.TitGen = TxtTITLE.Text

        ' If neither option is checked, Sitios keeps the default value of its enum.
        If optGrid.Checked Then Sitios = Enumeraciones.TipoSitios.Malla
        If optList.Checked Then Sitios = Enumeraciones.TipoSitios.Lista

        ' Empty boxes are written back as "0" so that the checks and conversions below see a
        ' number.
        If TxtLOI.Text = "" Then TxtLOI.Text = "0"
        If TxtLAI.Text = "" Then TxtLAI.Text = "0"
        If TxtNLO.Text = "" Then TxtNLO.Text = "0"
        If TxtNLA.Text = "" Then TxtNLA.Text = "0"
        If TxtDLO.Text = "" Then TxtDLO.Text = "0"
        If TxtDLA.Text = "" Then TxtDLA.Text = "0"

        If Sitios = Enumeraciones.TipoSitios.Lista And txtAddSites.Text = "" Then
            Dim arr(1) As String
            arr(1) = "Please give a filename for the list of sites"
            Return arr
        End If

        ' Text that is not a number, or a number of lines too large for a Short, would stop the
        ' conversions below. A grid refuses it the same way; a list does not use these boxes, so
        ' there they are written back as "0" like empty ones.
        For Each caja As TextBox In {TxtLOI, TxtLAI, TxtNLO, TxtNLA, TxtDLO, TxtDLA}
            ' Example: TxtNLO holding "40000" is numeric, but 40000 is greater than 32767. A grid
            ' then returns "Wrong number in the grid of sites: 40000", while a list sets the box
            ' to "0".
            If Not IsNumeric(caja.Text) OrElse ((caja Is TxtNLO Or caja Is TxtNLA) AndAlso Math.Abs(CDbl(caja.Text)) > Short.MaxValue) Then
                If Sitios = Enumeraciones.TipoSitios.Lista Then
                    caja.Text = "0"
                Else
                    Dim arr(1) As String
                    arr(1) = "Wrong number in the grid of sites: " & caja.Text
                    Return arr
                End If
            End If
        Next

        ' All six numbers and the file name are passed in either mode. CShort rounds a fractional
        ' count, with halves going to the even number, so "2.5" lines become 2.
        HM.ComputationalGrid.LlenaMalla(CType(Sitios, Enumeraciones.TipoSitios), CDbl(TxtLOI.Text), CDbl(TxtLAI.Text), CShort(TxtNLO.Text), CShort(TxtNLA.Text), CDbl(TxtDLO.Text), CDbl(TxtDLA.Text), txtAddSites.Text)
        Return HM.ComputationalGrid.Validate()

    End Function
    ''' <summary>
    ''' Does the reverse of Pantalla_A_Arreglo. A grid fills the six number boxes and clears the
    ''' file name. A list shows its file name and hides the grid frame.
    ''' </summary>
    Sub Arreglo_a_Pantalla()

        If HM.ComputationalGrid.TipoSites = Enumeraciones.TipoSitios.Malla Then
            optGrid.Checked = True
            frmGrid.Visible = True
            frmList.Visible = False
            TxtLAI.Text = CStr(HM.ComputationalGrid.Lai)
            TxtLOI.Text = CStr(HM.ComputationalGrid.Loi)
            TxtDLA.Text = CStr(HM.ComputationalGrid.Dla)
            TxtDLO.Text = CStr(HM.ComputationalGrid.Dlo)
            TxtNLA.Text = CStr(HM.ComputationalGrid.Nla)
            TxtNLO.Text = CStr(HM.ComputationalGrid.Nlo)
            txtAddSites.Text = ""
        Else
            optList.Checked = True
            frmGrid.Visible = False
            frmList.Visible = True
            txtAddSites.Text = HM.ComputationalGrid.Site_List.FileName
        End If

        TxtTITLE.Text = HM.TitGen

    End Sub
    '------------------------------------------------------------------------
    Private Sub DrawPolygon(ByVal Activo As Integer)
        Dim i As Integer
        For i = 1 To HM.ComputationalGrid.NPolGrid
            G_PicGrid.DibujaPoligono(HM.ComputationalGrid.PolGrid(i), (GS.Poligono_Atenuacion), (GS.Poligono_Atenuacion), 2)
        Next
        If Activo > 0 Then G_PicGrid.DibujaPoligono(HM.ComputationalGrid.PolGrid(Activo), (GS.Poligono_Atenuacion_Activo), (GS.Poligono_Atenuacion_Activo), 2)
        G_PicGrid.DibujaAPictureBox(PicGrid)
    End Sub
    ''' <summary>
    ''' Only acts while a polygon is open, and needs at least three vertices.
    ''' </summary>
    Private Sub EndPolygon(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEndPolygon.Click
        If Dibujo <> 1 Then Exit Sub
        Dim i, UP As Integer
        If Pol_Temporal.Nver < 3 Then
            MsgBox("The auxiliary polygon must at least have 3 vertex", MsgBoxStyle.Critical)
            Exit Sub
        End If
        'Hay que agregarlo a la lista de poligonos:
        HM.ComputationalGrid.AddPolygon()
        UP = HM.ComputationalGrid.NPolGrid
        HM.ComputationalGrid.PolGrid(UP).IgualaCon(Pol_Temporal)
        ' Closes the ring by storing the first vertex again after the last, so a triangle is saved
        ' with 4 vertices, the fourth equal to the first.
        HM.ComputationalGrid.PolGrid(UP).SetVertex(Pol_Temporal.Nver + 1, Pol_Temporal.Vertice(1))
        comboPoligonos.Items.Clear()
        For i = 1 To HM.ComputationalGrid.NPolGrid
            comboPoligonos.Items.Add("Polygon " & i)
        Next i
        ' Dibujo is still 1 here. Without this guard, selecting the new polygon would fire the
        ' combo handler, and its Draw_Click would stop with "close polygon first".
        cargaforma = 0
        ' The combo index is 0-based, so n polygons select index n-1, the new polygon, which is
        ' then drawn as active.
        comboPoligonos.SelectedIndex = HM.ComputationalGrid.NPolGrid - 1
        cargaforma = 1
        Dibujo = 0
        cmdEndPolygon.Visible = False
        Me.Cursor = Cursors.Default
        ' The string sender is ignored. This redraw runs after Dibujo is reset, so it is allowed.
        Draw_Click("Desde EndPolygon", New System.EventArgs)

    End Sub
    ''' <summary>
    ''' The redraw must happen before Dibujo becomes 1, because Draw_Click refuses to run
    ''' afterwards. The redraw gives a fresh picture and coordinate mapping for the clicks.
    ''' </summary>
    Private Sub StartPolygon(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStartPoligon.Click
        If Dibujo = 1 Then Exit Sub
        Draw_Click(Draw, New System.EventArgs)
        Me.Cursor = Cursors.Cross
        Dibujo = 1
        cmdEndPolygon.Visible = True
        comboPoligonos.Visible = True
        cmdDeletePol.Visible = True
        Pol_Temporal = New Poligono(0)
    End Sub
    Private Sub DeletePolygon(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeletePol.Click
        Dim i, istar As Integer

        If HM.ComputationalGrid.NPolGrid = 0 Then Exit Sub
        If comboPoligonos.SelectedIndex < 0 Then
            MsgBox("Please select a polygon to be deleted", MsgBoxStyle.Information, "No polygon to delete")
            Exit Sub
        End If
        'Lo borramos de la lista:
        istar = comboPoligonos.SelectedIndex + 1
        ' The combo is 0-based and the polygon list is 1-based. Selecting the second entry (index
        ' 1) removes polygon 2, and later polygons are renumbered when the labels are rebuilt.
        HM.ComputationalGrid.RemovePolygon(istar)
        comboPoligonos.Items.Clear()
        For i = 1 To HM.ComputationalGrid.NPolGrid

            comboPoligonos.Items.Add("Polygon " & i)

        Next i

        cargaforma = 0
        ' After a deletion the first remaining polygon becomes active. With none left, the
        ' selection stays empty.
        If HM.ComputationalGrid.NPolGrid > 0 Then comboPoligonos.SelectedIndex = 0
        cargaforma = 1
        Dibujo = 0

        Draw_Click(Draw, New System.EventArgs)

    End Sub
    ''' <summary>
    ''' Any layer checkbox triggers a full redraw, except while cargaforma is 0.
    ''' </summary>
    Private Sub CambiaChecks(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Checksources.CheckStateChanged, Checkcity.CheckStateChanged, Checkmap.CheckStateChanged, chkSE.CheckStateChanged
        If cargaforma = 0 Then Exit Sub
        Draw_Click(Draw, New System.EventArgs)
    End Sub
    Private Sub Draw_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Draw.Click
        If Dibujo = 1 Then
            MsgBox("Please, close polygon first")
            Exit Sub
        End If
        Dim Arr() As String
        Arr = Pantalla_A_Arreglo()
        ' Invalid site settings stop the drawing, and all the messages are shown together.
        If UBound(Arr) > 0 Then
            MsgBox(Crisis2008.Text.Text.ConvierteArregloEnCadena(Arr), MsgBoxStyle.Critical)
            Exit Sub
        End If
        '-----------------------------Lista de parametros--------------------
        Dim ConfiguraDibujo As MapDrawingSettings
        Dim BoundingBox As BoundingBox
        Cursor.Current = Cursors.WaitCursor
        PicGrid.Visible = True
        lblciudad.Text = ""
        If Checkcity.CheckState = CheckState.Checked Then lblciudad.Visible = True Else lblciudad.Visible = False

        ConfiguraDibujo = New MapDrawingSettings
        ConfiguraDibujo.SetSimpleSettings(Checksources.Checked, True, Checkmap.Checked, Checkcity.Checked)
        ConfiguraDibujo.drawGridReductionPolygons = True
        ' With no polygon selected, SelectedIndex is -1, so 0 is passed as the active polygon.
        ConfiguraDibujo.activeReductionPolygon = (comboPoligonos.SelectedIndex + 1)

        If chkSE.Checked Then
            ' When site-effect grids are drawn, drawing of the Ts grid is turned off.
            ConfiguraDibujo.drawSiteEffects = HM.SiteEffectsGridNames
            ConfiguraDibujo.drawTsGrid = False
        Else
            ConfiguraDibujo.drawSiteEffects = New ArrayList
        End If

        BoundingBox = BoundingBox.Null
        G_PicGrid = FuncionesDibujo.DibujaModelo(BoundingBox, CDbl(PicGrid.Width), CDbl(PicGrid.Height), HM, ConfiguraDibujo, GS)
        G_PicGrid.DibujaAPictureBox(PicGrid)

        Txtymax.Visible = True
        Txtymin.Visible = True
        Txtxmin.Visible = True
        Txtxmax.Visible = True

        ' The format gives one to three decimals and a trailing space. For example, 12.5 shows as
        ' "12.5 " and 3.14159 as "3.142 ".
        Txtymin.Text = Format(BoundingBox.Ymin, "###0.0## ")
        Txtymax.Text = Format(BoundingBox.Ymax, "###0.0## ")
        Txtxmin.Text = Format(BoundingBox.Xmin, "###0.0## ")
        Txtxmax.Text = Format(BoundingBox.Xmax, "###0.0## ")

    End Sub
    Private Sub PicGrid_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicGrid.MouseClick
        'Manejamos el evento cuando el raton hace click
        'Agregamos un vertice:
        If Dibujo <> 1 Then Exit Sub
        ' The vertex index is 1-based: the first click gives N = 1, which is drawn as a small
        ' circle. Every later click draws a line from vertex N-1 to N.
        Dim N As Short
        N = Pol_Temporal.Nver + 1

        ' Pixels are converted with the current G_PicGrid, so vertices share the map's coordinates
        ' only if no redraw happened after StartPolygon.
        Pol_Temporal.SetVertex(N, New PointType(G_PicGrid.PixToLogX(e.X), G_PicGrid.PixToLogY(e.Y), 0))

        Select Case N
            Case 1
                G_PicGrid.DibujaCirculo(Pol_Temporal.Vertice(N).x, Pol_Temporal.Vertice(N).y, (GS.Poligono_Atenuacion_Activo), 3)
            Case Else
                G_PicGrid.DibujaLinea(Pol_Temporal.Vertice(N - 1).x, Pol_Temporal.Vertice(N - 1).y, Pol_Temporal.Vertice(N).x, Pol_Temporal.Vertice(N).y, (GS.Poligono_Atenuacion_Activo), 1, Drawing2D.DashStyle.Solid)
        End Select

        G_PicGrid.DibujaAPictureBox(PicGrid)
        ' Processes pending messages so the new segment appears while the user keeps clicking.
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub Picgrid_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicGrid.MouseMove


        Dim lat, lon As String

        Dim I As Integer
        Dim Px, Py As Double

        ' Until the first draw there is no bitmap to convert positions against.
        If G_PicGrid.BM Is Nothing Then Exit Sub
        Px = G_PicGrid.PixToLogX(eventArgs.X)
        Py = G_PicGrid.PixToLogY(eventArgs.Y)
        lon = CStr(Px)
        lat = CStr(Py)
        ToolTip1.SetToolTip(PicGrid, lon & ", " & lat)
        ' When the city layer is on, the label shows the text returned by DibujaLista for the
        ' pointer position.
        If Checkcity.Checked = True Then lblciudad.Text = FuncionesDibujo.DibujaLista(HM.CityList, Px, Py, G_PicGrid, (GS.Ciudad), (GS.Ciudad_Activa), 0)

        G_PicGrid.DibujaAPictureBox(PicGrid)
    End Sub
    Private Sub txtAddSites_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAddSites.DoubleClick
        With DialPointsOpen
            Dim Respuesta As System.Windows.Forms.DialogResult
            .Filter = "Shape files|*.shp|Text files (*.asc)|*.asc|All files (*.*)|*.*"
            .CheckFileExists = True
            Respuesta = .ShowDialog()
            If Respuesta = Windows.Forms.DialogResult.Cancel Then Exit Sub
            txtAddSites.Text = .FileName
            ' ReadListFile returns messages in the same convention as Pantalla_A_Arreglo. An upper
            ' bound of 0 or less counts as a good read and triggers a redraw. Otherwise the file
            ' name is cleared.
            If UBound(HM.ComputationalGrid.Site_List.ReadListFile(txtAddSites.Text)) <= 0 Then
                Draw_Click(Draw, New System.EventArgs)
            Else
                MsgBox("Incorrect format in file with sites of computation", MsgBoxStyle.Exclamation, "Error reading file")
                txtAddSites.Text = ""
            End If
        End With
    End Sub
    Private Sub PicGrid_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicGrid.Paint
        If G_PicGrid.BM Is Nothing Then Exit Sub
        ' Copies only the damaged area, using the same rectangle for source and destination, so
        ' bitmap pixels line up with picture-box pixels.
        e.Graphics.DrawImage(G_PicGrid.BM, e.ClipRectangle, e.ClipRectangle, GraphicsUnit.Pixel)
    End Sub
    ''' <summary>
    ''' Only optGrid is handled. Checking optList unchecks optGrid, which raises this event too.
    ''' </summary>
    Private Sub EscojeMallaLista(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optGrid.CheckedChanged
        If optGrid.Checked Then
            frmGrid.Visible = True
            frmGrid.BringToFront()
            frmList.Visible = False
        Else
            frmGrid.Visible = False
            frmList.Visible = True
            frmList.BringToFront()
        End If
    End Sub
    Private Sub Compoligo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboPoligonos.SelectedIndexChanged
        ' Selections made by code with cargaforma set to 0 do not redraw here.
        If cargaforma = 0 Then Exit Sub

        Draw_Click("Desde ComPoligo", New System.EventArgs)

    End Sub
    Private Sub cmdExit_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Dim LIST_BOX_PLANTILLA As New ListBox

        Dim Rvalue As Short
        ' The other forms are closed whether or not this form manages to close.
        frmGeom.Close()
        Frminte.Close()
        frmPeligro.Close()
        frmDS.Close()
        frmatte.Close()

        '-----------Ver si es posible la salida.-------------
        Rvalue = InStr(1, TxtTITLE.Text, ",")

        ' A title containing a comma blocks exit (the box is read: HM takes it only below).
        If Rvalue <> 0 Then
            MsgBox("Please enter the name of the run without the comma sign(,)", MsgBoxStyle.Critical, "Important")
        Else
            'Encontramos errores en los datos de entrada:
            Dim arr() As String
            ' Writes the boxes into HM.ComputationalGrid, and the form closes only if validation
            ' returns no messages.
            arr = Pantalla_A_Arreglo()
            If UBound(arr) = 0 Then
                'Notifica que todo esta correcto:
                Me.Hide()
                Me.Close()
            Else
                MsgBox(Crisis2008.Text.Text.ConvierteArregloEnCadena(arr), MsgBoxStyle.Critical)
            End If
        End If

    End Sub
    Private Sub LoadForm(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim contador As Integer
        Dim NumZonas As Integer
        Dim NP As Integer
        Dim posi As Point

        ' posi is computed but not used later in this routine.
        posi = New Point(frmGrid.Left, frmGrid.Bottom + 5)

        hlp.HelpNamespace = HelpConstants.HELPNAMESPACE
        hlp.SetHelpKeyword(Me, 4)
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetShowHelp(Me, True)

        ' Kept at 0 through all the check-state changes below, so none of them starts a redraw
        ' before the data is on screen.
        cargaforma = 0
        PicGrid.Visible = True

        Me.Text = "Sites of computation of hazard - " & NOMBRE_VER


        ToolTip1.SetToolTip(cmdStartPoligon, "Start drawing an auxiliary polygon")

        'Ponemos el formulario en su posicion correcta.

        frmList.Location = frmGrid.Location
        cmdEndPolygon.Visible = False
        If HM.ComputationalGrid.NPolGrid > 0 Then
            cmdDeletePol.Visible = True
        Else
            cmdDeletePol.Visible = False
            comboPoligonos.Visible = False
        End If
        Txtymax.Visible = False
        Txtymin.Visible = False
        Txtxmin.Visible = False
        Txtxmax.Visible = False
        lblciudad.Visible = False

        If HM.NumSiteEffectsGrids > 0 Then
            chkSE.Enabled = True
        Else
            chkSE.Enabled = False
            ' Without site-effect grids, the checkbox is cleared and disabled, so Draw_Click
            ' always takes the empty-list branch.
            chkSE.CheckState = CheckState.Unchecked
        End If

        If HM.NumRegions("", False) <= 0 Then
            Checksources.Enabled = False
        Else
            Checksources.Enabled = True
        End If

        If HM.Mapa.IsEmpty Then
            Checkmap.CheckState = CheckState.Unchecked
            Checkmap.Enabled = False
        Else
            Checkmap.Enabled = True
        End If

        If HM.CityList.IsEmpty Then
            Checkcity.CheckState = CheckState.Unchecked
            Checkcity.Enabled = False
            lblciudad.Visible = False
        Else
            Checkcity.Enabled = True
            ' The city layer starts checked whenever cities exist. CambiaChecks ignores this
            ' change because cargaforma is still 0.
            Checkcity.CheckState = CheckState.Checked
        End If

        If HM.ComputationalGrid.NPolGrid > 0 Then
            comboPoligonos.Items.Clear()
            For contador = 1 To HM.ComputationalGrid.NPolGrid

                comboPoligonos.Items.Add("Polygon " & contador)

            Next contador
        End If

        'Cargamos las fases:

        For NP = 1 To HM.NumRegions()

            ' Every region from 1 to NumRegions() is marked selected before the first draw.
            HM.Reg(NP).IsSelected = True

        Next

        'Cargamos la informacion a la pantalla:
        Arreglo_a_Pantalla()

        ' The first draw also runs Pantalla_A_Arreglo, so the loaded values are validated and
        ' written back immediately. Only after this are the handlers allowed to redraw.
        Draw_Click(Draw, New System.EventArgs)

        cargaforma = 1

    End Sub
End Class
