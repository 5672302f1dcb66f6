' Predicts a lognormal acceleration for one period index, one site and one hypocenter from
' ground-motion coefficients held in shared tables that the type initializer fills once. Each
' instance exposes one enumerated soil parameter and a period list whose entries 1 to 25 line up
' with rows 1 to 25 of every table. getAccelerationIndexedPeriod reads the soil code and maps it
' to a Vs30 value. It then builds three distance terms from the JyB distance and evaluates a log10
' median from the table column chosen by soil code. For every code except 0 it adds a site term
' that depends on a row-1 reference estimate. The remaining properties only report fixed values to
' callers.
#Region " Imports "

Imports Crisis2008.NewAttenuation.AttenuationClasses.BaseAttenuation
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis.Geometry
Imports Crisis2008.Seismicity
Imports Crisis2008.Enumeraciones
Imports WELTEZO.RandomFunctions
Imports System.Math

#End Region

''' <summary>
''' The coefficient tables are Shared fields, so they are never part of the serialized data. After
''' deserialization they come from the type initializer, and only instance state such as the
''' parameter collection and period list travels with the object.
''' </summary>
<Serializable()> _
Public Class AtkinsonBoore06
    Inherits NewAttenuation.AttenuationClasses.BaseAttenuation
    Implements IAttenuationModel

#Region " Variables "

    ''' <summary>
    ''' Each c table is indexed as (period row, column). Rows 1 to 25 match mvarPeriodo(1) to
    ''' mvarPeriodo(25). Column 0 is used for soil code 0 and column 1 for every other code. Row 0
    ''' is never assigned and stays 0.0.
    ''' </summary>
    Private Shared c1(25, 1) As Double
    Private Shared c2(25, 1) As Double
    Private Shared c3(25, 1) As Double
    Private Shared c4(25, 1) As Double
    Private Shared c5(25, 1) As Double
    Private Shared c6(25, 1) As Double
    Private Shared c7(25, 1) As Double
    Private Shared c8(25, 1) As Double
    Private Shared c9(25, 1) As Double
    Private Shared c10(25, 1) As Double

    ''' <summary>
    ''' These three tables are indexed by period row only and feed nothing but the site term F2. Row
    ''' 0 is never assigned.
    ''' </summary>
    Private Shared blin(25) As Double
    Private Shared b1(25) As Double
    Private Shared b2(25) As Double

    ''' <summary>
    ''' This string is the key under which the constructor registers the soil parameter, and the
    ''' same key is used to read it back on every calculation.
    ''' </summary>
    Private Shared nomsoiltype As String = "Soil type"

    ''' <summary>
    ''' This field is overwritten from the parameter at the start of each
    ''' getAccelerationIndexedPeriod call, so a changed parameter takes effect on the next call.
    ''' Concurrent calls on one instance all write to this single field.
    ''' </summary>
    Protected paramsoiltype As Integer

    ''' <summary>
    ''' numP is the upper bound used by ReDim in the constructor, giving mvarPeriodo indices 0 to 25
    ''' to match the table rows.
    ''' </summary>
    Private Shared numP As Integer = 25

#End Region

#Region " Constructor "

    ''' <summary>
    ''' The type initializer runs once, before the first instance is created or any shared member is
    ''' touched, so every instance sees fully populated tables.
    ''' </summary>
    Shared Sub New()
        c1(1, 0) = 0.907
        c1(1, 1) = 0.523
        c1(2, 0) = 1.52
        c1(2, 1) = 1.05
        c1(3, 0) = 1.44
        c1(3, 1) = 1.19
        c1(4, 0) = 1.26
        c1(4, 1) = 1.26
        c1(5, 0) = 1.11
        c1(5, 1) = 1.21
        c1(6, 0) = 0.911
        c1(6, 1) = 1.11
        c1(7, 0) = 0.691
        c1(7, 1) = 0.967
        c1(8, 0) = 0.48
        c1(8, 1) = 0.782
        c1(9, 0) = 0.214
        c1(9, 1) = 0.536
        c1(10, 0) = -0.146
        c1(10, 1) = 0.119
        c1(11, 0) = -0.615
        c1(11, 1) = -0.306
        c1(12, 0) = -1.12
        c1(12, 1) = -0.876
        c1(13, 0) = -1.72
        c1(13, 1) = -1.56
        c1(14, 0) = -2.44
        c1(14, 1) = -2.28
        c1(15, 0) = -3.22
        c1(15, 1) = -3.01
        c1(16, 0) = -3.92
        c1(16, 1) = -3.75
        c1(17, 0) = -4.6
        c1(17, 1) = -4.45
        c1(18, 0) = -5.27
        c1(18, 1) = -5.06
        c1(19, 0) = -5.72
        c1(19, 1) = -5.49
        c1(20, 0) = -6.04
        c1(20, 1) = -5.75
        c1(21, 0) = -6.18
        c1(21, 1) = -5.85
        c1(22, 0) = -6.17
        c1(22, 1) = -5.8
        c1(23, 0) = -6.04
        c1(23, 1) = -5.59
        c1(24, 0) = -5.79
        c1(24, 1) = -5.26
        c1(25, 0) = -5.41
        c1(25, 1) = -4.85

        c2(1, 0) = 0.983
        c2(1, 1) = 0.969
        c2(2, 0) = 0.96
        c2(2, 1) = 0.903
        c2(3, 0) = 0.959
        c2(3, 1) = 0.888
        c2(4, 0) = 0.968
        c2(4, 1) = 0.879
        c2(5, 0) = 0.972
        c2(5, 1) = 0.883
        c2(6, 0) = 0.98
        c2(6, 1) = 0.888
        c2(7, 0) = 0.997
        c2(7, 1) = 0.903
        c2(8, 0) = 1.02
        c2(8, 1) = 0.924
        c2(9, 0) = 1.05
        c2(9, 1) = 0.965
        c2(10, 0) = 1.12
        c2(10, 1) = 1.06
        c2(11, 0) = 1.23
        c2(11, 1) = 1.16
        c2(12, 0) = 1.34
        c2(12, 1) = 1.29
        c2(13, 0) = 1.48
        c2(13, 1) = 1.46
        c2(14, 0) = 1.65
        c2(14, 1) = 1.63
        c2(15, 0) = 1.83
        c2(15, 1) = 1.8
        c2(16, 0) = 1.99
        c2(16, 1) = 1.97
        c2(17, 0) = 2.13
        c2(17, 1) = 2.12
        c2(18, 0) = 2.26
        c2(18, 1) = 2.23
        c2(19, 0) = 2.32
        c2(19, 1) = 2.29
        c2(20, 0) = 2.34
        c2(20, 1) = 2.29
        c2(21, 0) = 2.3
        c2(21, 1) = 2.23
        c2(22, 0) = 2.21
        c2(22, 1) = 2.13
        c2(23, 0) = 2.08
        c2(23, 1) = 1.97
        c2(24, 0) = 1.92
        c2(24, 1) = 1.79
        c2(25, 0) = 1.71
        c2(25, 1) = 1.58

        c3(1, 0) = -0.066
        c3(1, 1) = -0.062
        c3(2, 0) = -0.0635
        c3(2, 1) = -0.0577
        c3(3, 0) = -0.0628
        c3(3, 1) = -0.0564
        c3(4, 0) = -0.0623
        c3(4, 1) = -0.0552
        c3(5, 0) = -0.062
        c3(5, 1) = -0.0544
        c3(6, 0) = -0.0621
        c3(6, 1) = -0.0539
        c3(7, 0) = -0.0628
        c3(7, 1) = -0.0548
        c3(8, 0) = -0.064
        c3(8, 1) = -0.0556
        c3(9, 0) = -0.0666
        c3(9, 1) = -0.0584
        c3(10, 0) = -0.0714
        c3(10, 1) = -0.0647
        c3(11, 0) = -0.0789
        c3(11, 1) = -0.0721
        c3(12, 0) = -0.0872
        c3(12, 1) = -0.0819
        c3(13, 0) = -0.0974
        c3(13, 1) = -0.0931
        c3(14, 0) = -0.108
        c3(14, 1) = -0.105
        c3(15, 0) = -0.12
        c3(15, 1) = -0.118
        c3(16, 0) = -0.131
        c3(16, 1) = -0.129
        c3(17, 0) = -0.141
        c3(17, 1) = -0.139
        c3(18, 0) = -0.148
        c3(18, 1) = -0.145
        c3(19, 0) = -0.151
        c3(19, 1) = -0.148
        c3(20, 0) = -0.15
        c3(20, 1) = -0.145
        c3(21, 0) = -0.144
        c3(21, 1) = -0.139
        c3(22, 0) = -0.135
        c3(22, 1) = -0.128
        c3(23, 0) = -0.122
        c3(23, 1) = -0.114
        c3(24, 0) = -0.107
        c3(24, 1) = -0.0979
        c3(25, 0) = -0.0901
        c3(25, 1) = -0.0807

        c4(1, 0) = -2.7
        c4(1, 1) = -2.44
        c4(2, 0) = -2.81
        c4(2, 1) = -2.57
        c4(3, 0) = -2.71
        c4(3, 1) = -2.58
        c4(4, 0) = -2.58
        c4(4, 1) = -2.54
        c4(5, 0) = -2.47
        c4(5, 1) = -2.44
        c4(6, 0) = -2.36
        c4(6, 1) = -2.33
        c4(7, 0) = -2.26
        c4(7, 1) = -2.25
        c4(8, 0) = -2.2
        c4(8, 1) = -2.17
        c4(9, 0) = -2.15
        c4(9, 1) = -2.11
        c4(10, 0) = -2.12
        c4(10, 1) = -2.05
        c4(11, 0) = -2.09
        c4(11, 1) = -2.04
        c4(12, 0) = -2.08
        c4(12, 1) = -2.01
        c4(13, 0) = -2.08
        c4(13, 1) = -1.98
        c4(14, 0) = -2.05
        c4(14, 1) = -1.97
        c4(15, 0) = -2.02
        c4(15, 1) = -1.98
        c4(16, 0) = -2.05
        c4(16, 1) = -2.0
        c4(17, 0) = -2.06
        c4(17, 1) = -2.01
        c4(18, 0) = -2.07
        c4(18, 1) = -2.03
        c4(19, 0) = -2.1
        c4(19, 1) = -2.08
        c4(20, 0) = -2.16
        c4(20, 1) = -2.13
        c4(21, 0) = -2.22
        c4(21, 1) = -2.2
        c4(22, 0) = -2.3
        c4(22, 1) = -2.26
        c4(23, 0) = -2.37
        c4(23, 1) = -2.33
        c4(24, 0) = -2.44
        c4(24, 1) = -2.44
        c4(25, 0) = -2.54
        c4(25, 1) = -2.53

        c5(1, 0) = 0.159
        c5(1, 1) = 0.147
        c5(2, 0) = 0.146
        c5(2, 1) = 0.148
        c5(3, 0) = 0.14
        c5(3, 1) = 0.145
        c5(4, 0) = 0.132
        c5(4, 1) = 0.139
        c5(5, 0) = 0.128
        c5(5, 1) = 0.13
        c5(6, 0) = 0.126
        c5(6, 1) = 0.123
        c5(7, 0) = 0.125
        c5(7, 1) = 0.122
        c5(8, 0) = 0.127
        c5(8, 1) = 0.119
        c5(9, 0) = 0.13
        c5(9, 1) = 0.121
        c5(10, 0) = 0.13
        c5(10, 1) = 0.119
        c5(11, 0) = 0.131
        c5(11, 1) = 0.122
        c5(12, 0) = 0.135
        c5(12, 1) = 0.123
        c5(13, 0) = 0.138
        c5(13, 1) = 0.121
        c5(14, 0) = 0.136
        c5(14, 1) = 0.123
        c5(15, 0) = 0.134
        c5(15, 1) = 0.127
        c5(16, 0) = 0.142
        c5(16, 1) = 0.131
        c5(17, 0) = 0.147
        c5(17, 1) = 0.136
        c5(18, 0) = 0.15
        c5(18, 1) = 0.141
        c5(19, 0) = 0.157
        c5(19, 1) = 0.15
        c5(20, 0) = 0.166
        c5(20, 1) = 0.158
        c5(21, 0) = 0.177
        c5(21, 1) = 0.169
        c5(22, 0) = 0.19
        c5(22, 1) = 0.179
        c5(23, 0) = 0.2
        c5(23, 1) = 0.191
        c5(24, 0) = 0.211
        c5(24, 1) = 0.207
        c5(25, 0) = 0.227
        c5(25, 1) = 0.222

        c6(1, 0) = -2.8
        c6(1, 1) = -2.34
        c6(2, 0) = -3.65
        c6(2, 1) = -2.65
        c6(3, 0) = -3.73
        c6(3, 1) = -2.84
        c6(4, 0) = -3.64
        c6(4, 1) = -2.99
        c6(5, 0) = -3.39
        c6(5, 1) = -3.04
        c6(6, 0) = -2.97
        c6(6, 1) = -2.88
        c6(7, 0) = -2.49
        c6(7, 1) = -2.53
        c6(8, 0) = -2.01
        c6(8, 1) = -2.1
        c6(9, 0) = -1.61
        c6(9, 1) = -1.67
        c6(10, 0) = -1.3
        c6(10, 1) = -1.36
        c6(11, 0) = -1.12
        c6(11, 1) = -1.15
        c6(12, 0) = -0.971
        c6(12, 1) = -1.03
        c6(13, 0) = -0.889
        c6(13, 1) = -0.947
        c6(14, 0) = -0.843
        c6(14, 1) = -0.888
        c6(15, 0) = -0.813
        c6(15, 1) = -0.847
        c6(16, 0) = -0.782
        c6(16, 1) = -0.842
        c6(17, 0) = -0.797
        c6(17, 1) = -0.858
        c6(18, 0) = -0.813
        c6(18, 1) = -0.874
        c6(19, 0) = -0.82
        c6(19, 1) = -0.9
        c6(20, 0) = -0.87
        c6(20, 1) = -0.957
        c6(21, 0) = -0.937
        c6(21, 1) = -1.04
        c6(22, 0) = -0.986
        c6(22, 1) = -1.12
        c6(23, 0) = -1.07
        c6(23, 1) = -1.2
        c6(24, 0) = -1.16
        c6(24, 1) = -1.31
        c6(25, 0) = -1.27
        c6(25, 1) = -1.43

        c7(1, 0) = 0.212
        c7(1, 1) = 0.191
        c7(2, 0) = 0.236
        c7(2, 1) = 0.207
        c7(3, 0) = 0.234
        c7(3, 1) = 0.212
        c7(4, 0) = 0.228
        c7(4, 1) = 0.216
        c7(5, 0) = 0.214
        c7(5, 1) = 0.213
        c7(6, 0) = 0.191
        c7(6, 1) = 0.201
        c7(7, 0) = 0.164
        c7(7, 1) = 0.178
        c7(8, 0) = 0.133
        c7(8, 1) = 0.148
        c7(9, 0) = 0.105
        c7(9, 1) = 0.116
        c7(10, 0) = 0.0831
        c7(10, 1) = 0.0916
        c7(11, 0) = 0.0679
        c7(11, 1) = 0.0738
        c7(12, 0) = 0.0563
        c7(12, 1) = 0.0634
        c7(13, 0) = 0.0487
        c7(13, 1) = 0.0558
        c7(14, 0) = 0.0448
        c7(14, 1) = 0.0503
        c7(15, 0) = 0.0444
        c7(15, 1) = 0.047
        c7(16, 0) = 0.043
        c7(16, 1) = 0.0482
        c7(17, 0) = 0.0435
        c7(17, 1) = 0.0498
        c7(18, 0) = 0.0467
        c7(18, 1) = 0.0541
        c7(19, 0) = 0.0519
        c7(19, 1) = 0.0579
        c7(20, 0) = 0.0605
        c7(20, 1) = 0.0676
        c7(21, 0) = 0.0707
        c7(21, 1) = 0.08
        c7(22, 0) = 0.0786
        c7(22, 1) = 0.0954
        c7(23, 0) = 0.0895
        c7(23, 1) = 0.11
        c7(24, 0) = 0.102
        c7(24, 1) = 0.121
        c7(25, 0) = 0.116
        c7(25, 1) = 0.136

        c8(1, 0) = -0.301
        c8(1, 1) = -0.087
        c8(2, 0) = -0.654
        c8(2, 1) = -0.408
        c8(3, 0) = -0.543
        c8(3, 1) = -0.437
        c8(4, 0) = -0.351
        c8(4, 1) = -0.391
        c8(5, 0) = -0.139
        c8(5, 1) = -0.21
        c8(6, 0) = 0.107
        c8(6, 1) = -0.0319
        c8(7, 0) = 0.214
        c8(7, 1) = 0.1
        c8(8, 0) = 0.337
        c8(8, 1) = 0.285
        c8(9, 0) = 0.427
        c8(9, 1) = 0.343
        c8(10, 0) = 0.562
        c8(10, 1) = 0.516
        c8(11, 0) = 0.606
        c8(11, 1) = 0.508
        c8(12, 0) = 0.614
        c8(12, 1) = 0.581
        c8(13, 0) = 0.61
        c8(13, 1) = 0.65
        c8(14, 0) = 0.739
        c8(14, 1) = 0.684
        c8(15, 0) = 0.884
        c8(15, 1) = 0.667
        c8(16, 0) = 0.788
        c8(16, 1) = 0.677
        c8(17, 0) = 0.775
        c8(17, 1) = 0.708
        c8(18, 0) = 0.826
        c8(18, 1) = 0.792
        c8(19, 0) = 0.856
        c8(19, 1) = 0.821
        c8(20, 0) = 0.921
        c8(20, 1) = 0.867
        c8(21, 0) = 0.952
        c8(21, 1) = 0.867
        c8(22, 0) = 0.968
        c8(22, 1) = 0.891
        c8(23, 0) = 1.0
        c8(23, 1) = 0.845
        c8(24, 0) = 1.01
        c8(24, 1) = 0.734
        c8(25, 0) = 0.979
        c8(25, 1) = 0.634

        c9(1, 0) = -0.0653
        c9(1, 1) = -0.0829
        c9(2, 0) = -0.055
        c9(2, 1) = -0.0577
        c9(3, 0) = -0.0645
        c9(3, 1) = -0.0587
        c9(4, 0) = -0.0813
        c9(4, 1) = -0.0675
        c9(5, 0) = -0.0984
        c9(5, 1) = -0.09
        c9(6, 0) = -0.117
        c9(6, 1) = -0.107
        c9(7, 0) = -0.121
        c9(7, 1) = -0.115
        c9(8, 0) = -0.127
        c9(8, 1) = -0.132
        c9(9, 0) = -0.13
        c9(9, 1) = -0.132
        c9(10, 0) = -0.144
        c9(10, 1) = -0.15
        c9(11, 0) = -0.146
        c9(11, 1) = -0.143
        c9(12, 0) = -0.143
        c9(12, 1) = -0.149
        c9(13, 0) = -0.139
        c9(13, 1) = -0.156
        c9(14, 0) = -0.156
        c9(14, 1) = -0.158
        c9(15, 0) = -0.175
        c9(15, 1) = -0.155
        c9(16, 0) = -0.159
        c9(16, 1) = -0.156
        c9(17, 0) = -0.156
        c9(17, 1) = -0.159
        c9(18, 0) = -0.162
        c9(18, 1) = -0.17
        c9(19, 0) = -0.166
        c9(19, 1) = -0.172
        c9(20, 0) = -0.173
        c9(20, 1) = -0.179
        c9(21, 0) = -0.177
        c9(21, 1) = -0.179
        c9(22, 0) = -0.177
        c9(22, 1) = -0.18
        c9(23, 0) = -0.18
        c9(23, 1) = -0.172
        c9(24, 0) = -0.182
        c9(24, 1) = -0.156
        c9(25, 0) = -0.177
        c9(25, 1) = -0.141

        c10(1, 0) = -0.000448
        c10(1, 1) = -0.00063
        c10(2, 0) = -0.0000485
        c10(2, 1) = -0.000512
        c10(3, 0) = -0.0000323
        c10(3, 1) = -0.000433
        c10(4, 0) = -0.000123
        c10(4, 1) = -0.000388
        c10(5, 0) = -0.000317
        c10(5, 1) = -0.000415
        c10(6, 0) = -0.000579
        c10(6, 1) = -0.000548
        c10(7, 0) = -0.000847
        c10(7, 1) = -0.000772
        c10(8, 0) = -0.00105
        c10(8, 1) = -0.00099
        c10(9, 0) = -0.00115
        c10(9, 1) = -0.00113
        c10(10, 0) = -0.00118
        c10(10, 1) = -0.00118
        c10(11, 0) = -0.00113
        c10(11, 1) = -0.00114
        c10(12, 0) = -0.00106
        c10(12, 1) = -0.00105
        c10(13, 0) = -0.000954
        c10(13, 1) = -0.000955
        c10(14, 0) = -0.000851
        c10(14, 1) = -0.000859
        c10(15, 0) = -0.00077
        c10(15, 1) = -0.000768
        c10(16, 0) = -0.000695
        c10(16, 1) = -0.000676
        c10(17, 0) = -0.000579
        c10(17, 1) = -0.000575
        c10(18, 0) = -0.000486
        c10(18, 1) = -0.000489
        c10(19, 0) = -0.000433
        c10(19, 1) = -0.000407
        c10(20, 0) = -0.000375
        c10(20, 1) = -0.000343
        c10(21, 0) = -0.000322
        c10(21, 1) = -0.000286
        c10(22, 0) = -0.000282
        c10(22, 1) = -0.00026
        c10(23, 0) = -0.000231
        c10(23, 1) = -0.000245
        c10(24, 0) = -0.000201
        c10(24, 1) = -0.000196
        c10(25, 0) = -0.000176
        c10(25, 1) = -0.000161

        ' blin is the linear site slope multiplied by ln(Vs30 / 760) in F2. It applies to every
        ' soil code except 0.
        blin(1) = -0.361
        blin(2) = -0.33
        blin(3) = -0.322
        blin(4) = -0.314
        blin(5) = -0.286
        blin(6) = -0.249
        blin(7) = -0.232
        blin(8) = -0.25
        blin(9) = -0.26
        blin(10) = -0.28
        blin(11) = -0.306
        blin(12) = -0.39
        blin(13) = -0.445
        blin(14) = -0.5
        blin(15) = -0.6
        blin(16) = -0.67
        blin(17) = -0.69
        blin(18) = -0.7
        blin(19) = -0.711
        blin(20) = -0.726
        blin(21) = -0.73
        blin(22) = -0.734
        blin(23) = -0.74
        blin(24) = -0.745
        blin(25) = -0.752

        ' b1 is the full slope used when Vs30 is 180 or less. For Vs30 between 180 and 300 it is
        ' blended with b2.
        b1(1) = -0.641
        b1(2) = -0.624
        b1(3) = -0.618
        b1(4) = -0.609
        b1(5) = -0.643
        b1(6) = -0.642
        b1(7) = -0.637
        b1(8) = -0.595
        b1(9) = -0.56
        b1(10) = -0.528
        b1(11) = -0.521
        b1(12) = -0.518
        b1(13) = -0.513
        b1(14) = -0.508
        b1(15) = -0.495
        b1(16) = -0.48
        b1(17) = -0.465
        b1(18) = -0.44
        b1(19) = -0.421
        b1(20) = -0.395
        b1(21) = -0.375
        b1(22) = -0.355
        b1(23) = -0.33
        b1(24) = -0.31
        b1(25) = -0.3

        ' b2 is zero from row 18 on, so at those periods code 3 (Vs30 = 525) gets perioddep = 0,
        ' and code 4 reduces to b1 times the log ratio.
        b2(1) = -0.144
        b2(2) = -0.115
        b2(3) = -0.108
        b2(4) = -0.105
        b2(5) = -0.105
        b2(6) = -0.105
        b2(7) = -0.117
        b2(8) = -0.132
        b2(9) = -0.14
        b2(10) = -0.185
        b2(11) = -0.185
        b2(12) = -0.16
        b2(13) = -0.13
        b2(14) = -0.095
        b2(15) = -0.06
        b2(16) = -0.031
        b2(17) = -0.002
        b2(18) = 0.0
        b2(19) = 0.0
        b2(20) = 0.0
        b2(21) = 0.0
        b2(22) = 0.0
        b2(23) = 0.0
        b2(24) = 0.0
        b2(25) = 0.0
    End Sub

    Public Sub New()
        MyBase.New()
        ' Keys 0 to 4 are the soil codes that the Select Case in getAccelerationIndexedPeriod maps
        ' to a Vs30 value.
        Dim DicSoil As New Hashtable

        DicSoil.Clear()
        DicSoil.Add(0, "Hard rock")
        DicSoil.Add(1, "NEHRP A")
        DicSoil.Add(2, "NEHRP B")
        DicSoil.Add(3, "NEHRP C")
        DicSoil.Add(4, "NEHRP D")
        Dim p As New Parametros.Parameters.ParEnumerated(nomsoiltype, DicSoil, 0, "")
        ' The parameter is stored under p.Name. The calculation reads it back through
        ' Parameter(nomsoiltype) and converts its value with CInt.
        Me.mvarParameters.Add(p.Name, p)

        Me.mvarUserName = "Empty name"
        ' ReDim to numP yields 26 slots. Slot 0 is left at 0.0, and slots 1 to 25 hold the periods
        ' whose coefficients sit in the same table rows.
        ReDim Me.mvarPeriodo(numP)
        Me.mvarPeriodo(1) = 0.01
        Me.mvarPeriodo(2) = 0.025
        Me.mvarPeriodo(3) = 0.031
        Me.mvarPeriodo(4) = 0.04
        Me.mvarPeriodo(5) = 0.05
        Me.mvarPeriodo(6) = 0.063
        Me.mvarPeriodo(7) = 0.079
        Me.mvarPeriodo(8) = 0.1
        Me.mvarPeriodo(9) = 0.125
        Me.mvarPeriodo(10) = 0.158
        Me.mvarPeriodo(11) = 0.199
        Me.mvarPeriodo(12) = 0.251
        Me.mvarPeriodo(13) = 0.315
        Me.mvarPeriodo(14) = 0.397
        Me.mvarPeriodo(15) = 0.5
        Me.mvarPeriodo(16) = 0.629
        Me.mvarPeriodo(17) = 0.794
        Me.mvarPeriodo(18) = 1.0
        Me.mvarPeriodo(19) = 1.25
        Me.mvarPeriodo(20) = 1.59
        Me.mvarPeriodo(21) = 2.0
        Me.mvarPeriodo(22) = 2.5
        Me.mvarPeriodo(23) = 3.13
        Me.mvarPeriodo(24) = 4.0
        Me.mvarPeriodo(25) = 5.0
    End Sub

#End Region

#Region " Interface implementation "

    Public ReadOnly Property ShortName() As String Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.ShortName
        Get
            ShortName = "Atkinson and Boore (2006)"
        End Get
    End Property

    Public ReadOnly Property BriefDescription() As String Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.BriefDescription
        Get
            BriefDescription = "Atkinson and Boore (2006); Gail M. Atkinson and David M. Boore; Earthquake Ground-Motion Prediction Equations for Eastern North America; Bulletin of the Seismological Society of America, Vol. 96, No. 6, pp. 2181–2205, doi: 10.1785/0120050245; December 2006."
        End Get
    End Property

    ''' <summary>
    ''' The value reported here is the same distance kind that getAccelerationIndexedPeriod asks the
    ''' hypocenter for.
    ''' </summary>
    Public ReadOnly Property DistanceType() As Enumeraciones.Enumeraciones.TipoDistancia Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.DistanceType
        Get
            DistanceType = Enumeraciones.Enumeraciones.TipoDistancia.JyB
        End Get
    End Property

    ''' <summary>
    ''' The range properties only report validity limits. getAccelerationIndexedPeriod does not
    ''' clamp magnitude to them, and applies MinimumValidDistance only inside the Z1 and Z3 log terms.
    ''' </summary>
    Public ReadOnly Property MinimumValidDistance() As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
        Get
            MinimumValidDistance = 1.0
        End Get
    End Property

    Public ReadOnly Property MaximumValidDistance() As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
        Get
            MaximumValidDistance = 1000.0
        End Get
    End Property

    Public ReadOnly Property MinimumValidMagnitude() As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
        Get
            MinimumValidMagnitude = 3.5
        End Get
    End Property

    Public ReadOnly Property MaximumValidMagnitude() As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
        Get
            MaximumValidMagnitude = 8.0
        End Get
    End Property

    ''' <summary>
    ''' Each read returns a new Acceleration object.
    ''' </summary>
    Public ReadOnly Property PhysicalDimension() As Dimensione Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.PhysicalDimension
        Get
            PhysicalDimension = New Acceleration
        End Get
    End Property

    Public ReadOnly Property OriginalUnits() As String Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.OriginalUnits
        Get
            OriginalUnits = "cm/s^2"
        End Get
    End Property

    ''' <summary>
    ''' This matches the LogNormal variable that getAccelerationIndexedPeriod returns.
    ''' </summary>
    Public ReadOnly Property ResidualDistribution() As TipoDistribucion Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.ResidualDistribution
        Get
            ResidualDistribution = TipoDistribucion.LogNormal
        End Get
    End Property

    Public ReadOnly Property TectonicRegion() As Enumeraciones.Enumeraciones.TectonicRegime Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.TectonicRegion
        Get
            TectonicRegion = Enumeraciones.Enumeraciones.TectonicRegime.Stable_Continental
        End Get
    End Property

    Public Overrides Function getAccelerationIndexedPeriod(I As Integer, Site As PointType, hypocenter As Hypocenter) As VariableAleatoria Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.getAccelerationIndexedPeriod

        paramsoiltype = CInt(Me.Parameter(nomsoiltype).Value)

        ' F1 is the column index into the c tables: 0 for hard rock and 1 for the other codes.
        Dim F1 As Integer
        Dim F2 As Double
        Dim Z1 As Double, Z3 As Double, Z4 As Double
        Dim mw As Double = hypocenter.Magnitud
        ' Rjb feeds both the three Z terms and the linear c10 * Rjb term.
        Dim Rjb As Double = hypocenter.GetDistance(Site, Enumeraciones.Enumeraciones.TipoDistancia.JyB)
        Dim Rh1 As Double, Rh2 As Double, Rh3 As Double, Vref As Double, Vsb As Double, Vo As Double, pgaBC As Double
        Dim ArXLnA As New VariableAleatoria(TipoDistribucion.LogNormal)
        Dim perioddep As Double
        Dim Vs30 As Double

        ' Codes 0 and 1 share Vs30 = 1880, but they still differ, because code 1 uses table column
        ' 1 and gets a non-zero F2.
        Select Case paramsoiltype
            Case 0
                Vs30 = 1880.0
            Case 1
                Vs30 = 1880.0
            Case 2
                Vs30 = 1070.0
            Case 3
                Vs30 = 525.0
            Case 4
                Vs30 = 255.0
        End Select

        ' These three distances are the breakpoints of the piecewise distance scaling: Z1 is
        ' active inside 10 km, Z3 grows up to 70 km, and Z4 starts beyond 140 km.
        Rh1 = 10.0
        Rh2 = 70.0
        Rh3 = 140.0

        ' Z1 is floored at 0 and the distance inside it at MinimumValidDistance. For Rjb = 5, Z1 =
        ' log10(10 / 5) = 0.301. For Rjb of 10 or more, Z1 = 0.
        Z1 = Max(Log((Rh1 / Max(Rjb, MinimumValidDistance)), 10), 0.0)
        ' Z3 is capped at log10(70) = 1.845. For Rjb = 5, Z3 = 0.699. For Rjb = 200, Z3 = 1.845.
        Z3 = Min(Log(Max(Rjb, MinimumValidDistance), 10), Log(Rh2, 10))
        ' Z4 has no floor on the distance itself, but Log of 0 is negative infinity and Max
        ' returns 0, so Rjb = 0 still gives Z4 = 0. For Rjb = 200, Z4 = log10(200 / 140) = 0.155.
        Z4 = Max(Log(Rjb / Rh3, 10), 0.0)
        Vsb = 180.0
        Vo = 300.0
        Vref = 760.0

        ' Piecewise slope of the site term in Vs30, using Vsb = 180, Vo = 300 and Vref = 760.
        ' Above Vref it is 0, so Vs30 = 1880 (codes 0 and 1) gives perioddep = 0.
        If Vs30 <= Vsb Then
            perioddep = b1(I)
        ElseIf Vs30 > Vsb And Vs30 <= Vo Then
            ' For code 4 (Vs30 = 255) and I = 1, the ratio is ln(0.85) / ln(0.6) = 0.318. That
            ' gives perioddep = (-0.641 + 0.144) * 0.318 - 0.144 = -0.302.
            perioddep = (b1(I) - b2(I)) * Log((Vs30 / Vo)) / Log((Vsb / Vo)) + b2(I)
        ElseIf Vs30 > Vo And Vs30 <= Vref Then
            ' For Vs30 = 525, the ratio Log(525 / 760) / Log(300 / 760) = -0.370 / -0.930 =
            ' 0.398. With I = 1, b2 = -0.144 and perioddep = 0.398 * -0.144 = -0.057.
            perioddep = b2(I) * Log(Vs30 / Vref) / Log(Vo / Vref)
        ElseIf Vs30 > Vref Then
            perioddep = 0.0
        End If

        ' The column choice here and the site term below both branch on code 0 alone. Every other
        ' code uses column 1 plus F2.
        If (paramsoiltype = 0) Then
            F1 = 0
        Else
            F1 = 1
        End If

        If (paramsoiltype = 0) Then
            pgaBC = 0.0
        Else
            pgaBC = 10 ^ (c1(1, 1) + c2(1, 1) * mw + c3(1, 1) * mw ^ 2 + (c4(1, 1) + c5(1, 1) * mw) * Z3 + (c6(1, 1) + c7(1, 1) * mw) * Z4 + (c8(1, 1) + c9(1, 1) * mw) * Z1 + c10(1, 1) * Rjb)
        End If

        ' Hard rock gets no site term. For the other codes, F2 = log10(exp(blin * ln(Vs30 / 760) +
        ' perioddep * ln(x))). Log10(Exp(v)) returns v / ln 10 for finite v.
        If (paramsoiltype = 0) Then
            F2 = 0.0
        Else
            ' When pgaBC is 60 or less, the second factor is fixed at ln(0.6) = -0.511. Above
            ' 60 it becomes ln(pgaBC / 100), which is positive once pgaBC exceeds 100.
            If (pgaBC <= 60) Then
                ' For code 1 (Vs30 = 1880) and I = 1: F2 = log10(exp(-0.361 * ln(2.474) + 0)) =
                ' -0.327 / 2.303 = -0.142.
                F2 = Log10(Exp(blin(I) * Log(Vs30 / Vref) + perioddep * Log((0.6))))
            Else
                ' With pgaBC = 347, code 3 and I = 1: -0.361 * ln(525 / 760) = 0.134, and -0.057 *
                ' ln(3.47) = -0.071. The sum 0.063 divided by ln 10 gives F2 = 0.027.
                F2 = Log10(Exp(blin(I) * Log(Vs30 / Vref) + perioddep * Log((pgaBC / 100))))
            End If
        End If

        ' This is the log10 median. For code 0, I = 1, mw = 6 and Rjb = 10, it is 0.907 + 5.898 -
        ' 2.376 - 1.746 - 0.0045 + 0 = 2.679.
        ArXLnA.Central = c1(I, F1) + c2(I, F1) * mw + c3(I, F1) * mw ^ 2 + (c4(I, F1) + c5(I, F1) * mw) * Z3 + (c6(I, F1) + c7(I, F1) * mw) * Z4 + (c8(I, F1) + c9(I, F1) * mw) * Z1 + c10(I, F1) * Rjb + F2

        ' Converting out of log10 turns the example value 2.679 into a median of about 477.
        ArXLnA.Central = 10 ^ (ArXLnA.Central)
        ' The dispersion is the natural log of this constant factor, about 0.691. It is the same
        ' for every period, soil code, magnitude and distance.
        ArXLnA.Dispersion = Log(1.9952623149688795)

        getAccelerationIndexedPeriod = ArXLnA

    End Function

#End Region

End Class
