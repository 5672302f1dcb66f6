' Holds one named site: a position plus a city string and a state string, all read-only from
' outside. Values change only through the constructors or IgualaCon, which take position, city and
' state from another instance. Lista uses the copying constructor so that it stores its own
' DatoCiudad objects rather than the ones callers pass in.
Imports Crisis.Geometry

Public Class DatoCiudad

    Private mvarPosicion As New Crisis.Geometry.PointType()
    Private mvarCiudad As String
    Private mvarEstado As String

    Public Sub IgualaCon(ByVal newDato As DatoCiudad)
        ' Builds a new PointType from the source position instead of storing the source's field
        ' object.
        mvarPosicion = New Crisis.Geometry.PointType(newDato.mvarPosicion)
        mvarCiudad = newDato.mvarCiudad
        mvarEstado = newDato.mvarEstado
    End Sub

    Public ReadOnly Property Ciudad() As String
        Get
            Return mvarCiudad
        End Get
    End Property

    Public ReadOnly Property Estado() As String
        Get
            Return mvarEstado
        End Get
    End Property

    Public ReadOnly Property Posicion() As PointType
        Get
            Return mvarPosicion
        End Get
    End Property

    Public Sub New()
        mvarPosicion = New Crisis.Geometry.PointType()
        mvarCiudad = ""
        mvarEstado = ""
    End Sub

    Public Sub New(ByVal newPosicion As Crisis.Geometry.PointType, _
    ByVal newCiudad As String, ByVal newEstado As String)
        mvarPosicion = New Crisis.Geometry.PointType(newPosicion)
        mvarCiudad = newCiudad
        mvarEstado = newEstado
    End Sub

    Public Sub New(ByVal newCiudad As DatoCiudad)
        mvarPosicion.IgualaCon(newCiudad.mvarPosicion)
        mvarCiudad = newCiudad.mvarCiudad
        mvarEstado = newCiudad.mvarEstado
    End Sub

End Class
