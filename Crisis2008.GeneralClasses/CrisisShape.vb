' Defines the fixed set of DBF attribute fields that a shape needs to carry, and checks a shape
' against that set. The shared constructor builds the field list once, in a fixed order. The
' Initial*Field properties compute where each group starts in that order. ShapeIsValid compares a
' shape's fields against the list by name.
Imports WELTEZO.FileTypes

Public Class CrisisShape

    ' Numero de campos para cada tipo:
    Private Shared NCamposRegion As Integer = 5
    Private Shared NCamposGeometry As Integer = 15
    Private Shared NCamposSeismicity As Integer = 15
    Private Shared NCamposMomRate As Integer = 1
    Private Shared FieldSize As Byte = 100


    ''' <summary>
    ''' Positions are 1-based: region fields take 1 to 5, so geometry starts at 6, seismicity at 21
    ''' (6 + 15) and the slip rate at 36.
    ''' </summary>
    Public Shared ReadOnly Property InitialGeometryField() As Integer
        Get
            InitialGeometryField = 1 + NCamposRegion
        End Get
    End Property
    Public Shared ReadOnly Property InitialSeismicityField() As Integer
        Get
            InitialSeismicityField = InitialGeometryField + NCamposGeometry
        End Get
    End Property
    Public Shared ReadOnly Property InitialMomRateField() As Integer
        Get
            InitialMomRateField = InitialSeismicityField + NCamposSeismicity
        End Get
    End Property

    Private Shared mvarCampos As New ArrayList()
    ''' <summary>
    ''' The shared list itself is returned, so any change a caller makes is seen by every later
    ''' check.
    ''' </summary>
    Public Shared ReadOnly Property CrisisFields() As ArrayList
        Get
            CrisisFields = mvarCampos
        End Get
    End Property
    Public Shared ReadOnly Property NumberOfFields() As Integer
        Get
            NumberOfFields = mvarCampos.Count
        End Get
    End Property

    ''' <summary>
    ''' The order of these additions must match the offset properties, and NCamposRegion must equal
    ''' the five named fields added first.
    ''' </summary>
    Shared Sub New()

        mvarCampos = New ArrayList()
        mvarCampos.Add(New DBFFieldDescriptor("REGNAME", "C"c, FieldSize, 0))
        mvarCampos.Add(New DBFFieldDescriptor("SEISCLASS", "C"c, FieldSize, 0))
        mvarCampos.Add(New DBFFieldDescriptor("GEOMCLASS", "C"c, FieldSize, 0))
        mvarCampos.Add(New DBFFieldDescriptor("IMO", "C"c, FieldSize, 0))
        mvarCampos.Add(New DBFFieldDescriptor("ACTIVE", "C"c, FieldSize, 0))
        For i As Integer = 1 To NCamposGeometry
            mvarCampos.Add(New DBFFieldDescriptor("GEOM_" & i, "C"c, FieldSize, 0))
        Next
        For i As Integer = 1 To NCamposSeismicity
            mvarCampos.Add(New DBFFieldDescriptor("SEIS_" & i, "C"c, FieldSize, 0))
        Next

        ' This is the only numeric field; the rest are character fields.
        mvarCampos.Add(New DBFFieldDescriptor("SLIPRATE", "N"c, FieldSize, 10))


    End Sub

    ''' <summary>
    ''' Returns one message per missing field, so an empty list means every field was found; a zero
    ''' index is counted as absent.
    ''' </summary>
    Public Shared Function ShapeIsValid(ByVal testShape As Shape) As ArrayList


        Dim listaProblemas As New ArrayList()

        For Each CampoCrisis As DBFFieldDescriptor In mvarCampos
            If testShape.GetFieldIndex(CampoCrisis.Nombre) = 0 Then
                listaProblemas.Add("Missing field: " & CampoCrisis.Nombre)
            End If
        Next

        Return listaProblemas

    End Function

End Class
