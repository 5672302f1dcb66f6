Imports Crisis2008.Text
Imports Xunit

Public Class TextTests
    <Fact>
    Public Sub DescifraNumbersFieldsFromOne()
        Dim valores() As String = Nothing
        ' Descifra returns the field count and fills valores from index 1; Val skips the
        ' surrounding spaces.
        Dim n = Text.Descifra("1.5, 2 ,7", valores)
        Assert.Equal(3, n)
        Assert.Equal(1.5, Val(valores(1)))
        Assert.Equal(7.0, Val(valores(3)))
    End Sub
End Class
