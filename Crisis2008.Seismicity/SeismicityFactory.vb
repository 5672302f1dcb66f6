' Builds a registry of seismicity classes once, in the shared constructor, from an ini file whose
' rows give a class name and an assembly name. Each row is instantiated at once to read its
' ShortName, which becomes the lookup key. A second table maps each class name to its assembly.
' getSeismicity resolves ShortName to class to assembly, getSeismicityFromName starts from the
' class name, and both create a new instance on every call. A missing file or a repeated ShortName
' throws from the shared constructor, so any later use of the type fails with
' TypeInitializationException.
Imports Crisis2008.Enumeraciones
<Serializable()> Public Class SeismicityFactory
    Public Const CteC As Double = 1.1220184543019652E+16
    Public Shared ReadOnly Property CteD() As Double
    Public Shared ReadOnly Property ClasesIncluidas() As Hashtable
        Get
            ' Returns a copy, so callers cannot change the registry.
            Dim resp As New Hashtable(mvarclasesIncluidas)
            Return resp
        End Get
    End Property

    Private Shared mvarclasesIncluidas As Hashtable
    Private Shared classesReferenceToAssembly As Hashtable
    Shared Sub New()
        ' 1.5 × ln 10 ≈ 3.454.
        CteD = 1.5 * Math.Log(10.0)
        mvarclasesIncluidas = New Hashtable
        classesReferenceToAssembly = New Hashtable
        Dim sourceFilePath As String = "\Crisis2012IniFiles\CrisisSeismicities.ini"
        ' The fixed path is tried first, then the application's own folder.
        If Not IO.File.Exists(sourceFilePath) Then sourceFilePath = My.Application.Info.DirectoryPath & "\CrisisSeismicities.ini"
        If Not IO.File.Exists(sourceFilePath) Then Throw New IO.FileNotFoundException("Missing initialization file for Seismicities. CRISIS cannot continue", sourceFilePath)
        Using MyReader As New FileIO.TextFieldParser(sourceFilePath)
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            MyReader.Delimiters = New String() {","}
            MyReader.CommentTokens = New String() {"#"}

            Dim currentRow As String()

            While Not MyReader.EndOfData
                currentRow = MyReader.ReadFields()
                ' Rows without exactly two fields are skipped, and lines starting with '#' are
                ' comments.
                If Not currentRow.Length = 2 Then
                    'Echo de la linea
                    Continue While
                End If
                Dim newSource As ISeismicity = Nothing
                Try
                    ' Field 1 is the assembly and field 0 the type name; a row whose type cannot
                    ' be created or is not an ISeismicity is skipped silently.
                    Dim handle As Runtime.Remoting.ObjectHandle = Activator.CreateInstance(currentRow(1), currentRow(0))
                    newSource = CType(handle.Unwrap, ISeismicity)
                Catch ex As Exception
                    Continue While
                End Try
                ' A repeated ShortName is fatal, and the message names both classes.
                If mvarclasesIncluidas.ContainsKey(newSource.ShortName) Then Throw New InvalidOperationException("Two seismicity classes ('" & CStr(mvarclasesIncluidas(newSource.ShortName)) & "' and '" & currentRow(0) & "') use same 'ShortName': " & newSource.ShortName & ".")
                mvarclasesIncluidas.Add(newSource.ShortName, currentRow(0))
                classesReferenceToAssembly.Add(currentRow(0), currentRow(1))
            End While
        End Using
    End Sub
    Public Shared Function getSeismicity(ByVal uniqueUserClassName As String) As ISeismicity
        ' The lookup uses the Hashtable's default comparer, so the ShortName must match exactly,
        ' including case.
        If Not mvarclasesIncluidas.ContainsKey(uniqueUserClassName) Then Throw New NotSupportedException("No class with ShortName '" & uniqueUserClassName & "' is loaded.")
        Dim uClassName As String = CStr(mvarclasesIncluidas(uniqueUserClassName))
        Dim assyName As String = CStr(classesReferenceToAssembly(uClassName))
        Dim hdl As Runtime.Remoting.ObjectHandle = Activator.CreateInstance(assyName, uClassName)
        Return CType(hdl.Unwrap(), ISeismicity)
    End Function
    ''' <summary>
    ''' The name must match the class name exactly as written in the ini file.
    ''' </summary>
    Public Shared Function getSeismicityFromName(ByVal className As String) As ISeismicity
        If Not classesReferenceToAssembly.ContainsKey(className) Then Throw New NotSupportedException("No class with name '" & className & "' is loaded.")
        Dim uClassName As String = className
        Dim assyName As String = classesReferenceToAssembly(className).ToString
        Dim hdl As Runtime.Remoting.ObjectHandle = Activator.CreateInstance(assyName, uClassName)
        Return CType(hdl.Unwrap(), ISeismicity)
    End Function
End Class
