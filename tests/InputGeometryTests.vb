Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports CRISIS2012
Imports CRISIS2012.Declaraciones
Imports Crisis.Geometry
Imports Crisis.Graph2
Imports Crisis2008.GeneralClasses
Imports WELTEZO.FileTypes
Imports Xunit

''' <summary>Input screens Maps, Grid of sites and Source Geometry, run on a model read from a file as a user opens it.</summary>
<Collection("frmBas")>
Public Class InputGeometryTests
    Inherits CarpetaDePrueba

    ''' <summary>CRISIS2007 model: an area and a fault source, a 3x3 grid.</summary>
    Private Const Modelo2007 As String =
        "Geometry" & vbCrLf & "1,1,0,0,0,0,0,0" & vbCrLf & "Geometry run" & vbCrLf & "2,1,1,20" & vbCrLf & "0.0,1.0,1000.0,gal" & vbCrLf &
        "500,3,11,100,475,975,2475,5000" & vbCrLf & "-100.5,17.5,0.5,0.5,3,3" & vbCrLf & "0" & vbCrLf & "BUILT-IN Garcia05" & vbCrLf & "3,0,1" & vbCrLf &
        "Area1" & vbCrLf & "1,0,1,True" & vbCrLf & "4" & vbCrLf & "-101.0,17.0,50" & vbCrLf & "-100.0,17.0,50" & vbCrLf & "-100.0,18.0,50" & vbCrLf &
        "-101.0,18.0,50" & vbCrLf & "1.0,2.0,0.0,7.5,0.0,0,5.0,7.5" & vbCrLf & "0" & vbCrLf & "Fault1" & vbCrLf & "1,1,1,True" & vbCrLf & "3" & vbCrLf &
        "-99.5,17.0,20" & vbCrLf & "-99.0,17.5,20" & vbCrLf & "-98.5,18.0,20" & vbCrLf & "1.0,2.0,0.0,7.5,0.0,0,5.0,7.5" & vbCrLf & "0" & vbCrLf &
        "Empty" & vbCrLf & "Empty" & vbCrLf

    ''' <summary>
    ''' Each test gets a new instance, so the constructor writes m.dat again and replaces HM with a
    ''' freshly read model before any screen opens; the screens show and change HM, as the asserts
    ''' on HM after clicks show.
    ''' </summary>
    Public Sub New()
        File.WriteAllText(Archivo("m.dat"), Modelo2007)
        HM = New HazardModel
        Assert.Equal(0, UBound(HM.ReadDataFile(Archivo("m.dat"))))
    End Sub

    ''' <summary>File > Save As (DAT) and File > Open of the same file.</summary>
    Private Sub GuardaYAbre()
        ' Acts as Save As then Open: the model is written to g.dat and HM is replaced by a new
        ' model read from it, so only what the file holds carries over to the asserts that follow.
        HM.SetDataFile(Archivo("g.dat"))
        Assert.Equal("", HM.SaveDataFile(False, True))
        HM = New HazardModel
        Assert.Equal(0, UBound(HM.ReadDataFile(Archivo("g.dat"))))
    End Sub

    ''' <summary>Runs a private handler of a form as its control's event does.</summary>
    Private Shared Function Llama(ByVal f As Object, ByVal metodo As String, ByVal ParamArray args() As Object) As Object
        ' The handlers are private, so reflection finds the instance method by name and calls it
        ' with the sender and event arguments, as the control's event would; a name that does not
        ' match makes GetMethod return Nothing and the call throw.
        Return f.GetType.GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, args)
    End Function

    Private Shared Function Grafica(ByVal f As Object, ByVal campo As String) As GraficaWELTEZO
        ' The form's current drawing is read from its private field; comparing the instances
        ' before and after a change shows whether a redraw built a new one.
        Return CType(f.GetType.GetField(campo, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), GraficaWELTEZO)
    End Function

    ''' <summary>A click of the mouse on pic at the map point x, y.</summary>
    Private Shared Function Clic(ByVal g As GraficaWELTEZO, ByVal x As Double, ByVal y As Double) As MouseEventArgs
        ' Converting through the form's own drawing makes the click land on the map point whatever
        ' size and scale the picture has.
        Dim p As Drawing.Point = g.LogToPix(x, y)
        Return New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)
    End Function

    <Fact>
    Public Sub MapAndCityFilesInAsciiAndShapeLoadDrawAndSurviveSaveAndOpen()
        ' The ASCII map is one polygon, "Coast", of four vertices spanning longitude -102 to -97
        ' and latitude 16.5 to 19; the city file gives a count, then state, city, longitude and
        ' latitude on each line.
        File.WriteAllText(Archivo("map.asc"), "1" & vbCrLf & "Coast" & vbCrLf & "4" & vbCrLf & "-102,16.5" & vbCrLf & "-97,16.5" & vbCrLf & "-97,19" & vbCrLf & "-102,19" & vbCrLf)
        File.WriteAllText(Archivo("cities.asc"), "2" & vbCrLf & """Guerrero"",""Acapulco"",-99.88,16.85" & vbCrLf & """Mexico"",""Toluca"",-99.66,19.29" & vbCrLf)
        Shape("map.shp", TiposShape.Polygon, {"NAME"}, {New Object() {New Double() {-102, 16.5, -102, 19, -97, 19, -97, 16.5, -102, 16.5}, "Coast"}})
        Shape("cities.shp", TiposShape.Point, {"CITY", "STATE"}, {New Object() {New Double() {-99.88, 16.85}, "Acapulco", "Guerrero"},
                                                                New Object() {New Double() {-99.66, 19.29}, "Toluca", "Mexico"}})
        ' Each pass loads one pair, first the ASCII files and then the shapefiles, into HM and
        ' then opens the Maps screen on them.
        For Each ext As String In {".asc", ".shp"}
            Assert.Equal(0, UBound(HM.Mapa.ReadMapFile(Archivo("map" & ext))))
            Assert.Equal(0, UBound(HM.CityList.ReadListFile(Archivo("cities" & ext))))
            Using f As New frmDatosMapa
                f.Show()
                Assert.Equal(Archivo("cities" & ext), f.Txtcityfile.Text)
                ' The box covers the map and the cities (it is widened to the picture's shape).
                Assert.Equal({"-102.0 ", "-97.0 "}, {f.lblxmin.Text, f.lblxmax.Text})
                ' x keeps the map's limits exactly, while y is only checked to reach from the
                ' map's bottom at 16.5 up to Toluca's latitude 19.29.
                Assert.True(Val(f.lblymin.Text) <= 16.5 And Val(f.lblymax.Text) >= 19.29)
                ' Moving the mouse onto Acapulco's coordinates must show its name and state, so
                ' the pixel-to-map conversion and the city lookup agree.
                Llama(f, "picMapa_MouseMove", f.picMapa, Clic(Grafica(f, "G_PicMapa"), -99.88, 16.85))
                Assert.Equal("Acapulco, Guerrero", f.lblciudad.Text)
            End Using
        Next
        ' A point shapefile read as a map returns a message and leaves the map empty, so the
        ' polygon map is read again before the save.
        Assert.Contains("does not contain polygons", String.Join(" ", HM.Mapa.ReadMapFile(Archivo("cities.shp"))))
        Assert.True(HM.Mapa.IsEmpty)
        HM.Mapa.ReadMapFile(Archivo("map.shp"))
        GuardaYAbre()
        ' The loop read the .shp files last, so those are the names the saved and reopened model
        ' must keep.
        Assert.Equal({Archivo("map.shp"), Archivo("cities.shp")}, {HM.Mapa.FileName, HM.CityList.FileName})
    End Sub
    <Fact>
    Public Sub GridOfSitesAndMouseDrawnReductionPolygonsSurviveSaveAndOpen()
        File.WriteAllText(Archivo("sites.asc"), "2" & vbCrLf & """S"",""A"",-100.2,17.6" & vbCrLf & """S"",""B"",-99.2,17.8" & vbCrLf)
        Using f As New points
            f.Show()
            ' The boxes show the grid of m.dat: origin -100.5, 17.5 and 3 by 3 nodes, so the nodes
            ' lie at longitudes -100.5, -100 and -99.5 and latitudes 17.5, 18 and 18.5.
            Assert.Equal({"-100.5", "17.5", "3", "3"}, {f.TxtLOI.Text, f.TxtLAI.Text, f.TxtNLO.Text, f.TxtNLA.Text})
            ' Four clicks around the sites of longitude -100: a polygon needs three vertices at least.
            f.cmdStartPoligon.PerformClick()
            Dim vertices(,) As Double = {{-100.2, 17.3}, {-99.8, 17.3}, {-99.8, 18.7}, {-100.2, 18.7}}
            For i As Integer = 0 To 3
                ' Ending the polygon after only two clicks shows one dialog and stores no polygon
                ' in the grid; the last two clicks then follow.
                If i = 2 Then
                    Using r As New Respuestas(DialogResult.OK)
                        f.cmdEndPolygon.PerformClick()
                        Assert.Equal(1, r.Titulos.Count)
                    End Using
                    Assert.Equal(0, HM.ComputationalGrid.NPolGrid)
                End If
                Llama(f, "PicGrid_MouseClick", f.PicGrid, Clic(Grafica(f, "G_PicGrid"), vertices(i, 0), vertices(i, 1)))
            Next
            f.cmdEndPolygon.PerformClick()
            Assert.Equal(1, HM.ComputationalGrid.NPolGrid)
            Dim dentro As Integer = 0
            For i As Integer = 1 To 3
                For j As Integer = 1 To 3
                    ' A positive result marks a node inside a reduction polygon; LongLat(i, j)
                    ' gives the node's coordinates.
                    If HM.ComputationalGrid.DentroPoligonosReductores(HM.ComputationalGrid.LongLat(i, j)) > 0 Then dentro += 1
                Next
            Next
            ' The clicked rectangle spans longitude -100.2 to -99.8 and latitude 17.3 to 18.7, so
            ' only the three nodes at longitude -100 fall inside it.
            Assert.Equal(3, dentro)
            ' A list of sites instead: none given is refused; one read from a file draws.
            f.optList.Checked = True
            ' With the list option chosen and no sites file given, Draw refuses with exactly one
            ' dialog.
            Using r As New Respuestas(DialogResult.OK)
                f.Draw.PerformClick()
                Assert.Equal(1, r.Titulos.Count)
            End Using
            ' (the file dialog of txtAddSites puts the name in the box)
            f.txtAddSites.Text = Archivo("sites.asc")
            f.Draw.PerformClick()
            ' Two sites come from the two lines of sites.asc, replacing the nine grid nodes.
            Assert.Equal(2, HM.ComputationalGrid.TotalNumberOfSites)
            ' A title with a comma keeps the screen open; without it Exit stores the screen.
            f.TxtTITLE.Text = "Sites, list"
            Using r As New Respuestas(DialogResult.OK)
                f.cmdExit.PerformClick()
                Assert.Equal({"Important"}, r.Titulos)
            End Using
            ' The refused title leaves the screen open, so the title can be corrected and Exit
            ' tried again.
            Assert.True(f.Visible)
            f.TxtTITLE.Text = "Sites list"
            f.cmdExit.PerformClick()
            Assert.False(f.Visible)
        End Using
        GuardaYAbre()
        Assert.Equal("Sites list", HM.TitGen)
        Assert.Equal(Crisis2008.Enumeraciones.Enumeraciones.TipoSitios.Lista, HM.ComputationalGrid.TipoSites)
        Assert.Equal(Archivo("sites.asc"), HM.ComputationalGrid.Site_List.FileName)
        ' The polygon drawn with the mouse is kept with the model even though the sites are now
        ' taken from a list.
        Assert.Equal(1, HM.ComputationalGrid.NPolGrid)
    End Sub
    ''' <summary>
    ''' A grid box with text that is not a number, or with more lines than a grid holds, is refused with a
    ''' message by Draw and Exit, and the grid is kept; a list of sites does not use these boxes.
    ''' </summary>
    <Fact>
    Public Sub GridOfSitesRefusesTextThatIsNotANumberOrTooManyLines()
        ' A one-site list, used once the grid boxes are bypassed at the end.
        File.WriteAllText(Archivo("sites.asc"), "1" & vbCrLf & """S"",""A"",-100.2,17.6" & vbCrLf)
        Using f As New points
            f.Show()
            For Each caja As TextBox In {f.TxtLOI, f.TxtNLO}
                caja.Text = If(caja Is f.TxtLOI, "abc", "40000")
                ' Both Draw and Exit must show exactly one dialog for the bad box and leave the
                ' screen open.
                Assert.Equal(1, Respuestas.Durante(AddressOf f.Draw.PerformClick, DialogResult.OK).Count)
                Assert.Equal(1, Respuestas.Durante(AddressOf f.cmdExit.PerformClick, DialogResult.OK).Count)
                Assert.True(f.Visible)
                ' The grid still has the origin -100.5 and 3 longitude lines from m.dat; Nlo is
                ' converted to Double so both values fit one array.
                Assert.Equal({-100.5, 3.0}, {HM.ComputationalGrid.Loi, CDbl(HM.ComputationalGrid.Nlo)})
            Next
            ' In list mode the bad grid boxes are not checked, so Exit closes the screen and the
            ' grid takes the list's single site.
            f.optList.Checked = True
            f.txtAddSites.Text = Archivo("sites.asc")
            f.cmdExit.PerformClick()
            Assert.False(f.Visible)
        End Using
        Assert.Equal(1, HM.ComputationalGrid.TotalNumberOfSites)
    End Sub
    <Fact>
    Public Sub SourceVerticesEditedInTheGridsAreDrawnAskToBeSavedAndSurviveSaveAndOpen()
        Using f As New frmGeom
            f.Show()
            Assert.Equal({"Area1", "Fault1"}, f.Combonom.Items.Cast(Of String))
            Assert.False(f.comboSourceTypes.Items.Contains("AreaPlanes"))
            ' Fault: a vertex inserted after the second one and filled in; the first one deleted.
            f.Combonom.SelectedIndex = 1
            Assert.Equal("Line", f.TabGeometry.SelectedTab.Name)
            ' With the second vertex current, the inserted row becomes row 2 (counting from 0),
            ' which is the row filled next.
            f.GL_Vertex.CurrentCell = f.GL_Vertex(0, 1)
            f.InsertRow.PerformClick()
            Dim nuevo() As Double = {-98.8, 17.8, 25}
            For c As Integer = 0 To 2
                f.GL_Vertex(c, 2).Value = nuevo(c)
            Next
            f.GL_Vertex.CurrentCell = f.GL_Vertex(0, 0)
            ' Deleting the first vertex leaves three: (-99, 17.5, 20), the new (-98.8, 17.8, 25)
            ' and (-98.5, 18, 20), the same values read back after the reopen.
            f.DeleteRow.PerformClick()
            Assert.Equal("3", f.txtNV.Text)
            ' The dialog's answer presses OK on the rupture parameters form; the next assert
            ' expects K1 to show RuptureParameters.K3(1) afterwards.
            Using r As New Respuestas(New Action(Of Form)(Sub(d) CType(d, frmRuptureParameters).cmdOK.PerformClick()))
                f.btnLineChoose.PerformClick()
            End Using
            Assert.Equal(CStr(RuptureParameters.K3(1)), f.GL_K1.Text)
            ' Newdraw copies the grid's vertices into source 2 of HM, which marks the model as
            ' changed.
            f.Newdraw.PerformClick()
            Assert.Equal(3, HM.Reg(2).NumVertex)
            Assert.True(HM.NeedsToBeSaved)
            ' Draw options redraw; the other plane tab draws the sections.
            Dim antes As GraficaWELTEZO = Grafica(f, "G_PicFuente")
            ' (as a click does: under Mono setting Checked raises no CheckStateChanged)
            f.checkTrian.CheckState = CheckState.Checked
            ' A different drawing instance shows that the change of CheckState ran the redraw.
            Assert.NotSame(antes, Grafica(f, "G_PicFuente"))
            f.tabPlanes.SelectedTab = f.tpSeveral
            f.Newdraw.PerformClick()
            ' With the several-planes tab selected, Newdraw fills the bitmap of the sections
            ' drawing.
            Assert.NotNull(Grafica(f, "G_PicHx").BM)
            ' An area left with two vertices is refused and keeps its four.
            f.Combonom.SelectedIndex = 0
            f.GA_Vertex.CurrentCell = f.GA_Vertex(0, 0)
            ' Two deletions from the first row leave the area with only two vertices.
            f.DeleteRow.PerformClick()
            f.DeleteRow.PerformClick()
            Using r As New Respuestas(DialogResult.OK)
                f.Newdraw.PerformClick()
                Assert.Equal({"Errors in geometry parameters"}, r.Titulos)
            End Using
            ' The refused area keeps its four vertices in HM, so the grid's edits did not reach
            ' the model.
            Assert.Equal(4, HM.Reg(1).NumVertex)
        End Using
        GuardaYAbre()
        Using f As New frmGeom
            f.Show()
            f.Combonom.SelectedIndex = 1
            Assert.Equal({-99.0, 17.5, 20, -98.8, 17.8, 25, -98.5, 18.0, 20},
                         From fila As DataGridViewRow In f.GL_Vertex.Rows, c As DataGridViewCell In fila.Cells Select CDbl(c.Value))
            Assert.Equal(CStr(RuptureParameters.K3(1)), f.GL_K1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SourcesDeletedAddedRenamedSetAliveAndSelectedSurviveSaveAndOpen()
        ' The first line of the SSG file is its title, which becomes the source's geometry
        ' description.
        File.WriteAllText(Archivo("s.ssg"), "Smoothed h22" & vbCrLf & "2" & vbCrLf & "-98.0,16.8,15,0,0,1" & vbCrLf & "-97.8,17.0,15,0,0,1" & vbCrLf)
        Using f As New frmGeom
            f.Show()
            ' Delete alone marks the model as changed (File > Open asks to save).
            Using r As New Respuestas(DialogResult.Yes)
                ' The delete question is answered Yes, and the selected source, Area1, is removed.
                f.cmdDel.PerformClick()
            End Using
            Assert.True(HM.NeedsToBeSaved)
            Assert.Equal({"Fault1"}, f.Combonom.Items.Cast(Of String))
            ' A new SSG source takes its points from the chosen file.
            f.comboSourceTypes.Text = "SSG"
            f.btnAddSource.PerformClick()
            Assert.Equal("SSG", f.TabGeometry.SelectedTab.Name)
            f.SS_FileName.Text = Archivo("s.ssg")
            f.Newdraw.PerformClick()
            ' The description comes from the first line of s.ssg, so the points were read from the
            ' chosen file.
            Assert.Equal("Smoothed h22", HM.Reg(2).GeometryDescription)
            ' Rename: an empty name is ignored and a comma refused.
            Using r As New Respuestas("", "Bad, name", DialogResult.OK, "Smoothed")
                f.cmdRename.PerformClick()
                f.cmdRename.PerformClick()
                Assert.Equal("Source 2", HM.Reg(2).NombreReg)
                f.cmdRename.PerformClick()
            End Using
            Assert.Equal({"Fault1", "Smoothed"}, f.Combonom.Items.Cast(Of String))
            ' The active-sources dialog is cleared and closed, which must leave both sources
            ' inactive and the current source's alive box unchecked.
            Using r As New Respuestas(New Action(Of Form)(Sub(d)
                                                              CType(d, frmActiveSelection).cmdClearAll.PerformClick()
                                                              CType(d, frmActiveSelection).cmdExit.PerformClick()
                                                          End Sub))
                f.btnActivas.PerformClick()
            End Using
            Assert.False(HM.Reg(1).Activa Or HM.Reg(2).Activa Or f.chkViva.Checked)
            ' The selection dialog lists every source.
            Dim nombres As New List(Of String)
            ' The selection dialog opens when Optselection is checked; it records every listed
            ' name, clears all, marks only row 1 (the second source, counting from 0) as "OK", and
            ' exits.
            Using r As New Respuestas(New Action(Of Form)(Sub(d)
                                                              Dim s As frmSelfuentes = CType(d, frmSelfuentes)
                                                              For Each fila As DataGridViewRow In s.Grid.Rows
                                                                  nombres.Add(CStr(fila.Cells("SourceName").Value))
                                                              Next
                                                              s.cmdClearAll.PerformClick()
                                                              s.Grid.Rows(1).Cells("Selected").Value = "OK"
                                                              s.Cmdexit.PerformClick()
                                                          End Sub))
                f.Optselection.Checked = True
            End Using
            Assert.Equal({"Fault1", "Smoothed"}, nombres)
            ' Only the second source is selected, matching the single row marked in the dialog.
            Assert.Equal({False, True}, {HM.Reg(1).IsSelected, HM.Reg(2).IsSelected})
            f.cmdExit.PerformClick()
        End Using
        GuardaYAbre()
        Assert.Equal({"Fault1", "Smoothed"}, {HM.Reg(1).NombreReg, HM.Reg(2).NombreReg})
        Assert.Equal("SSG", HM.Reg(2).GeometryShortName)
        ' Names, the SSG geometry and the inactive state all survive the save and reopen.
        Assert.False(HM.Reg(1).Activa Or HM.Reg(2).Activa)
    End Sub

    <Fact>
    Public Sub APlanClickOnAFreshlyOpenedLineSourceDrawsItsFoci()
        Using f As New frmGeom
            f.Show()
            ' Index 1 is Fault1, the line source read from m.dat.
            f.Combonom.SelectedIndex = 1
            Dim g As GraficaWELTEZO = Grafica(f, "G_PicFuente")
            Llama(f, "PicFuente_MouseClick", f.PicFuente, Clic(g, -99.0, 17.0))
            Dim bm As Drawing.Bitmap = Grafica(f, "G_PicFuente").BM
            ' Every pixel of the redrawn bitmap is scanned, and at least one must be blue, the
            ' colour the test expects for the foci drawn after the click.
            Assert.Contains(Drawing.Color.Blue.ToArgb, From x In Enumerable.Range(0, bm.Width), y In Enumerable.Range(0, bm.Height) Select bm.GetPixel(x, y).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub RuptureRelationDialogClosedWithoutSelectKeepsK1AndK2()
        Using f As New frmGeom
            f.Show()
            f.Combonom.SelectedIndex = 1
            f.GL_K1.Text = "1.5" : f.GL_K2.Text = "0.5"
            ' Cancel closes the rupture dialog after one dialog is shown; unlike the OK answer in
            ' the vertex test, it must leave the typed K1 and K2 as they were.
            Using r As New Respuestas(DialogResult.Cancel)
                f.btnLineChoose.PerformClick()
                Assert.Single(r.Titulos)
            End Using
            Assert.Equal({"1.5", "0.5"}, {f.GL_K1.Text, f.GL_K2.Text})
        End Using
    End Sub
End Class
