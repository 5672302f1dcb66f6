' Computes the median acceleration and its lognormal dispersion for one hypocenter and site, using
' period-indexed coefficient tables that the shared constructor fills once for the class. The
' instance constructor registers two enumerated user parameters, fault type and soil type, and
' sets a list of thirteen periods whose positions 1 to 13 line up with the table rows.
' getAccelerationIndexedPeriod reads both parameters by the names held in mvarNombresParametros.
' It then picks a rock or soil formula, and a small- or large-magnitude table split at Mw 6.5, and
' returns the result as a lognormal random variable. The read-only properties report the distance
' type, units, residual distribution and validity ranges that the formula assumes.
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Parametros
Imports Crisis.Geometry
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.Enumeraciones
Imports System.Math


''' <summary>
''' Instances hold only the parameter settings and the period list. All coefficients live in Shared
''' arrays, which are not part of an instance's serialized state; the shared constructor rebuilds
''' them when the type loads.
''' </summary>
<Serializable()>
Public Class Sadigh97
    Inherits BaseAttenuation
    Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel


    ''' <summary>
    ''' Parameter names use slots 1 and 2, and slot 0 stays unused. The same strings register the
    ''' parameters in Sub New and look them up in getAccelerationIndexedPeriod, so editing one entry
    ''' here renames both sides together.
    ''' </summary>
    Private Shared mvarNombresParametros(2) As String


    ''' <summary>
    ''' Every table below is declared with upper bound numPer, giving slots 0 to 13, of which only 1
    ''' to 13 are filled. Shared initializers run in textual order, so this declaration must stay
    ''' above the arrays. If it were moved below them, the arrays would get bound 0 and the first
    ''' write to index 1 in the shared constructor would throw.
    ''' </summary>
    Private Shared numPer As Integer = 13

    ''' <summary>
    ''' Rock coefficients for Mw up to 6.5, with one row per period index. C5 and C6 build the
    ''' distance offset K = Exp(C5 + C6*Mw), and C7 scales Log(r + 2). S1, S2 and Smin give the
    ''' dispersion for both magnitude ranges on rock.
    ''' </summary>
    Private Shared C1_Rock(numPer), C2_Rock(numPer), C3_Rock(numPer), C4_Rock(numPer), C5_Rock(numPer), C6_Rock(numPer), C7_Rock(numPer), S1_Rock(numPer), S2_Rock(numPer), Smin_Rock(numPer) As Double
    ''' <summary>
    ''' Rock coefficients for Mw above 6.5. There are no S arrays for this range, so the dispersion
    ''' still comes from S1_Rock, S2_Rock and Smin_Rock.
    ''' </summary>
    Private Shared C1_Rock_Large(numPer), C2_Rock_Large(numPer), C3_Rock_Large(numPer), C4_Rock_Large(numPer), C5_Rock_Large(numPer), C6_Rock_Large(numPer), C7_Rock_Large(numPer) As Double

    ''' <summary>
    ''' Deep-soil coefficients for the strike-slip/normal option with Mw up to 6.5. The soil formula
    ''' uses these letters differently from rock: C4 multiplies Exp(C5*Mw) to form the distance
    ''' offset, C6 is a plain additive period term, and C7 multiplies (8.5 - Mw)^2.5.
    ''' </summary>
    Private Shared C1_SoilSS(numPer), C2_SoilSS(numPer), C3_SoilSS(numPer), C4_SoilSS(numPer), C5_SoilSS(numPer), C6_SoilSS(numPer), C7_SoilSS(numPer), S1_SoilSS(numPer), S2_SoilSS(numPer), Smin_SoilSS(numPer) As Double
    ''' <summary>
    ''' Only C4 and C5 differ from the small-magnitude soil table. The dispersion for this range is
    ''' taken from the SoilSS S arrays.
    ''' </summary>
    Private Shared C1_SoilSS_Large(numPer), C2_SoilSS_Large(numPer), C3_SoilSS_Large(numPer), C4_SoilSS_Large(numPer), C5_SoilSS_Large(numPer), C6_SoilSS_Large(numPer), C7_SoilSS_Large(numPer) As Double

    ''' <summary>
    ''' Deep-soil coefficients for the reverse/thrust option. Compared with SoilSS, C1 is -1.92
    ''' instead of -2.17, and C6 differs from period index 6 onward. The S arrays hold the same
    ''' values as in SoilSS.
    ''' </summary>
    Private Shared C1_SoilRev(numPer), C2_SoilRev(numPer), C3_SoilRev(numPer), C4_SoilRev(numPer), C5_SoilRev(numPer), C6_SoilRev(numPer), C7_SoilRev(numPer), S1_SoilRev(numPer), S2_SoilRev(numPer), Smin_SoilRev(numPer) As Double
    Private Shared C1_SoilRev_Large(numPer), C2_SoilRev_Large(numPer), C3_SoilRev_Large(numPer), C4_SoilRev_Large(numPer), C5_SoilRev_Large(numPer), C6_SoilRev_Large(numPer), C7_SoilRev_Large(numPer) As Double


    ''' <summary>
    ''' Runs once before the first instance is built, so Sub New can already read the names in
    ''' mvarNombresParametros. Row i of every table pairs with mvarPeriodo(i) set in Sub New. Adding
    ''' or reordering a period therefore needs the same change in all table groups, in numPer and in
    ''' the period list.
    ''' </summary>
    Shared Sub New()
        mvarNombresParametros(1) = "Fault type"
        mvarNombresParametros(2) = "Soil type"

        ' Across the rock rows, C2, C5, C6 and S2 are constant, so the period dependence comes
        ' from C1, C3, C4, C7, S1 and Smin.
        C1_Rock(1) = -0.624 : C2_Rock(1) = 1 : C3_Rock(1) = 0 : C4_Rock(1) = -2.1 : C5_Rock(1) = 1.29649 : C6_Rock(1) = 0.25 : C7_Rock(1) = 0 : S1_Rock(1) = 1.39 : S2_Rock(1) = -0.14 : Smin_Rock(1) = 0.3806
        C1_Rock(2) = 0.11 : C2_Rock(2) = 1 : C3_Rock(2) = 0.006 : C4_Rock(2) = -2.128 : C5_Rock(2) = 1.29649 : C6_Rock(2) = 0.25 : C7_Rock(2) = -0.082 : S1_Rock(2) = 1.4 : S2_Rock(2) = -0.14 : Smin_Rock(2) = 0.3906
        C1_Rock(3) = 0.275 : C2_Rock(3) = 1 : C3_Rock(3) = 0.006 : C4_Rock(3) = -2.148 : C5_Rock(3) = 1.29649 : C6_Rock(3) = 0.25 : C7_Rock(3) = -0.041 : S1_Rock(3) = 1.41 : S2_Rock(3) = -0.14 : Smin_Rock(3) = 0.4006
        C1_Rock(4) = 0.153 : C2_Rock(4) = 1 : C3_Rock(4) = -0.004 : C4_Rock(4) = -2.08 : C5_Rock(4) = 1.29649 : C6_Rock(4) = 0.25 : C7_Rock(4) = 0 : S1_Rock(4) = 1.43 : S2_Rock(4) = -0.14 : Smin_Rock(4) = 0.4206
        C1_Rock(5) = -0.057 : C2_Rock(5) = 1 : C3_Rock(5) = -0.017 : C4_Rock(5) = -2.02 : C5_Rock(5) = 1.29649 : C6_Rock(5) = 0.25 : C7_Rock(5) = 0 : S1_Rock(5) = 1.45 : S2_Rock(5) = -0.14 : Smin_Rock(5) = 0.4406
        C1_Rock(6) = -0.298 : C2_Rock(6) = 1 : C3_Rock(6) = -0.028 : C4_Rock(6) = -1.99 : C5_Rock(6) = 1.29649 : C6_Rock(6) = 0.25 : C7_Rock(6) = 0 : S1_Rock(6) = 1.48 : S2_Rock(6) = -0.14 : Smin_Rock(6) = 0.4706
        C1_Rock(7) = -0.588 : C2_Rock(7) = 1 : C3_Rock(7) = -0.04 : C4_Rock(7) = -1.945 : C5_Rock(7) = 1.29649 : C6_Rock(7) = 0.25 : C7_Rock(7) = 0 : S1_Rock(7) = 1.5 : S2_Rock(7) = -0.14 : Smin_Rock(7) = 0.4906
        C1_Rock(8) = -1.208 : C2_Rock(8) = 1 : C3_Rock(8) = -0.05 : C4_Rock(8) = -1.865 : C5_Rock(8) = 1.29649 : C6_Rock(8) = 0.25 : C7_Rock(8) = 0 : S1_Rock(8) = 1.52 : S2_Rock(8) = -0.14 : Smin_Rock(8) = 0.5106
        C1_Rock(9) = -1.705 : C2_Rock(9) = 1 : C3_Rock(9) = -0.055 : C4_Rock(9) = -1.8 : C5_Rock(9) = 1.29649 : C6_Rock(9) = 0.25 : C7_Rock(9) = 0 : S1_Rock(9) = 1.53 : S2_Rock(9) = -0.14 : Smin_Rock(9) = 0.5206
        C1_Rock(10) = -2.407 : C2_Rock(10) = 1 : C3_Rock(10) = -0.065 : C4_Rock(10) = -1.725 : C5_Rock(10) = 1.29649 : C6_Rock(10) = 0.25 : C7_Rock(10) = 0 : S1_Rock(10) = 1.53 : S2_Rock(10) = -0.14 : Smin_Rock(10) = 0.5206
        C1_Rock(11) = -2.945 : C2_Rock(11) = 1 : C3_Rock(11) = -0.07 : C4_Rock(11) = -1.67 : C5_Rock(11) = 1.29649 : C6_Rock(11) = 0.25 : C7_Rock(11) = 0 : S1_Rock(11) = 1.53 : S2_Rock(11) = -0.14 : Smin_Rock(11) = 0.5206
        C1_Rock(12) = -3.7 : C2_Rock(12) = 1 : C3_Rock(12) = -0.08 : C4_Rock(12) = -1.61 : C5_Rock(12) = 1.29649 : C6_Rock(12) = 0.25 : C7_Rock(12) = 0 : S1_Rock(12) = 1.53 : S2_Rock(12) = -0.14 : Smin_Rock(12) = 0.5206
        C1_Rock(13) = -4.23 : C2_Rock(13) = 1 : C3_Rock(13) = -0.1 : C4_Rock(13) = -1.57 : C5_Rock(13) = 1.29649 : C6_Rock(13) = 0.25 : C7_Rock(13) = 0 : S1_Rock(13) = 1.53 : S2_Rock(13) = -0.14 : Smin_Rock(13) = 0.5206

        ' Each large-magnitude rock row equals its small-magnitude row with C1 lowered by 0.65
        ' (row 1 goes from -0.624 to -1.274), C2 raised to 1.1, and C5 and C6 replaced. C3, C4 and
        ' C7 are unchanged.
        C1_Rock_Large(1) = -1.274 : C2_Rock_Large(1) = 1.1 : C3_Rock_Large(1) = 0 : C4_Rock_Large(1) = -2.1 : C5_Rock_Large(1) = -0.48451 : C6_Rock_Large(1) = 0.524 : C7_Rock_Large(1) = 0
        C1_Rock_Large(2) = -0.54 : C2_Rock_Large(2) = 1.1 : C3_Rock_Large(2) = 0.006 : C4_Rock_Large(2) = -2.128 : C5_Rock_Large(2) = -0.48451 : C6_Rock_Large(2) = 0.524 : C7_Rock_Large(2) = -0.082
        C1_Rock_Large(3) = -0.375 : C2_Rock_Large(3) = 1.1 : C3_Rock_Large(3) = 0.006 : C4_Rock_Large(3) = -2.148 : C5_Rock_Large(3) = -0.48451 : C6_Rock_Large(3) = 0.524 : C7_Rock_Large(3) = -0.041
        C1_Rock_Large(4) = -0.497 : C2_Rock_Large(4) = 1.1 : C3_Rock_Large(4) = -0.004 : C4_Rock_Large(4) = -2.08 : C5_Rock_Large(4) = -0.48451 : C6_Rock_Large(4) = 0.524 : C7_Rock_Large(4) = 0
        C1_Rock_Large(5) = -0.707 : C2_Rock_Large(5) = 1.1 : C3_Rock_Large(5) = -0.017 : C4_Rock_Large(5) = -2.02 : C5_Rock_Large(5) = -0.48451 : C6_Rock_Large(5) = 0.524 : C7_Rock_Large(5) = 0
        C1_Rock_Large(6) = -0.948 : C2_Rock_Large(6) = 1.1 : C3_Rock_Large(6) = -0.028 : C4_Rock_Large(6) = -1.99 : C5_Rock_Large(6) = -0.48451 : C6_Rock_Large(6) = 0.524 : C7_Rock_Large(6) = 0
        C1_Rock_Large(7) = -1.238 : C2_Rock_Large(7) = 1.1 : C3_Rock_Large(7) = -0.04 : C4_Rock_Large(7) = -1.945 : C5_Rock_Large(7) = -0.48451 : C6_Rock_Large(7) = 0.524 : C7_Rock_Large(7) = 0
        C1_Rock_Large(8) = -1.858 : C2_Rock_Large(8) = 1.1 : C3_Rock_Large(8) = -0.05 : C4_Rock_Large(8) = -1.865 : C5_Rock_Large(8) = -0.48451 : C6_Rock_Large(8) = 0.524 : C7_Rock_Large(8) = 0
        C1_Rock_Large(9) = -2.355 : C2_Rock_Large(9) = 1.1 : C3_Rock_Large(9) = -0.055 : C4_Rock_Large(9) = -1.8 : C5_Rock_Large(9) = -0.48451 : C6_Rock_Large(9) = 0.524 : C7_Rock_Large(9) = 0
        C1_Rock_Large(10) = -3.057 : C2_Rock_Large(10) = 1.1 : C3_Rock_Large(10) = -0.065 : C4_Rock_Large(10) = -1.725 : C5_Rock_Large(10) = -0.48451 : C6_Rock_Large(10) = 0.524 : C7_Rock_Large(10) = 0
        C1_Rock_Large(11) = -3.595 : C2_Rock_Large(11) = 1.1 : C3_Rock_Large(11) = -0.07 : C4_Rock_Large(11) = -1.67 : C5_Rock_Large(11) = -0.48451 : C6_Rock_Large(11) = 0.524 : C7_Rock_Large(11) = 0
        C1_Rock_Large(12) = -4.35 : C2_Rock_Large(12) = 1.1 : C3_Rock_Large(12) = -0.08 : C4_Rock_Large(12) = -1.61 : C5_Rock_Large(12) = -0.48451 : C6_Rock_Large(12) = 0.524 : C7_Rock_Large(12) = 0
        C1_Rock_Large(13) = -4.88 : C2_Rock_Large(13) = 1.1 : C3_Rock_Large(13) = -0.1 : C4_Rock_Large(13) = -1.57 : C5_Rock_Large(13) = -0.48451 : C6_Rock_Large(13) = 0.524 : C7_Rock_Large(13) = 0

        ' In every soil row, C1, C2, C3, C4 and C5 are the same, and only C6, C7, S1 and Smin
        ' change with period.
        C1_SoilSS(1) = -2.17 : C2_SoilSS(1) = 1 : C3_SoilSS(1) = 1.7 : C4_SoilSS(1) = 2.1863 : C5_SoilSS(1) = 0.32 : C6_SoilSS(1) = 0 : C7_SoilSS(1) = 0 : S1_SoilSS(1) = 1.52 : S2_SoilSS(1) = -0.16 : Smin_SoilSS(1) = 0.4
        C1_SoilSS(2) = -2.17 : C2_SoilSS(2) = 1 : C3_SoilSS(2) = 1.7 : C4_SoilSS(2) = 2.1863 : C5_SoilSS(2) = 0.32 : C6_SoilSS(2) = 0.4572 : C7_SoilSS(2) = 0.005 : S1_SoilSS(2) = 1.54 : S2_SoilSS(2) = -0.16 : Smin_SoilSS(2) = 0.42
        C1_SoilSS(3) = -2.17 : C2_SoilSS(3) = 1 : C3_SoilSS(3) = 1.7 : C4_SoilSS(3) = 2.1863 : C5_SoilSS(3) = 0.32 : C6_SoilSS(3) = 0.6395 : C7_SoilSS(3) = 0.005 : S1_SoilSS(3) = 1.54 : S2_SoilSS(3) = -0.16 : Smin_SoilSS(3) = 0.42
        C1_SoilSS(4) = -2.17 : C2_SoilSS(4) = 1 : C3_SoilSS(4) = 1.7 : C4_SoilSS(4) = 2.1863 : C5_SoilSS(4) = 0.32 : C6_SoilSS(4) = 0.9187 : C7_SoilSS(4) = -0.004 : S1_SoilSS(4) = 1.565 : S2_SoilSS(4) = -0.16 : Smin_SoilSS(4) = 0.445
        C1_SoilSS(5) = -2.17 : C2_SoilSS(5) = 1 : C3_SoilSS(5) = 1.7 : C4_SoilSS(5) = 2.1863 : C5_SoilSS(5) = 0.32 : C6_SoilSS(5) = 0.9547 : C7_SoilSS(5) = -0.014 : S1_SoilSS(5) = 1.58 : S2_SoilSS(5) = -0.16 : Smin_SoilSS(5) = 0.46
        C1_SoilSS(6) = -2.17 : C2_SoilSS(6) = 1 : C3_SoilSS(6) = 1.7 : C4_SoilSS(6) = 2.1863 : C5_SoilSS(6) = 0.32 : C6_SoilSS(6) = 0.9251 : C7_SoilSS(6) = -0.024 : S1_SoilSS(6) = 1.595 : S2_SoilSS(6) = -0.16 : Smin_SoilSS(6) = 0.475
        C1_SoilSS(7) = -2.17 : C2_SoilSS(7) = 1 : C3_SoilSS(7) = 1.7 : C4_SoilSS(7) = 2.1863 : C5_SoilSS(7) = 0.32 : C6_SoilSS(7) = 0.8494 : C7_SoilSS(7) = -0.033 : S1_SoilSS(7) = 1.61 : S2_SoilSS(7) = -0.16 : Smin_SoilSS(7) = 0.49
        C1_SoilSS(8) = -2.17 : C2_SoilSS(8) = 1 : C3_SoilSS(8) = 1.7 : C4_SoilSS(8) = 2.1863 : C5_SoilSS(8) = 0.32 : C6_SoilSS(8) = 0.701 : C7_SoilSS(8) = -0.051 : S1_SoilSS(8) = 1.635 : S2_SoilSS(8) = -0.16 : Smin_SoilSS(8) = 0.515
        C1_SoilSS(9) = -2.17 : C2_SoilSS(9) = 1 : C3_SoilSS(9) = 1.7 : C4_SoilSS(9) = 2.1863 : C5_SoilSS(9) = 0.32 : C6_SoilSS(9) = 0.5665 : C7_SoilSS(9) = -0.065 : S1_SoilSS(9) = 1.66 : S2_SoilSS(9) = -0.16 : Smin_SoilSS(9) = 0.54
        C1_SoilSS(10) = -2.17 : C2_SoilSS(10) = 1 : C3_SoilSS(10) = 1.7 : C4_SoilSS(10) = 2.1863 : C5_SoilSS(10) = 0.32 : C6_SoilSS(10) = 0.3235 : C7_SoilSS(10) = -0.09 : S1_SoilSS(10) = 1.69 : S2_SoilSS(10) = -0.16 : Smin_SoilSS(10) = 0.57
        C1_SoilSS(11) = -2.17 : C2_SoilSS(11) = 1 : C3_SoilSS(11) = 1.7 : C4_SoilSS(11) = 2.1863 : C5_SoilSS(11) = 0.32 : C6_SoilSS(11) = 0.1001 : C7_SoilSS(11) = -0.108 : S1_SoilSS(11) = 1.7 : S2_SoilSS(11) = -0.16 : Smin_SoilSS(11) = 0.58
        C1_SoilSS(12) = -2.17 : C2_SoilSS(12) = 1 : C3_SoilSS(12) = 1.7 : C4_SoilSS(12) = 2.1863 : C5_SoilSS(12) = 0.32 : C6_SoilSS(12) = -0.2801 : C7_SoilSS(12) = -0.139 : S1_SoilSS(12) = 1.71 : S2_SoilSS(12) = -0.16 : Smin_SoilSS(12) = 0.59
        C1_SoilSS(13) = -2.17 : C2_SoilSS(13) = 1 : C3_SoilSS(13) = 1.7 : C4_SoilSS(13) = 2.1863 : C5_SoilSS(13) = 0.32 : C6_SoilSS(13) = -0.6274 : C7_SoilSS(13) = -0.16 : S1_SoilSS(13) = 1.71 : S2_SoilSS(13) = -0.16 : Smin_SoilSS(13) = 0.59

        ' At Mw 6.5 the offsets of the two soil tables agree: 2.1863*Exp(0.32*6.5) and
        ' 0.3825*Exp(0.5882*6.5) both come to about 17.50. The switch between tables therefore
        ' causes no jump in the distance term.
        C1_SoilSS_Large(1) = -2.17 : C2_SoilSS_Large(1) = 1 : C3_SoilSS_Large(1) = 1.7 : C4_SoilSS_Large(1) = 0.3825 : C5_SoilSS_Large(1) = 0.5882 : C6_SoilSS_Large(1) = 0 : C7_SoilSS_Large(1) = 0
        C1_SoilSS_Large(2) = -2.17 : C2_SoilSS_Large(2) = 1 : C3_SoilSS_Large(2) = 1.7 : C4_SoilSS_Large(2) = 0.3825 : C5_SoilSS_Large(2) = 0.5882 : C6_SoilSS_Large(2) = 0.4572 : C7_SoilSS_Large(2) = 0.005
        C1_SoilSS_Large(3) = -2.17 : C2_SoilSS_Large(3) = 1 : C3_SoilSS_Large(3) = 1.7 : C4_SoilSS_Large(3) = 0.3825 : C5_SoilSS_Large(3) = 0.5882 : C6_SoilSS_Large(3) = 0.6395 : C7_SoilSS_Large(3) = 0.005
        C1_SoilSS_Large(4) = -2.17 : C2_SoilSS_Large(4) = 1 : C3_SoilSS_Large(4) = 1.7 : C4_SoilSS_Large(4) = 0.3825 : C5_SoilSS_Large(4) = 0.5882 : C6_SoilSS_Large(4) = 0.9187 : C7_SoilSS_Large(4) = -0.004
        C1_SoilSS_Large(5) = -2.17 : C2_SoilSS_Large(5) = 1 : C3_SoilSS_Large(5) = 1.7 : C4_SoilSS_Large(5) = 0.3825 : C5_SoilSS_Large(5) = 0.5882 : C6_SoilSS_Large(5) = 0.9547 : C7_SoilSS_Large(5) = -0.014
        C1_SoilSS_Large(6) = -2.17 : C2_SoilSS_Large(6) = 1 : C3_SoilSS_Large(6) = 1.7 : C4_SoilSS_Large(6) = 0.3825 : C5_SoilSS_Large(6) = 0.5882 : C6_SoilSS_Large(6) = 0.9251 : C7_SoilSS_Large(6) = -0.024
        C1_SoilSS_Large(7) = -2.17 : C2_SoilSS_Large(7) = 1 : C3_SoilSS_Large(7) = 1.7 : C4_SoilSS_Large(7) = 0.3825 : C5_SoilSS_Large(7) = 0.5882 : C6_SoilSS_Large(7) = 0.8494 : C7_SoilSS_Large(7) = -0.033
        C1_SoilSS_Large(8) = -2.17 : C2_SoilSS_Large(8) = 1 : C3_SoilSS_Large(8) = 1.7 : C4_SoilSS_Large(8) = 0.3825 : C5_SoilSS_Large(8) = 0.5882 : C6_SoilSS_Large(8) = 0.701 : C7_SoilSS_Large(8) = -0.051
        C1_SoilSS_Large(9) = -2.17 : C2_SoilSS_Large(9) = 1 : C3_SoilSS_Large(9) = 1.7 : C4_SoilSS_Large(9) = 0.3825 : C5_SoilSS_Large(9) = 0.5882 : C6_SoilSS_Large(9) = 0.5665 : C7_SoilSS_Large(9) = -0.065
        C1_SoilSS_Large(10) = -2.17 : C2_SoilSS_Large(10) = 1 : C3_SoilSS_Large(10) = 1.7 : C4_SoilSS_Large(10) = 0.3825 : C5_SoilSS_Large(10) = 0.5882 : C6_SoilSS_Large(10) = 0.3235 : C7_SoilSS_Large(10) = -0.09
        C1_SoilSS_Large(11) = -2.17 : C2_SoilSS_Large(11) = 1 : C3_SoilSS_Large(11) = 1.7 : C4_SoilSS_Large(11) = 0.3825 : C5_SoilSS_Large(11) = 0.5882 : C6_SoilSS_Large(11) = 0.1001 : C7_SoilSS_Large(11) = -0.108
        C1_SoilSS_Large(12) = -2.17 : C2_SoilSS_Large(12) = 1 : C3_SoilSS_Large(12) = 1.7 : C4_SoilSS_Large(12) = 0.3825 : C5_SoilSS_Large(12) = 0.5882 : C6_SoilSS_Large(12) = -0.2801 : C7_SoilSS_Large(12) = -0.139
        C1_SoilSS_Large(13) = -2.17 : C2_SoilSS_Large(13) = 1 : C3_SoilSS_Large(13) = 1.7 : C4_SoilSS_Large(13) = 0.3825 : C5_SoilSS_Large(13) = 0.5882 : C6_SoilSS_Large(13) = -0.6274 : C7_SoilSS_Large(13) = -0.16

        ' The C6 values match SoilSS for rows 1 to 5 and then diverge, for example 0.9005 against
        ' 0.9251 at row 6.
        C1_SoilRev(1) = -1.92 : C2_SoilRev(1) = 1 : C3_SoilRev(1) = 1.7 : C4_SoilRev(1) = 2.1863 : C5_SoilRev(1) = 0.32 : C6_SoilRev(1) = 0 : C7_SoilRev(1) = 0 : S1_SoilRev(1) = 1.52 : S2_SoilRev(1) = -0.16 : Smin_SoilRev(1) = 0.4
        C1_SoilRev(2) = -1.92 : C2_SoilRev(2) = 1 : C3_SoilRev(2) = 1.7 : C4_SoilRev(2) = 2.1863 : C5_SoilRev(2) = 0.32 : C6_SoilRev(2) = 0.4572 : C7_SoilRev(2) = 0.005 : S1_SoilRev(2) = 1.54 : S2_SoilRev(2) = -0.16 : Smin_SoilRev(2) = 0.42
        C1_SoilRev(3) = -1.92 : C2_SoilRev(3) = 1 : C3_SoilRev(3) = 1.7 : C4_SoilRev(3) = 2.1863 : C5_SoilRev(3) = 0.32 : C6_SoilRev(3) = 0.6395 : C7_SoilRev(3) = 0.005 : S1_SoilRev(3) = 1.54 : S2_SoilRev(3) = -0.16 : Smin_SoilRev(3) = 0.42
        C1_SoilRev(4) = -1.92 : C2_SoilRev(4) = 1 : C3_SoilRev(4) = 1.7 : C4_SoilRev(4) = 2.1863 : C5_SoilRev(4) = 0.32 : C6_SoilRev(4) = 0.9187 : C7_SoilRev(4) = -0.004 : S1_SoilRev(4) = 1.565 : S2_SoilRev(4) = -0.16 : Smin_SoilRev(4) = 0.445
        C1_SoilRev(5) = -1.92 : C2_SoilRev(5) = 1 : C3_SoilRev(5) = 1.7 : C4_SoilRev(5) = 2.1863 : C5_SoilRev(5) = 0.32 : C6_SoilRev(5) = 0.9547 : C7_SoilRev(5) = -0.014 : S1_SoilRev(5) = 1.58 : S2_SoilRev(5) = -0.16 : Smin_SoilRev(5) = 0.46
        C1_SoilRev(6) = -1.92 : C2_SoilRev(6) = 1 : C3_SoilRev(6) = 1.7 : C4_SoilRev(6) = 2.1863 : C5_SoilRev(6) = 0.32 : C6_SoilRev(6) = 0.9005 : C7_SoilRev(6) = -0.024 : S1_SoilRev(6) = 1.595 : S2_SoilRev(6) = -0.16 : Smin_SoilRev(6) = 0.475
        C1_SoilRev(7) = -1.92 : C2_SoilRev(7) = 1 : C3_SoilRev(7) = 1.7 : C4_SoilRev(7) = 2.1863 : C5_SoilRev(7) = 0.32 : C6_SoilRev(7) = 0.8285 : C7_SoilRev(7) = -0.033 : S1_SoilRev(7) = 1.61 : S2_SoilRev(7) = -0.16 : Smin_SoilRev(7) = 0.49
        C1_SoilRev(8) = -1.92 : C2_SoilRev(8) = 1 : C3_SoilRev(8) = 1.7 : C4_SoilRev(8) = 2.1863 : C5_SoilRev(8) = 0.32 : C6_SoilRev(8) = 0.6802 : C7_SoilRev(8) = -0.051 : S1_SoilRev(8) = 1.635 : S2_SoilRev(8) = -0.16 : Smin_SoilRev(8) = 0.515
        C1_SoilRev(9) = -1.92 : C2_SoilRev(9) = 1 : C3_SoilRev(9) = 1.7 : C4_SoilRev(9) = 2.1863 : C5_SoilRev(9) = 0.32 : C6_SoilRev(9) = 0.5075 : C7_SoilRev(9) = -0.065 : S1_SoilRev(9) = 1.66 : S2_SoilRev(9) = -0.16 : Smin_SoilRev(9) = 0.54
        C1_SoilRev(10) = -1.92 : C2_SoilRev(10) = 1 : C3_SoilRev(10) = 1.7 : C4_SoilRev(10) = 2.1863 : C5_SoilRev(10) = 0.32 : C6_SoilRev(10) = 0.2215 : C7_SoilRev(10) = -0.09 : S1_SoilRev(10) = 1.69 : S2_SoilRev(10) = -0.16 : Smin_SoilRev(10) = 0.57
        C1_SoilRev(11) = -1.92 : C2_SoilRev(11) = 1 : C3_SoilRev(11) = 1.7 : C4_SoilRev(11) = 2.1863 : C5_SoilRev(11) = 0.32 : C6_SoilRev(11) = -0.0526 : C7_SoilRev(11) = -0.108 : S1_SoilRev(11) = 1.7 : S2_SoilRev(11) = -0.16 : Smin_SoilRev(11) = 0.58
        C1_SoilRev(12) = -1.92 : C2_SoilRev(12) = 1 : C3_SoilRev(12) = 1.7 : C4_SoilRev(12) = 2.1863 : C5_SoilRev(12) = 0.32 : C6_SoilRev(12) = -0.4905 : C7_SoilRev(12) = -0.139 : S1_SoilRev(12) = 1.71 : S2_SoilRev(12) = -0.16 : Smin_SoilRev(12) = 0.59
        C1_SoilRev(13) = -1.92 : C2_SoilRev(13) = 1 : C3_SoilRev(13) = 1.7 : C4_SoilRev(13) = 2.1863 : C5_SoilRev(13) = 0.32 : C6_SoilRev(13) = -0.8907 : C7_SoilRev(13) = -0.16 : S1_SoilRev(13) = 1.71 : S2_SoilRev(13) = -0.16 : Smin_SoilRev(13) = 0.59

        C1_SoilRev_Large(1) = -1.92 : C2_SoilRev_Large(1) = 1 : C3_SoilRev_Large(1) = 1.7 : C4_SoilRev_Large(1) = 0.3825 : C5_SoilRev_Large(1) = 0.5882 : C6_SoilRev_Large(1) = 0 : C7_SoilRev_Large(1) = 0
        C1_SoilRev_Large(2) = -1.92 : C2_SoilRev_Large(2) = 1 : C3_SoilRev_Large(2) = 1.7 : C4_SoilRev_Large(2) = 0.3825 : C5_SoilRev_Large(2) = 0.5882 : C6_SoilRev_Large(2) = 0.4572 : C7_SoilRev_Large(2) = 0.005
        C1_SoilRev_Large(3) = -1.92 : C2_SoilRev_Large(3) = 1 : C3_SoilRev_Large(3) = 1.7 : C4_SoilRev_Large(3) = 0.3825 : C5_SoilRev_Large(3) = 0.5882 : C6_SoilRev_Large(3) = 0.6395 : C7_SoilRev_Large(3) = 0.005
        C1_SoilRev_Large(4) = -1.92 : C2_SoilRev_Large(4) = 1 : C3_SoilRev_Large(4) = 1.7 : C4_SoilRev_Large(4) = 0.3825 : C5_SoilRev_Large(4) = 0.5882 : C6_SoilRev_Large(4) = 0.9187 : C7_SoilRev_Large(4) = -0.004
        C1_SoilRev_Large(5) = -1.92 : C2_SoilRev_Large(5) = 1 : C3_SoilRev_Large(5) = 1.7 : C4_SoilRev_Large(5) = 0.3825 : C5_SoilRev_Large(5) = 0.5882 : C6_SoilRev_Large(5) = 0.9547 : C7_SoilRev_Large(5) = -0.014
        C1_SoilRev_Large(6) = -1.92 : C2_SoilRev_Large(6) = 1 : C3_SoilRev_Large(6) = 1.7 : C4_SoilRev_Large(6) = 0.3825 : C5_SoilRev_Large(6) = 0.5882 : C6_SoilRev_Large(6) = 0.9005 : C7_SoilRev_Large(6) = -0.024
        C1_SoilRev_Large(7) = -1.92 : C2_SoilRev_Large(7) = 1 : C3_SoilRev_Large(7) = 1.7 : C4_SoilRev_Large(7) = 0.3825 : C5_SoilRev_Large(7) = 0.5882 : C6_SoilRev_Large(7) = 0.8285 : C7_SoilRev_Large(7) = -0.033
        C1_SoilRev_Large(8) = -1.92 : C2_SoilRev_Large(8) = 1 : C3_SoilRev_Large(8) = 1.7 : C4_SoilRev_Large(8) = 0.3825 : C5_SoilRev_Large(8) = 0.5882 : C6_SoilRev_Large(8) = 0.6802 : C7_SoilRev_Large(8) = -0.051
        C1_SoilRev_Large(9) = -1.92 : C2_SoilRev_Large(9) = 1 : C3_SoilRev_Large(9) = 1.7 : C4_SoilRev_Large(9) = 0.3825 : C5_SoilRev_Large(9) = 0.5882 : C6_SoilRev_Large(9) = 0.5075 : C7_SoilRev_Large(9) = -0.065
        C1_SoilRev_Large(10) = -1.92 : C2_SoilRev_Large(10) = 1 : C3_SoilRev_Large(10) = 1.7 : C4_SoilRev_Large(10) = 0.3825 : C5_SoilRev_Large(10) = 0.5882 : C6_SoilRev_Large(10) = 0.2215 : C7_SoilRev_Large(10) = -0.09
        C1_SoilRev_Large(11) = -1.92 : C2_SoilRev_Large(11) = 1 : C3_SoilRev_Large(11) = 1.7 : C4_SoilRev_Large(11) = 0.3825 : C5_SoilRev_Large(11) = 0.5882 : C6_SoilRev_Large(11) = -0.0526 : C7_SoilRev_Large(11) = -0.108
        C1_SoilRev_Large(12) = -1.92 : C2_SoilRev_Large(12) = 1 : C3_SoilRev_Large(12) = 1.7 : C4_SoilRev_Large(12) = 0.3825 : C5_SoilRev_Large(12) = 0.5882 : C6_SoilRev_Large(12) = -0.4905 : C7_SoilRev_Large(12) = -0.139
        C1_SoilRev_Large(13) = -1.92 : C2_SoilRev_Large(13) = 1 : C3_SoilRev_Large(13) = 1.7 : C4_SoilRev_Large(13) = 0.3825 : C5_SoilRev_Large(13) = 0.5882 : C6_SoilRev_Large(13) = -0.8907 : C7_SoilRev_Large(13) = -0.16
    End Sub

    ''' <summary>
    ''' Builds the per-instance parameter set and the period list. mvarUserName starts as an empty
    ''' string.
    ''' </summary>
    Sub New()
        mvarUserName = ""

        Dim Opc As New Hashtable
        Opc.Clear()
        ' Keys 0 and 1 are the integers that getAccelerationIndexedPeriod tests. Only 0 is checked
        ' explicitly for both fault type and soil type, and any other value takes the second
        ' branch.
        Opc.Add(0, "Strike-slip/Normal")
        Opc.Add(1, "Reverse/Thrust")
        Dim PP As New Parameters.ParEnumerated(mvarNombresParametros(1), Opc, 0, "")
        mvarParameters.Add(PP.Name, PP)

        ' The same Hashtable is emptied and refilled with the soil options before the second
        ' parameter is built.
        Opc.Clear()
        Opc.Add(0, "Rock")
        Opc.Add(1, "Deep Soil")
        PP = New Parameters.ParEnumerated(mvarNombresParametros(2), Opc, 0, "")
        mvarParameters.Add(PP.Name, PP)

        ReDim mvarPeriodo(numPer)
        mvarPeriodo(1) = 0.0
        mvarPeriodo(2) = 0.075
        mvarPeriodo(3) = 0.1
        mvarPeriodo(4) = 0.2
        mvarPeriodo(5) = 0.3
        mvarPeriodo(6) = 0.4
        mvarPeriodo(7) = 0.5
        mvarPeriodo(8) = 0.75
        mvarPeriodo(9) = 1.0
        mvarPeriodo(10) = 1.5
        mvarPeriodo(11) = 2.0
        mvarPeriodo(12) = 3.0
        mvarPeriodo(13) = 4.0
    End Sub

    ReadOnly Property TectonicRegion As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.TectonicRegion
        Get
            TectonicRegion = Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime.Active_Shallow_Crustal
        End Get
    End Property

    ReadOnly Property BriefDescription As String Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.BriefDescription
        Get
            BriefDescription = "Model by Sadigh at al, 1997, for shallow earthquakes, based primarily on California earthquakes"
        End Get
    End Property


    ''' <summary>
    ''' This must match the distance type passed to GetDistance in getAccelerationIndexedPeriod.
    ''' Both use JyB, so the reported type and the distance actually computed agree.
    ''' </summary>
    ReadOnly Property DistanceType As Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.DistanceType
        Get
            DistanceType = Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia.JyB
        End Get
    End Property

    ReadOnly Property MaximumValidDistance As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
        Get
            MaximumValidDistance = 200
        End Get
    End Property

    ''' <summary>
    ''' The magnitude limits of 4 to 8 keep Mw below 8.5, where the (8.5 - Mw)^2.5 term stays real.
    ''' </summary>
    ReadOnly Property MaximumValidMagnitude As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
        Get
            MaximumValidMagnitude = 8
        End Get
    End Property

    ReadOnly Property MinimumValidDistance As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
        Get
            MinimumValidDistance = 0.01
        End Get
    End Property

    ReadOnly Property MinimumValidMagnitude As Double Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
        Get
            MinimumValidMagnitude = 4
        End Get
    End Property

    ''' <summary>
    ''' The Median returned by getAccelerationIndexedPeriod is exp of the log-scale prediction and
    ''' is expressed in these units.
    ''' </summary>
    ReadOnly Property OriginalUnits As String Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.OriginalUnits
        Get
            OriginalUnits = "g"
        End Get
    End Property

    ReadOnly Property PhysicalDimension As Dimensione Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.PhysicalDimension
        Get
            PhysicalDimension = New Acceleration
        End Get
    End Property

    ''' <summary>
    ''' Matches the Lognormal variable built at the end of getAccelerationIndexedPeriod, whose
    ''' Dispersion is the sigma of ln y.
    ''' </summary>
    ReadOnly Property ResidualDistribution As TipoDistribucion Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.ResidualDistribution
        Get
            ResidualDistribution = TipoDistribucion.Lognormal
        End Get
    End Property

    ReadOnly Property ShortName As String Implements NewAttenuation.AttenuationInterfaces.IAttenuationModel.ShortName
        Get
            ShortName = "Sadigh et al. (1997)"
        End Get
    End Property

    Public Overrides Function getAccelerationIndexedPeriod(I As Integer, Site As PointType, hypocenter As Crisis2008.Seismicity.Hypocenter) As VariableAleatoria
        'Median ground acceleration (g) on rock:
        ' Rock: Ln y = C1 + C2*Mw + C3*(8.5 - Mw)^2.5 + C4*Ln(r + exp(C5 + C6*Mw)) + C7*Ln(r + 2)
        ' (a) M<=6.5
        ' (b) M>6.5


        Dim FT As Integer = Parameter(mvarNombresParametros(1)).Value
        ' Both values are option keys set up in Sub New. Each is compared only with 0 below.
        Dim SoilT As Integer = Parameter(mvarNombresParametros(2)).Value

        Dim Mw, r As Double

        Mw = hypocenter.Magnitud
        ' r appears only inside logarithms together with a positive offset, either K or 2 on rock
        ' and C4*Exp(...) on soil. A distance of 0 therefore still gives finite values.
        r = hypocenter.GetDistance(Site, Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia.JyB)

        Dim Median As Double = 0
        Dim Sigma_Total As Double = 0
        Dim U As VariableAleatoria
        Dim meanLnY As Double = 0
        ' Distance offsets added to r inside the logarithm, one per branch. Only the variable for
        ' the chosen branch is set.
        Dim K, KL, K1, K1L, K2, K2L As Double

        ' Case 0 is rock, and every other soil value falls to Case Else and uses the deep-soil
        ' tables.
        Select Case SoilT

            Case 0 ' Rock

                ' Mw exactly 6.5 uses the small-magnitude table. At that magnitude the large table
                ' gives the same C1 + C2*Mw (5.876 for row 1) and C5 + C6*Mw (2.92149), so the
                ' median does not jump at the switch.
                If Mw <= 6.5 Then
                    K = Exp(C5_Rock(I) + C6_Rock(I) * Mw)
                    ' Example for row 1 with Mw 6 and r 10: K = Exp(2.79649) ≈ 16.387, so meanLnY
                    ' = -0.624 + 6 - 2.1*Log(26.387) ≈ -1.497, and the median is about 0.224.
                    ' Because ^ uses Math.Pow, Mw above 8.5 gives a negative base with a
                    ' fractional exponent, which returns NaN and carries through to the result.
                    meanLnY = C1_Rock(I) + C2_Rock(I) * Mw + C3_Rock(I) * (8.5 - Mw) ^ 2.5 + C4_Rock(I) * Log(r + K) + C7_Rock(I) * Log(r + 2)

                Else

                    KL = Exp(C5_Rock_Large(I) + C6_Rock_Large(I) * Mw)
                    meanLnY = C1_Rock_Large(I) + C2_Rock_Large(I) * Mw + C3_Rock_Large(I) * (8.5 - Mw) ^ 2.5 + C4_Rock_Large(I) * Log(r + KL) + C7_Rock_Large(I) * Log(r + 2)


                End If

                ' Sigma falls linearly with Mw until it reaches Smin. For row 1, Mw 6 gives 1.39 -
                ' 0.84 = 0.55, while Mw 7.5 gives 0.34, so the floor 0.3806 applies; the crossover
                ' is near Mw 7.21.
                Sigma_Total = Math.Max(S1_Rock(I) + S2_Rock(I) * Mw, Smin_Rock(I))
                ' On rock the fault option only scales the median. meanLnY and sigma are
                ' unchanged, so reverse/thrust gives 1.2 times the strike-slip/normal median with
                ' the same dispersion.
                If FT = 0 Then
                    Median = Exp(meanLnY)

                Else
                    Median = 1.2 * Exp(meanLnY)

                End If

            Case Else

                ' On soil the fault option selects a different coefficient table instead of
                ' applying a factor.
                If FT = 0 Then

                    If Mw <= 6.5 Then
                        K1 = C4_SoilSS(I) * Exp(C5_SoilSS(I) * Mw)
                        ' Example for row 1 with Mw 6 and r 10: K1 = 2.1863*Exp(1.92) ≈ 14.913, so
                        ' meanLnY = -2.17 + 6 - 1.7*Log(24.913) + 0 ≈ -1.636, and the median is
                        ' about 0.195. The distance coefficient C3 is subtracted here, whereas
                        ' rock adds a negative C4.
                        meanLnY = C1_SoilSS(I) + C2_SoilSS(I) * Mw - C3_SoilSS(I) * Log(r + K1) + C6_SoilSS(I) + C7_SoilSS(I) * (8.5 - Mw) ^ 2.5
                    Else
                        K1L = C4_SoilSS_Large(I) * Exp(C5_SoilSS_Large(I) * Mw)
                        meanLnY = C1_SoilSS_Large(I) + C2_SoilSS_Large(I) * Mw - C3_SoilSS_Large(I) * Log(r + K1L) + C6_SoilSS_Large(I) + C7_SoilSS_Large(I) * (8.5 - Mw) ^ 2.5

                    End If
                    ' Soil sigma uses the SoilSS S arrays for both magnitude ranges. For row 1 at
                    ' Mw 6 it is Max(1.52 - 0.96, 0.4) = 0.56.
                    Sigma_Total = Math.Max(S1_SoilSS(I) + S2_SoilSS(I) * Mw, Smin_SoilSS(I))

                Else

                    If Mw <= 6.5 Then
                        K2 = C4_SoilRev(I) * Exp(C5_SoilRev(I) * Mw)
                        meanLnY = C1_SoilRev(I) + C2_SoilRev(I) * Mw - C3_SoilRev(I) * Log(r + K2) + C6_SoilRev(I) + C7_SoilRev(I) * (8.5 - Mw) ^ 2.5
                    Else
                        K2L = C4_SoilRev_Large(I) * Exp(C5_SoilRev_Large(I) * Mw)
                        meanLnY = C1_SoilRev_Large(I) + C2_SoilRev_Large(I) * Mw - C3_SoilRev_Large(I) * Log(r + K2L) + C6_SoilRev_Large(I) + C7_SoilRev_Large(I) * (8.5 - Mw) ^ 2.5

                    End If
                    ' These S arrays hold the same values as SoilSS, so on soil the fault option
                    ' changes the median but not sigma.
                    Sigma_Total = Math.Max(S1_SoilRev(I) + S2_SoilRev(I) * Mw, Smin_SoilRev(I))

                End If

                ' The soil median comes straight from meanLnY with no fault factor, because the
                ' table choice already carries the fault effect.
                Median = Exp(meanLnY)

        End Select

        ' Central holds the median and Dispersion holds the sigma of ln y. A new object is created
        ' on every call.
        U = New VariableAleatoria(TipoDistribucion.Lognormal)
        U.Central = Median
        U.Dispersion = Sigma_Total

        Return U

    End Function
End Class
