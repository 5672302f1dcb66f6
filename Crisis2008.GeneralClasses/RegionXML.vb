' Defines plain data holders that XmlSerializer writes and reads for regions, attenuation models
' and parametric models. Constructors that take IParameter lists turn each parameter into a
' serializable wrapper: XParamPolygon for polygon values, XParamFile for file values and
' XParamPrimitive, holding the value as text, for the rest. XParametricModelSet gathers
' XParametricModel items so a whole set goes into one document. The XmlInclude attributes name the
' wrapper types that may appear inside untyped ArrayList members, and each empty constructor is
' there because XmlSerializer creates objects through a public parameterless constructor.
Option Strict On
Imports Crisis.Geometry
Imports System.Xml.Serialization
Imports System.Xml
Imports Crisis2008.Exceptions

<Serializable()> _
<XmlInclude(GetType(XParamPrimitive))>
<XmlInclude(GetType(XParamPolygon))>
Public Class RegionXML

    Public Property Name As String

    Public Property SeismicityClass As String
    ''' <summary>
    ''' Untyped list whose elements are expected to be the XmlInclude types on this class, since
    ''' XmlSerializer cannot write an element type it was not told about.
    ''' </summary>
    Public Property SeismicityParameters As ArrayList

    Public Property GeometryClass As String
    Public Property GeometryParameters As ArrayList

    Public Property GeneralAttenuationModel As Short
    Public Property Active As Boolean

    Public Property SpecialAttenuationPolygons As Poligono()
End Class

<Serializable()> _
<XmlInclude(GetType(Poligono))>
Public Class XParamPolygon
    Public Name As String = ""
    Public Value As New Poligono(0)

    Public Sub New(ByVal newName As String, ByVal newvalue As Poligono)
        Name = newName
        ' Value is not replaced here: the Poligono created with the field is filled through
        ' IgualaCon from newvalue.
        Value.IgualaCon(newvalue)
    End Sub
    Public Sub New()
    End Sub
End Class

<Serializable()> _
Public Class XParamPrimitive
    Public Name As String = ""
    Public Value As String = ""

    Public Sub New(ByVal newName As String, ByVal newvalue As Object)
        Name = newName
        ' The value is reduced to its ToString text, so its type is lost, and a Nothing newvalue
        ' throws NullReferenceException.
        Value = newvalue.ToString
    End Sub
    Public Sub New()
    End Sub
End Class

''' <summary>
''' class to read and write parameters to the XML archive 
''' </summary>
<Serializable()> _
<XmlInclude(GetType(List(Of XParamPrimitive)))>
Public Class XAttModel
    Public UserName As String = ""
    Public ClassName As String = ""
    Public Parameters As New List(Of XParamPrimitive)


    Public Sub New(ByVal newUserName As String, ByVal newClassName As String, ByVal newParameters As ArrayList)

        UserName = newUserName
        ClassName = newClassName
        ' Every parameter becomes a primitive text entry, polygons and files included, and each
        ' element must be an IParameter or the loop fails with a cast error.
        For Each newParam As Parametros.Interfases.IParameter In newParameters
            Parameters.Add(New XParamPrimitive(newParam.Name, newParam.Value))
        Next
    End Sub
    Public Sub New()
    End Sub
End Class


<Serializable()> _
Public Class XParamFile
    Public Name As String = ""
    Public Value As String = ""

    Public Sub New(ByVal newName As String, ByVal newvalue As String)
        Name = newName
        Value = newvalue
    End Sub
    Public Sub New()
    End Sub
End Class


<Serializable()> _
<XmlInclude(GetType(XParamPrimitive))>
<XmlInclude(GetType(XParamPolygon))>
<XmlInclude(GetType(XParamFile))>
Public Class XParametricModel
    Public ClassName As String = ""
    Public UserName As String = ""
    Public Parameters As New ArrayList

    Public Sub New(ByVal newClassName As String, ByVal newUserName As String, ByVal newParameters As IList(Of Parametros.Interfases.IParameter))
        ClassName = newClassName
        UserName = newUserName
        For Each newParamObj As Parametros.Interfases.IParameter In newParameters
            ' isPolygon is tested before isFile, so a parameter flagged as both is stored as a
            ' polygon, and its Value must really be a Poligono or DirectCast throws
            ' InvalidCastException.
            If newParamObj.getParameterClass.isPolygon Then

                Parameters.Add(New XParamPolygon(newParamObj.Name, DirectCast(newParamObj.Value, Poligono)))

            ElseIf newParamObj.getParameterClass.isFile Then
                Parameters.Add(New XParamFile(newParamObj.Name, newParamObj.Value.ToString))
            Else
                Parameters.Add(New XParamPrimitive(newParamObj.Name, newParamObj.Value))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same mapping as the IList overload, but for an untyped list, so each element is cast to
    ''' IParameter first.
    ''' </summary>
    Public Sub New(ByVal newClassName As String, ByVal newUserName As String, ByVal newParameters As ArrayList)
        ClassName = newClassName
        UserName = newUserName
        For Each oparameter In newParameters
            Dim newParamObj As Parametros.Interfases.IParameter = DirectCast(oparameter, Parametros.Interfases.IParameter)
            If newParamObj.getParameterClass.isPolygon Then
                Parameters.Add(New XParamPolygon(newParamObj.Name, DirectCast(newParamObj.Value, Poligono)))

            ElseIf newParamObj.getParameterClass.isFile Then
                Parameters.Add(New XParamFile(newParamObj.Name, newParamObj.Value.ToString))


            Else
                Parameters.Add(New XParamPrimitive(newParamObj.Name, newParamObj.Value))
            End If
        Next
    End Sub
    Public Sub New()
    End Sub

End Class


''' <summary>
''' Xml class to serialize and unserialize parameters 
''' </summary>
<Serializable()> _
<XmlInclude(GetType(XParamPrimitive))>
<XmlInclude(GetType(XParamPolygon))>
<XmlInclude(GetType(XParamFile))>
Public Class XParametricModelSet
    Public Items As New List(Of XParametricModel)()

    Public Sub Add(ByVal newItem As XParametricModel)
        Items.Add(newItem)
    End Sub
    Public Sub Clear()
        Items.Clear()
    End Sub
    Public Sub RemoveAt(ByVal index As Integer)
        Items.RemoveAt(index)
    End Sub
End Class
