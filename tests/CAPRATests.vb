Imports System.IO
Imports AMECR2012
Imports Crisis.Geometry
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.Seismicity
Imports WELTEZO.FileTypes
Imports WELTEZO.HazardGrid
Imports WELTEZO.MetadatosCAPRA
Imports Xunit

Public Class CAPRATests

    Private Shared Function Modelo(ByVal suelo As Integer) As IAttenuationModel
        Dim m As New Crisis2008.ExtraGMPE.SabettaPugliese96FaultDist With {.UserName = "Suelo " & suelo}
        m.SetParameters(New Hashtable From {{"Soil type", suelo}})
        Return m
    End Function

    ''' <summary>
    ''' Builds a point-rupture scenario of magnitude M on grid gh, sharing the models and periods of
    ''' extra.
    ''' </summary>
    Private Shared Function Escenario(ByVal foco As PointType, ByVal M As Double, ByVal gh As GridHeader, ByVal nPol As Integer, ByVal extra As DatosExtra2012, ByVal frecuencia As Double, ByVal nombre As String) As EscenarioParametrico2012
        Dim h As New Hypocenter
        h.FillHypoGeometry(New Triangulo, foco, 1, TipoRuptura.Point, 0)
        h.SetMagnitude(M)
        ' Model 1 outside the polygons; a square polygon with model 2 around (-98.8, 19.1) when nPol = 1.
        Dim pol(nPol) As Poligono
        If nPol = 1 Then
            pol(1) = New Poligono(4)
            ' The square runs from -99 to -98.6 in x and 19 to 19.3 in y, so it holds the test
            ' point (-98.8, 19.1).
            pol(1).SetVertex(1, New PointType(-99, 19, 0)) : pol(1).SetVertex(2, New PointType(-98.6, 19, 0))
            pol(1).SetVertex(3, New PointType(-98.6, 19.3, 0)) : pol(1).SetVertex(4, New PointType(-99, 19.3, 0))
        End If
        ' The Short array gives the model numbers: 1 outside the polygons and 2 inside.
        Return New EscenarioParametrico2012(gh, h, New PointType(-99, 19, 0), nPol, New Short() {1, 2}, pol, extra, frecuencia, nombre)
    End Function

    ''' <summary>
    ''' Two parametric scenarios (the second with an attenuation polygon) written as frmCAPRA does and
    ''' read back through AMEFactory: the class is found by name, and counts, names, frequencies, grid
    ''' headers, intensities (with the models and parameters rebuilt from the file) and metadata match.
    ''' </summary>
    <Fact>
    Public Sub AMEParametricoEscritoYLeidoPorAMEFactory()
        ' Index 0 is left empty; model 1 is soil 2 and model 2 soil 0, so the polygon changes the
        ' intensity.
        Dim atmod() As IAttenuationModel = {Nothing, Modelo(2), Modelo(0)}
        Dim periodos() As Double = {0, 0.1, 1.0}
        ' The bounds start inverted at ±1e20, so any grid added narrows them onto its own extent.
        Dim md As New MetaDatosCAPRA With {.Title = "AME de prueba", .NorthBound = -10 ^ 20, .SouthBound = 10 ^ 20, .WestBound = 10 ^ 20, .EastBound = -10 ^ 20}
        md.NumInt = 2
        ' Two intensities; only the second gets a description and units here, and it is read back
        ' below.
        md.Intensidades(2) = New MDIntensidades With {.Descripcion = "T=1.000", .Unidades = "cm/s2"}

        Dim extra As New DatosExtra2012(atmod, periodos)
        Dim esc() As EscenarioParametrico2012 = {
            Escenario(New PointType(0, 0, 15), 6.5, New GridHeader(21, 21, -100, -98, 18, 20, 0, 0), 0, extra, 0.01, "A_1 M=6.500"),
            Escenario(New PointType(20, -10, 10), 7, New GridHeader(11, 11, -99.5, -98.5, 18.5, 19.5, 0, 0), 1, extra, 0.002, "A_2 M=7.000")}

        Dim f As String = Path.Combine(Path.GetTempPath(), "CAPRATests_Parametrico.AME")
        Dim escritor As New AMEParametrico2012(md, atmod, periodos)
        ' Opened, given both scenarios in order, then closed, so the file is complete before
        ' AMEFactory reads it.
        escritor.OpenWrite(f)
        escritor.AddScenario(esc(0))
        escritor.AddScenario(esc(1))
        escritor.Close()

        Dim ame As IAME = AMEFactory.getAME(f)
        Assert.IsType(Of AMEParametrico2012)(ame)
        Assert.True(ame.OpenRead(f))
        Assert.Equal(2, ame.NumScenarios)
        Assert.Equal(2, ame.NumIntensities)
        ' Two moments per intensity, matching the m loop below.
        Assert.Equal(2, ame.NumMoments)
        Assert.Equal(TipoAmenaza.Sismo, ame.HazardType)
        ' Scenario 1 is loaded by OpenRead; the header of scenario 2 is read without loading it.
        Assert.True(ame.GetOnlyScenarioGridHeader(2).IsEqualTo(esc(1).CurrentScenarioHeader(1, 1), True, 9))
        Assert.Equal(1, ame.CurrentScenarioNumber)

        ' The point lies inside both grids and inside the polygon of scenario 2, so there it takes
        ' model 2.
        Dim p As New PointType(-98.8, 19.1, 0)
        For k As Integer = 1 To 2
            ame.ReadScenario(k)
            Assert.Equal(esc(k - 1).Name, ame.ScenarioName(k))
            Assert.Equal(esc(k - 1).Frequency, ame.Frequency(k))
            Assert.Equal(esc(k - 1).Magnitud, CType(ame.CurrentScenario, EscenarioParametrico2012).Magnitud)
            For i As Integer = 1 To 2
                For m As Integer = 1 To 2
                    Assert.True(ame.CurrentScenarioGridHeader(i, m).IsEqualTo(esc(k - 1).CurrentScenarioHeader(i, m), True, 9))
                    Dim v As Double = esc(k - 1).GetIntensity(p, i, m)
                    ' A positive value keeps the next comparison from passing as 0 = 0.
                    Assert.True(v > 0)
                    ' The value read back through the file must equal the one the scenario
                    ' computes directly, to 12 decimals.
                    Assert.Equal(v, ame.GetIntensidad(k, i, m, p, Nothing), 12)
                Next
            Next
        Next

        ' Metadata, with the bounds widened by the grids of the scenarios.
        Assert.Equal("AME de prueba", ame.Metadata.Title)
        Assert.Equal("T=1.000", ame.Metadata.Intensidades(2).Descripcion)
        ' The first grid, -100 to -98 by 18 to 20, contains the second, so the bounds are exactly
        ' its extent.
        Assert.Equal(-100.0, ame.Metadata.WestBound)
        Assert.Equal(-98.0, ame.Metadata.EastBound)
        Assert.Equal(18.0, ame.Metadata.SouthBound)
        Assert.Equal(20.0, ame.Metadata.NorthBound)
        ' Closing the reader before the delete.
        ame.Close()
        File.Delete(f)
    End Sub
End Class
