' Holds the state of an attenuation model built on BaseAttenuation: custom-parameter name strings
' and two-dimensional coefficient and sigma tables shared by all instances, plus per-instance
' soil, fault, damping and Vs30 settings.
Imports Crisis2008.Seismicity
Imports Crisis2008.NewSourceGeometry
Imports Crisis.Geometry

Namespace AttenuationClasses
<Serializable()>
Partial Public Class CauzziFaccioli08
    Inherits BaseAttenuation
    Implements AttenuationInterfaces.IAttenuationModel

#Region " Custom Parameters "

    Private Shared nomParDamping As String
    Private Shared nomParSoil As String
    Private Shared nomParFault As String
    Private Shared nomParVS30 As String

#End Region

#Region " Declarations "

    ''' <summary>
    ''' Shared, so one copy serves every instance, and any change reaches all models of this class.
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
    ''' Per-instance, unlike the tables, so each model object keeps its own site and source
    ''' settings.
    ''' </summary>
    Protected paramVs30 As Double
    Protected paramSoilType As Integer
    Protected paramFaultType As Integer
    Protected paramDamping As Integer

    ''' <summary>
    ''' A Const, fixed at compile time and identical for every instance.
    ''' </summary>
    Private Const NumPeriodo As Integer = 401

#End Region

End Class
End Namespace
