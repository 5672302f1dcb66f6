Imports Crisis2008.Seismicity
Imports Xunit

Public Class SeismicityTests
    ''' <summary>
    ''' Arguments are taken in pairs, key then value, so the count must be even; a repeated key
    ''' makes Hashtable.Add throw.
    ''' </summary>
    Private Shared Function Pars(ByVal ParamArray kv() As Object) As Hashtable
        Dim h As New Hashtable
        For i As Integer = 0 To kv.Length - 1 Step 2
            h.Add(kv(i), kv(i + 1))
        Next
        Return h
    End Function

    <Fact>
    Public Sub ModifiedGRExceedanceRateFollowsTruncatedExponential()
        Dim gr As ISeismicity = New ModifiedGR()
        gr.SetParameters("", Pars("M0", 4.5, "L0", 2.5, "EB", 1.8, "CB", 0.0, "EMU", 7.5, "DMU", 0.0))
        ' Bins 4.5-5.5, 5.5-6.5, 6.5-7.5. Lambda(M) = L0 (e^-bM - e^-bMu) / (e^-bM0 - e^-bMu):
        ' Lambda(5.5) = 2.5 (e^-9.9 - e^-13.5) / (e^-8.1 - e^-13.5) = 0.403779,
        ' Lambda(6.5) = 2.5 (e^-11.7 - e^-13.5) / (e^-8.1 - e^-13.5) = 0.057277.
        Dim bins As List(Of MagProbs) = gr.GetMagnitudesAndProbabilities(3, Nothing)
        ' Asking for three bins between M0 4.5 and EMU 7.5 gives three bins one unit wide.
        Assert.Equal(3, bins.Count)
        ' Each bin reports its centre, so the middle bin, 5.5 to 6.5, reports 6.0.
        Assert.Equal(6.0, bins(1).Magnitude, 9)
        ' Each bin holds the drop in Lambda across it, so the two upper bins together give
        ' Lambda(5.5); the middle bin alone holds 0.403779 - 0.057277 = 0.346502.
        Assert.Equal(0.403779, bins(1).Probabilities.PoissonRate + bins(2).Probabilities.PoissonRate, 0.000001)
        ' Lambda(7.5) is zero at the upper limit, so the top bin's rate equals Lambda(6.5).
        Assert.Equal(0.057277, bins(2).Probabilities.PoissonRate, 0.000001)
        ' The sum over all bins telescopes to Lambda(4.5) - Lambda(7.5) = L0 = 2.5.
        Assert.Equal(2.5, bins.Sum(Function(b) b.Probabilities.PoissonRate), 9)
    End Sub

    <Fact>
    Public Sub CharacteristicRateIsTruncatedNormalTailOverMedianTime()
        Dim ce As New CharacteristicEarthquake()
        ' EMag = D + F ln T0 = 6.5 + 0.5 = 7, SMT 0.5, truncated to [6, 8], EMT 50.
        ce.SetParameters("", Pars("EMT", 50.0, "SMT", 0.5, "T0", Math.E, "D", 6.5, "F", 0.5, "M0", 6.0, "MU", 8.0))
        ' Symmetric around 7: half the mass above. At 7.5: (Phi(2) - Phi(1)) / (Phi(2) - Phi(-2)) / 50
        ' = (0.9772499 - 0.8413447) / 0.9544997 / 50 = 0.0028477.
        Assert.Equal(0.01, ce.Lambda(7.0), 0.0000001)
        ' Lambda is the share of the truncated normal above M divided by EMT: at 7.0 that is 0.5 /
        ' 50 = 0.01.
        Assert.Equal(0.0028477, ce.Lambda(7.5), 0.0000001)
        ' At the lower truncation 6.0 the whole mass lies above, giving 1 / 50 = 0.02.
        Assert.Equal(0.02, ce.Lambda(6.0), 0.0000001)
    End Sub

    <Fact>
    Public Sub ValidateReportsParametersOutOfTheirRange()
        Dim gr As ISeismicity = New ModifiedGR()
        ' A fresh ModifiedGR, with no parameters set, yields no messages.
        Assert.Empty(gr.Validate(Nothing))
        ' M0 8 above EMU 7 breaks the ordering that Validate checks.
        gr.SetParameters("", Pars("M0", 8.0, "EMU", 7.0))
        Assert.Contains("The threshold magnitude must be smaller than the expected value of the maximum magnitude", gr.Validate(Nothing).Cast(Of String))
        Dim ce As ISeismicity = New CharacteristicEarthquake()
        ' D + F ln T0 = 7 + 0.5 ln 10 = 8.15 lies above MU = 8.
        ce.SetParameters("", Pars("D", 7.0, "F", 0.5, "T0", 10.0))
        ' Equal on the whole array requires exactly one message, so every other default passes.
        Assert.Equal({"Expected magnitude of a CE can´t be grater than maximum magnitude"}, ce.Validate(Nothing).Cast(Of String).ToArray)
    End Sub

    <Fact>
    Public Sub GeneralizedNPGivesFileCountsUnderTheCommonNames()
        Dim f As String = IO.Path.GetTempFileName()
        Using bw As New IO.BinaryWriter(IO.File.Create(f))
            ' 3 sources, 2 bins, 1 time frame, Ns 1; magnitudes 5 and 6; time frame 50.
            For Each n As Integer In {3, 2, 1, 1}
                bw.Write(n)
            Next
            ' Doubles follow: one magnitude per bin, then one value per time frame.
            For Each d As Double In {5.0, 6.0, 50.0}
                bw.Write(d)
            Next
        End Using
        Dim np As ISeismicity = New GeneralizedNP()
        np.SetParameters("", Pars("FileName", f))
        Assert.Empty(np.Validate(Nothing))
        Assert.Equal(3, CInt(np.GetSeismicityParameter("NumSources")))
        Assert.Equal(2, CInt(np.GetSeismicityParameter("NumMagBins")))
        ' The Magnitudes array is indexed from 1 here: index 2 holds the second magnitude written,
        ' 6.0.
        Assert.Equal(6.0, CType(np.GetSeismicityParameter("Magnitudes"), Double())(2))
        IO.File.Delete(f)
    End Sub

    <Fact>
    Public Sub FactoryBuildsEveryClassOfTheShippedList()
        Dim expected() As String = {"CharacteristicEarthquake", "GeneralizedNP", "GeneralizedPoisson", "GriddedSeismicity", "ModifiedGR"}
        Dim names As New List(Of String)
        ' Each entry maps a short name to a class name, and both lookup routes must build the same
        ' type.
        For Each e As DictionaryEntry In SeismicityFactory.ClasesIncluidas
            Dim s As ISeismicity = SeismicityFactory.getSeismicity(CStr(e.Key))
            Assert.Equal(CStr(e.Key), s.ShortName)
            Assert.Equal(CStr(e.Value), s.MyClassName)
            Assert.Equal(s.GetType, SeismicityFactory.getSeismicityFromName(CStr(e.Value)).GetType)
            names.Add(s.GetType.Name)
        Next
        ' Sorting makes the check independent of the order in which the Hashtable enumerates its
        ' entries.
        names.Sort()
        Assert.Equal(expected, names.ToArray)
    End Sub

    <Fact>
    Public Sub ModifiedGRWithNoBetaSpreadsTheRateEvenly()
        Dim gr As ISeismicity = New ModifiedGR()
        gr.SetParameters("", Pars("M0", 4.5, "L0", 2.5, "EB", 1.8, "CB", 0.0, "EMU", 7.5, "DMU", 0.0))
        ' Only EB is passed here, so the test relies on L0, M0 and EMU keeping the values set on
        ' the line before.
        gr.SetParameters("", Pars("EB", 0.0))
        For Each b As MagProbs In gr.GetMagnitudesAndProbabilities(3, Nothing)
            ' With beta 0 the truncated exponential turns flat, so each of the 3 bins gets 2.5 / 3
            ' = 0.8333.
            Assert.Equal(2.5 / 3, b.Probabilities.PoissonRate, 9)
        Next
    End Sub
End Class
