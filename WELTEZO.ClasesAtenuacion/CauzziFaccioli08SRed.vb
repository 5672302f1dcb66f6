' Declares the state of a serializable attenuation model: shared two-dimensional coefficient and
' sigma tables, plus per-instance site and source parameters used by the other parts of this
' partial class.
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.NewAttenuation.AttenuationClasses

<Serializable()> _
Partial Public Class CauzziFaccioli08SRed
    Inherits BaseAttenuation
    Implements IAttenuationModel

    ''' <summary>
    ''' Shared, so every instance reads the same parameter-name strings.
    ''' </summary>
    Private Shared nomParDamping As String

    Private Shared nomParSoil As String

    Private Shared nomParFault As String

    Private Shared nomParVS30 As String

    ''' <summary>
    ''' Shared arrays are not serialized with an object, and any change to them affects every
    ''' instance.
    ''' </summary>
    Private Shared a_1(,) As Double


    Private Shared a_2(,) As Double


    Private Shared a_3(,) As Double


    Private Shared a_N(,) As Double


    Private Shared a_R(,) As Double


    Private Shared a_S(,) As Double

    Private Shared a_B(,) As Double


    Private Shared a_C(,) As Double


    Private Shared a_D(,) As Double


    Private Shared sigma_TM(,) As Double


    Private Shared sigma_TU(,) As Double


    Private Shared b_V(,) As Double


    Private Shared V_a(,) As Double


    ''' <summary>
    ''' Instance fields, unlike the tables, are serialized with each object.
    ''' </summary>
    Protected paramVs30 As Double

    Protected paramSoilType As Integer
    Private Const NumPeriodo As Integer = 401
    Protected paramFaultType As Integer

    Protected paramDamping As Integer


End Class
