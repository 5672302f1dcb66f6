Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.Parametros.Parameters
Imports Xunit

Public Class ParametrosTests
    <Fact>
    Public Sub PrimitiveRejectsValuesOutsideItsBounds()
        Dim p As New ParPrimitive("Sigma", TipoParametro.TDouble, 0.5, 0.0, 1.0, "Sigma")
        ' The bounds are inclusive: 1.0, the upper bound, passes, while values a hundredth beyond
        ' either bound fail.
        Assert.True(p.isValidValue(1.0, False))
        Assert.False(p.isValidValue(1.01, False))
        Assert.False(p.isValidValue(-0.01, False))
        ' Assigning an out-of-range value throws and leaves the earlier value, 0.5, in place.
        Assert.Throws(Of Exception)(Sub() p.Value = 2.0)
        Assert.Equal(0.5, CDbl(p.Value))
        ' Integer bounds are rounded: 2.6 allows 3 but not 4.
        Dim n As New ParPrimitive("N", TipoParametro.TInteger, Nothing, 0, 2.6)
        Assert.True(n.isValidValue(3, False))
        Assert.False(n.isValidValue(4, False))
    End Sub
End Class
