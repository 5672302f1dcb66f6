''' <summary>
''' Column of a DBF table: name (up to 10 characters), type (C text, N numeric, ...), width and
''' decimals.
''' </summary>
Public Class DBFFieldDescriptor
    Private mvarNombre As String
    Private mvarTipo As Char
    Private mvarLongitud As Byte
    Private mvarDecimales As Byte

    Public Sub New(ByVal nombre As String, ByVal tipo As Char, ByVal longitud As Byte, ByVal decimales As Byte)
        mvarNombre = nombre
        mvarTipo = tipo
        mvarLongitud = longitud
        mvarDecimales = decimales
    End Sub

    Public ReadOnly Property Nombre() As String
        Get
            Return mvarNombre
        End Get
    End Property

    Public ReadOnly Property Tipo() As Char
        Get
            Return mvarTipo
        End Get
    End Property

    Public ReadOnly Property Longitud() As Byte
        Get
            Return mvarLongitud
        End Get
    End Property

    Public ReadOnly Property Decimales() As Byte
        Get
            Return mvarDecimales
        End Get
    End Property
End Class

''' <summary>
''' One row of a DBF table. Valor(i) is the value of field i, from 1: read back, a numeric field
''' gives a Double (its text when it holds no number) and any other field its text.
''' </summary>
Public Class DBFRecord
    Private mvarVigente As Boolean
    Private mvarValores() As Object

    ''' <summary>
    ''' vigente: False marks the row deleted (the DBF deletion flag).
    ''' </summary>
    Public Sub New(ByVal vigente As Boolean, ByVal numCampos As Integer)
        mvarVigente = vigente
        ReDim mvarValores(numCampos)
    End Sub

    Public Property Valor(ByVal i As Integer) As Object
        Get
            Return mvarValores(i)
        End Get
        Set(ByVal value As Object)
            mvarValores(i) = value
        End Set
    End Property

    Friend ReadOnly Property Vigente() As Boolean
        Get
            Return mvarVigente
        End Get
    End Property

    Friend ReadOnly Property NumCampos() As Integer
        Get
            Return UBound(mvarValores)
        End Get
    End Property
End Class
