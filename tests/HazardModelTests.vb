Imports Crisis2008.GeneralClasses
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Xunit

Public Class HazardModelTests

    <Fact>
    Public Sub NewModelHoldsTheDefaultsTheScreensRead()
        Dim hm As New HazardModel
        ' frmParGlob and ValidateData need a time frame and five map return periods (1..5).
        Assert.True(hm.NumTimeFrames >= 1)
        Assert.True(hm(1) > 0)
        Assert.Equal(5, UBound(hm.MapReturnPeriods))
        Assert.Equal(500.0, hm.MaximumIntegrationDistance)
        Assert.Equal(0, hm.NumPeriods)
        Assert.Equal(0, hm.NumAttModels)
        Assert.Equal(0, hm.NumRegions)
        ' frmBas calls SetNotSave right after New: Mapa, CityList and the grid must exist.
        hm.SetNotSave()
    End Sub

    <Fact>
    Public Sub SpectralOrdinatesAreOneBasedCopies()
        Dim hm As New HazardModel
        Dim o As New Ordenadas
        ' Frminte adds the same Ordenadas object several times.
        For t As Integer = 1 To 3
            o.Fill(1, 100, t)
            hm.AddOspec(o)
        Next
        hm.SetOspec(1, 2, 200, 0.5)
        Assert.Equal(3, hm.NumPeriods)
        Assert.Equal(2.0, hm.Ospec(2).T)
        hm.RemoveOspec(2)
        Assert.Equal(2, hm.NumPeriods)
        Assert.Equal(New Double() {0, 0.5, 3}, hm.Periods)
        Assert.Equal(200.0, hm.Ospec(1).Amax)
    End Sub

    <Fact>
    Public Sub DeletingAnAttenuationModelRenumbersTheRegions()
        Dim hm As New HazardModel
        Dim a As New DGarcia05, b As New DGarcia05, c As New DGarcia05
        hm.AddAttMod(a)
        hm.AddAttMod(b)
        hm.AddAttMod(c)
        Dim r1 As New RegionSismo, r2 As New RegionSismo
        r1.SetImo(0, 3)
        r2.SetImo(0, 2)
        hm.AddRegion(r1)
        hm.AddRegion(r2)
        hm.DeleteAttMod(2)
        Assert.Equal(2, hm.NumAttModels)
        Assert.Same(a, hm.AttMod(1))
        Assert.Same(c, hm.AttMod(2))
        Assert.Equal(2S, hm.Reg(1).Imo(0))
        Assert.Equal(0S, hm.Reg(2).Imo(0))
    End Sub

    <Fact>
    Public Sub NeedsToBeSavedFollowsEditsAndSetNotSave()
        Dim hm As New HazardModel
        hm.AddOspec(New Ordenadas)
        hm.SetNotSave()
        Assert.False(hm.NeedsToBeSaved)
        hm.MaximumIntegrationDistance = 300
        Assert.True(hm.NeedsToBeSaved)
        hm.SetNotSave()
        Assert.False(hm.NeedsToBeSaved)
        ' An edit inside a member object counts too.
        hm.SetOspec(1, 0.5, 5, 1)
        Assert.True(hm.NeedsToBeSaved)
        hm.SetNotSave()
        Assert.False(hm.NeedsToBeSaved)
    End Sub

End Class
