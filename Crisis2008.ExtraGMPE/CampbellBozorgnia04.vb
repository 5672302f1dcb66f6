' Implements a ground-motion prediction model that returns a lognormal random variable for
' spectral acceleration, in g, at one of fifteen tabulated periods for a given site and
' hypocenter. The shared constructor fills the coefficient tables once, before the class is first
' used. Each table is indexed by period row 1 to 15 and by component column, 0 for horizontal and
' 1 for vertical. The instance constructor registers the user-selectable parameters and the
' matching period list. getAccelerationIndexedPeriod reads those parameters on every call and
' calls pgamod to rewrite row 1 of the shared tables for the chosen PGA type. It then builds the
' log median from magnitude, rupture and Joyner-Boore distances, site and fault terms, and takes
' the dispersion either from a PGA estimate made through pga or from magnitude.
Imports System.Math
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports WELTEZO.RandomFunctions
Imports Crisis.Geometry
Imports Crisis2008.Parametros
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.NewAttenuation
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces

''' <summary>
''' Campbell and Bozorgnia (2003) attenuation model
''' </summary>
<Serializable()> Public Class CampbellBozorgnia04
    Inherits BaseAttenuation
    Implements IAttenuationModel

    'Regression coefficients
    Private Shared c_1(,), c_2(,), c_3(,) As Double
    ''' <summary>
    ''' c_1 to c_17 each hold one regression coefficient laid out as (period row, component column),
    ''' and num and r2 share that layout. All are Shared, so every instance reads and writes the
    ''' same arrays; after the shared constructor, pgamod is where row 1 is rewritten.
    ''' </summary>
    Private Shared c_4(,), c_5(,), c_6(,) As Double
    Private Shared c_7(,), c_8(,), c_9(,) As Double
    Private Shared c_10(,), c_11(,), c_12(,) As Double
    Private Shared c_13(,), c_14(,), c_15(,) As Double
    Private Shared c_16(,), c_17(,), num(,) As Double
    Private Shared r2(,) As Double
    ''' <summary>
    ''' Holds the parameter names at indices 1 to 7. The constructor registers parameters under
    ''' these strings and getAccelerationIndexedPeriod looks values up by the same strings, so an
    ''' entry changed here changes both sides together.
    ''' </summary>
    Private Shared mvarNombresParametros(7) As String
    ''' <summary>
    ''' Number of tabulated period rows. It sizes both the coefficient tables and mvarPeriodo, so
    ''' adding a period means raising it and filling a new row in every table and in mvarPeriodo.
    ''' </summary>
    Private Shared num_parametro As Integer

    ''' <summary>
    ''' Set from the parameter values at the start of each getAccelerationIndexedPeriod call and
    ''' kept on the instance afterwards. paramSD is read back through Me in the same call to choose
    ''' the dispersion formula.
    ''' </summary>
    Protected paramGround, paramFault, paramPGA, paramSD, paramComponent As Integer

    ''' <summary>
    ''' Fills every coefficient table once for the whole class, so instances never load coefficients
    ''' themselves.
    ''' </summary>
    Shared Sub New()
        'Parametros de entrada
        mvarNombresParametros(1) = "Ground type"
        mvarNombresParametros(2) = "Fault type"
        mvarNombresParametros(3) = "PGA type"
        mvarNombresParametros(4) = "Standard deviation calculate"
        mvarNombresParametros(5) = "Component"
        mvarNombresParametros(6) = "Sigma truncation"
        mvarNombresParametros(7) = "Units coefficient"

        num_parametro = 15

        ' Each table is dimensioned (15, 2), giving rows 0 to 15 and columns 0 to 2. Only rows 1
        ' to 15 and columns 0 and 1 are assigned below, so row 0 and column 2 keep the Double
        ' default of zero. Row n lines up with mvarPeriodo(n) set in the instance constructor.
        ReDim c_1(num_parametro, 2)
        ReDim c_2(num_parametro, 2)
        ReDim c_3(num_parametro, 2)
        ReDim c_4(num_parametro, 2)
        ReDim c_5(num_parametro, 2)
        ReDim c_6(num_parametro, 2)
        ReDim c_7(num_parametro, 2)
        ReDim c_8(num_parametro, 2)
        ReDim c_9(num_parametro, 2)
        ReDim c_10(num_parametro, 2)
        ReDim c_11(num_parametro, 2)
        ReDim c_12(num_parametro, 2)
        ReDim c_13(num_parametro, 2)
        ReDim c_14(num_parametro, 2)
        ReDim c_15(num_parametro, 2)
        ReDim c_16(num_parametro, 2)
        ReDim c_17(num_parametro, 2)
        ReDim num(num_parametro, 2)
        ReDim r2(num_parametro, 2)

        'Coeficientes

        '----------Main Coefficients-----------
        'Horizontal component
        c_1(1, 0) = -4.033
        ' In the horizontal rows, c_1 is the constant, c_2 multiplies Mw, c_3 multiplies (8.5 -
        ' Mw) squared, and c_4 multiplies the log of the effective distance, as combined into mu
        ' in getAccelerationIndexedPeriod. c_2 is 0.812 in every row of this column.
        c_2(1, 0) = 0.812
        c_3(1, 0) = 0.036
        c_4(1, 0) = -1.061

        c_1(2, 0) = -3.74
        c_2(2, 0) = 0.812
        c_3(2, 0) = 0.036
        c_4(2, 0) = -1.121

        c_1(3, 0) = -3.076
        c_2(3, 0) = 0.812
        c_3(3, 0) = 0.05
        c_4(3, 0) = -1.252

        c_1(4, 0) = -2.661
        c_2(4, 0) = 0.812
        c_3(4, 0) = 0.06
        c_4(4, 0) = -1.308

        c_1(5, 0) = -2.27
        c_2(5, 0) = 0.812
        c_3(5, 0) = 0.041
        c_4(5, 0) = -1.324

        c_1(6, 0) = -2.771
        c_2(6, 0) = 0.812
        c_3(6, 0) = 0.03
        c_4(6, 0) = -1.153

        c_1(7, 0) = -2.999
        c_2(7, 0) = 0.812
        c_3(7, 0) = 0.007
        c_4(7, 0) = -1.08

        c_1(8, 0) = -3.511
        c_2(8, 0) = 0.812
        c_3(8, 0) = -0.015
        c_4(8, 0) = -0.964

        c_1(9, 0) = -3.556
        c_2(9, 0) = 0.812
        c_3(9, 0) = -0.035
        c_4(9, 0) = -0.964

        c_1(10, 0) = -3.709
        c_2(10, 0) = 0.812
        c_3(10, 0) = -0.071
        c_4(10, 0) = -0.964

        c_1(11, 0) = -3.867
        c_2(11, 0) = 0.812
        c_3(11, 0) = -0.101
        c_4(11, 0) = -0.964

        c_1(12, 0) = -4.093
        c_2(12, 0) = 0.812
        c_3(12, 0) = -0.15
        c_4(12, 0) = -0.964

        c_1(13, 0) = -4.311
        c_2(13, 0) = 0.812
        c_3(13, 0) = -0.18
        c_4(13, 0) = -0.964

        c_1(14, 0) = -4.817
        c_2(14, 0) = 0.812
        c_3(14, 0) = -0.193
        c_4(14, 0) = -0.964

        c_1(15, 0) = -5.211
        c_2(15, 0) = 0.812
        c_3(15, 0) = -0.202
        c_4(15, 0) = -0.964

        '----------Saturation Coefficients-----------
        'Horizontal component
        c_5(1, 0) = 0.041
        ' c_5, c_6 and c_7 form zeta, a base value plus site-flag adjustments. c_8 and c_9 scale
        ' magnitude inside the exponential saturation part of the effective distance.
        c_6(1, 0) = -0.005
        c_7(1, 0) = -0.018
        c_8(1, 0) = 0.766
        c_9(1, 0) = 0.034

        c_5(2, 0) = 0.058
        c_6(2, 0) = -0.004
        c_7(2, 0) = -0.028
        c_8(2, 0) = 0.724
        c_9(2, 0) = 0.032

        c_5(3, 0) = 0.121
        c_6(3, 0) = -0.005
        c_7(3, 0) = -0.051
        c_8(3, 0) = 0.648
        c_9(3, 0) = 0.04

        c_5(4, 0) = 0.166
        c_6(4, 0) = -0.009
        c_7(4, 0) = -0.068
        c_8(4, 0) = 0.621
        c_9(4, 0) = 0.046

        c_5(5, 0) = 0.212
        c_6(5, 0) = -0.033
        c_7(5, 0) = -0.081
        c_8(5, 0) = 0.613
        c_9(5, 0) = 0.031

        c_5(6, 0) = 0.098
        c_6(6, 0) = -0.014
        c_7(6, 0) = -0.038
        c_8(6, 0) = 0.704
        c_9(6, 0) = 0.026

        c_5(7, 0) = 0.059
        c_6(7, 0) = -0.007
        c_7(7, 0) = -0.022
        c_8(7, 0) = 0.752
        c_9(7, 0) = 0.007

        c_5(8, 0) = 0.024
        c_6(8, 0) = -0.002
        c_7(8, 0) = -0.005
        c_8(8, 0) = 0.842
        c_9(8, 0) = -0.016

        c_5(9, 0) = 0.023
        c_6(9, 0) = -0.002
        c_7(9, 0) = -0.004
        c_8(9, 0) = 0.842
        c_9(9, 0) = -0.036

        c_5(10, 0) = 0.021
        c_6(10, 0) = -0.002
        c_7(10, 0) = -0.002
        c_8(10, 0) = 0.842
        c_9(10, 0) = -0.074

        c_5(11, 0) = 0.019
        c_6(11, 0) = 0
        c_7(11, 0) = 0
        c_8(11, 0) = 0.842
        c_9(11, 0) = -0.105

        c_5(12, 0) = 0.019
        c_6(12, 0) = 0
        c_7(12, 0) = 0
        c_8(12, 0) = 0.842
        c_9(12, 0) = -0.155

        c_5(13, 0) = 0.019
        c_6(13, 0) = 0
        c_7(13, 0) = 0
        c_8(13, 0) = 0.842
        c_9(13, 0) = -0.187

        c_5(14, 0) = 0.019
        c_6(14, 0) = 0
        c_7(14, 0) = 0
        c_8(14, 0) = 0.842
        c_9(14, 0) = -0.2

        c_5(15, 0) = 0.019
        c_6(15, 0) = 0
        c_7(15, 0) = 0
        c_8(15, 0) = 0.842
        c_9(15, 0) = -0.209

        '----------Faulting & Hanging Coefficients-----------
        c_10(1, 0) = 0.343
        ' c_10 and c_11 weight the reverse and thrust flags in f4. c_12, c_13 and c_14 weight the
        ' site flags A1, A2 and A3 in f3.
        c_11(1, 0) = 0.351
        c_12(1, 0) = -0.123
        c_13(1, 0) = -0.138
        c_14(1, 0) = -0.289

        c_10(2, 0) = 0.302
        c_11(2, 0) = 0.362
        c_12(2, 0) = -0.14
        c_13(2, 0) = -0.158
        c_14(2, 0) = -0.205

        c_10(3, 0) = 0.243
        c_11(3, 0) = 0.333
        c_12(3, 0) = -0.15
        c_13(3, 0) = -0.196
        c_14(3, 0) = -0.208

        c_10(4, 0) = 0.224
        c_11(4, 0) = 0.313
        c_12(4, 0) = -0.146
        c_13(4, 0) = -0.253
        c_14(4, 0) = -0.258

        c_10(5, 0) = 0.318
        c_11(5, 0) = 0.344
        c_12(5, 0) = -0.176
        c_13(5, 0) = -0.267
        c_14(5, 0) = -0.284

        c_10(6, 0) = 0.296
        c_11(6, 0) = 0.342
        c_12(6, 0) = -0.148
        c_13(6, 0) = -0.183
        c_14(6, 0) = -0.359

        c_10(7, 0) = 0.359
        c_11(7, 0) = 0.385
        c_12(7, 0) = -0.162
        c_13(7, 0) = -0.157
        c_14(7, 0) = -0.585

        c_10(8, 0) = 0.379
        c_11(8, 0) = 0.438
        c_12(8, 0) = -0.078
        c_13(8, 0) = -0.129
        c_14(8, 0) = -0.557

        c_10(9, 0) = 0.406
        c_11(9, 0) = 0.479
        c_12(9, 0) = -0.122
        c_13(9, 0) = -0.13
        c_14(9, 0) = -0.701

        c_10(10, 0) = 0.347
        c_11(10, 0) = 0.419
        c_12(10, 0) = -0.108
        c_13(10, 0) = -0.124
        c_14(10, 0) = -0.796

        c_10(11, 0) = 0.329
        c_11(11, 0) = 0.338
        c_12(11, 0) = -0.073
        c_13(11, 0) = -0.072
        c_14(11, 0) = -0.858

        c_10(12, 0) = 0.217
        c_11(12, 0) = 0.188
        c_12(12, 0) = -0.079
        c_13(12, 0) = -0.056
        c_14(12, 0) = -0.954

        c_10(13, 0) = 0.06
        c_11(13, 0) = 0.064
        c_12(13, 0) = -0.124
        c_13(13, 0) = -0.116
        c_14(13, 0) = -0.916

        c_10(14, 0) = -0.079
        c_11(14, 0) = 0.021
        c_12(14, 0) = -0.154
        c_13(14, 0) = -0.117
        c_14(14, 0) = -0.873

        c_10(15, 0) = -0.061
        c_11(15, 0) = 0.057
        c_12(15, 0) = -0.054
        c_13(15, 0) = -0.261
        c_14(15, 0) = -0.889

        '----------Uncertainty & Standard error values-----------
        c_15(1, 0) = 0.37
        ' c_15 is the full hanging-wall scale that f5 reaches at 8 km rupture distance. c_16 feeds
        ' the magnitude-based dispersion and c_17 the PGA-based dispersion.
        c_16(1, 0) = 0.92
        c_17(1, 0) = 0.219
        num(1, 0) = 443
        r2(1, 0) = 0.949
        c_15(2, 0) = 0.37
        c_16(2, 0) = 0.94
        c_17(2, 0) = 0.239
        num(2, 0) = 435
        r2(2, 0) = 0.94
        c_15(3, 0) = 0.37
        c_16(3, 0) = 0.952
        c_17(3, 0) = 0.251
        num(3, 0) = 439
        r2(3, 0) = 0.923
        c_15(4, 0) = 0.37
        c_16(4, 0) = 0.958
        c_17(4, 0) = 0.257
        num(4, 0) = 439
        r2(4, 0) = 0.901
        c_15(5, 0) = 0.37
        c_16(5, 0) = 0.974
        c_17(5, 0) = 0.273
        num(5, 0) = 439
        r2(5, 0) = 0.862
        c_15(6, 0) = 0.37
        c_16(6, 0) = 0.981
        c_17(6, 0) = 0.28
        num(6, 0) = 439
        r2(6, 0) = 0.844
        c_15(7, 0) = 0.37
        c_16(7, 0) = 0.984
        c_17(7, 0) = 0.283
        num(7, 0) = 439
        r2(7, 0) = 0.859
        c_15(8, 0) = 0.37
        c_16(8, 0) = 0.987
        c_17(8, 0) = 0.286
        num(8, 0) = 439
        r2(8, 0) = 0.871
        c_15(9, 0) = 0.37
        c_16(9, 0) = 0.99
        c_17(9, 0) = 0.289
        num(9, 0) = 439
        r2(9, 0) = 0.89
        ' From row 10 on, c_15 shrinks to 0.039 by row 15, so the hanging-wall term weakens at the
        ' longer periods, while c_16 stays at 1.021 and c_17 at 0.32.
        c_15(10, 0) = 0.331
        c_16(10, 0) = 1.021
        c_17(10, 0) = 0.32
        num(10, 0) = 438
        r2(10, 0) = 0.917
        c_15(11, 0) = 0.281
        c_16(11, 0) = 1.021
        c_17(11, 0) = 0.32
        num(11, 0) = 438
        r2(11, 0) = 0.935
        c_15(12, 0) = 0.21
        c_16(12, 0) = 1.021
        c_17(12, 0) = 0.32
        num(12, 0) = 428
        r2(12, 0) = 0.96
        c_15(13, 0) = 0.16
        c_16(13, 0) = 1.021
        c_17(13, 0) = 0.32
        num(13, 0) = 405
        r2(13, 0) = 0.971
        c_15(14, 0) = 0.089
        c_16(14, 0) = 1.021
        c_17(14, 0) = 0.32
        num(14, 0) = 333
        r2(14, 0) = 0.976
        c_15(15, 0) = 0.039
        c_16(15, 0) = 1.021
        c_17(15, 0) = 0.32
        num(15, 0) = 275
        r2(15, 0) = 0.978

        '----------Vertical component-----------

        c_1(1, 1) = -3.108
        ' The vertical column 1 follows the same layout. Here c_3 is zero for rows 1 to 6, so the
        ' (8.5 - Mw) squared term in f1 only acts from row 7 on.
        c_2(1, 1) = 0.756
        c_3(1, 1) = 0
        c_4(1, 1) = -1.287

        c_1(2, 1) = -1.918
        c_2(2, 1) = 0.756
        c_3(2, 1) = 0
        c_4(2, 1) = -1.517

        c_1(3, 1) = -1.504
        c_2(3, 1) = 0.756
        c_3(3, 1) = 0
        c_4(3, 1) = -1.551

        c_1(4, 1) = -1.672
        c_2(4, 1) = 0.756
        c_3(4, 1) = 0
        c_4(4, 1) = -1.473

        c_1(5, 1) = -2.323
        c_2(5, 1) = 0.756
        c_3(5, 1) = 0
        c_4(5, 1) = -1.28

        c_1(6, 1) = -2.998
        c_2(6, 1) = 0.756
        c_3(6, 1) = 0
        c_4(6, 1) = -1.131

        c_1(7, 1) = -3.721
        c_2(7, 1) = 0.756
        c_3(7, 1) = 0.007
        c_4(7, 1) = -1.028

        c_1(8, 1) = -4.536
        c_2(8, 1) = 0.756
        c_3(8, 1) = -0.015
        c_4(8, 1) = -0.812

        c_1(9, 1) = -4.651
        c_2(9, 1) = 0.756
        c_3(9, 1) = -0.035
        c_4(9, 1) = -0.812

        c_1(10, 1) = -4.903
        c_2(10, 1) = 0.756
        c_3(10, 1) = -0.071
        c_4(10, 1) = -0.812

        c_1(11, 1) = -4.95
        c_2(11, 1) = 0.756
        c_3(11, 1) = -0.101
        c_4(11, 1) = -0.812

        c_1(12, 1) = -5.073
        c_2(12, 1) = 0.756
        c_3(12, 1) = -0.15
        c_4(12, 1) = -0.812

        c_1(13, 1) = -5.292
        c_2(13, 1) = 0.756
        c_3(13, 1) = -0.18
        c_4(13, 1) = -0.812

        c_1(14, 1) = -5.748
        c_2(14, 1) = 0.756
        c_3(14, 1) = -0.193
        c_4(14, 1) = -0.812

        c_1(15, 1) = -6.042
        c_2(15, 1) = 0.756
        c_3(15, 1) = -0.202
        c_4(15, 1) = -0.812


        ' Unlike the horizontal column, c_6 is positive in rows 1 to 7, so the A1 and A2 flags
        ' raise zeta instead of lowering it. In rows 8 to 15, c_6 and c_7 are zero and zeta is c_5
        ' alone.
        c_5(1, 1) = 0.142
        c_6(1, 1) = 0.046
        c_7(1, 1) = -0.04
        c_8(1, 1) = 0.587

        c_5(2, 1) = 0.309
        c_6(2, 1) = 0.069
        c_7(2, 1) = -0.023
        c_8(2, 1) = 0.498

        c_5(3, 1) = 0.343
        c_6(3, 1) = 0.083
        c_7(3, 1) = 0
        c_8(3, 1) = 0.487

        c_5(4, 1) = 0.282
        c_6(4, 1) = 0.062
        c_7(4, 1) = 0.001
        c_8(4, 1) = 0.513

        c_5(5, 1) = 0.171
        c_6(5, 1) = 0.045
        c_7(5, 1) = 0.008
        c_8(5, 1) = 0.591

        c_5(6, 1) = 0.089
        c_6(6, 1) = 0.028
        c_7(6, 1) = 0.004
        c_8(6, 1) = 0.668

        c_5(7, 1) = 0.05
        c_6(7, 1) = 0.01
        c_7(7, 1) = 0.004
        c_8(7, 1) = 0.736

        c_5(8, 1) = 0.012
        c_6(8, 1) = 0
        c_7(8, 1) = 0
        c_8(8, 1) = 0.931

        c_5(9, 1) = 0.012
        c_6(9, 1) = 0
        c_7(9, 1) = 0
        c_8(9, 1) = 0.931

        c_5(10, 1) = 0.012
        c_6(10, 1) = 0
        c_7(10, 1) = 0
        c_8(10, 1) = 0.931

        c_5(11, 1) = 0.012
        c_6(11, 1) = 0
        c_7(11, 1) = 0
        c_8(11, 1) = 0.931

        c_5(12, 1) = 0.012
        c_6(12, 1) = 0
        c_7(12, 1) = 0
        c_8(12, 1) = 0.931

        c_5(13, 1) = 0.012
        c_6(13, 1) = 0
        c_7(13, 1) = 0
        c_8(13, 1) = 0.931

        c_5(14, 1) = 0.012
        c_6(14, 1) = 0
        c_7(14, 1) = 0
        c_8(14, 1) = 0.931

        c_5(15, 1) = 0.012
        c_6(15, 1) = 0
        c_7(15, 1) = 0
        c_8(15, 1) = 0.931

        ' The vertical c_9 values are set alongside the fault and site weights rather than in the
        ' saturation block. They are zero for rows 1 to 6, so the saturation exponent uses
        ' magnitude alone there.
        c_9(1, 1) = 0
        c_10(1, 1) = 0.253
        c_11(1, 1) = 0.173
        c_12(1, 1) = -0.135
        c_13(1, 1) = -0.138

        c_9(2, 1) = 0
        c_10(2, 1) = 0.058
        c_11(2, 1) = 0.1
        c_12(2, 1) = -0.195
        c_13(2, 1) = -0.274

        c_9(3, 1) = 0
        c_10(3, 1) = 0.135
        c_11(3, 1) = 0.182
        c_12(3, 1) = -0.224
        c_13(3, 1) = -0.303

        c_9(4, 1) = 0
        c_10(4, 1) = 0.168
        c_11(4, 1) = 0.21
        c_12(4, 1) = -0.198
        c_13(4, 1) = -0.275

        c_9(5, 1) = 0
        c_10(5, 1) = 0.223
        c_11(5, 1) = 0.238
        c_12(5, 1) = -0.17
        c_13(5, 1) = -0.175

        c_9(6, 1) = 0
        c_10(6, 1) = 0.234
        c_11(6, 1) = 0.256
        c_12(6, 1) = -0.098
        c_13(6, 1) = -0.041

        c_9(7, 1) = 0.007
        c_10(7, 1) = 0.249
        c_11(7, 1) = 0.328
        c_12(7, 1) = -0.026
        c_13(7, 1) = 0.082

        c_9(8, 1) = -0.018
        c_10(8, 1) = 0.299
        c_11(8, 1) = 0.317
        c_12(8, 1) = -0.017
        c_13(8, 1) = 0.022

        c_9(9, 1) = -0.043
        c_10(9, 1) = 0.243
        c_11(9, 1) = 0.354
        c_12(9, 1) = -0.02
        c_13(9, 1) = 0.092

        c_9(10, 1) = -0.087
        c_10(10, 1) = 0.295
        c_11(10, 1) = 0.418
        c_12(10, 1) = 0.078
        c_13(10, 1) = 0.091

        c_9(11, 1) = -0.124
        c_10(11, 1) = 0.266
        c_11(11, 1) = 0.315
        c_12(11, 1) = 0.043
        c_13(11, 1) = 0.101

        c_9(12, 1) = -0.184
        c_10(12, 1) = 0.171
        c_11(12, 1) = 0.211
        c_12(12, 1) = -0.038
        c_13(12, 1) = -0.018

        c_9(13, 1) = -0.222
        c_10(13, 1) = 0.114
        c_11(13, 1) = 0.115
        c_12(13, 1) = 0.033
        c_13(13, 1) = -0.022


        c_9(14, 1) = -0.238
        c_10(14, 1) = 0.179
        c_11(14, 1) = 0.159
        c_12(14, 1) = -0.01
        c_13(14, 1) = -0.047

        c_9(15, 1) = -0.248
        c_10(15, 1) = 0.237
        c_11(15, 1) = 0.134
        c_12(15, 1) = -0.059
        c_13(15, 1) = -0.267


        ' In this column the A3 site weight c_14 sits with the uncertainty values. c_16 is 1.031
        ' and c_17 is 0.33 from row 2 onward, so only row 1 has its own dispersion constants.
        c_14(1, 1) = -0.256
        c_15(1, 1) = 0.63
        c_16(1, 1) = 0.975
        c_17(1, 1) = 0.274
        num(1, 1) = 439
        r2(1, 1) = 0.958
        c_14(2, 1) = -0.219
        c_15(2, 1) = 0.63
        c_16(2, 1) = 1.031
        c_17(2, 1) = 0.33
        num(2, 1) = 434
        r2(2, 1) = 0.934
        c_14(3, 1) = -0.263
        c_15(3, 1) = 0.63
        c_16(3, 1) = 1.031
        c_17(3, 1) = 0.33
        num(3, 1) = 436
        r2(3, 1) = 0.91
        c_14(4, 1) = -0.252
        c_15(4, 1) = 0.63
        c_16(4, 1) = 1.031
        c_17(4, 1) = 0.33
        num(4, 1) = 436
        r2(4, 1) = 0.9
        c_14(5, 1) = -0.27
        c_15(5, 1) = 0.63
        c_16(5, 1) = 1.031
        c_17(5, 1) = 0.33
        num(5, 1) = 436
        r2(5, 1) = 0.899
        c_14(6, 1) = -0.311
        c_15(6, 1) = 0.571
        c_16(6, 1) = 1.031
        c_17(6, 1) = 0.33
        num(6, 1) = 436
        r2(6, 1) = 0.915
        c_14(7, 1) = -0.265
        c_15(7, 1) = 0.488
        c_16(7, 1) = 1.031
        c_17(7, 1) = 0.33
        num(7, 1) = 436
        r2(7, 1) = 0.941
        c_14(8, 1) = -0.257
        c_15(8, 1) = 0.428
        c_16(8, 1) = 1.031
        c_17(8, 1) = 0.33
        num(8, 1) = 436
        r2(8, 1) = 0.949
        c_14(9, 1) = -0.293
        c_15(9, 1) = 0.383
        c_16(9, 1) = 1.031
        c_17(9, 1) = 0.33
        num(9, 1) = 436
        r2(9, 1) = 0.957
        c_14(10, 1) = -0.349
        c_15(10, 1) = 0.299
        c_16(10, 1) = 1.031
        c_17(10, 1) = 0.33
        num(10, 1) = 435
        r2(10, 1) = 0.962
        c_14(11, 1) = -0.481
        c_15(11, 1) = 0.24
        c_16(11, 1) = 1.031
        c_17(11, 1) = 0.33
        num(11, 1) = 435
        r2(11, 1) = 0.967
        c_14(12, 1) = -0.518
        c_15(12, 1) = 0.24
        c_16(12, 1) = 1.031
        c_17(12, 1) = 0.33
        num(12, 1) = 420
        r2(12, 1) = 0.973
        c_14(13, 1) = -0.503
        c_15(13, 1) = 0.24
        c_16(13, 1) = 1.031
        c_17(13, 1) = 0.33
        num(13, 1) = 395
        r2(13, 1) = 0.977
        c_14(14, 1) = -0.539
        c_15(14, 1) = 0.24
        c_16(14, 1) = 1.031
        c_17(14, 1) = 0.33
        num(14, 1) = 321
        r2(14, 1) = 0.978
        c_14(15, 1) = -0.606
        c_15(15, 1) = 0.24
        c_16(15, 1) = 1.031
        c_17(15, 1) = 0.33
        num(15, 1) = 274
        r2(15, 1) = 0.98

    End Sub

    ''' <summary>
    ''' Default constructor
    ''' </summary>
    Public Sub New()
        ' The base constructor runs first. mvarUserName, mvarParameters and mvarPeriodo are
        ' inherited members that this constructor then fills.
        MyBase.New()
        mvarUserName = ""
        mvarParameters = New Hashtable

        Dim numParameters As Integer

        ' One Hashtable is cleared and refilled for each enumerated parameter. Its integer keys
        ' are the values getAccelerationIndexedPeriod later reads with CInt and switches on, so
        ' keys 0 to 6 here correspond to Case 0 to 6 for ground type.
        Dim h2 As New Hashtable
        h2.Clear()
        h2.Add(0, "Firm Soil")
        h2.Add(1, "Very firm soil")
        h2.Add(2, "Soft rock")
        h2.Add(3, "Firm rock")
        h2.Add(4, "Generic soil")
        h2.Add(5, "Generic rock")
        h2.Add(6, "BC boundary")
        Dim TipoSuelo As New Parameters.ParEnumerated(mvarNombresParametros(1), h2, 0, "")
        h2.Clear()
        ' Keys 0 to 4 map to the Frv and Fth weights in getAccelerationIndexedPeriod. Any other
        ' value falls to Case Else, which uses the same 0.25 weights as key 4.
        h2.Add(0, "Strike slip or normal")
        h2.Add(1, "Reverse")
        h2.Add(2, "Thrust")
        h2.Add(3, "Reverse or thrust")
        h2.Add(4, "Generic(unknown)")
        Dim TipoFallamiento As New Parameters.ParEnumerated(mvarNombresParametros(2), h2, 0, "")

        h2.Clear()
        ' Key 1 makes pgamod load the uncorrected PGA coefficients into row 1; any other value
        ' loads the corrected set.
        h2.Add(0, "Corrected")
        h2.Add(1, "Uncorrected")
        Dim TipoPGA As New Parameters.ParEnumerated(mvarNombresParametros(3), h2, 0, "")

        h2.Clear()
        ' Key 0 selects the PGA-dependent dispersion; any other value uses the magnitude-dependent
        ' formula.
        h2.Add(0, "By PGA(recomended)")
        h2.Add(1, "By Mw")
        Dim TipoSD As New Parameters.ParEnumerated(mvarNombresParametros(4), h2, 0, "")
        h2.Clear()
        ' Key 0 picks column 0 of every coefficient table and key 1 picks column 1.
        h2.Add(0, "Horizontal")
        h2.Add(1, "Vertical")
        Dim TipoCom As New Parameters.ParEnumerated(mvarNombresParametros(5), h2, 0, "")

        Dim Sigmatrunc As New Parameters.ParPrimitive(mvarNombresParametros(6), TipoParametro.TDouble, 0, -1.0E+20, 1.0E+20, Nothing)
        Dim coefUnits As New Parameters.ParPrimitive(mvarNombresParametros(7), TipoParametro.TDouble, 1, 1.0E-20, 1.0E+20, Nothing)

        ' Each entry is keyed by its Name. Hashtable.Add throws on a duplicate key, so every
        ' parameter name must be distinct.
        mvarParameters.Add(TipoSuelo.Name, TipoSuelo)
        mvarParameters.Add(TipoFallamiento.Name, TipoFallamiento)
        mvarParameters.Add(TipoPGA.Name, TipoPGA)
        mvarParameters.Add(TipoSD.Name, TipoSD)
        mvarParameters.Add(TipoCom.Name, TipoCom)
        mvarParameters.Add(Sigmatrunc.Name, Sigmatrunc)
        mvarParameters.Add(coefUnits.Name, coefUnits)

        numParameters = num_parametro

        ReDim mvarPeriodo(numParameters)
        mvarPeriodo(1) = 0.03
        mvarPeriodo(2) = 0.05
        mvarPeriodo(3) = 0.075
        mvarPeriodo(4) = 0.1
        mvarPeriodo(5) = 0.15
        mvarPeriodo(6) = 0.2
        mvarPeriodo(7) = 0.3
        mvarPeriodo(8) = 0.4
        mvarPeriodo(9) = 0.5
        mvarPeriodo(10) = 0.75
        mvarPeriodo(11) = 1
        mvarPeriodo(12) = 1.5
        mvarPeriodo(13) = 2
        mvarPeriodo(14) = 3
        mvarPeriodo(15) = 4
    End Sub

    ''' <summary>
    ''' Distance Type
    ''' </summary>
    Public ReadOnly Property DistanceType() As TipoDistancia Implements IAttenuationModel.DistanceType
        Get
            ' Tells callers which distance the model is expressed in. The calculation itself still
            ' asks the hypocenter for both rupture and Joyner-Boore distances.
            Return TipoDistancia.Rrup
        End Get
    End Property

    ''' <summary>
    ''' Units of the estimated ground motion
    ''' </summary>
    Public ReadOnly Property OriginalUnits() As String Implements IAttenuationModel.OriginalUnits
        Get
            Return "g"
        End Get
    End Property

    ''' <summary>
    ''' Lower bound valid distance for the model
    ''' </summary>
    Public ReadOnly Property MinimumValidDistance() As Double Implements IAttenuationModel.MinimumValidDistance
        Get
            ' These distance and magnitude bounds are only reported. getAccelerationIndexedPeriod
            ' applies no clamp, so inputs outside them go through the same formulas.
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Upper bound valid distance for the model
    ''' </summary>
    Public ReadOnly Property MaximumValidDistance() As Double Implements IAttenuationModel.MaximumValidDistance
        Get
            Return 60
        End Get
    End Property

    ''' <summary>
    ''' Lower bound valid magnitude for the model
    ''' </summary>
    Public ReadOnly Property MinimumValidMagnitude() As Double Implements IAttenuationModel.MinimumValidMagnitude
        Get
            Return 5
        End Get
    End Property

    ''' <summary>
    ''' Upper bound valid magnitude for the model
    ''' </summary>
    Public ReadOnly Property MaximumValidMagnitude() As Double Implements IAttenuationModel.MaximumValidMagnitude
        Get
            Return 7.5
        End Get
    End Property

    ''' <summary>
    ''' Physical Dimension of the GMPE
    ''' </summary>
    Public ReadOnly Property PhysicalDimension() As NewAttenuation.DimensionClasses.Dimensione Implements IAttenuationModel.PhysicalDimension
        Get
            Return New DimensionClasses.Acceleration
        End Get
    End Property

    ''' <summary>
    ''' Residual distribution, the estimated moments correspond to LOG of Y with logaritm base e.
    ''' </summary>
    Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements IAttenuationModel.ResidualDistribution
        Get
            ' The returned VariableAleatoria uses this distribution, with Central set to exp(mu)
            ' and Dispersion set to sigmaT.
            Return TipoDistribucion.LogNormal
        End Get
    End Property

    ''' <summary>
    ''' Short Name to print in User interfaces
    ''' </summary>
    Public ReadOnly Property ShortName() As String Implements IAttenuationModel.ShortName
        Get
            Return "Campbell and Bozorgnia (2003)"
        End Get
    End Property

    ''' <summary>
    ''' Briel description of the model 
    ''' </summary>
    Public ReadOnly Property BriefDescription() As String Implements IAttenuationModel.BriefDescription
        Get
            Return "Equations developed for tectonically active, shallow crustal regions located troughout the world, for 5% damping ratio"
        End Get
    End Property

    ''' <summary>
    ''' Tectonic regime for wich de model is valid
    ''' </summary>
    Public ReadOnly Property TectonicRegion() As TectonicRegime Implements IAttenuationModel.TectonicRegion
        Get
            Return TectonicRegime.Active_Shallow_Crustal
        End Get
    End Property

    ''' <summary>
    ''' Returns the Statistical distribution of acceleration for the indexed period given the hypocenter a site
    ''' This is the most important method of an attenuation law class
    ''' </summary>
    ''' <param name="I">Index of period</param>
    ''' <param name="Site">Site</param>
    ''' <param name="hypocenter">Hipocentro</param>
    Public Overrides Function getAccelerationIndexedPeriod(ByVal I As Integer, ByVal Site As PointType, ByVal hypocenter As Seismicity.Hypocenter) As VariableAleatoria

        ' Each call rereads the parameters, so a value changed through Parameter between calls
        ' takes effect on the next evaluation.
        Dim va As VariableAleatoria
        paramGround = CInt(Parameter(mvarNombresParametros(1)).Value)
        paramFault = CInt(Parameter(mvarNombresParametros(2)).Value)
        paramPGA = CInt(Parameter(mvarNombresParametros(3)).Value)
        paramSD = CInt(Parameter(mvarNombresParametros(4)).Value)
        paramComponent = CInt(Parameter(mvarNombresParametros(5)).Value)
        ' Must run before any coefficient is read below, because it rewrites row 1 of the shared
        ' tables for the selected PGA type. An evaluation at row 1 then uses the corrected or the
        ' uncorrected set accordingly.
        pgamod(paramPGA)
        ' A component value of 3 is folded into column 0, the horizontal column.
        If (paramComponent = 3) Then paramComponent = 0

        Dim x5, mu As Double
        Dim var, zeta, myY As Double
        Dim k As Integer
        Dim A1, A2, A3 As Double
        Dim Frv, Fth As Double
        Dim RRup, Mw, Rjb As Double

        Dim f1, f2, f3, f4, f5, fHwM, y9, sigmaT, AuxVar As Double

        Mw = hypocenter.Magnitud

        va = New VariableAleatoria(TipoDistribucion.LogNormal)
        ' Both distances are needed. RRup drives var and f5, and Rjb drives the f2
        ' gate.
        Rjb = hypocenter.GetDistance(Site, TipoDistancia.JyB)
        RRup = hypocenter.GetDistance(Site, TipoDistancia.Rrup)
        ' k selects column 0 for horizontal or 1 for vertical in every table read below, including
        ' the row-1 reads in the dispersion branch.
        k = paramComponent
        ' A1, A2 and A3 are site flags. Each named rock or soil class sets exactly one of them to
        ' 1, and firm soil sets none. The generic and boundary choices spread fractional weights
        ' across them.
        Select Case paramGround
            Case 0
                A1 = 0 'Firm soil
                A2 = 0
                A3 = 0
            Case 1
                A1 = 1 'Very firm soil
                A2 = 0
                A3 = 0
            Case 2
                A1 = 0 'Soft rock
                A2 = 1
                A3 = 0
            Case 3
                A1 = 0 'Firm rock
                A2 = 0
                A3 = 1
            Case 4
                ' Generic soil puts a quarter weight on the very-firm-soil flag.
                A1 = 0.25
                A2 = 0
                A3 = 0
            Case 5
                ' Generic rock splits evenly between soft and firm rock; case 6 below uses the
                ' same weights.
                A1 = 0
                A2 = 0.5
                A3 = 0.5
            Case 6
                A1 = 0
                A2 = 0.5
                A3 = 0.5
            Case Else
                A1 = 0
                A2 = 0
                A3 = 0
        End Select

        ' Frv and Fth weight the reverse and thrust coefficients. Generic or unrecognised fault
        ' types give both 0.25, so the fault term becomes a quarter of each coefficient.
        Select Case paramFault
            Case 0 ' Strike Slip and Normal
                Frv = 0
                Fth = 0
            Case 1 ' Reverse
                Frv = 1
                Fth = 0
            Case 2 'Thrust
                Frv = 0
                Fth = 1
            Case 3 'Reverse and thrust
                Frv = 0.5
                Fth = 0.5
            Case 4 'Generic
                Frv = 0.25
                Fth = 0.25
            Case Else
                Frv = 0.25
                Fth = 0.25
        End Select


        ' myY is the square of how far Mw lies below 8.5; at Mw 6.5 it is 4.
        myY = Pow(8.5 - Mw, 2)

        ' f1 is the magnitude scaling. Worked example for row 1, horizontal, firm soil, strike
        ' slip, Mw 6.5, RRup 10: f1 = 0.812*6.5 + 0.036*4 = 5.422.
        f1 = (c_2(I, k) * Mw) + (c_3(I, k) * myY)
        ' zeta depends on site: A1 and A2 share the c_6 adjustment, and A3 takes c_7. Firm soil
        ' leaves c_5 alone, which is 0.041 in row 1 horizontal.
        zeta = (c_5(I, k) + (c_6(I, k) * (A1 + A2)) + (c_7(I, k) * A3))
        ' Squared effective distance: RRup squared plus the square of the magnitude-dependent
        ' saturation term. Example for row 1, horizontal, firm soil, Mw 6.5, RRup 10: zeta is
        ' 0.041 and exp(0.766*6.5 + 0.034*4) is about 166.5. That gives var of about 100 +
        ' 46.6 = 146.6. var stays above zero even at RRup 0 as long as zeta is not zero, which
        ' keeps the Log below defined.
        var = Pow(RRup, 2) + Pow(zeta, 2) * Pow(Exp(c_8(I, k) * Mw + c_9(I, k) * myY), 2)

        ' f4 is the fault term and is zero for strike-slip or normal faulting.
        f4 = (c_10(I, k) * Frv) + (c_11(I, k) * Fth)
        ' f3 is the site term; firm soil, with all flags zero, gives zero.
        f3 = (c_12(I, k) * A1) + (c_13(I, k) * A2) + (c_14(I, k) * A3)

        ' f2 is zero at 5 km Joyner-Boore distance and beyond. Inside that, it tapers linearly from
        ' A1+A2+A3 at Rjb 0 to 0 at 5 km. Firm soil, with all flags zero, gives 0 at
        ' every distance.
        If Rjb < 5 Then
            ' With very firm soil (A1 = 1) and Rjb 2, f2 = 1*3/5 = 0.6. Generic soil at the same
            ' distance gives 0.25*3/5 = 0.15.
            f2 = ((A1 + A2 + A3) * (5 - Rjb)) / 5
        Else
            f2 = 0
        End If

        ' fHwM ramps the hanging-wall effect with magnitude: 0 below 5.5, Mw - 5.5 from 5.5 to 6.5
        ' (so Mw 6 gives 0.5), and 1 above 6.5.
        If Mw < 5.5 Then
            fHwM = 0
        ElseIf (Mw >= 5.5) And (Mw <= 6.5) Then
            fHwM = Mw - 5.5
        Else
            fHwM = 1
        End If

        ' Ramps c_15 linearly from 0 at RRup 0 to its full value at 8 km. RRup 4 gives half of
        ' c_15.
        If (RRup < 8) Then f5 = (c_15(I, k) * RRup) / 8 Else f5 = (c_15(I, k))


        ' y9 is zero whenever any factor is zero. That covers strike-slip or normal faulting
        ' (Frv+Fth = 0), Rjb of 5 or more, and Mw under 5.5.
        y9 = f2 * f4 * fHwM * f5 * (Frv + Fth)

        ' Log(Pow(var, 0.5)) is half the natural log of var. Continuing the firm-soil example, var
        ' 146.6 gives 2.494, so mu = -4.033 + 5.422 - 1.061*2.494 = -1.257, with f4, f3 and y9 all
        ' zero.
        mu = c_1(I, k) + f1 + (c_4(I, k) * (Log(Pow(var, 0.5)))) + f4 + f3 + y9

        ' AuxVar is the median exp(mu); the running example gives about 0.2845.
        AuxVar = Exp(mu)
        ' paramSD 0 takes the PGA-based dispersion; any other value takes the magnitude-based one.
        If Me.paramSD = 0 Then
            ' The f1, var, f4, f3 and y9 terms are recomputed with row-1 coefficients, so the
            ' estimate is PGA whatever the period.
            Dim f1p As Double = (c_2(1, k) * Mw) + (c_3(1, k) * myY)
            ' varp mirrors var using the row-1 saturation coefficients, while RRup, Mw and myY are
            ' shared with the main calculation.
            Dim varp As Double = Pow(RRup, 2) + Pow(c_5(1, k) + (c_6(1, k) * (A1 + A2)) + (c_7(1, k) * A3), 2) * Pow(Exp(c_8(1, k) * Mw + c_9(1, k) * myY), 2)
            Dim f4p As Double = (c_10(1, k) * Frv) + (c_11(1, k) * Fth)
            Dim f3p As Double = (c_12(1, k) * A1) + (c_13(1, k) * A2) + (c_14(1, k) * A3)
            ' The hanging-wall ramp is written inline with Min(RRup, 8) and gives the same value
            ' as the f5 rule. f2 and fHwM are reused unchanged because they do not depend on the
            ' period row.
            Dim y9p As Double = f2 * f4p * fHwM * ((c_15(1, k) * Min(RRup, 8)) / 8) * (Frv + Fth)
            ' Arguments go to pga by position: its f2 receives varp, f3 receives f4p, f4 receives
            ' f3p and f5 receives y9p. The last three are only summed, so their order does not
            ' change the result.
            x5 = pga(k, f1p, varp, f4p, f3p, y9p)
            ' The branches meet at their boundaries: -0.132*ln(0.07) is about 0.351 and
            ' -0.132*ln(0.25) about 0.183, so sigmaT is continuous in x5. In the running example,
            ' x5 is 0.2845, above 0.25, giving 0.219 + 0.183 = 0.402.
            If x5 <= 0.07 Then
                sigmaT = c_17(I, k) + 0.351
            ElseIf ((x5 > 0.07) And (x5 < 0.25)) Then
                ' In this band sigmaT falls as x5 rises. For example, x5 0.1 adds -0.132*ln(0.1),
                ' about 0.304, to c_17.
                sigmaT = c_17(I, k) - 0.132 * Log(x5)
            Else
                sigmaT = c_17(I, k) + 0.183
            End If
        Else
            ' The two branches meet at Mw 7.4, since 0.07*7.4 = 0.518, so sigmaT stops decreasing
            ' there. Row 1, horizontal, Mw 6.5 gives 0.92 - 0.455 = 0.465.
            If Mw < 7.4 Then
                sigmaT = c_16(I, k) - 0.07 * Mw
            Else
                sigmaT = c_16(I, k) - 0.518
            End If

        End If

        ' Central is the median exp(mu), and Dispersion is sigmaT in natural-log units, matching
        ' the LogNormal type set when va was created.
        va.Central = AuxVar
        va.Dispersion = sigmaT
        Return va

    End Function
    ''' <summary>
    ''' Rewrites row 1 of both columns in the shared tables. param 1 loads the uncorrected PGA set
    ''' and exits; any other value restores the corrected set, which equals the shared constructor's
    ''' row 1. Repeated switching therefore leaves row 1 matching the most recent pgamod call.
    ''' </summary>
    Private Sub pgamod(ByVal param As Integer)
        If param = 1 Then
            '----------Main Coefficients-----------
            'Uncorrected PGA
            c_1(1, 0) = -2.896
            ' c_3 and c_9 are zero in both uncorrected columns, so (8.5 - Mw) squared drops out of
            ' both f1 and the effective distance for uncorrected PGA.
            c_2(1, 0) = 0.812
            c_3(1, 0) = 0
            c_4(1, 0) = -1.318

            '----------Saturation Coefficients-----------
            c_5(1, 0) = 0.187
            c_6(1, 0) = -0.029
            c_7(1, 0) = -0.064
            c_8(1, 0) = 0.616
            c_9(1, 0) = 0

            '----------Faulting & Hanging Coefficients-----------
            c_10(1, 0) = 0.179
            c_11(1, 0) = 0.307
            c_12(1, 0) = -0.062
            c_13(1, 0) = -0.195
            c_14(1, 0) = -0.32

            '----------Uncertainty & Standard error values-----------
            c_15(1, 0) = 0.37
            c_16(1, 0) = 0.964
            c_17(1, 0) = 0.263
            num(1, 0) = 960
            r2(1, 0) = 0.955

            c_1(1, 1) = -2.807
            c_2(1, 1) = 0.756
            c_3(1, 1) = 0
            c_4(1, 1) = -1.391

            '----------Saturation Coefficients-----------
            c_5(1, 1) = 0.191
            c_6(1, 1) = 0.044
            c_7(1, 1) = -0.014
            c_8(1, 1) = 0.544
            c_9(1, 1) = 0

            '----------Faulting & Hanging Coefficients-----------
            c_10(1, 1) = 0.091
            c_11(1, 1) = 0.223
            c_12(1, 1) = -0.096
            c_13(1, 1) = -0.212
            c_14(1, 1) = -0.199

            '----------Uncertainty & Standard error values-----------
            c_15(1, 1) = 0.63
            c_16(1, 1) = 1.003
            c_17(1, 1) = 0.302
            num(1, 1) = 941
            r2(1, 1) = 0.964
            ' Leaving here keeps the corrected block below from overwriting the uncorrected values
            ' just written.
            Exit Sub
        End If

        '----------Main Coefficients-----------
        'PGA Corrected
        c_1(1, 0) = -4.033
        c_2(1, 0) = 0.812
        c_3(1, 0) = 0.036
        c_4(1, 0) = -1.061

        '----------Saturation Coefficients-----------
        c_5(1, 0) = 0.041
        c_6(1, 0) = -0.005
        c_7(1, 0) = -0.018
        c_8(1, 0) = 0.766
        c_9(1, 0) = 0.034

        '----------Faulting & Hanging Coefficients-----------
        c_10(1, 0) = 0.343
        c_11(1, 0) = 0.351
        c_12(1, 0) = -0.123
        c_13(1, 0) = -0.138
        c_14(1, 0) = -0.289

        '----------Uncertainty & Standard error values-----------
        c_15(1, 0) = 0.37
        c_16(1, 0) = 0.92
        c_17(1, 0) = 0.219
        num(1, 0) = 443
        r2(1, 0) = 0.949

        c_1(1, 1) = -3.108
        c_2(1, 1) = 0.756
        c_3(1, 1) = 0
        c_4(1, 1) = -1.287

        '----------Saturation Coefficients-----------
        c_5(1, 1) = 0.142
        c_6(1, 1) = 0.046
        c_7(1, 1) = -0.04
        c_8(1, 1) = 0.587
        c_9(1, 1) = 0

        '----------Faulting & Hanging Coefficients-----------
        c_10(1, 1) = 0.253
        c_11(1, 1) = 0.173
        c_12(1, 1) = -0.135
        c_13(1, 1) = -0.138
        c_14(1, 1) = -0.256

        '----------Uncertainty & Standard error values-----------
        c_15(1, 1) = 0.63
        c_16(1, 1) = 0.975
        c_17(1, 1) = 0.274
        num(1, 1) = 439
        r2(1, 1) = 0.958

    End Sub
    ''' <summary>
    ''' Returns exp of the log median built from the row-1 coefficients of column J, the same
    ''' formula as mu in getAccelerationIndexedPeriod. Here f2 is the squared effective distance
    ''' rather than the hanging-wall taper, and f3 to f5 are simply added.
    ''' </summary>
    Private Function pga(ByVal J As Integer, ByVal f1 As Double, ByVal f2 As Double, ByVal f3 As Double, ByVal f4 As Double, ByVal f5 As Double) As Double
        Dim mu, x5 As Double
        ' Log(Pow(f2, 0.5)) needs f2 above zero. varp meets that whenever RRup or the row-1
        ' saturation term is nonzero.
        mu = c_1(1, J) + f1 + (c_4(1, J) * (Log(Pow(f2, 0.5)))) + f3 + f4 + f5
        x5 = Exp(mu)
        Return x5
    End Function
End Class
