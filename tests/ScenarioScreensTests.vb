Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports CRISIS2012
Imports CRISIS2012.Declaraciones
Imports Crisis2008.GeneralClasses
Imports WELTEZO.HazardGrid
Imports WELTEZO.MiniGraph
Imports Xunit

''' <summary>The toolbar's scenario screens: CAPRA AME files, event set at a site, GMPE viewer (jobs J22 to J24).</summary>
<Collection("frmBas")>
Public Class ScenarioScreensTests
    Inherits CarpetaDePrueba

    ' The minimal model of jobs.md 9.1 (one 1° x 1° area source at 50 km, G-R with lambda0 = 1 from M 5
    ' to 7.5, DGarcia05 for PGA) with a 60 km integration distance.
    Private Const Modelo As String = "Scenario screens" & vbCrLf & "1,1,0,0,0,0,0,0" & vbCrLf & "Scenario run" & vbCrLf &
        "1,1,1,20" & vbCrLf & "0.0,1.0,1000.0,gal" & vbCrLf & "60,3,11,100,475,975,2475,5000" & vbCrLf & "-100.5,17.5,0.5,0.5,3,3" & vbCrLf &
        "0" & vbCrLf & "BUILT-IN Garcia05" & vbCrLf & "3,0,1" & vbCrLf & "Source1" & vbCrLf & "1,0,1,True" & vbCrLf & "4" & vbCrLf &
        "-101.0,17.0,50" & vbCrLf & "-100.0,17.0,50" & vbCrLf & "-100.0,18.0,50" & vbCrLf & "-101.0,18.0,50" & vbCrLf &
        "1.0,2.0,0.0,7.5,0.0,0,5.0,7.5" & vbCrLf & "0" & vbCrLf & "Empty" & vbCrLf & "Empty" & vbCrLf

    Private ReadOnly dat As String = Path.Combine(carpeta, "m.dat")

    Public Sub New()
        File.WriteAllText(dat, Modelo)
        HM = New HazardModel
        HM.SetDataFile(dat)
        Assert.Equal(0, UBound(HM.ReadDataFile(dat)))
    End Sub

    Private Shared Function Llama(ByVal f As Object, ByVal metodo As String, ByVal ParamArray args() As Object) As Object
        Return f.GetType.GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, args)
    End Function

    ''' <summary>Number of scenarios in an AME file and the sum of their frequencies.</summary>
    Private Shared Function LeeAME(ByVal archivo As String) As Tuple(Of Integer, Double)
        Dim ame As IAME = AMEFactory.getAME(archivo)
        Assert.True(ame.OpenRead(archivo))
        Dim r As New Tuple(Of Integer, Double)(ame.NumScenarios, Enumerable.Range(1, ame.NumScenarios).Sum(Function(k) ame.Frequency(k)))
        ame.Close()
        Return r
    End Function

    ' DGarcia05's median PGA (gal) at rupture distance r for magnitude m and depth z.
    Private Shared Function MedianaGarcia05(ByVal m As Double, ByVal r As Double, ByVal z As Double) As Double
        Dim rr As Double = Math.Sqrt(r ^ 2 + (0.0075 * 10 ^ (0.507 * m)) ^ 2)
        Return 10 ^ (-0.2 + 0.59 * m - 0.0039 * rr - Math.Log10(rr) + 0.008 * z)
    End Function

    ''' <summary>
    ''' EQ single model: with sub-sources larger than the source each of its two triangles is one focus,
    ''' so 4 magnitudes give 8 scenarios whose rates add up to lambda0. The logic tree refuses weights not
    ''' adding up to 1 and writes one AME per branch with the rates scaled by the weight. A single scenario
    ''' with a magnitude outside the source's range writes nothing; a valid one writes one scenario.
    ''' </summary>
    <Fact>
    Public Sub CAPRAWritesTheScenariosTheModelImplies()
        Using f As New frmCAPRA
            f.txtMmin.Text = "5" : f.txtNM.Text = "4" : f.txtTamMin.Text = "500"
            f.txtAME.Text = Path.Combine(carpeta, "m.AME")
            Respuestas.Durante(Sub() f.EQSingleModel(Nothing, EventArgs.Empty), DialogResult.OK, DialogResult.OK, DialogResult.OK)
            Dim r As Tuple(Of Integer, Double) = LeeAME(f.txtAME.Text)
            Assert.Equal(8, r.Item1)
            Assert.Equal(1.0, r.Item2, 6)
            Assert.Equal(9, File.ReadAllLines(Path.ChangeExtension(dat, ".ESC")).Length)
            Assert.True(File.Exists(Path.ChangeExtension(dat, ".shp")))

            f.listDataFiles.Items.AddRange({dat & ", 0.75", dat & ", 0.75"})
            Respuestas.Durante(Sub() Llama(f, "CalcularAMELogicTree", Nothing, EventArgs.Empty), DialogResult.OK)
            Assert.False(File.Exists(Path.Combine(carpeta, "m_Part 1.ame")))
            f.listDataFiles.Items(1) = dat & ", 0.25"
            Respuestas.Durante(Sub() Llama(f, "CalcularAMELogicTree", Nothing, EventArgs.Empty), DialogResult.OK, DialogResult.OK)
            Assert.Equal(0.75, LeeAME(Path.Combine(carpeta, "m_Part 1.ame")).Item2, 6)
            Assert.Equal(0.25, LeeAME(Path.Combine(carpeta, "m_Part 2.ame")).Item2, 6)

            File.Delete(f.txtAME.Text)
            f.txtLong.Text = "-100.5" : f.txtLat.Text = "17.5"
            Llama(f, "Locate", Nothing, EventArgs.Empty)
            Assert.Equal("7.500", f.txtMag.Text)
            f.txtMag.Text = "8"
            Respuestas.Durante(Sub() f.EQSingleScenario(Nothing, EventArgs.Empty), DialogResult.OK, DialogResult.OK)
            Assert.False(File.Exists(f.txtAME.Text))
            f.txtMag.Text = "6.5"
            Respuestas.Durante(Sub() f.EQSingleScenario(Nothing, EventArgs.Empty), DialogResult.OK, DialogResult.OK, DialogResult.OK)
            Assert.Equal(1, LeeAME(f.txtAME.Text).Item1)
        End Using
    End Sub

    ''' <summary>
    ''' A click at a site computes the foci within the integration distance, nine magnitudes each; the saved
    ''' .evs rows carry each focus's rupture distance, magnitude and the model's median and sigma there.
    ''' </summary>
    <Fact>
    Public Sub EventSetRowsForASite()
        Using f As New frmEventSet
            f.Show()
            f.txtX.Text = "-100.5" : f.txtY.Text = "17.5"
            Llama(f, "CalculaEventSet", Nothing, Nothing)
            f.dialSave.FileName = Path.Combine(carpeta, "e.evs")
            Respuestas.Durante(Sub() Llama(f, "cmdSave_Click", Nothing, EventArgs.Empty), f.dialSave.FileName)
            Dim filas = File.ReadAllLines(f.dialSave.FileName).Select(Function(l) l.Split(","c).Select(Function(c) Double.Parse(c, Globalization.CultureInfo.InvariantCulture)).ToArray()).ToArray()
            Assert.NotEmpty(filas)
            For Each foco In filas.GroupBy(Function(c) c(0) & " " & c(1))
                Assert.Equal(9, foco.Select(Function(c) c(4)).Distinct().Count())
            Next
            For Each c As Double() In filas
                Assert.InRange(c(3), 50, 60)
                Assert.Equal(1.0, c(5) / MedianaGarcia05(c(4), c(3), c(2)), 6)
                Assert.Equal(0.645, c(6))
            Next
        End Using
    End Sub

    ''' <summary>The attenuation curve of the model's GMPE against rupture distance is its median at each distance.</summary>
    <Fact>
    Public Sub GMPECurvePointsAreTheModelMedian()
        Using f As New frmGMPE
            Respuestas.Durante(AddressOf f.Inicia, DialogResult.OK)
            f.ComboDistance.SelectedItem = "Rrup"
            f.optCurve.Checked = True
            Dim c As Curva = CType(GetType(frmGMPE).GetField("G_PicAtt", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), MiniGRAPH).Curve(1)
            Assert.True(c.NumPuntos > 10)
            For j As Integer = 1 To c.NumPuntos
                Assert.Equal(1.0, c.Y(j) / MedianaGarcia05(7, c.X(j), 15), 6)
            Next
        End Using
    End Sub
End Class
