Imports Xunit

Public Class SAIGTests
    ' modManFiles is a Friend module, so its functions are called by name.
    Private Shared Function Llama(ByVal Nombre As String, ByVal ParamArray Args() As Object) As Object
        ' Module members are Shared, so Invoke gets Nothing as its target. GetMethod(name) finds
        ' only public methods, and ByRef arguments come back in the Args array.
        Return Reflection.Assembly.Load("SAIG").GetType("SAIG.modManFiles").GetMethod(Nombre).Invoke(Nothing, Args)
    End Function

    <Fact>
    Public Sub CARADIVALGivesDigitsThenUpperThenLowerCase()
        ' A 62-character digit alphabet: 0–9 for 0 to 9, A–Z for 10 to 35, a–z for 36 to 61.
        Assert.Equal("9"c, CChar(Llama("CARADIVAL", 9)))
        Assert.Equal("Z"c, CChar(Llama("CARADIVAL", 35)))
        Assert.Equal("a"c, CChar(Llama("CARADIVAL", 36)))
        Assert.Equal("z"c, CChar(Llama("CARADIVAL", 61)))
    End Sub

    <Fact>
    Public Sub OrdenAlfComparesCharactersAtTheSamePlace()
        Assert.True(CBool(Llama("OrdenAlf", "ac", "ab")))
        Assert.False(CBool(Llama("OrdenAlf", "ab", "ac")))
        ' A string that is a prefix of the other is not ordered after it.
        Assert.False(CBool(Llama("OrdenAlf", "ab", "abc")))
    End Sub

    <Fact>
    Public Sub BAS2DECReadsLowerCaseHexadecimal()
        Assert.Equal(255, CInt(Llama("BAS2DEC", "ff", 16)))
        Assert.Equal(255, CInt(Llama("BAS2DEC", "FF", 16)))
        ' Above base 36 the digits DEC2BAS writes past "Z" read back as written.
        Assert.Equal(42, CInt(Llama("BAS2DEC", Llama("DEC2BAS", 42, 64, -1), 64)))
    End Sub

    <Fact>
    Public Sub EvaluarReadsConstantsPiAndBadLogArgumentsUnderAnyCulture()
        Dim hilo = Threading.Thread.CurrentThread, cultura = hilo.CurrentCulture, culturaUI = hilo.CurrentUICulture
        Dim sinError = [Enum].ToObject(Reflection.Assembly.Load("SAIG").GetType("SAIG.modManFiles+TipErrorEvaluar"), 0)
        ' args is passed as the whole ParamArray, so args(2) holds the error code after each call
        ' and args(0) is reused for the next expression.
        Dim args() As Object = {"1.5*2", 0.0, sinError, "X"}
        Try
            ' Decimal comma, and the point as the group separator. Mono's Application.CurrentCulture
            ' reads the UI culture.
            hilo.CurrentCulture = New Globalization.CultureInfo("de-DE")
            hilo.CurrentUICulture = hilo.CurrentCulture
            Assert.Equal(3.0, CDbl(Llama("Evaluar", args)), 12)
            args(0) = "2*PI()"
            Assert.Equal(2 * Math.PI, CDbl(Llama("Evaluar", args)), 12)
            Assert.Equal(0S, CShort(args(2)))
            args(0) = "RND()-RND()"
            ' Exactly 0 is expected, so both RND() calls in one expression yield the same value.
            Assert.Equal(0.0, CDbl(Llama("Evaluar", args)))
            Assert.Equal(0S, CShort(args(2)))
        Finally
            ' Restored in Finally so that a failed assert does not leave the German culture on the
            ' thread for later tests.
            hilo.CurrentCulture = cultura
            hilo.CurrentUICulture = culturaUI
        End Try
        ' LN before a function name gives the error code instead of an exception.
        args(0) = "LN SIN 3"
        Llama("Evaluar", args)
        Assert.Equal(-4S, CShort(args(2)))
    End Sub

    <Fact>
    Public Sub FileDisponibleKeepsAnExistingFile()
        Dim nombre = IO.Path.GetTempFileName()
        IO.File.WriteAllText(nombre, "datos")
        Try
            ' GetTempFileName has already created the file, and the check on its text shows
            ' FileDisponible neither truncates nor replaces it.
            Assert.True(CBool(Llama("FileDisponible", nombre)))
            Assert.Equal("datos", IO.File.ReadAllText(nombre))
        Finally
            IO.File.Delete(nombre)
        End Try
    End Sub
End Class
