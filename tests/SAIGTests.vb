Imports Xunit

Public Class SAIGTests
    ' modManFiles is a Friend module, so its functions are called by name.
    Private Shared Function Llama(ByVal Nombre As String, ByVal ParamArray Args() As Object) As Object
        Return Reflection.Assembly.Load("SAIG").GetType("SAIG.modManFiles").GetMethod(Nombre).Invoke(Nothing, Args)
    End Function

    <Fact>
    Public Sub CARADIVALGivesDigitsThenUpperThenLowerCase()
        Assert.Equal("9"c, CChar(Llama("CARADIVAL", 9)))
        Assert.Equal("Z"c, CChar(Llama("CARADIVAL", 35)))
        Assert.Equal("a"c, CChar(Llama("CARADIVAL", 36)))
        Assert.Equal("z"c, CChar(Llama("CARADIVAL", 61)))
    End Sub

    <Fact>
    Public Sub OrdenAlfComparesCharactersAtTheSamePlace()
        Assert.True(CBool(Llama("OrdenAlf", "ac", "ab")))
        Assert.False(CBool(Llama("OrdenAlf", "ab", "ac")))
        Assert.False(CBool(Llama("OrdenAlf", "ab", "abc")))
    End Sub

    <Fact>
    Public Sub BAS2DECReadsLowerCaseHexadecimal()
        Assert.Equal(255, CInt(Llama("BAS2DEC", "ff", 16)))
        Assert.Equal(255, CInt(Llama("BAS2DEC", "FF", 16)))
        ' Above base 36 the digits DEC2BAS writes past "Z" read back as written.
        Assert.Equal(42, CInt(Llama("BAS2DEC", Llama("DEC2BAS", 42, 64, -1), 64)))
    End Sub
End Class
