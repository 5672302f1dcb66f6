Imports System.IO
Imports CRISIS2012
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Xunit

<Collection("frmBas")>
Public Class StartupTests

    <Fact>
    Public Sub StartShowsTheWelcomeThenFrmBasInTheNewStateWithEveryModelListed()
        ' My.Application makes this default instance the main form.
        Dim f As frmBas = Global.CRISIS2012.My.MyProject.Forms.frmBas
        Assert.Equal({"Welcome"}, Respuestas.Arranca(f))
        Try
            Assert.EndsWith("(Untitled)", f.Text)
            ' Items tagged S are on, items tagged O off until a model is opened.
            Assert.True(f.mnuOpen.Enabled And f.cmdOpen.Enabled And f.mnuAddShape.Enabled)
            Assert.False(f.mnuExportShape.Enabled Or f.mnuResultados.Enabled Or f.cmdSeismicity.Enabled Or f.cmdHazard.Enabled)
            ' Every model of the list gets its block in ATClasses.txt, written beside the program.
            Dim carpeta As String = Path.GetDirectoryName(GetType(frmBas).Assembly.Location)
            Dim bloques As Integer = File.ReadAllLines(Path.Combine(carpeta, "ATClasses.txt")).Count(Function(l) l = "." & vbTab & ".")
            Assert.Equal(AttenuationModelFactory.Count, bloques)
            Assert.True(File.Exists(Path.Combine(carpeta, "GAFCombinations.res")) And File.Exists(Path.Combine(carpeta, "NoGAFCombinations.res")))
        Finally
            f.Hide()
        End Try
    End Sub

End Class
