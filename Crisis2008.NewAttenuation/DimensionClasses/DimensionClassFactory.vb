Imports System.IO
Imports System.Reflection

Namespace DimensionClasses

    ''' <summary>
    ''' Dimension of the measured variables
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public MustInherit Class Dimensione

        ''' <summary>
        ''' La unidad sera metros elevada a esta potencia
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property distancePow() As Integer
            Get
                ' The base powers are all 0; MMI and MCSI declare none of their own, so only these
                ' values exist for them.
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' La unidad sera kg elevado a esta potencia
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property forcePow() As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' La unidad sera s elevado a esta potencia
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property timePow() As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' La unidad sera culombios elevado a esta potencia
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property chargePow() As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Name of the dimension
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public MustOverride ReadOnly Property name() As String

        ''' <summary>
        ''' Two dimensions are equal when distancePow, forcePow, timePow and chargePow, read by name
        ''' through reflection on each object's runtime type, all match; name is not compared.
        ''' Example: Velocity declares (1, 0, -1, 0) and Acceleration (1, 0, -2, 0), so they differ
        ''' only in timePow. MMI and MCSI only have the base zeros, so they compare equal to each
        ''' other.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' Nothing, or an object that is not a Dimensione, is never equal.
            If obj Is Nothing Then Return False
            If Not (TypeOf obj Is Dimensione) Then Return False

            Dim otherdim = CType(obj.GetType, Type)
            Dim thisdim = CType(Me.GetType, Type)


            If otherdim.InvokeMember("distancePow", BindingFlags.GetProperty, Nothing, obj, {}) <> thisdim.InvokeMember("distancePow", BindingFlags.GetProperty, Nothing, Me, {}) Then Return False
            If otherdim.InvokeMember("forcePow", BindingFlags.GetProperty, Nothing, obj, {}) <> thisdim.InvokeMember("forcePow", BindingFlags.GetProperty, Nothing, Me, {}) Then Return False
            If otherdim.InvokeMember("timePow", BindingFlags.GetProperty, Nothing, obj, {}) <> thisdim.InvokeMember("timePow", BindingFlags.GetProperty, Nothing, Me, {}) Then Return False
            If otherdim.InvokeMember("chargePow", BindingFlags.GetProperty, Nothing, obj, {}) <> thisdim.InvokeMember("chargePow", BindingFlags.GetProperty, Nothing, Me, {}) Then Return False

            Return True
        End Function

    End Class


    ''' <summary>
    ''' Represents displacement measurement unit
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class Displacement
        Inherits Dimensione
        ''' <summary>
        ''' La unidad sera metros elevada a esta potencia
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property distancePow() As Integer
            Get
                ' Displacement is metres to the first power, with every other power left at the
                ' base value.
                Return 1
            End Get
        End Property

        ''' <summary>
        ''' Name of the dimension
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property name() As String
            Get
                ' getDimension finds a class by this name lowercased and trimmed, so it must be
                ' unique ignoring case; a later class reporting the same name is ignored.
                Return "Displacement"
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Represents velocity measurement unit
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class Velocity
        Inherits Dimensione
        ''' <summary>
        ''' La unidad sera metros elevada a esta potencia
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property distancePow() As Integer
            Get
                ' Velocity is metres per second: distancePow 1 together with timePow -1.
                Return 1
            End Get
        End Property

        ''' <summary>
        ''' La unidad sera s elevado a esta potencia
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property timePow() As Integer
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' Name of the dimension
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property name() As String
            Get
                Return "Velocity"
            End Get
        End Property
    End Class


    ''' <summary>
    ''' Represents acceleration measurement unit
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class Acceleration
        Inherits Dimensione
        ''' <summary>
        ''' La unidad sera metros elevada a esta potencia
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property distancePow() As Integer
            Get
                ' Acceleration is metres per second squared: distancePow 1 together with timePow
                ' -2.
                Return 1
            End Get
        End Property

        ''' <summary>
        ''' La unidad sera s elevado a esta potencia
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property timePow() As Integer
            Get
                Return -2
            End Get
        End Property

        ''' <summary>
        ''' Name of the dimension
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property name() As String
            Get
                Return "Acceleration"
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Represents MMI as measurement unit
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class MMI
        Inherits Dimensione

        ''' <summary>
        ''' Name of the dimension
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property name() As String
            Get
                Return "MMI"
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Represents MCSI as measurement unit
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class MCSI
        Inherits Dimensione

        ''' <summary>
        ''' Name of the dimension
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property name() As String
            Get
                ' Only the ends are trimmed when looking names up, so callers must keep the inner
                ' space, as in "mcs intensity".
                Return "MCS Intensity"
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Creates measurement dimensions by their display name, ignoring case and surrounding spaces,
    ''' from the list read once when the type loads.
    ''' </summary>
    Public Class DimensionClassFactory

        'Specifies which class to instantiate given a shortname
        Private Shared clasesValidas As Hashtable = New Hashtable
        'Specifies which class to instantiate given a name
        Public Shared nombresValidos As Hashtable = New Hashtable

        Shared Sub New()
            ' Same search order as the attenuation list: the rooted path on the current drive,
            ' then Crisis2012.dim in the application folder. If neither exists, type
            ' initialization fails and the class cannot be used.
            Dim inpath As String = ("\Crisis2012IniFiles\Crisis2012.dim")

            clasesValidas.Clear()
            nombresValidos.Clear()

            If (Not File.Exists(inpath)) Then
                inpath = My.Application.Info.DirectoryPath & "\Crisis2012.dim"
            End If

            If (Not File.Exists(inpath)) Then
                Throw New System.InvalidCastException("File " & inpath & " does not exist. CRISIS cannot continue")
            End If

            Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(inpath)
                MyReader.TextFieldType = FileIO.FieldType.Delimited
                MyReader.Delimiters = New String() {","}
                MyReader.CommentTokens = New String() {"#"}
                Dim currentRow As String()
                'Loop through all fields in the file. 
                While Not MyReader.EndOfData
                    currentRow = MyReader.ReadFields()
                    If currentRow.Length <> 2 Then
                    Else
                        Dim dim_instancia As System.Runtime.Remoting.ObjectHandle
                        Dim dimension As Dimensione
                        ' A row is kept only if its type instantiates and casts to Dimensione; any
                        ' failure drops the row with a beep.
                        Try
                            dim_instancia = Activator.CreateInstance(currentRow(1).Trim, currentRow(0).Trim)
                            dimension = CType(dim_instancia.Unwrap, Dimensione)
                            ' Keyed by the lowercased, trimmed name, so a second class reporting
                            ' the same name is ignored and the first stays. Example: "Velocity "
                            ' and "velocity" both become "velocity".
                            If nombresValidos.ContainsKey(dimension.name.Trim.ToLower) Then
                            Else
                                ' clasesValidas is filled first, so a repeated type name throws
                                ' here and leaves no entry in either table.
                                clasesValidas.Add(currentRow(0), currentRow(1))
                                ' The stored value is the untrimmed type-name field, which
                                ' getDimension then uses as the key into clasesValidas.
                                nombresValidos.Add(dimension.name.Trim.ToLower, currentRow(0))
                            End If
                        Catch ex As Exception
                            Beep()
                        End Try


                    End If

                End While
            End Using
        End Sub

        Public Shared Function getDimension(ByVal dimName As String) As Dimensione
            ' dimName must not be Nothing, or Trim throws NullReferenceException. Example: "
            ' Acceleration " and "ACCELERATION" both resolve to "acceleration".
            Dim [dim] As String = dimName.Trim.ToLower

            'The specified class does not exist. Throws an exception
            If Not nombresValidos.ContainsKey([dim]) Then Throw New NotImplementedException("Dimension " & dimName & " does not exist")

            ' Two-step lookup: display name to type name, then type name to assembly name.
            Dim dim_real As String = nombresValidos([dim]).ToString

            Try
                Dim dimension_final As Dimensione
                Dim type As String = clasesValidas(dim_real).ToString
                ' A new instance is made on every call; failures are rethrown as
                ' NotImplementedException with only the original message.
                Dim dim_instancia As System.Runtime.Remoting.ObjectHandle = Activator.CreateInstance(type, dim_real)
                dimension_final = CType(dim_instancia.Unwrap(), Dimensione)
                Return dimension_final
            Catch ex As Exception
                Throw New NotImplementedException(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Equals nombresValidos.Count, because both tables are only added to together, unless a
        ''' caller edits that public table.
        ''' </summary>
        Public Shared ReadOnly Property Count() As Integer
            Get
                Return clasesValidas.Count
            End Get
        End Property
    End Class


End Namespace
