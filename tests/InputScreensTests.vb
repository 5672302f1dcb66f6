Imports System.IO
Imports System.Windows.Forms
Imports CRISIS2012
Imports CRISIS2012.Declaraciones
Imports Crisis2008.GeneralClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports WELTEZO.FileTypes
Imports Xunit

''' <summary>
''' Input screens Source Seismicity, Attenuation data (with the model editor), Spectral ordinates,
''' Global parameters, Set output files and Site effects, on the minimal CRISIS2007 model read
''' from a file as File > Open does; each change is saved and read back as File > Save As and Open do.
''' </summary>
<Collection("frmBas")>
Public Class InputScreensTests
    Inherits CarpetaDePrueba

    ''' <summary>
    ''' Each test starts from a fresh model read from the example m.dat; the read must return an
    ''' array whose upper bound is 0, so it has exactly one element.
    ''' </summary>
    Public Sub New()
        HM = New HazardModel
        Assert.Equal(0, UBound(HM.ReadDataFile(Ejemplo("m.dat"))))
    End Sub

    Private Sub GuardaYAbre()
        ' The target file must be set before SaveDataFile, since the save takes no path; an empty
        ' return is required, and the model is then replaced and reread, so later assertions see
        ' only what survived the file round trip.
        HM.SetDataFile(Path.Combine(carpeta, "g.dat"))
        Assert.Equal("", HM.SaveDataFile(False, True))
        HM = New HazardModel
        Assert.Equal(0, UBound(HM.ReadDataFile(Path.Combine(carpeta, "g.dat"))))
    End Sub

    Private Shared Function Caja(ByVal f As Control, ByVal nombre As String) As Control
        ' Searches all descendants and takes the first match; a missing name gives an empty array,
        ' so indexing it throws IndexOutOfRangeException.
        Return f.Controls.Find(nombre, True)(0)
    End Function

    Private Shared Function Todos(ByVal c As Control) As IEnumerable(Of Control)
        ' Flattens the control tree depth first: each child is followed by its own descendants,
        ' and c itself is not included.
        Return c.Controls.Cast(Of Control).SelectMany(Function(h) {h}.Concat(Todos(h)))
    End Function

    Private Shared Function Sismicidad(ByVal nombre As String) As Double
        ' Reads a parameter of region 1 by Name; First throws if no parameter has that name.
        Return CDbl(HM.Reg(1).getSeismicityParameters().Cast(Of Crisis2008.Parametros.Interfases.IParameter).First(Function(p) p.Name = nombre).Value)
    End Function

    <Fact>
    Public Sub SeismicityClassAndParametersChangeAndOutOfBoundsValueIsRefused()
        ' Starts True so that the Assert.False below passes only if the dialog handler actually
        ' ran and found the option disabled.
        Dim griddedPermitido As Boolean = True
        Using f As New frmDS
            f.Show()
            Assert.NotNull(f.picImage.Image)
            Caja(f, "GR_L0").Text = "2"
            ' Pantalla_a_Arreglo copies the screen into the model; GR_L0 = "2" must come back as
            ' L0 = 2.0.
            Assert.True(f.Pantalla_a_Arreglo())
            Assert.Equal(2.0, Sismicidad("L0"))
            ' Change seismicity class: Gridded seismicity is listed but not allowed for an area source.
            Using r As New Respuestas(New Action(Of Form)(Sub(d)
                                                              ' Runs on the class dialog opened by btnChange: it
                                                              ' records whether the gridded option is enabled,
                                                              ' picks Characteristic Earthquake and leaves.
                                                              griddedPermitido = d.Controls("Gridded Seismicity").Enabled
                                                              CType(d.Controls("Characteristic Earthquake"), RadioButton).Checked = True
                                                              CType(d, frmClaseSismicidad).btnExit.PerformClick()
                                                          End Sub))
                f.btnChange.PerformClick()
            End Using
            Assert.False(griddedPermitido)
            Assert.Equal("Crisis2008.Seismicity.CharacteristicEarthquake", HM.Reg(1).SeismicityClass)
            Caja(f, "CE_EMT").Text = "50"
            Assert.True(f.Pantalla_a_Arreglo())
            ' A minimum magnitude above the maximum: the class's messages are shown and the source keeps its values.
            Caja(f, "CE_M0").Text = "9"
            Using r As New Respuestas(DialogResult.OK)
                f.Pantalla_a_Arreglo()
                Assert.Equal({"Region 1"}, r.Titulos)
            End Using
            ' 7.0 is the value M0 held before the refused 9, so the refused copy wrote nothing to
            ' the source.
            Assert.Equal(7.0, Sismicidad("M0"))
        End Using
        GuardaYAbre()
        Assert.Equal("Crisis2008.Seismicity.CharacteristicEarthquake", HM.Reg(1).SeismicityClass)
        Assert.Equal(50.0, Sismicidad("EMT"))
    End Sub

    <Fact>
    Public Sub AttenuationModelOfAnotherClassIsAddedEditedRefusedAndDeleted()
        ' Starts empty so the later assertion proves the edit dialog showed the user name given
        ' when the model was added.
        Dim nombre As String = ""
        Using f As New frmatte
            f.Show()
            ' Add model, in the model editor: another class, its user name and a parameter.
            Using r As New Respuestas(New Action(Of Form)(Sub(d)
                                                              Dim s As frmAttSelection = CType(d, frmAttSelection)
                                                              ' Entries of Modelos may be Nothing, so they are
                                                              ' skipped before ShortName is read.
                                                              s.Modelos.First(Function(m) m IsNot Nothing AndAlso m.ShortName = "Spudich et al. (1999; SEA99)").Checked = True
                                                              s.UserName.Text = "SEA soil"
                                                              Todos(s.panelParametros).OfType(Of RadioButton).First(Function(b) b.Text = "Soil").Checked = True
                                                              s.btnAceptar.PerformClick()
                                                          End Sub))
                f.cmdAddModel.PerformClick()
            End Using
            Assert.True(f.Enabled)
            ' Index 1 is the model just added, after the model already at index 0 (Garcia05 in the
            ' assertion below).
            f.comboAvailable.SelectedIndex = 1
            Using r As New Respuestas(New Action(Of Form)(Sub(d)
                                                              Dim s As frmAttSelection = CType(d, frmAttSelection)
                                                              nombre = s.UserName.Text
                                                              s.UserName.Text = "SEA99"
                                                              s.btnAceptar.PerformClick()
                                                          End Sub))
                f.cmdEditModel.PerformClick()
            End Using
            Assert.Equal("SEA soil", nombre)
            ' Items are compared after trimming, so padding in the combo text does not matter.
            Assert.Equal({"Garcia05", "SEA99"}, f.comboAvailable.Items.Cast(Of String).Select(Function(x) x.Trim))
        End Using
        ' A parameter that is not a number: the editor warns and the model keeps the value it had.
        Using s As New frmAttSelection(2), r As New Respuestas(DialogResult.OK, DialogResult.OK, DialogResult.OK)
            s.Show()
            Todos(s.panelParametros).OfType(Of TextBox).First().Text = "x"
            s.btnAceptar.PerformClick()
            Assert.NotEmpty(r.Titulos)
        End Using
        Dim valores As Hashtable = CType(HM.AttMod(2), IOuterAttenuationModel).getParameterHashTable()
        ' Soil type "1" is the Soil choice made when the model was added, so the "x" left every
        ' parameter as it was.
        Assert.Equal({"1", "0", "1"}, {CStr(valores("Soil type")), CStr(valores("Sigma truncation")), CStr(valores("Units coefficient"))})
        GuardaYAbre()
        Assert.Equal("SEA99", CType(HM.AttMod(2), IOuterAttenuationModel).UserName)
        ' Deleting the first model renumbers the source that uses the second.
        HM.Reg(1).SetImo(0, 2)
        Using f As New frmatte
            f.Show()
            f.comboAvailable.SelectedIndex = 0
            f.cmdDeleteModel.PerformClick()
            Assert.Equal(1, HM.NumAttModels)
            Assert.Equal(1S, HM.Reg(1).Imo(0))
        End Using
    End Sub

    <Fact>
    Public Sub ModelsAreAssignedToASourceAndASpecialAttenuationPolygonIsDrawnAndRenamed()
        ' The model is created by class name and added, so it becomes model 2 and index 1 of the
        ' general-model combo.
        Dim sea As IAttenuationModel = AttenuationModelFactory.getAttenuationModel("Crisis2008.NewAttenuation.AttenuationClasses.SEA99")
        CType(sea, IOuterAttenuationModel).UserName = "SEA99"
        HM.AddAttMod(sea)
        Using f As New frmatte
            f.Show()
            f.comboGeneralModel.SelectedIndex = 1
            f.cmdAddPol.PerformClick()
            ' A new polygon has one row; three inserts give the four rows that the loop below
            ' fills (rows 0 to 3).
            For i As Integer = 1 To 3
                f.InsertRow.PerformClick()
            Next
            Dim vertices(,) As Double = {{-100.8, 17.2}, {-100.2, 17.2}, {-100.2, 17.8}, {-100.8, 17.8}}
            For i As Integer = 0 To 3
                f.Grid.Rows(i).Cells("Longitude").Value = vertices(i, 0)
                f.Grid.Rows(i).Cells("Latitude").Value = vertices(i, 1)
            Next
            f.comboParticularModel.SelectedIndex = 0
            ' Renamed; a name with a comma is refused and the old one kept.
            Using r As New Respuestas("Coast", "a,b", DialogResult.OK)
                f.Comnewname.PerformClick()
                f.Comnewname.PerformClick()
                Assert.Equal(3, r.Titulos.Count)
            End Using
            Assert.Equal("Coast", f.Combonom.Items(0))
            ' The polygon is drawn while its tab is selected.
            f.tab1.SelectedTab = f.Source
            ' Drawn first with the other tab selected as a baseline, then with the polygon's tab;
            ' copying into a new Bitmap keeps the baseline from being changed by the later draw.
            f.tabModelos.SelectedIndex = 1
            f.Draw.PerformClick()
            Dim sin As New Drawing.Bitmap(f.PicFuente.Image)
            f.tabModelos.SelectedIndex = 0
            f.Draw.PerformClick()
            Dim con As Drawing.Bitmap = CType(f.PicFuente.Image, Drawing.Bitmap)
            ' Walks every pixel by a single index: x = k Mod Width, y = k \ Width, so with width
            ' 100, k = 250 is (50, 2); Any stops at the first pixel that differs.
            Assert.True(Enumerable.Range(0, con.Width * con.Height).Any(Function(k) con.GetPixel(k Mod con.Width, k \ con.Width) <> sin.GetPixel(k Mod con.Width, k \ con.Width)))
            f.cmdExit.PerformClick()
        End Using
        GuardaYAbre()
        Dim p As Crisis.Geometry.Poligono = HM.Reg(1).AttenuationPolygon(1)
        ' Vertices are indexed from 1 here: Vertice(3) is the third row typed, (-100.2, 17.8), not
        ' vertices(3, ...).
        Assert.Equal({"Coast", "4", "-100.2", "17.8"}, {p.NombrePol, CStr(p.Nver), CStr(p.Vertice(3).x), CStr(p.Vertice(3).y)})
        ' The general model is combo index 1, i.e. model 2; the particular model is combo index 0,
        ' i.e. model 1.
        Assert.Equal({2S, 1S}, {HM.Reg(1).Imo(0), HM.Reg(1).Imo(1)})
    End Sub

    <Fact>
    Public Sub AddedSpecialRegionDrawsWithOneVertexAndWithThreeTyped()
        Using f As New frmatte
            f.Show()
            f.tab1.SelectedTab = f.Source
            f.Draw.PerformClick()
            ' The baseline is taken before any polygon exists; drawing right after cmdAddPol, with
            ' a single vertex, must not fail.
            Dim sin As New Drawing.Bitmap(f.PicFuente.Image)
            f.cmdAddPol.PerformClick()
            f.Draw.PerformClick()
            ' Two inserts on top of the polygon's first row give the three rows filled below.
            f.InsertRow.PerformClick()
            f.InsertRow.PerformClick()
            Dim vertices(,) As Double = {{-100.8, 17.2}, {-100.2, 17.2}, {-100.2, 17.8}}
            For i As Integer = 0 To 2
                f.Grid.Rows(i).Cells("Longitude").Value = vertices(i, 0)
                f.Grid.Rows(i).Cells("Latitude").Value = vertices(i, 1)
            Next
            f.Draw.PerformClick()
            Dim con As Drawing.Bitmap = CType(f.PicFuente.Image, Drawing.Bitmap)
            Assert.True(Enumerable.Range(0, con.Width * con.Height).Any(Function(k) con.GetPixel(k Mod con.Width, k \ con.Width) <> sin.GetPixel(k Mod con.Width, k \ con.Width)))
        End Using
    End Sub

    <Fact>
    Public Sub SpectralOrdinatesAreAddedAndAModelWithoutOrdinatesAsksBeforeExit()
        Using f As New Frminte
            f.Show()
            ' The count goes to 2 first, so the following edits land on ordinate 2, as the
            ' assertions after the save show.
            f.txtNT.Text = "2"
            f.txtT.Text = "0.5" : f.TxtAO.Text = "2" : f.TxtAU.Text = "2000" : f.TxtNA.Text = "15"
            f.cmdExit.PerformClick()
            Assert.False(f.Visible)
        End Using
        GuardaYAbre()
        Assert.Equal({2, 15}, {HM.NumPeriods, HM.NumIntensityPoints})
        Assert.Equal({0.5, 2, 2000}, {HM.Ospec(2).T, HM.Ospec(2).Amin, HM.Ospec(2).Amax})
        ' A new model has no ordinates: leaving the screen asks, and No keeps it open.
        HM = New HazardModel
        Using f As New Frminte, r As New Respuestas(DialogResult.No)
            f.Show()
            f.cmdExit.PerformClick()
            Assert.Equal({"Important"}, r.Titulos)
            Assert.True(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub GlobalParametersAndTimeFramesAreKeptAndANegativeSizeIsRefused()
        Using f As New frmParGlob
            f.Show()
            f.TxtRMAX.Text = "300"
            f.InsertRow.PerformClick()
            ' A time frame in row r renames the gridRP column r + 1: row 1 = 50 gives column 2 "PE
            ' in 50 years" (row 0 gives column 1, see the last test).
            f.gridTF.Item(0, 1).Value = 50.0
            Assert.Equal("PE in 50 years", f.gridRP.Columns(2).HeaderText)
            ' With one invalid field, nothing is stored: the maximum distance stays 500 even
            ' though 300 is valid.
            f.txtRmin.Text = "-1"
            Using r As New Respuestas(DialogResult.OK)
                f.cmdExit.PerformClick()
                Assert.Equal({"Invalid values"}, r.Titulos)
            End Using
            Assert.Equal(500.0, HM.MaximumIntegrationDistance)
            f.txtRmin.Text = "10"
            f.cmdExit.PerformClick()
        End Using
        GuardaYAbre()
        ' Both values reach the file only after a second exit with every field valid.
        Assert.Equal({300.0, 10.0}, {HM.MaximumIntegrationDistance, HM.MinimumTriangleSize})
        ' TimeFrame(1) = 100 is the value already in the model; the inserted row becomes
        ' TimeFrame(2).
        Assert.Equal({100.0, 50.0}, {HM.TimeFrame(1), HM.TimeFrame(2)})
    End Sub

    <Fact>
    Public Sub OutputFilesAndHazardMeasureAreKept()
        Using f As New frmoutput
            f.Show()
            f.Checkfilefue.Checked = True : f.CheckFileMap.Checked = True : f.CheckFileSmx.Checked = True
            f.cmbHazardMeasure.SelectedIndex = 2
            f.Cmdexit.PerformClick()
        End Using
        GuardaYAbre()
        ' FileGra is not ticked here; it is expected to be 1 already, and the three boxes ticked
        ' must each save as 1.
        Assert.Equal({1S, 1S, 1S, 1S}, {HM.FileGra, HM.FileFue, HM.FileMap, HM.FileSmx})
        ' The saved hazard measure equals the selected combo index, 2.
        Assert.Equal(2, HM.HazardMeasure)
    End Sub

    <Fact>
    Public Sub SiteEffectsGridIsAddedDrawnKeptAndRemoved()
        ' One period and one level; fundamental period, amplification and sigma grids over the source.
        Dim nombre As String = Path.Combine(carpeta, "soil")
        Using fs As New FileStream(nombre & ".ft", FileMode.Create)
            Dim bw As New BinaryWriter(fs)
            ' Header of two Int32 and two Double values, written before the grids.
            bw.Write(1) : bw.Write(1) : bw.Write(0.0) : bw.Write(100.0)
            ' BinaryWriter may buffer, so it is flushed before WriteNextGRN writes to the same
            ' stream directly; otherwise the header could land after the grids.
            bw.Flush()
            For Each v As Double In {0.5, 2.0, 0.1}
                ' Each grid is 2 by 2 over longitude -101 to -100 and latitude 17 to 18, with
                ' every node and both z limits set to v.
                Dim g As New ModGRN(TipoVariable.Generica, 2S, 2S, -101, -100, 17, 18, v, v)
                For i As Integer = 1 To 2
                    g.SetZValue(i, 1, v) : g.SetZValue(i, 2, v)
                Next
                g.WriteNextGRN(fs, VersionesGRNSoportadas.Surfer6)
            Next
        End Using
        ' Add grid: the name chosen in the file dialog, validated, without its extension.
        Assert.Empty(WELTEZO.SiteEffects.MallaEfectosSitioSismo.Validate(nombre))
        HM.AddSiteEffectsGrid(nombre)
        GuardaYAbre()
        Using f As New frmSiteEffects
            f.Show()
            Assert.Equal({nombre}, f.comboGrids.Items.Cast(Of String))
            f.cmdDraw.PerformClick()
            Assert.NotNull(f.picTs.Image)
            ' Yes confirms the removal, after which no grid is left.
            Using r As New Respuestas(DialogResult.Yes)
                f.cmdRemove.PerformClick()
            End Using
            Assert.Equal(0, HM.NumSiteEffectsGrids)
        End Using
    End Sub

    <Fact>
    Public Sub SpectralOrdinateEditedBeforeTheCountChangesIsKept()
        Using f As New Frminte
            f.Show()
            f.txtT.Text = "0.3" : f.TxtAO.Text = "3" : f.TxtAU.Text = "3000"
            f.txtNT.Text = "2"
        End Using
        Assert.Equal({0.3, 3, 3000}, {HM.Ospec(1).T, HM.Ospec(1).Amin, HM.Ospec(1).Amax})
    End Sub

    <Fact>
    Public Sub PresentClassNotAllowedForTheGeometryIsReturnedByItsName()
        Using d As New frmClaseSismicidad
            ' Inicializar must accept a present class even though the region's geometry does not
            ' allow it.
            Assert.True(d.Inicializar("Gridded Seismicity", HM.Reg(1), HM.AttMod))
            ' The dialog is closed with btnExit without choosing, so selectedClass must stay the
            ' name passed in.
            Respuestas.Durante(Sub() d.ShowDialog(), New Action(Of Form)(Sub(x) CType(x, frmClaseSismicidad).btnExit.PerformClick()))
            Assert.Equal("Gridded Seismicity", d.selectedClass)
        End Using
    End Sub

    <Fact>
    Public Sub GlobalParameterWithTrailingTextIsRefusedAndTimeFramesStillRecalculate()
        Using f As New frmParGlob
            f.Show()
            ' Trailing text makes the value invalid: the maximum distance stays 500.
            f.TxtRMAX.Text = "300x"
            Using r As New Respuestas(DialogResult.OK)
                f.cmdExit.PerformClick()
                Assert.Equal({"Invalid values"}, r.Titulos)
            End Using
            Assert.Equal(500.0, HM.MaximumIntegrationDistance)
            ' The time frame grid still recalculates after a refused exit: row 0 = 200 renames
            ' gridRP column 1.
            f.gridTF.Item(0, 0).Value = 200.0
            Assert.Equal("PE in 200 years", f.gridRP.Columns(1).HeaderText)
        End Using
    End Sub
End Class
