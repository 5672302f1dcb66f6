Imports System.IO
Imports Crisis.Geometry
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.Seismicity
Imports Xunit

''' <summary>
''' Each test writes its own temporary file and deletes it at the end, so the tests share no state
''' except the read-only table lines.
''' </summary>
Public Class AttenuationTests
    ''' <summary>Magnitudes 4, 6, 8; distances 1, 10, 100 (epicentral); one period (PGA), sigma 0.5.</summary>
    Private Shared ReadOnly LineasTabla() As String = {"# : DESCRIPTION : test table", "4 8 3", "1 100 3", "0 0.5",
                                                 "20", "2", "0.2", "200", "5", "0.5", "2000", "50", "5"}

    <Fact>
    Public Sub TableGivesMedianInterpolatedInMagnitudeAndLogDistance()
        Dim f As String = Path.GetTempFileName()
        File.WriteAllLines(f, LineasTabla)
        Dim tabla As New AttenuationTable
        ' SetParameters returns the errors met while reading the table, so an empty list means the
        ' file was loaded.
        Assert.Empty(tabla.SetParameters(New Hashtable From {{"Attenuation Table", f}}))
        Assert.Empty(tabla.Validate())
        Dim foco As New Hypocenter
        ' The focus is 10 km deep under the origin; the site at the surface is √10 ≈ 3.16 km away
        ' epicentrally, which puts ln R at ½ ln 10.
        foco.FillHypoGeometry(New Triangulo, New PointType(0, 0, 10), 1, TipoRuptura.Point, 0)
        foco.SetMagnitude(5)
        Dim sitio As New PointType(Math.Sqrt(10), 0, 0)
        ' M 5 and R = sqrt(10) lie halfway between the nodes M 4-6 and ln R 0-ln 10, so the median is
        ' the geometric mean of 20, 2, 200 and 5.
        Dim a = CType(tabla, IAttenuationModel).getAcceleration(0, sitio, sitio, foco)
        ' (20·2·200·5)^(1/4) = 40000^(1/4) = √200 ≈ 14.142, checked to six decimals.
        Assert.Equal(Math.Sqrt(200), a.Central, 6)
        Assert.Equal(0.5, a.Dispersion, 9)
        File.Delete(f)
    End Sub

    <Fact>
    Public Sub FactoryLoadsShippedListAndNamesRowsItCannotLoad()
        ' Every row of the shipped list, from each part's assembly, is loaded at start-up.
        Dim ini As String = Path.Combine(Path.GetDirectoryName(GetType(AttenuationModelFactory).Assembly.Location), "Crisis2012.ini")
        ' The expected list is every non-blank line not starting with "#", cut to its first
        ' comma-separated field, the class name.
        Dim listadas = File.ReadAllLines(ini).Where(Function(l) l.Trim <> "" AndAlso Not l.StartsWith("#")).Select(Function(l) l.Split(","c)(0)).ToList
        ' Equal counts mean no listed row failed to load.
        Assert.Equal(listadas.Count, AttenuationModelFactory.Count)
        For Each clase As String In listadas
            Dim m As IAttenuationModel = AttenuationModelFactory.getAttenuationModel(clase)
            Assert.Equal(AttenuationModelFactory.clasesIncluidas(clase), m.ShortName)
        Next

        Dim f As String = Path.GetTempFileName()
        ' One comment line, one class that does not exist, and a repeat of an already loaded class
        ' with an extra field.
        File.WriteAllLines(f, {"# comment", "Crisis2008.NewAttenuation.AttenuationClasses.NoSuchModel,Crisis2008.NewAttenuation", listadas(0) & ",Crisis2008.NewAttenuation,extra"})
        Dim antes As Integer = AttenuationModelFactory.Count
        Dim rechazadas As ArrayList = AttenuationModelFactory.LeeLista(f)
        ' Only the missing class is reported, under its name followed by a colon; the repeat and
        ' its extra field give no message.
        Assert.Single(rechazadas)
        Assert.StartsWith("Crisis2008.NewAttenuation.AttenuationClasses.NoSuchModel:", CStr(rechazadas(0)))
        ' Neither row adds a model to the factory.
        Assert.Equal(antes, AttenuationModelFactory.Count)
        File.Delete(f)
    End Sub

    <Fact>
    Public Sub TableEndingInABlankLineLoadsAndAZeroIsReported()
        Dim f As String = Path.GetTempFileName()
        ' A trailing blank line must not be read as a value.
        File.WriteAllLines(f, LineasTabla.Concat({""}))
        Dim tabla As New AttenuationTable
        Assert.Empty(tabla.SetParameters(New Hashtable From {{"Attenuation Table", f}}))
        Assert.Empty(tabla.Validate())
        Dim conCero() As String = CType(LineasTabla.Clone, String())
        ' Index 5 is the median for M 4 at R 10 (2 in the original).
        conCero(5) = "0"
        File.WriteAllLines(f, conCero)
        tabla = New AttenuationTable
        Assert.Empty(tabla.SetParameters(New Hashtable From {{"Attenuation Table", f}}))
        ' Exactly one message for the single zero.
        Assert.Single(tabla.Validate())
        File.Delete(f)
    End Sub

    <Fact>
    Public Sub GeneralWithoutItsFileGivesAMessage()
        Assert.Contains("Generalized attenuation file Empty does not exist", New General().Validate().Cast(Of String))
    End Sub
End Class
