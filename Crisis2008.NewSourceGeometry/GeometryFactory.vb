Imports Crisis.Geometry

Imports System.IO
Imports System.Reflection
''' <summary>
''' Factoria de objetos IGeometry, de forma que se encapsula toda la creacion de objetos de geometrias
''' </summary>
<Serializable()>
Public Class GeometryFactory
    ''' <summary>
    ''' Maps ShortName to class name. It is filled only by the shared constructor.
    ''' </summary>
    Private Shared mvarClasesIncluidas As New Hashtable
    ''' <summary>
    ''' Maps class name to assembly string. It is filled only by the shared constructor.
    ''' </summary>
    Private Shared classesReferenceToAssembly As New Hashtable
#Region " Propiedades "
    ''' <summary>
    ''' Tabla que recoge los nombres cortos y las clases de geometria a las que hacen referencia
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property ClasesIncluidas() As Hashtable
        Get
            ' Returns a copy so callers cannot change the registry.
            Return New Hashtable(mvarClasesIncluidas)
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Runs once before first use. An exception thrown here reaches callers as
    ''' TypeInitializationException, and the factory stays unusable.
    ''' </summary>
    Shared Sub New()
        '
        ' Inicializaciones y comentarios 'Shortname','Classname' contenidos en el archivo mvarIniFileName
        '
        ' +++CASO _1/ Inicializar desde ruta estándar si es posible (CRISIS2012 en Executables y desarrollo)
        Dim mvarIniFileName As String = "\Crisis2012IniFiles\CrisisGeometries.ini"
        ' A path starting with a backslash is rooted at the current drive.
        If Not File.Exists(mvarIniFileName) Then
            '+++CASO 2/ para las instalaciones -sin documento- de la versión puente CRISIS2009 cambiando de desarrollo (OpenGL) a visualización en 2014 (freePanel)
            'El archivo ha podido quedar en el directorio raíz de la aplicación
            mvarIniFileName = My.Application.Info.DirectoryPath & "\CrisisGeometries.ini"
        End If
        If Not File.Exists(mvarIniFileName) Then _
            Throw New FileNotFoundException("Missing initialization file for Geometries. CRISIS cannot continue", mvarIniFileName)

        Using parser As FileIO.TextFieldParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(mvarIniFileName)
            parser.TextFieldType = FileIO.FieldType.Delimited
            parser.Delimiters = New String() {","}
            parser.CommentTokens = New String() {"#"}
            Dim currentLine() As String
            While Not parser.EndOfData
                currentLine = parser.ReadFields()
                ' Each line should be "class name, assembly". Lines with any other field count are
                ' skipped, and "#" lines are comments.
                If currentLine.Length <> 2 Then Continue While
                Dim myGeometry As IGeometry = Nothing
                Try
                    ' An instance is created only to read its ShortName.
                    Dim handle As Runtime.Remoting.ObjectHandle = Activator.CreateInstance(currentLine(1), currentLine(0))
                    myGeometry = DirectCast(handle.Unwrap(), IGeometry)
                Catch ex As Exception
                    ' Classes that cannot be created or do not implement IGeometry are dropped
                    ' without any error.
                    Continue While
                End Try
                ' A repeated ShortName stops initialization instead of letting one class replace
                ' another.
                If mvarClasesIncluidas.ContainsKey(myGeometry.ShortName) Then _
                    Throw New InvalidOperationException("Two geometry classes ('" & mvarClasesIncluidas(myGeometry.ShortName) & "' and '" & _
                                                        currentLine(0) & "') use same 'ShortName': " & myGeometry.ShortName & ".")
                mvarClasesIncluidas.Add(myGeometry.ShortName, currentLine(0))
                classesReferenceToAssembly.Add(currentLine(0), currentLine(1))
            End While
        End Using

    End Sub
    ''' <summary>
    ''' Each call creates a new instance.
    ''' </summary>
    Public Shared Function getGeometry(ByVal uniqueUserClassName As String) As IGeometry
        If Not mvarClasesIncluidas.ContainsKey(uniqueUserClassName) Then
            Throw New NotSupportedException("No class with ShortName '" & uniqueUserClassName & "' is loaded.")
        End If
        Dim ClassName, AssemblyString As String
        ClassName = mvarClasesIncluidas(uniqueUserClassName)
        AssemblyString = classesReferenceToAssembly(ClassName)
        Dim handle As Runtime.Remoting.ObjectHandle = Activator.CreateInstance(AssemblyString, ClassName)
        Return DirectCast(handle.Unwrap(), IGeometry)
    End Function
    Public Shared Function getGeometryFromName(ByVal className As String) As IGeometry
        If Not classesReferenceToAssembly.ContainsKey(className) Then
            Throw New NotSupportedException("No class with name '" & className & "' is loaded.")
        End If
        Dim geometryClassName, AssemblyString As String
        geometryClassName = className
        AssemblyString = classesReferenceToAssembly(className).ToString()
        Dim handle As Runtime.Remoting.ObjectHandle = Activator.CreateInstance(AssemblyString, geometryClassName)
        Return DirectCast(handle.Unwrap(), IGeometry)
    End Function

End Class
