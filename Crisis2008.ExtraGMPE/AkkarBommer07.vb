' Declares the storage for an attenuation model built on the base attenuation framework:
' coefficient tables and parameter names shared by all instances, plus integer settings held by
' each instance.
Imports Crisis2008.NewAttenuation
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.Enumeraciones

<Serializable()> _
Partial Public Class AkkarBommer07
    Inherits BaseAttenuation
    Implements IAttenuationModel


    Private Shared mvarNombresParametros() As String
    ''' <summary>
    ''' Each table is two-dimensional and shared, so a change made through one instance affects
    ''' every instance.
    ''' </summary>
    Private Shared b_1(,) As Double
    Private Shared b_2(,) As Double
    Private Shared b_3(,) As Double
    Private Shared b_4(,) As Double
    Private Shared b_5(,) As Double
    Private Shared b_6(,) As Double
    Private Shared b_7(,) As Double
    Private Shared b_8(,) As Double
    Private Shared b_9(,) As Double
    Private Shared b_10(,) As Double

    Private Shared v11(,) As Double
    Private Shared v12(,) As Double
    Private Shared v21(,) As Double
    Private Shared v22(,) As Double


    Private Shared num_parametro As Integer




    ''' <summary>
    ''' Unlike the tables, these belong to a single instance.
    ''' </summary>
    Private paramGround As Integer
    Private paramFault As Integer
    Private paramDamping As Integer



End Class
