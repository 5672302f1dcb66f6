Imports System.IO
Imports Crisis.Geometry
Imports Crisis2008.GeneralClasses
Imports Xunit

''' <summary>
''' Reads a minimal CRISIS2007 example data file into a HazardModel, saves models to the test folder
''' and checks that the written text comes back unchanged. It checks this both from the model's own
''' 2012 layout and from a 2008 layout made by editing that text. Lee2007 loads the example and
''' fails unless the reader returns no messages. Modelo adds a grid polygon and a special
''' attenuation polygon for source 1 on top of that model. Guarda points a model at a file in the
''' test folder, saves it and returns the file's text, so two saves can be compared as strings. The
''' last test cuts a saved file short and checks the reader's message for the section it could not
''' read.
''' </summary>
Public Class DataFileTests
    Inherits CarpetaDePrueba

    Private Function Lee2007() As HazardModel
        Dim archivo As String = Ejemplo("m2007.dat")
        Dim hm As New HazardModel
        ' ReadDataFile returns its messages from index 1 on, leaving index 0 empty, so an upper
        ' bound of 0 means the file was read without any message.
        Assert.Equal(0, UBound(hm.ReadDataFile(archivo)))
        Return hm
    End Function

    ''' <summary>The minimal model, with a grid polygon and a special attenuation polygon added.</summary>
    Private Function Modelo() As HazardModel
        Dim hm As HazardModel = Lee2007()
        Dim pol As New Poligono(0)
        For Each p As PointType In {New PointType(-101, 17, 0), New PointType(-100, 17, 0), New PointType(-100.5, 18, 0)}
            pol.AddVertex(p)
        Next
        hm.ComputationalGrid.AddPolygon(pol)
        pol.NombrePol = "Special"
        hm.Reg(1).SetAttenuationPolygon(1, pol, 1)
        Return hm
    End Function

    Private Function Guarda(ByVal hm As HazardModel, ByVal nombre As String) As String
        hm.SetDataFile(Path.Combine(carpeta, nombre))
        ' An empty string from SaveDataFile means the save raised no message; the text is then
        ' read from hm.DataFile, the path SetDataFile just set in the test folder.
        Assert.Equal("", hm.SaveDataFile(False, True))
        Return File.ReadAllText(hm.DataFile)
    End Function

    <Fact>
    Public Sub Minimal2007FileReadsIntoOneSourceOneModelOneOrdinateAndA3x3Grid()
        Dim hm As HazardModel = Lee2007()
        Assert.Equal(1, hm.NumRegions)
        Assert.Equal(1, hm.NumAttModels)
        Assert.Equal(1, hm.NumPeriods)
        Assert.Equal(9, hm.ComputationalGrid.TotalNumberOfSites)
        Assert.Equal(4, hm.Reg(1).NumVertex)
    End Sub

    <Fact>
    Public Sub SavedModelReadsBackTheSameIn2012And2008Layouts()
        Dim texto As String = Guarda(Modelo(), "a.dat")
        Assert.StartsWith("[CRISIS2012", texto)
        Dim hm As New HazardModel
        Assert.Equal(0, UBound(hm.ReadDataFile(Path.Combine(carpeta, "a.dat"))))
        Assert.Equal(1, hm.NumRegions)
        Assert.Equal("Garcia05", hm.AttMod(1).UserName.Trim)
        Assert.Equal(1, hm.Reg(1).Npolate)
        Assert.Equal(1, hm.ComputationalGrid.NPolGrid)
        Assert.Equal(3, hm.ComputationalGrid.Nlo)
        Assert.Equal(7.5, CDbl(hm.Reg(1).getSeismicityParameter("EMU").Value))
        ' Sources, vertices, seismicity, models, grid and polygons all show in the file written again.
        Assert.Equal(texto, Guarda(hm, "b.dat"))

        ' 2008: the area block loses its fault flags and K1,K2, which go to the source line.
        Dim k As String = "0.003809253798,1.151292547"
        ' The header tag is renamed, every source line ending in ",True" gains ",False,False,"
        ' plus k, and each "False, False, k" block is removed; with one match of each, the text
        ' grows by 13 plus k characters and loses 16 plus k.
        Dim t2008 As String = texto.Replace("[CRISIS2012", "[CRISIS2008").Replace(",True" & vbCrLf, ",True,False,False," & k & vbCrLf).Replace("False" & vbCrLf & "False" & vbCrLf & k & vbCrLf, "")
        ' With one match of each replacement the 2008 text is 3 characters shorter, so an equal
        ' length would mean the rewrite matched nothing and the 2008 reader would not really be
        ' exercised.
        Assert.NotEqual(texto.Length, t2008.Length)
        File.WriteAllText(Path.Combine(carpeta, "c.dat"), t2008)
        Dim hm2008 As New HazardModel
        Assert.Equal(0, UBound(hm2008.ReadDataFile(Path.Combine(carpeta, "c.dat"))))
        ' The model read from the 2008 layout must save to exactly the 2012 text, so the reader
        ' has to place the moved flags and K1,K2 back into the same model fields.
        Assert.Equal(texto, Guarda(hm2008, "d.dat"))
    End Sub

    <Fact>
    Public Sub FileWithAMissingSectionGivesTheReadersMessage()
        Dim texto As String = Guarda(Modelo(), "a.dat")
        ' Cut the file right before the source section.
        File.WriteAllText(Path.Combine(carpeta, "corto.dat"), texto.Substring(0, texto.IndexOf("Source1")))
        Dim errores() As String = New HazardModel().ReadDataFile(Path.Combine(carpeta, "corto.dat"))
        ' An upper bound of 1 means exactly one message, kept at index 1 and naming the source the
        ' reader failed on.
        Assert.Equal(1, UBound(errores))
        Assert.StartsWith("Error reading source 1 of corto.dat:", errores(1))
    End Sub

End Class
