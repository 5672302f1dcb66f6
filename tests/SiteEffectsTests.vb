Imports System.IO
Imports Crisis.Geometry
Imports WELTEZO.FileTypes
Imports WELTEZO.SiteEffects
Imports Xunit

Public Class SiteEffectsTests
    ' Grid A goes from 1 at x = 0 to 3 at x = 10 (2 at x = 5); grid B is 5 everywhere.
    Private Shared Function Grid(ByVal izq As Double, ByVal der As Double) As ModGRN
        ' Two nodes per axis at 0 and 10; each row gets izq in column 1 and der in column 2, so
        ' values vary only along x.
        Dim g As New ModGRN(TipoVariable.Generica, 2S, 2S, 0, 10, 0, 10, izq, der)
        For j As Integer = 1 To 2
            g.SetZValue(1, j, izq)
            g.SetZValue(2, j, der)
        Next
        Return g
    End Function

    <Fact>
    Public Sub GridsInterpolateBySitePeriodAndLevel()
        Dim a As ModGRN = Grid(1, 3), b As ModGRN = Grid(5, 5)
        ' Validate and OpenRead take this name without extension; the data goes to the name plus
        ' ".ft".
        Dim nombre As String = Path.Combine(Path.GetTempPath(), "se" & Guid.NewGuid.ToString("N"))
        ' Periods 0.1 and 1 s, levels 100 and 300; fundamental period A; amplification A only for
        ' period 1 at level 1, B otherwise; sigma always B.
        Using fs As New FileStream(nombre & ".ft", FileMode.Create)
            Dim bw As New BinaryWriter(fs)
            ' Counts of periods and levels as Int32, then the period values and the level values
            ' as doubles.
            bw.Write(2) : bw.Write(2)
            bw.Write(0.1) : bw.Write(1.0) : bw.Write(100.0) : bw.Write(300.0)
            ' Flush puts the header into the stream before the grids are written straight to fs.
            bw.Flush()
            a.WriteNextGRN(fs, VersionesGRNSoportadas.Surfer6)
            For p As Integer = 1 To 2
                For n As Integer = 1 To 2
                    ' For each period and level, an amplification grid followed by its sigma grid.
                    If p = 1 And n = 1 Then a.WriteNextGRN(fs, VersionesGRNSoportadas.Surfer6) Else b.WriteNextGRN(fs, VersionesGRNSoportadas.Surfer6)
                    b.WriteNextGRN(fs, VersionesGRNSoportadas.Surfer6)
                Next
            Next
        End Using

        Assert.Empty(MallaEfectosSitioSismo.Validate(nombre))
        ' A name with no file behind it must fail validation.
        Assert.NotEmpty(MallaEfectosSitioSismo.Validate(nombre & "x"))
        Dim m As New MallaEfectosSitioSismo
        m.OpenRead(nombre)
        Dim sitio As New PointType(5, 5)
        Assert.True(m.ContainsSite(sitio))
        Assert.False(m.ContainsSite(New PointType(20, 5)))

        ' Results are indexed from 0: period 0.55 lies halfway between 0.1 and 1, giving (2 + 5) /
        ' 2 = 3.5, and period 2, past 1, gives B's 5.
        Dim ft As FTSitioSismo = m.GetSiteEffects(sitio, New Double() {0, 0.1, 0.55, 2})
        Assert.Equal(2.0, ft.Ts, 9)
        Assert.Equal(2.0, ft.getFTInterLevel(100, 1), 9)
        Assert.Equal(3.5, ft.getFTInterLevel(100, 2), 9)
        Assert.Equal(5.0, ft.getFTInterLevel(100, 3), 9)
        ' Level 200 lies halfway between 100 (A, 2) and 300 (B, 5), giving 3.5 at period 0.1.
        Assert.Equal(3.5, ft.getFTInterLevel(200, 1), 9)
        Assert.Equal(5.0, m.GetSigmas(sitio, New Double() {0, 0.1}).getFTInterLevel(100, 1), 9)
        ' Interpolating directly from the open grids gives the same level-200 value as the
        ' FTSitioSismo.
        Assert.Equal(3.5, m.getFTInterLevel(sitio, TipoInterpolacion.Bilineal, 200, 1), 9)
        ' Close releases the file before it is deleted.
        m.Close()
        File.Delete(nombre & ".ft")
    End Sub
End Class
