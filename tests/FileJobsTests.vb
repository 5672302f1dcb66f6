Imports System.IO
Imports System.Windows.Forms
Imports CRISIS2012
Imports CRISIS2012.Declaraciones
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Xunit

''' <summary>The File and Help jobs of frmBas, run through its menu items as a user clicks them.</summary>
<Collection("frmBas")>
Public Class FileJobsTests
    Inherits CarpetaDePrueba

    ''' <summary>CRISIS2007 model: an area and a fault source, two spectral ordinates.</summary>
    Private Const DosFuentes2007 As String =
        "Two sources" & vbCrLf & "1,1,0,0,0,0,0,0" & vbCrLf & "Area and fault" & vbCrLf & "2,1,2,20" & vbCrLf &
        "0.0,1.0,1000.0,gal" & vbCrLf & "1.0,0.5,500.0,gal" & vbCrLf & "500,3,11,100,475,975,2475,5000" & vbCrLf &
        "-100.5,17.5,0.5,0.5,3,3" & vbCrLf & "0" & vbCrLf & "BUILT-IN Garcia05" & vbCrLf & "3,0,1" & vbCrLf &
        "Area1" & vbCrLf & "1,0,1,True" & vbCrLf & "4" & vbCrLf & "-101.0,17.0,50" & vbCrLf & "-100.0,17.0,50" & vbCrLf &
        "-100.0,18.0,50" & vbCrLf & "-101.0,18.0,50" & vbCrLf & "1.0,2.0,0.0,7.5,0.0,0,5.0,7.5" & vbCrLf & "0" & vbCrLf &
        "Fault1" & vbCrLf & "1,1,1,True" & vbCrLf & "3" & vbCrLf & "-101.5,16.5,20" & vbCrLf & "-101.0,16.8,20" & vbCrLf &
        "-100.5,17.0,20" & vbCrLf & "0.5,2.2,0.0,7.8,0.0,0,5.0,7.8" & vbCrLf & "0" & vbCrLf & "Empty" & vbCrLf & "Empty" & vbCrLf

    Private ReadOnly f As New frmBas

    Public Sub New()
        File.WriteAllText(Archivo("dos.dat"), DosFuentes2007)
        ' The dialogs start in the folder of the test files (Mono refuses a last folder that is gone).
        f.CMDialog1Open.InitialDirectory = carpeta
        f.CMDialog1Save.InitialDirectory = carpeta
        Respuestas.Arranca(f)
    End Sub

    Public Overrides Sub Dispose()
        f.Hide()
        MyBase.Dispose()
    End Sub

    ''' <summary>Clicks a menu item of frmBas; r answers its dialogs (see Respuestas). Returns their captions.</summary>
    Private Function Menu(ByVal item As ToolStripMenuItem, ByVal ParamArray r() As Object) As List(Of String)
        Return Respuestas.Durante(AddressOf item.PerformClick, r)
    End Function

    Private Sub EstadoAbierto(ByVal abierto As Boolean)
        Assert.Equal({abierto, abierto, abierto}, {f.mnuExportShape.Enabled, f.cmdSeismicity.Enabled, f.mnuResultados.Enabled})
    End Sub

    <Fact>
    Public Sub OpenEnablesTheOScreens_NewAndAFileThatIsNoModelGoBackToTheNewState()
        Menu(f.mnuOpen, Archivo("dos.dat"))
        Assert.Equal(2, HM.NumRegions)
        Assert.Equal(2, HM.NumPeriods)
        Assert.EndsWith(" - dos", f.Text)
        EstadoAbierto(True)

        Assert.Contains("Important", Menu(f.mnuNew, DialogResult.No))
        Assert.Equal(0, HM.NumRegions)
        Assert.EndsWith("(Untitled)", f.Text)
        EstadoAbierto(False)

        File.WriteAllText(Archivo("texto.dat"), "Not a model" & vbCrLf & "at all" & vbCrLf)
        ' A new model asks to be saved first; the reader's message shows, not an exception.
        Assert.Contains("Data file", Menu(f.mnuOpen, DialogResult.No, Archivo("texto.dat"), DialogResult.OK))
        Assert.Equal(NOMBRE_VER, f.Text)
        EstadoAbierto(False)
    End Sub

    <Fact>
    Public Sub SavedDatAndXmlOpenAgainToTheSameModel()
        Menu(f.mnuOpen, Archivo("dos.dat"))
        Menu(f.mnuSave, Archivo("a.DAT"))
        Assert.EndsWith(" - a", f.Text)
        Menu(f.mnuSave, Archivo("b.xml"))
        Dim dat As String = File.ReadAllText(Archivo("a.DAT"))
        Assert.StartsWith("[CRISIS2012", dat)
        For Each guardado As String In {"a.DAT", "b.xml"}
            Menu(f.mnuOpen, Archivo(guardado))
            Assert.EndsWith(" - " & Path.GetFileNameWithoutExtension(guardado), f.Text)
            EstadoAbierto(True)
            Menu(f.mnuSave, Archivo(guardado & ".DAT"))
            Assert.Equal(dat, File.ReadAllText(Archivo(guardado & ".DAT")))
        Next
    End Sub

    <Fact>
    Public Sub ModelExportedToShapefilesAddsItsSourcesToANewModel()
        Menu(f.mnuOpen, Archivo("dos.dat"))
        Assert.Equal({"Exporting to shape"}, Menu(f.mnuExportShape, DialogResult.OK))
        Menu(f.mnuNew, DialogResult.No)
        ' One shapefile per geometry class; each adds its source with no message.
        For Each clase As String In {"Area", "Line"}
            Assert.Equal(1, Menu(f.mnuAddShape, Archivo("dos_" & clase & ".shp")).Count)
        Next
        Assert.Equal(2, HM.NumRegions)
        Assert.Equal("Fault1", HM.Reg(2).NombreReg)
        EstadoAbierto(True)
    End Sub

    <Fact>
    Public Sub HelpListsTheModelsWithTheirRegionsAndTheDimensionsAndShowsAboutAndTheHostsHelp()
        Menu(f.SupportedGMPEToolStripMenuItem)
        Dim lista As frmSupportedGMPE = Global.CRISIS2012.My.MyProject.Forms.frmSupportedGMPE
        Dim regiones As New Dictionary(Of String, String)
        For Each clase As DictionaryEntry In AttenuationModelFactory.clasesIncluidas
            Dim modelo As IInnerAttenuationModel = AttenuationModelFactory.getAttenuationModel(clase.Key.ToString)
            regiones.Add(modelo.ShortName, modelo.TectonicRegion.ToString)
        Next
        ' One row per loaded model, by short name, with its tectonic region.
        Assert.Equal(regiones.Count, lista.DataGridView1.RowCount)
        For Each fila As DataGridViewRow In lista.DataGridView1.Rows
            Assert.Equal(regiones(fila.Cells(1).Value.ToString), fila.Cells(2).Value)
        Next
        lista.Close()

        Assert.Equal({"Supported Dimensions"}, Menu(f.SupportedDimensionsToolStripMenuItem, DialogResult.OK))
        Menu(f.mnuAbout)
        Dim acerca As frmabout = Global.CRISIS2012.My.MyProject.Forms.frmabout
        Assert.Equal("CRISIS2012", acerca.lblPrograma.Text)
        acerca.Close()

        ' Help > Index hands the help file beside the program to the host (no file is shipped).
        Menu(f.mnuIndex)
        Dim ayuda As String = Path.Combine(Path.GetDirectoryName(GetType(frmBas).Assembly.Location), "Crisis2008HelpFile.chm")
        Assert.Equal(ayuda, f.hlp.HelpNamespace.Replace("\"c, Path.DirectorySeparatorChar))
    End Sub

End Class
