' Implements a ground-motion attenuation model for shallow crustal earthquakes in active regions.
' Given a spectral period, a site and a hypocenter, it returns a lognormal random variable for
' horizontal spectral acceleration. The shared constructor fills the coefficient tables once. They
' are indexed 1 to NumT, in step with the period table that each instance constructor writes into
' the base class. getAcceleration copies the three user parameters (hanging wall, soil type, fault
' style) into instance fields, evaluates SacaAcel at two period indices and interpolates between
' the results. The median is then divided by the base unit coefficient and the variable is
' truncated at the base sigma setting.
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.NewAttenuation.Parameters
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones
Imports Crisis.Geometry
Imports Crisis2008.NewAttenuation.AttenuationClasses


Namespace AttenuationClasses
    ''' <summary>
    ''' Serializable, so instances and the parameter values held by the base class can go through
    ''' .NET serialization; the Shared coefficient tables are not serialized and are rebuilt by the
    ''' shared constructor instead.
    ''' </summary>
    <Serializable()> _
    Public Class AbrahamsonAndSilva97
        Inherits BaseAttenuation
        Implements IAttenuationModel
        ''' <summary>
        ''' Parameter display names sit at indices 1 to 3, and index 0 is never set. The same
        ''' strings are the keys used when the constructor registers parameters and when
        ''' getAcceleration reads them back, so editing one entry renames that parameter
        ''' consistently in both places.
        ''' </summary>
        Private Shared mvarNombresParametros(3) As String
        ''' <summary>
        ''' Per-period regression tables, each dimensioned 0 to NumT and filled only at 1 to NumT;
        ''' entry i applies to the period at mvarPeriodo(i). Coef_1 is the base term at magnitude
        ''' Coef_C1, Coef_2 and Coef_4 are the magnitude slopes below and above it, Coef_3 plus
        ''' Coef_13 times (M - Coef_C1) is the slope on ln(R1), and Coef_12 multiplies (8.5 -
        ''' M)^Coef_N.
        ''' </summary>
        Private Shared Coef_1() As Double
        Private Shared Coef_2() As Double
        Private Shared Coef_3() As Double
        Private Shared Coef_4() As Double
        Private Shared Coef_5() As Double
        Private Shared Coef_6() As Double
        Private Shared Coef_7() As Double
        Private Shared Coef_8() As Double
        Private Shared Coef_9() As Double
        Private Shared Coef_10() As Double
        Private Shared Coef_11() As Double
        Private Shared Coef_12() As Double
        Private Shared Coef_13() As Double
        ''' <summary>
        ''' Coef_B5 and Coef_B6 set the magnitude-dependent dispersion in SacaAcel: B5 at M &lt;= 5,
        ''' falling by B6 per magnitude unit until M = 7.
        ''' </summary>
        Private Shared Coef_B5() As Double
        Private Shared Coef_B6() As Double
        ''' <summary>
        ''' Coef_C1 is the magnitude where the magnitude slope switches and where the reverse-fault
        ''' ramp ends. Coef_C4 is added in quadrature to the distance, and Coef_C5 is added to the
        ''' rock value inside the soil term's logarithm.
        ''' </summary>
        Private Shared Coef_C1() As Double
        Private Shared Coef_C4() As Double
        Private Shared Coef_C5() As Double
        ''' <summary>
        ''' Exponent on (8.5 - M), declared Single unlike the other tables; the loop at the end of
        ''' the shared constructor sets it to 2.0 for every period.
        ''' </summary>
        Private Shared Coef_N() As Single
        ''' <summary>
        ''' Number of tabulated periods; because VB arrays are sized by upper bound, tables
        ''' dimensioned with NumT have indices 0 to NumT, of which 1 to NumT are used.
        ''' </summary>
        Private Const NumT As Integer = 28
        ''' <summary>
        ''' These three fields are overwritten from the user parameters at the start of each
        ''' getAcceleration call and then read by SacaAcel. SacaAcel is only correct after that
        ''' copy, and two concurrent calls on one instance would write the same fields.
        ''' </summary>
        Private SoilType As Integer 'soil type
        Private SiteHangingWall As Boolean  'hanging wall effect
        Private Fault As Integer 'style of faulting
        ''' <summary>
        ''' Runs once before the class is first used. Every table written here must keep one entry
        ''' per period index, because SacaAcel reads all of them with the same index.
        ''' </summary>
        Shared Sub New()
            ' The ReDims must precede the assignments; without them the Shared arrays are Nothing
            ' and the first indexed write throws.
            ReDim Coef_1(NumT), Coef_2(NumT), Coef_3(NumT), Coef_4(NumT), Coef_5(NumT), Coef_6(NumT), Coef_9(NumT)
            ReDim Coef_10(NumT), Coef_11(NumT), Coef_12(NumT), Coef_13(NumT)
            ReDim Coef_C1(NumT), Coef_C4(NumT), Coef_C5(NumT), Coef_B5(NumT), Coef_B6(NumT), Coef_N(NumT)
            mvarNombresParametros(1) = "Site is in the hanging wall"
            mvarNombresParametros(2) = "Soil Type" ' Tipo de suelo
            mvarNombresParametros(3) = "Style of fault"
            Dim i As Integer
            Coef_1(1) = 1.64
            Coef_1(2) = 1.64
            Coef_1(3) = 1.69
            Coef_1(4) = 1.78
            Coef_1(5) = 1.87
            Coef_1(6) = 1.94
            Coef_1(7) = 2.037
            Coef_1(8) = 2.1
            Coef_1(9) = 2.16
            Coef_1(10) = 2.272
            Coef_1(11) = 2.407
            Coef_1(12) = 2.43
            Coef_1(13) = 2.406
            Coef_1(14) = 2.293
            Coef_1(15) = 2.114
            Coef_1(16) = 1.955
            Coef_1(17) = 1.86
            Coef_1(18) = 1.717
            Coef_1(19) = 1.615
            Coef_1(20) = 1.428
            Coef_1(21) = 1.16
            Coef_1(22) = 1.02
            Coef_1(23) = 0.828
            Coef_1(24) = 0.26
            Coef_1(25) = -0.15
            Coef_1(26) = -0.69
            Coef_1(27) = -1.13
            Coef_1(NumT) = -1.46
            ' Coef_2 has one value for all periods, so a loop fills it.
            For i = 1 To NumT
                Coef_2(i) = 0.512
            Next
            'para distancias menores
            'con 4 o más linealisa
            Coef_3(1) = -1.145
            Coef_3(2) = -1.145
            Coef_3(3) = -1.145
            Coef_3(4) = -1.145
            Coef_3(5) = -1.145
            Coef_3(6) = -1.145
            Coef_3(7) = -1.145
            Coef_3(8) = -1.145
            Coef_3(9) = -1.145
            Coef_3(10) = -1.145
            Coef_3(11) = -1.145
            Coef_3(12) = -1.135
            Coef_3(13) = -1.115
            Coef_3(14) = -1.079
            Coef_3(15) = -1.035
            Coef_3(16) = -1.0052
            Coef_3(17) = -0.988
            Coef_3(18) = -0.9652
            Coef_3(19) = -0.9515
            Coef_3(20) = -0.9218
            Coef_3(21) = -0.8852
            Coef_3(22) = -0.8684
            Coef_3(23) = -0.8383
            Coef_3(24) = -0.7721
            Coef_3(25) = -0.725
            Coef_3(26) = -0.725
            Coef_3(27) = -0.725
            Coef_3(NumT) = -0.725
            ' Coef_4, the magnitude slope used above Coef_C1, has the same value at every period.
            Coef_4(1) = -0.144
            Coef_4(2) = -0.144
            Coef_4(3) = -0.144
            Coef_4(4) = -0.144
            Coef_4(5) = -0.144
            Coef_4(6) = -0.144
            Coef_4(7) = -0.144
            Coef_4(8) = -0.144
            Coef_4(9) = -0.144
            Coef_4(10) = -0.144
            Coef_4(11) = -0.144
            Coef_4(12) = -0.144
            Coef_4(13) = -0.144
            Coef_4(14) = -0.144
            Coef_4(15) = -0.144
            Coef_4(16) = -0.144
            Coef_4(17) = -0.144
            Coef_4(18) = -0.144
            Coef_4(19) = -0.144
            Coef_4(20) = -0.144
            Coef_4(21) = -0.144
            Coef_4(22) = -0.144
            Coef_4(23) = -0.144
            Coef_4(24) = -0.144
            Coef_4(25) = -0.144
            Coef_4(26) = -0.144
            Coef_4(27) = -0.144
            Coef_4(NumT) = -0.144
            'intercepto
            Coef_5(1) = 0.61
            Coef_5(2) = 0.61
            Coef_5(3) = 0.61
            Coef_5(4) = 0.61
            Coef_5(5) = 0.61
            Coef_5(6) = 0.61
            Coef_5(7) = 0.61
            Coef_5(8) = 0.61
            Coef_5(9) = 0.61
            Coef_5(10) = 0.61
            Coef_5(11) = 0.61
            Coef_5(12) = 0.61
            Coef_5(13) = 0.61
            Coef_5(14) = 0.61
            Coef_5(15) = 0.61
            Coef_5(16) = 0.61
            Coef_5(17) = 0.61
            Coef_5(18) = 0.592
            Coef_5(19) = 0.581
            Coef_5(20) = 0.557
            Coef_5(21) = 0.528
            Coef_5(22) = 0.512
            Coef_5(23) = 0.49
            Coef_5(24) = 0.438
            Coef_5(25) = 0.4
            Coef_5(26) = 0.4
            Coef_5(27) = 0.4
            Coef_5(NumT) = 0.4
            'pendiente
            Coef_6(1) = 0.26
            Coef_6(2) = 0.26
            Coef_6(3) = 0.26
            Coef_6(4) = 0.26
            Coef_6(5) = 0.26
            Coef_6(6) = 0.26
            Coef_6(7) = 0.26
            Coef_6(8) = 0.26
            Coef_6(9) = 0.26
            Coef_6(10) = 0.26
            Coef_6(11) = 0.26
            Coef_6(12) = 0.26
            Coef_6(13) = 0.26
            Coef_6(14) = 0.232
            Coef_6(15) = 0.198
            Coef_6(16) = 0.17
            Coef_6(17) = 0.154
            Coef_6(18) = 0.132
            Coef_6(19) = 0.119
            Coef_6(20) = 0.091
            Coef_6(21) = 0.057
            Coef_6(22) = 0.038
            Coef_6(23) = 0.013
            Coef_6(24) = -0.049
            Coef_6(25) = -0.094
            Coef_6(26) = -0.156
            Coef_6(27) = -0.2
            Coef_6(NumT) = -0.2
            ' Coef_9 scales the distance taper of the hanging-wall term in SacaAcel; its value 0.0
            ' at the longest period removes that term there.
            Coef_9(1) = 0.37
            Coef_9(2) = 0.37
            Coef_9(3) = 0.37
            Coef_9(4) = 0.37
            Coef_9(5) = 0.37
            Coef_9(6) = 0.37
            Coef_9(7) = 0.37
            Coef_9(8) = 0.37
            Coef_9(9) = 0.37
            Coef_9(10) = 0.37
            Coef_9(11) = 0.37
            Coef_9(12) = 0.37
            Coef_9(13) = 0.37
            Coef_9(14) = 0.37
            Coef_9(15) = 0.37
            Coef_9(16) = 0.37
            Coef_9(17) = 0.37
            Coef_9(18) = 0.37
            Coef_9(19) = 0.37
            Coef_9(20) = 0.37
            Coef_9(21) = 0.331
            Coef_9(22) = 0.309
            Coef_9(23) = 0.281
            Coef_9(24) = 0.21
            Coef_9(25) = 0.16
            Coef_9(26) = 0.089
            Coef_9(27) = 0.039
            Coef_9(NumT) = 0.0
            'para saturación de suelos
            Coef_10(1) = -0.417
            Coef_10(2) = -0.417
            Coef_10(3) = -0.47
            Coef_10(4) = -0.555
            Coef_10(5) = -0.62
            Coef_10(6) = -0.665
            Coef_10(7) = -0.628
            Coef_10(8) = -0.609
            Coef_10(9) = -0.598
            Coef_10(10) = -0.591
            Coef_10(11) = -0.577
            Coef_10(12) = -0.522
            Coef_10(13) = -0.445
            Coef_10(14) = -0.35
            Coef_10(15) = -0.219
            Coef_10(16) = -0.123
            Coef_10(17) = -0.065
            Coef_10(18) = 0.02
            Coef_10(19) = 0.085
            Coef_10(20) = 0.194
            Coef_10(21) = 0.32
            Coef_10(22) = 0.37
            Coef_10(23) = 0.423
            Coef_10(24) = 0.6
            Coef_10(25) = 0.61
            Coef_10(26) = 0.63
            Coef_10(27) = 0.64
            Coef_10(NumT) = 0.664
            ' Coef_11 multiplies the logarithm of the shifted rock value in the soil correction.
            ' Its sign decides whether a stronger rock motion raises or lowers that correction.
            Coef_11(1) = -0.23
            Coef_11(2) = -0.23
            Coef_11(3) = -0.23
            Coef_11(4) = -0.251
            Coef_11(5) = -0.267
            Coef_11(6) = -0.28
            Coef_11(7) = -0.28
            Coef_11(8) = -0.28
            Coef_11(9) = -0.28
            Coef_11(10) = -0.28
            Coef_11(11) = -0.28
            Coef_11(12) = -0.265
            Coef_11(13) = -0.245
            Coef_11(14) = -0.223
            Coef_11(15) = -0.195
            Coef_11(16) = -0.173
            Coef_11(17) = -0.16
            Coef_11(18) = -0.136
            Coef_11(19) = -0.121
            Coef_11(20) = -0.089
            Coef_11(21) = -0.05
            Coef_11(22) = -0.028
            Coef_11(23) = 0
            Coef_11(24) = 0.04
            Coef_11(25) = 0.04
            Coef_11(26) = 0.04
            Coef_11(27) = 0.04
            Coef_11(NumT) = 0.04
            ' Coef_12 multiplies (8.5 - M)^2; it is zero at the first two periods, so that term
            ' vanishes there.
            Coef_12(1) = 0.0
            Coef_12(2) = 0.0
            Coef_12(3) = 0.0143
            Coef_12(4) = 0.0245
            Coef_12(5) = 0.028
            Coef_12(6) = 0.03
            Coef_12(7) = 0.03
            Coef_12(8) = 0.03
            Coef_12(9) = 0.028
            Coef_12(10) = 0.018
            Coef_12(11) = 0.005
            Coef_12(12) = -0.004
            Coef_12(13) = -0.0138
            Coef_12(14) = -0.0238
            Coef_12(15) = -0.036
            Coef_12(16) = -0.046
            Coef_12(17) = -0.0518
            Coef_12(18) = -0.0594
            Coef_12(19) = -0.0635
            Coef_12(20) = -0.074
            Coef_12(21) = -0.0862
            Coef_12(22) = -0.0927
            Coef_12(23) = -0.102
            Coef_12(24) = -0.12
            Coef_12(25) = -0.14
            Coef_12(26) = -0.1726
            Coef_12(27) = -0.1956
            Coef_12(NumT) = -0.215
            ' Coef_13 has the same value at every period; it makes the distance slope depend on
            ' magnitude.
            Coef_13(1) = 0.17
            Coef_13(2) = 0.17
            Coef_13(3) = 0.17
            Coef_13(4) = 0.17
            Coef_13(5) = 0.17
            Coef_13(6) = 0.17
            Coef_13(7) = 0.17
            Coef_13(8) = 0.17
            Coef_13(9) = 0.17
            Coef_13(10) = 0.17
            Coef_13(11) = 0.17
            Coef_13(12) = 0.17
            Coef_13(13) = 0.17
            Coef_13(14) = 0.17
            Coef_13(15) = 0.17
            Coef_13(16) = 0.17
            Coef_13(17) = 0.17
            Coef_13(18) = 0.17
            Coef_13(19) = 0.17
            Coef_13(20) = 0.17
            Coef_13(21) = 0.17
            Coef_13(22) = 0.17
            Coef_13(23) = 0.17
            Coef_13(24) = 0.17
            Coef_13(25) = 0.17
            Coef_13(26) = 0.17
            Coef_13(27) = 0.17
            Coef_13(NumT) = 0.17
            'constantes varias, de truncamientos y dispersión
            Coef_C1(1) = 6.4
            Coef_C1(2) = 6.4
            Coef_C1(3) = 6.4
            Coef_C1(4) = 6.4
            Coef_C1(5) = 6.4
            Coef_C1(6) = 6.4
            Coef_C1(7) = 6.4
            Coef_C1(8) = 6.4
            Coef_C1(9) = 6.4
            Coef_C1(10) = 6.4
            Coef_C1(11) = 6.4
            Coef_C1(12) = 6.4
            Coef_C1(13) = 6.4
            Coef_C1(14) = 6.4
            Coef_C1(15) = 6.4
            Coef_C1(16) = 6.4
            Coef_C1(17) = 6.4
            Coef_C1(18) = 6.4
            Coef_C1(19) = 6.4
            Coef_C1(20) = 6.4
            Coef_C1(21) = 6.4
            Coef_C1(22) = 6.4
            Coef_C1(23) = 6.4
            Coef_C1(24) = 6.4
            Coef_C1(25) = 6.4
            Coef_C1(26) = 6.4
            Coef_C1(27) = 6.4
            Coef_C1(NumT) = 6.4
            ' Coef_C4 falls from 5.6 to 3.5 as the period grows. It keeps ln(R1) finite at zero
            ' distance: at index 1, R = 0 gives R1 = 5.6 and ln(R1) ≈ 1.72.
            Coef_C4(1) = 5.6
            Coef_C4(2) = 5.6
            Coef_C4(3) = 5.6
            Coef_C4(4) = 5.6
            Coef_C4(5) = 5.6
            Coef_C4(6) = 5.6
            Coef_C4(7) = 5.58
            Coef_C4(8) = 5.54
            Coef_C4(9) = 5.5
            Coef_C4(10) = 5.39
            Coef_C4(11) = 5.27
            Coef_C4(12) = 5.19
            Coef_C4(13) = 5.1
            Coef_C4(14) = 4.97
            Coef_C4(15) = 4.8
            Coef_C4(16) = 4.62
            Coef_C4(17) = 4.52
            Coef_C4(18) = 4.38
            Coef_C4(19) = 4.3
            Coef_C4(20) = 4.12
            Coef_C4(21) = 3.9
            Coef_C4(22) = 3.81
            Coef_C4(23) = 3.7
            Coef_C4(24) = 3.55
            Coef_C4(25) = 3.5
            Coef_C4(26) = 3.5
            Coef_C4(27) = 3.5
            Coef_C4(NumT) = 3.5
            'diferente a la original, de la tesis corregida
            Coef_C5(1) = 0.03
            Coef_C5(2) = 0.03
            Coef_C5(3) = 0.03
            Coef_C5(4) = 0.03
            Coef_C5(5) = 0.03
            Coef_C5(6) = 0.03
            Coef_C5(7) = 0.03
            Coef_C5(8) = 0.03
            Coef_C5(9) = 0.03
            Coef_C5(10) = 0.03
            Coef_C5(11) = 0.03
            Coef_C5(12) = 0.03
            Coef_C5(13) = 0.03
            Coef_C5(14) = 0.03
            Coef_C5(15) = 0.03
            Coef_C5(16) = 0.03
            Coef_C5(17) = 0.03
            Coef_C5(18) = 0.03
            Coef_C5(19) = 0.03
            Coef_C5(20) = 0.03
            Coef_C5(21) = 0.03
            Coef_C5(22) = 0.03
            Coef_C5(23) = 0.03
            Coef_C5(24) = 0.03
            Coef_C5(25) = 0.03
            Coef_C5(26) = 0.03
            Coef_C5(27) = 0.03
            Coef_C5(NumT) = 0.03
            ' Coef_B5 is the dispersion at small magnitudes and rises with period from 0.7 to
            ' 0.89.
            Coef_B5(1) = 0.7
            Coef_B5(2) = 0.7
            Coef_B5(3) = 0.7
            Coef_B5(4) = 0.71
            Coef_B5(5) = 0.71
            Coef_B5(6) = 0.72
            Coef_B5(7) = 0.73
            Coef_B5(8) = 0.74
            Coef_B5(9) = 0.74
            Coef_B5(10) = 0.74
            Coef_B5(11) = 0.75
            Coef_B5(12) = 0.75
            Coef_B5(13) = 0.77
            Coef_B5(14) = 0.77
            Coef_B5(15) = 0.78
            Coef_B5(16) = 0.79
            Coef_B5(17) = 0.79
            Coef_B5(18) = 0.8
            Coef_B5(19) = 0.8
            Coef_B5(20) = 0.81
            Coef_B5(21) = 0.81
            Coef_B5(22) = 0.82
            Coef_B5(23) = 0.83
            Coef_B5(24) = 0.84
            Coef_B5(25) = 0.85
            Coef_B5(26) = 0.87
            Coef_B5(27) = 0.88
            Coef_B5(NumT) = 0.89
            Coef_B6(1) = 0.135
            Coef_B6(2) = 0.135
            Coef_B6(3) = 0.135
            Coef_B6(4) = 0.135
            Coef_B6(5) = 0.135
            Coef_B6(6) = 0.135
            Coef_B6(7) = 0.135
            Coef_B6(8) = 0.135
            Coef_B6(9) = 0.135
            Coef_B6(10) = 0.135
            Coef_B6(11) = 0.135
            Coef_B6(12) = 0.135
            Coef_B6(13) = 0.135
            Coef_B6(14) = 0.135
            Coef_B6(15) = 0.135
            Coef_B6(16) = 0.135
            Coef_B6(17) = 0.135
            Coef_B6(18) = 0.132
            Coef_B6(19) = 0.13
            Coef_B6(20) = 0.127
            Coef_B6(21) = 0.123
            Coef_B6(22) = 0.121
            Coef_B6(23) = 0.118
            Coef_B6(24) = 0.11
            Coef_B6(25) = 0.105
            Coef_B6(26) = 0.097
            Coef_B6(27) = 0.092
            Coef_B6(NumT) = 0.087
            ' Coef_N is 2.0 for every period, so (8.5 - M)^Coef_N is a square and stays
            ' non-negative even for M above 8.5.
            For i = 1 To NumT
                Coef_N(i) = 2.0
            Next
        End Sub

        ''' <summary>
        ''' Registers the three user parameters in the base collection under their display names and
        ''' fills the base period table. getAcceleration reads those parameters by the same names,
        ''' so both steps must have run before it is called.
        ''' </summary>
        Public Sub New()
            MyBase.mvarUserName = "Empty name"
            Dim Params2 As ParEnumerated
            ' One Hashtable is cleared and refilled for each enumerated parameter. Its integer
            ' keys are the codes that SacaAcel's Select Case blocks test.
            Dim v As New Hashtable
            Dim FHangin As New ParBoolean(mvarNombresParametros(1), mvarNombresParametros(1), True)
            v.Clear()
            v.Add(0, "Rock or shallow soil")
            v.Add(1, "Deep soil")
            ' Soil code 0 takes the rock branch in SacaAcel; code 1, or any other nonzero value,
            ' takes the deep-soil branch.
            Dim oTipoSuelo As New ParEnumerated(mvarNombresParametros(2), v, 0)
            v.Clear()
            ' Fault codes map to FRV in SacaAcel: 0 gives 1.0, 1 gives 0.5 and 2 gives 0.0.
            v.Add(0, "Reverse")
            v.Add(1, "Reverse/Oblique")
            v.Add(2, "Other (including strike-slip)")
            Params2 = New ParEnumerated(mvarNombresParametros(3), v, 0)
            MyBase.mvarParameters.Add(FHangin.Name, FHangin)   'funcion heaviside para diferenciar contribuiciones
            MyBase.mvarParameters.Add(oTipoSuelo.Name, oTipoSuelo)
            MyBase.mvarParameters.Add(Params2.Name, Params2)

            ' Index i of mvarPeriodo pairs with index i of every coefficient table, and the
            ' periods ascend from 0.01 to 5. Changing a period or the count needs matching edits
            ' to NumT and to every table.
            ReDim MyBase.mvarPeriodo(NumT)

            MyBase.mvarPeriodo(1) = 0.01
            MyBase.mvarPeriodo(2) = 0.02
            MyBase.mvarPeriodo(3) = 0.03
            MyBase.mvarPeriodo(4) = 0.04
            MyBase.mvarPeriodo(5) = 0.05
            MyBase.mvarPeriodo(6) = 0.06
            MyBase.mvarPeriodo(7) = 0.075
            MyBase.mvarPeriodo(8) = 0.09
            MyBase.mvarPeriodo(9) = 0.1
            MyBase.mvarPeriodo(10) = 0.12
            MyBase.mvarPeriodo(11) = 0.15
            MyBase.mvarPeriodo(12) = 0.17
            MyBase.mvarPeriodo(13) = 0.2
            MyBase.mvarPeriodo(14) = 0.24
            MyBase.mvarPeriodo(15) = 0.3
            MyBase.mvarPeriodo(16) = 0.36
            MyBase.mvarPeriodo(17) = 0.4
            MyBase.mvarPeriodo(18) = 0.46
            MyBase.mvarPeriodo(19) = 0.5
            MyBase.mvarPeriodo(20) = 0.6
            MyBase.mvarPeriodo(21) = 0.75
            MyBase.mvarPeriodo(22) = 0.85
            MyBase.mvarPeriodo(23) = 1
            MyBase.mvarPeriodo(24) = 1.5
            MyBase.mvarPeriodo(25) = 2
            MyBase.mvarPeriodo(26) = 3
            MyBase.mvarPeriodo(27) = 4
            MyBase.mvarPeriodo(NumT) = 5

        End Sub


        Public ReadOnly Property TectonicRegion() As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements AttenuationInterfaces.IAttenuationModel.TectonicRegion
            Get
                TectonicRegion = Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime.Active_Shallow_Crustal
            End Get
        End Property
        Public ReadOnly Property ShortName() As String Implements AttenuationInterfaces.IAttenuationModel.ShortName
            Get
                ShortName = "Abrahamson and Silva (1997)"
            End Get
        End Property
        ''' <summary>
        ''' Produces the distribution at an arbitrary period by evaluating SacaAcel at two tabulated
        ''' period indices and blending the two results.
        ''' </summary>
        Public Function getAcceleration(ByVal Period As Double, ByVal Site As PointType, ByVal SiteInDegrees As PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria Implements AttenuationInterfaces.IAttenuationModel.getAcceleration
            Dim M1 As Integer, M2 As Integer
            Dim Aux1 As VariableAleatoria, Aux2 As VariableAleatoria, Aux As VariableAleatoria

            Dim Lny1 As Double, Lny2 As Double, Sigma As Double
            Dim Un As Double
            ' Unit coefficient and truncation level are read from the base class once, before the
            ' computation.
            Un = UnitsCoefficient
            Sigma = SigmaTruncation
            'define variables aleatorias    
            Aux1 = New VariableAleatoria(TipoDistribucion.LogNormal)
            Aux2 = New VariableAleatoria(TipoDistribucion.LogNormal)
            Aux = New VariableAleatoria(TipoDistribucion.LogNormal)
            ' Copies the current parameter values into the instance fields that SacaAcel reads;
            ' this must stay ahead of the two SacaAcel calls.
            SiteHangingWall = Parameter(mvarNombresParametros(1)).Value
            Fault = Parameter(mvarNombresParametros(3)).Value
            SoilType = Parameter(mvarNombresParametros(2)).Value
            ' Returns by reference two period indices, M1 and M2, and the values Lny1 and Lny2.
            ' InterExtraPolate pairs those values with the two SacaAcel results to produce the
            ' value at Period.
            Call SacaPeriodosInterpolacion(Period, Lny1, Lny2, M1, M2)
            Aux1 = SacaAcel(M1, Site, hypocenter)
            Aux2 = SacaAcel(M2, Site, hypocenter)
            Aux = InterExtraPolate(Period, Aux1, Lny1, Aux2, Lny2)
            ' SacaAcel yields medians on the OriginalUnits scale, so dividing by UnitsCoefficient
            ' converts them to the caller's units. Only the median is scaled, because a lognormal
            ' dispersion does not change with a constant factor.
            Aux.Central = (Aux.Central) / Un
            ' The type is set again after interpolation, so Trunca always receives a lognormal
            ' variable.
            Aux.Tipo = TipoDistribucion.LogNormal
            ' Trunca cuts the distribution at the SigmaTruncation value read at the start.
            getAcceleration = Trunca(Aux, Sigma)
        End Function
        ''' <summary>
        ''' JyB matches the distance kind that SacaAcel requests from the hypocenter, so callers
        ''' that use DistanceType see the same measure.
        ''' </summary>
        Public ReadOnly Property DistanceType() As Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia Implements AttenuationInterfaces.IAttenuationModel.DistanceType
            Get
                DistanceType = Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia.JyB
            End Get
        End Property
        Public ReadOnly Property OriginalUnits() As String Implements AttenuationInterfaces.IAttenuationModel.OriginalUnits
            Get
                OriginalUnits = "cm/s/s"
            End Get
        End Property
        ''' <summary>
        ''' Valid ranges advertised to callers. SacaAcel does not clip M or R to them, so inputs
        ''' outside these ranges still get a value from the same formulas.
        ''' </summary>
        Public ReadOnly Property MinimumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
            Get
                MinimumValidDistance = 0.1
            End Get
        End Property

        Public ReadOnly Property MaximumValidDistance() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
            Get
                MaximumValidDistance = 200.0
            End Get
        End Property

        Public ReadOnly Property MaximumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
            Get
                MaximumValidMagnitude = 7.5
            End Get
        End Property
        Public ReadOnly Property MinimumValidMagnitude() As Double Implements AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
            Get
                MinimumValidMagnitude = 4.0
            End Get
        End Property

        Public ReadOnly Property BriefDescription() As String Implements AttenuationInterfaces.IAttenuationModel.BriefDescription
            Get
                BriefDescription = "Horizontal spectral accelerations for shallow crustal earthquakes in tectonically active regions, world-wide"
            End Get
        End Property
        Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements AttenuationInterfaces.IAttenuationModel.ResidualDistribution
            Get
                ResidualDistribution = TipoDistribucion.LogNormal
            End Get
        End Property
        Public ReadOnly Property PhysicalDimension() As Dimensione Implements AttenuationInterfaces.IAttenuationModel.PhysicalDimension
            Get
                ' A new Acceleration object is created on each read.
                PhysicalDimension = New Acceleration()
            End Get
        End Property


        ''' <summary>
        ''' Evaluates the model at one tabulated period index M1. It returns a lognormal variable
        ''' whose Central is the median and whose Dispersion depends on magnitude. The log median is
        ''' a magnitude-distance base term, plus a fault-style term weighted by FRV, plus a
        ''' hanging-wall term weighted by Fhw; soil sites then get a correction computed from that
        ''' rock value.
        ''' </summary>
        Private Function SacaAcel(ByVal M1 As Integer, ByVal Site As PointType, ByVal hypocenter As Hypocenter) As VariableAleatoria
            Dim Lnyd As Double, A As Double
            Dim ReverseFaulting As Double
            Dim Fhw As Double, Ftw As Double, DipEffect As Double, M As Double, R As Double, R1 As Double
            Dim MagnitudeEffect As Double
            Dim FRV As Double
            Dim ValorLog As Double
            SacaAcel = New VariableAleatoria(TipoDistribucion.LogNormal)
            M = hypocenter.Magnitud

            ' R is the JyB distance; it feeds both the R1 geometric term and the hanging-wall
            ' distance taper.
            R = hypocenter.GetDistance(Site, Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia.JyB)

            'actualiza coeficiente que identifica estilo de falla
            Select Case Fault
                Case 0
                    FRV = 1.0
                Case 1
                    FRV = 0.5
                Case 2
                    FRV = 0.0
            End Select

            Fhw = If(SiteHangingWall, 1.0, 0.0)

            ' Dispersion is continuous because the Else branch meets the end values at M = 5 and M
            ' = 7. At index 1, M = 6.0 gives 0.70 - 0.135 × 1.0 = 0.565.
            Select Case M
                Case Is <= 5
                    SacaAcel.Dispersion = Coef_B5(M1)
                Case Is >= 7
                    SacaAcel.Dispersion = Coef_B5(M1) - 2 * Coef_B6(M1)
                Case Else
                    SacaAcel.Dispersion = Coef_B5(M1) - Coef_B6(M1) * (M - 5.0)
            End Select

            ' At index 1 with R = 10: sqrt(100 + 31.36) ≈ 11.46.
            R1 = Math.Sqrt(R ^ 2 + Coef_C4(M1) ^ 2)

            ' The two branches differ only in the linear magnitude slope, Coef_2 up to Coef_C1 and
            ' Coef_4 above it. They agree at M = Coef_C1 because (M - Coef_C1) is zero there, so
            ' the median has no jump at the switch.
            If M <= Coef_C1(M1) Then
                ValorLog = Coef_1(M1) + Coef_2(M1) * (M - Coef_C1(M1)) + Coef_12(M1) * (8.5 - M) ^ Coef_N(M1) + (Coef_3(M1) + Coef_13(M1) * (M - Coef_C1(M1))) * Math.Log(R1)
            Else
                ValorLog = Coef_1(M1) + Coef_4(M1) * (M - Coef_C1(M1)) + Coef_12(M1) * (8.5 - M) ^ Coef_N(M1) + (Coef_3(M1) + Coef_13(M1) * (M - Coef_C1(M1))) * Math.Log(R1)
            End If

            ' The weight ramps from Coef_5 at M <= 5.8 to Coef_6 at M >= Coef_C1. The first two
            ' Cases are tested first, so the Else branch is reached only when 5.8 < M < Coef_C1
            ' and its divisor is positive. At index 1, M = 6.1 gives 0.61 + (0.26 - 0.61) / 0.6 ×
            ' 0.3 = 0.435.
            Select Case M
                Case Is <= 5.8
                    ReverseFaulting = Coef_5(M1)
                Case Is >= Coef_C1(M1)
                    ReverseFaulting = Coef_6(M1)
                Case Else
                    ReverseFaulting = Coef_5(M1) + (Coef_6(M1) - Coef_5(M1)) / (Coef_C1(M1) - 5.8) * (M - 5.8)
            End Select

            ' Magnitude taper for the hanging-wall term: 0 up to M 5.5, rising linearly to 1 at M
            ' 6.5; for example, M = 6.0 gives 0.5.
            Select Case M
                Case Is <= 5.5
                    Ftw = 0.0
                Case Is >= 6.5
                    Ftw = 1.0
                Case Else
                    Ftw = M - 5.5
            End Select

            ' Select Case takes the first matching range, so the boundary values 8 and 18 fall in
            ' the earlier Case. At index 1, R = 6 gives 0.37 × 2 / 4 = 0.185.
            Select Case R
                Case Is < 4.0
                    DipEffect = 0.0
                Case 4.0 To 8.0
                    DipEffect = Coef_9(M1) * (R - 4.0) / 4.0
                Case 8.0 To 18.0
                    DipEffect = Coef_9(M1)
                Case 18.0 To 24.0
                    DipEffect = Coef_9(M1) * (1.0 - (R - 18.0) / 7.0)
                Case Else
                    DipEffect = 0.0
            End Select

            ' The hanging-wall contribution is the product of the magnitude and distance tapers,
            ' and it enters Lnyd only when Fhw is 1.
            A = Ftw * DipEffect
            Lnyd = ValorLog + FRV * ReverseFaulting + Fhw * A

            ' Soil code 0 keeps the rock value. Every other code adds a correction computed from
            ' that rock value, so Lnyd must already include the fault and hanging-wall terms at
            ' this point.
            Select Case SoilType
                Case 0 'Rock or shallow soil
                    ' The exponentiated log median is multiplied by 981.0, giving a value on the
                    ' cm/s/s scale that OriginalUnits reports.
                    SacaAcel.Central = Math.Exp(Lnyd) * 981.0
                Case Else
                    ' The Coef_C5 shift keeps the logarithm finite as the rock value approaches
                    ' zero. At index 1, with exp(Lnyd) = 0.2, the correction is -0.417 - 0.23 ×
                    ' ln(0.23) ≈ -0.417 + 0.338 = -0.079.
                    MagnitudeEffect = Coef_10(M1) + Coef_11(M1) * Math.Log(Math.Exp(Lnyd) + Coef_C5(M1))
                    Lnyd = Lnyd + MagnitudeEffect
                    SacaAcel.Central = Math.Exp(Lnyd) * 981.0
            End Select

        End Function

    End Class
End Namespace
