Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Crisis2008.GeneralClasses
Imports Xunit
Imports Declaraciones = CRISIS2012.Declaraciones

''' <summary>
''' Run > Validate and run, Hazard > See hazard maps, Hazard > Disaggregation charts and File >
''' Open logic tree, driven through the program's forms on models the tests write.
''' </summary>
<Collection("frmBas")>
Public Class RunScreensTests
    Inherits CarpetaDePrueba

    ' Area source of 1° x 1° at 50 km (lambda0 0.002) and a fault at 20 km (lambda0 0.001),
    ' DGarcia05, PGA and T = 1 s from 0.01 gal, a 3 x 3 grid from (-101, 17) with 0.5° steps;
    ' .res, .gra, .fue and .smx asked for on line 2.
    Private Const Modelo As String = "Two sources
1,1,0,1,0,0,1,0
Run screens test
2,1,2,20
0.0,0.01,1000.0,gal
1.0,0.01,500.0,gal
500,3,11,100,475,975,2475,5000
-101.0,17.0,0.5,0.5,3,3
0
BUILT-IN Garcia05
3,0,1
Area1
1,0,1,True
4
-101.0,17.0,50
-100.0,17.0,50
-100.0,18.0,50
-101.0,18.0,50
LAMBDA,2.0,0.0,7.5,0.0,0,5.0,7.5
0
Fault1
1,1,1,True
3
-101.5,16.8,20
-100.8,17.3,20
-100.2,17.6,20
0.001,1.8,0.0,7.8,0.0,0,5.5,7.8
0
Empty
Empty
"
    Private ReadOnly Property Formas As CRISIS2012.My.MyProject.MyForms
        Get
            Return CRISIS2012.My.MyProject.Forms
        End Get
    End Property

    Private Function Escribe(ByVal nombre As String, Optional ByVal lambda As String = "0.002") As String
        Dim dat As String = Path.Combine(carpeta, nombre & ".dat")
        File.WriteAllText(dat, Modelo.Replace("LAMBDA", lambda))
        Return dat
    End Function

    ''' <summary>The model as File > Open leaves it in HM, with time frames of 50 and 100 years.</summary>
    Private Function Abre(ByVal dat As String) As HazardModel
        Declaraciones.HM = New HazardModel
        Assert.Equal(0, UBound(Declaraciones.HM.ReadDataFile(dat)))
        Declaraciones.HM.TimeFrames = New Double() {0, 50, 100}
        Return Declaraciones.HM
    End Function

    ''' <summary>Exceedance probability in the .b&lt;n&gt; file: node (ix, iy), time frame itf, level ia.</summary>
    Private Shared Function PE(ByVal hm As HazardModel, ByVal n As Integer, ByVal ix As Integer, ByVal iy As Integer, ByVal itf As Integer, ByVal ia As Integer) As Double
        Dim b() As Byte = File.ReadAllBytes(hm.DataFileWithoutExtension & ".b" & n)
        Return BitConverter.ToSingle(b, ((((ix - 1) * hm.ComputationalGrid.Ny + iy - 1) * hm.NumTimeFrames + itf - 1) * hm.NumIntensityPoints + ia - 1) * 4)
    End Function

    ''' <summary>Hazard > See hazard maps on the model run under the name nombre.</summary>
    Private Function Peligro(ByVal nombre As String) As CRISIS2012.frmPeligro
        Assert.True(Abre(Escribe(nombre)).ComputeHazardForGrid(False) >= 0)
        Formas.frmPeligro.Show()
        Return Formas.frmPeligro
    End Function

    ''' <summary>The canvas of the map the form shows.</summary>
    Private Shared Function Mapa(ByVal f As Form) As Crisis.Graph2.GraficaWELTEZO
        Return f.GetType.GetField("G_PicMap", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    Private Shared Sub Clic(ByVal f As Form, ByVal pic As PictureBox, ByVal x As Double, ByVal y As Double)
        Dim p As Drawing.Point = Mapa(f).LogToPix(x, y)
        GetType(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pic, {New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)})
    End Sub

    <Fact>
    Public Sub ValidateAndRunWritesTheChosenFilesAndTheRatesOfBothSources()
        Dim hm As HazardModel = Abre(Escribe("dos"))
        hm.FileMap = 1
        Respuestas.Muestra(Formas.Validar, DialogResult.OK)
        Assert.Equal(100, Formas.Validar.pbsites.Value)
        Assert.Contains("100.00%", Formas.Validar.lblSite.Text)
        Assert.NotNull(Formas.Validar.PictureBox1.Image)
        For Each ext As String In {".res", ".gra", ".fue", ".map", ".smx", ".b1", ".b2"}
            Assert.True(New FileInfo(hm.DataFileWithoutExtension & ext).Length > 0, ext)
        Next
        Assert.Contains("Pct 50.000", File.ReadAllText(hm.DataFileWithoutExtension & ".smx"))
        ' Every event exceeds 0.01 gal: at each site and time frame the rate of the lowest level
        ' is that of both sources, 0.002 + 0.001 a year.
        For Each ix As Integer In {1, 3}
            For itf As Integer = 1 To 2
                Assert.Equal(0.003, -Math.Log(1 - PE(hm, 2, ix, 2, itf, 1)) / hm(itf), 5)
            Next
        Next

        ' Cancel, clicked once the first site is done, stops the run there.
        Dim sinCancelar As Boolean = True
        AddHandler hm.SiteIsFinished, Sub(p As Double, t1 As Double, t2 As Double, ByRef k As Boolean)
                                          If sinCancelar Then sinCancelar = False : Formas.Validar.cmdCancel.PerformClick()
                                      End Sub
        Respuestas.Muestra(Formas.Validar, DialogResult.Yes, DialogResult.OK)
        Assert.InRange(Formas.Validar.pbsites.Value, 1, 99)

        ' A model that fails validation lists the messages, runs nothing and waits to be closed.
        ' (The same dialog runs each time it is shown, as from the main screen.)
        File.WriteAllText(Path.Combine(carpeta, "mal.dat"), Modelo.Replace("LAMBDA", "0.002").Replace("0.0,0.01,1000.0,gal", "6.0,0.01,1000.0,gal"))
        hm = Abre(Path.Combine(carpeta, "mal.dat"))
        Respuestas.Durante(Sub() Formas.Validar.ShowDialog(), DialogResult.Cancel)
        Dim lineas As String() = Formas.Validar.ListLog.Items.Cast(Of String).ToArray
        Formas.Validar.Dispose()
        Assert.Contains(lineas, Function(l) l.StartsWith("Period 6 is not valid"))
        Assert.Equal("Hazard computation cannot proceed", lineas.Last)
        Assert.False(File.Exists(hm.DataFileWithoutExtension & ".b1"))
    End Sub

    <Fact>
    Public Sub HazardMapsDrawAndSaveForTheChosenOrdinateAndTimeFrame()
        Dim f As CRISIS2012.frmPeligro = Peligro("mapas")
        Assert.NotNull(f.picMap.Image)
        Assert.NotNull(f.picScale.Image)
        f.ComboPeriodos.SelectedIndex = 1
        Clic(f, f.picMap, -100.5, 17.5)
        Assert.NotNull(f.picUHS.Image)
        Assert.NotNull(f.picCurve.Image)

        ' Save as typed in F_Salvar's box: bitmap, Surfer grid, and XYZ for each time frame.
        Dim guarda = Sub(nombre As String, formato As String)
                         Dim salvar As Action(Of Form) = Sub(d)
                                                             Dim s As CRISIS2012.F_Salvar = CType(d, CRISIS2012.F_Salvar)
                                                             s.txtArchivo.Text = Path.Combine(carpeta, nombre & "." & formato)
                                                             s.optSurfer.Checked = formato = "grd"
                                                             s.optXYZ.Checked = formato = "xyz"
                                                             s.cmdOK.PerformClick()
                                                         End Sub
                         Respuestas.Durante(AddressOf f.cmdSave.PerformClick, salvar)
                     End Sub
        guarda("m", "bmp") : guarda("m", "grd") : guarda("m50", "xyz")
        f.ComboTF.SelectedIndex = 1
        guarda("m100", "xyz")
        f.Close()
        For Each T As String In {"_T0.000_PE0.1000", "_T1.000_PE0.1000"}
            Dim m As String = Path.Combine(carpeta, "m" & T)
            Assert.True(File.Exists(m & "-map.bmp") And File.Exists(m & "-sca.bmp"))
            Assert.Equal("DSBB", New String(File.ReadAllText(m & ".grd").Take(4).ToArray))
            ' Over 100 years a probability of 0.1 is reached at a higher intensity than over 50.
            Dim z50() As Double = File.ReadAllLines(Path.Combine(carpeta, "m50" & T & ".xyz")).Select(Function(l) Val(l.Split(","c)(2))).ToArray
            Dim z100() As Double = File.ReadAllLines(Path.Combine(carpeta, "m100" & T & ".xyz")).Select(Function(l) Val(l.Split(","c)(2))).ToArray
            Assert.Equal(9, z50.Length)
            Assert.All(Enumerable.Range(0, 9), Sub(i) Assert.True(z100(i) > z50(i)))
        Next
    End Sub

    <Fact>
    Public Sub BingMapsSaveWritesQuadkeyTilesOfOneLevelOverTheGridInTheMapColours()
        Dim f As CRISIS2012.frmPeligro = Peligro("teselas")
        f.chkSources.Checked = False   ' the area source's fill would tint the map
        Dim salvar As Action(Of Form) = Sub(d)
                                             Dim s As CRISIS2012.F_Salvar = CType(d, CRISIS2012.F_Salvar)
                                             s.txtArchivo.Text = Path.Combine(carpeta, "t")
                                             s.optBing.Checked = True
                                             s.cmdOK.PerformClick()
                                         End Sub
        Respuestas.Durante(AddressOf f.cmdSave.PerformClick, salvar)
        Dim q As Drawing.Point = Mapa(f).LogToPix(-100.75, 17.75)
        Dim pantalla As Drawing.Color = DirectCast(f.picMap.Image, Drawing.Bitmap).GetPixel(q.X, q.Y)
        f.Close()
        Assert.True(Directory.Exists(Path.Combine(carpeta, "t_T1.000_PE0.1000")))
        Dim claves() As String = Directory.GetFiles(Path.Combine(carpeta, "t_T0.000_PE0.1000"), "*.png").Select(Function(a) Path.GetFileNameWithoutExtension(a)).ToArray
        ' The grid is 1° wide: 364 pixels at level 9, 728 at level 10, the nearer to the map's 550.
        Assert.All(claves, Sub(c) Assert.Matches("^[0-3]{10}$", c))
        ' A quadkey's digits give, from the highest bit down, a bit of the tile's x (1) and y (2).
        Dim teselas = claves.Select(Function(c) New Drawing.Point(c.Aggregate(0, Function(x, d) 2 * x + (AscW(d) - 48) Mod 2), c.Aggregate(0, Function(y, d) 2 * y + (AscW(d) - 48) \ 2))).ToList
        Dim tx = Function(lon As Double) (lon + 180) / 360 * 1024
        Dim ty = Function(lat As Double) (1 - Math.Log(Math.Tan(lat * Math.PI / 180) + 1 / Math.Cos(lat * Math.PI / 180)) / Math.PI) / 2 * 1024
        ' The tiles are those that the grid's box (-101 to -100, 17 to 18) touches.
        Dim x0 As Integer = Int(tx(-101)), x1 As Integer = Int(tx(-100)), y0 As Integer = Int(ty(18)), y1 As Integer = Int(ty(17))
        Assert.Equal((x1 - x0 + 1) * (y1 - y0 + 1), teselas.Count)
        Assert.All(teselas, Sub(t) Assert.True(t.X >= x0 And t.X <= x1 And t.Y >= y0 And t.Y <= y1))
        ' Off the grid a tile is transparent; over it, it has the screen map's colour.
        Using bm As New Drawing.Bitmap(Path.Combine(carpeta, "t_T0.000_PE0.1000", claves(teselas.IndexOf(New Drawing.Point(x0, y0))) & ".png"))
            Assert.Equal(0, bm.GetPixel(0, 0).A)
        End Using
        Dim i As Integer = teselas.IndexOf(New Drawing.Point(Int(tx(-100.75)), Int(ty(17.75))))
        Using bm As New Drawing.Bitmap(Path.Combine(carpeta, "t_T0.000_PE0.1000", claves(i) & ".png"))
            Dim c As Drawing.Color = bm.GetPixel(CInt(Int(256 * (tx(-100.75) Mod 1))), CInt(Int(256 * (ty(17.75) Mod 1))))
            Assert.Equal(255, c.A)
            Assert.InRange(Math.Abs(CInt(c.R) - pantalla.R) + Math.Abs(CInt(c.G) - pantalla.G) + Math.Abs(CInt(c.B) - pantalla.B), 0, 30)
        End Using
    End Sub

    <Fact>
    Public Sub IntensityMapOfOneProbabilityEverywhereDrawsOneColour()
        Dim f As CRISIS2012.frmPeligro = Peligro("llano")
        ' At its default, the lowest intensity, every site has the probability of both sources' rate.
        f.optIntensity.Checked = True
        ' The north-west quarter of the grid between its nodes, clear of the fault.
        Dim a As Drawing.Point = Mapa(f).LogToPix(-100.95, 17.95), b As Drawing.Point = Mapa(f).LogToPix(-100.55, 17.55)
        Dim bm As Drawing.Bitmap = f.picMap.Image
        Dim colores = (From x In Enumerable.Range(a.X, b.X - a.X) From y In Enumerable.Range(a.Y, b.Y - a.Y) Select bm.GetPixel(x, y).ToArgb).Distinct.ToArray
        f.Close()
        Assert.Single(colores)
    End Sub

    <Fact>
    Public Sub DisaggregationForAClickedSiteIsSavedAsDes()
        Dim hm As HazardModel = Abre(Escribe("des"))
        Assert.True(hm.ComputeHazardForGrid(False) >= 0)
        Dim f As CRISIS2012.frmDesagregar = Formas.frmDesagregar
        f.DialSave.InitialDirectory = carpeta
        f.Show()
        ' A click near a node moves the site to it.
        Clic(f, f.picMap, -100.47, 17.52)
        Assert.Equal(-100.5, CDbl(f.txtX.Text))
        Assert.Equal(17.5, CDbl(f.txtY.Text))
        ' The automatic colour scale spans the chart's cells.
        Assert.InRange(CDbl(f.txtPmax.Text), 0.001, 0.1)
        Respuestas.Durante(AddressOf f.cmdSave.PerformClick, Path.Combine(carpeta, "sitio.des"))
        f.Close()
        Dim des() As String = File.ReadAllLines(Path.Combine(carpeta, "sitio.des"))
        Assert.Contains("Site:  -100.5000      17.5000", des)
        ' The table closes the file: a row of distance classes, then one row per magnitude class.
        Assert.Equal(1 + CInt(f.NumMag.Value), des.Reverse.TakeWhile(Function(l) l.Trim <> "").Count)
    End Sub

    <Fact>
    Public Sub LogicTreeBuiltSavedReopenedAndRunOpensTheCombination()
        Dim a As String = Escribe("a"), b As String = Escribe("b", "0.004")
        Dim ltc As String = Path.Combine(carpeta, "arbol.LTC")
        Dim f As CRISIS2012.frmBatch = Formas.frmBatch
        f.OpenDial.InitialDirectory = carpeta
        f.SaveDial.InitialDirectory = carpeta
        f.Show()
        Respuestas.Durante(Sub()
                               f.PegarToolStripButton.PerformClick()
                               f.PegarToolStripButton.PerformClick()
                           End Sub, a, b)
        f.DataGridView1.CurrentCell = f.DataGridView1.Item("Weight", 1)
        f.DataGridView1.Item("Weight", 1).Value = 3
        Respuestas.Durante(AddressOf f.GuardarToolStripButton.PerformClick, ltc)
        Assert.Equal({a & " , 1", b & " , 3"}, File.ReadAllLines(ltc))
        Respuestas.Durante(AddressOf f.NuevoToolStripButton.PerformClick, DialogResult.Yes)
        Assert.Equal(0, f.DataGridView1.RowCount)
        Respuestas.Durante(AddressOf f.AbrirToolStripButton.PerformClick, ltc)
        Assert.Equal("0.750", f.DataGridView1.Item("Probability", 1).Value)
        f.RunToolStripButton.PerformClick()
        Assert.True(CType(f.GetType.GetField("_lt", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), LogicTree).TotalComputationTime > 0)
        f.Close()

        ' The main screen now holds the combination: probabilities weighted 1/4 and 3/4.
        Dim hm As HazardModel = Declaraciones.HM
        Assert.Equal("arbol_Ltc", hm.DataFileWithoutPathAndExtension)
        Dim ha As New HazardModel, hb As New HazardModel
        ha.ReadDataFile(a) : hb.ReadDataFile(b)
        Assert.Equal(0.25 * PE(ha, 1, 2, 2, 1, 15) + 0.75 * PE(hb, 1, 2, 2, 1, 15), PE(hm, 1, 2, 2, 1, 15), 5)
    End Sub

End Class
