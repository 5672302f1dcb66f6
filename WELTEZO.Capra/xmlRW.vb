' Holds an XML document as a flat Hashtable of dato entries keyed 1, 2, 3… in insertion order.
' Each entry points to its parent through the parent's GetHashCode value, with 0 meaning top
' level. readXML fills the map by walking the file recursively, writeXML rebuilds an indented
' document from it, and getTxt emits VB statements that recreate the map through addKE on an
' object named xml. getValue returns the text of the first entry found with a given name.
Imports System.Xml

Public Class xmlRW
    ''' <summary>
    ''' valor holds text for leaves, hasChilds marks containers, and alreadyWrite is a flag shared
    ''' by writeXML and getTxt.
    ''' </summary>
    Public Class dato
        Public key As String
        Public valor As Object
        Public parent As Integer = 0
        Public hasChilds As Boolean = False
        Public alreadyWrite As Boolean = False
    End Class
    ''' <summary>
    ''' Every add uses map.Count + 1 as its key, so keys stay consecutive from 1; WriteXMLBranch and
    ''' getTxt depend on this when they visit entries by index.
    ''' </summary>
    Dim map As Hashtable = New Hashtable

    ''' <summary>
    ''' Returns "" on success or a Spanish message if the file is missing, and rethrows any read
    ''' error. An empty name falls back to Config.xml in the current directory, and ".xml" is
    ''' appended when absent, so "datos" becomes "datos.xml".
    ''' </summary>
    Public Function readXML(ByVal archivo As String) As String
        ' /// readXML: Read the xml file
        '/// variables : reader --> XmlTextReader : for read the file
        Dim reader As Xml.XmlTextReader
        ' The map is cleared first, so a read replaces anything loaded or added before.
        map.Clear()
        If archivo = "" Then
            'Try to read Config.xml
            archivo = IO.Directory.GetCurrentDirectory & "\Config.xml"
        End If
        If System.IO.Path.GetFullPath(archivo) = "" Then
            'Is not the full path
            archivo = IO.Directory.GetCurrentDirectory & "\" & archivo
        End If

        If Not archivo.EndsWith(".xml") Then archivo = archivo & ".xml"

        Try
            If System.IO.File.Exists(archivo) Then
                reader = New Xml.XmlTextReader(archivo)
                Try
                    readBranch(reader, 0, "")
                Finally
                    reader.Close()
                End Try
            Else
                Return "El archivo no existe"
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Starts at the reader's next node; at top level parentName is "", so reading runs to the end
    ''' of the file.
    ''' </summary>
    Public Sub readBranch(ByVal reader As System.Xml.XmlTextReader, ByVal parent As Integer, ByVal parentName As String)
        readBranch(reader, parent, parentName, False)
    End Sub

    ''' <summary>
    ''' With onNode True the first pass handles the node the reader is already on.
    ''' </summary>
    Private Sub readBranch(ByVal reader As System.Xml.XmlTextReader, ByVal parent As Integer, ByVal parentName As String, ByVal onNode As Boolean)
        ' ''/// readXMLBranch
        '' /// This function reads the branch of the xml file attached to the parent parameter
        Dim nodeName As String = ""
        ' isElement marks a start tag seen but not yet stored, because it is not yet known whether
        ' the element holds text or other elements; nodeName keeps its name meanwhile.
        Dim isElement As Boolean, isEmptyEl As Boolean
        While onNode OrElse reader.Read()
            onNode = False


            ' An element arriving while another is pending makes the pending one a container; the
            ' nested call then starts on this same node with onNode True.
            If reader.NodeType = Xml.XmlNodeType.Element Then
                If isElement Then
                    ' The pending element holds this one, or closed itself just before it.
                    Dim P As dato = AgregaElemento(nodeName, parent, Not isEmptyEl)
                    If Not isEmptyEl Then
                        isElement = False
                        ' The nested call stops at the end tag named P.key, so this loop carries
                        ' on after the container.
                        readBranch(reader, P.GetHashCode, P.key, True)
                        Continue While
                    End If
                End If
                isElement = True
                isEmptyEl = reader.IsEmptyElement
                nodeName = reader.Name
            ElseIf reader.NodeType = Xml.XmlNodeType.Text Or reader.NodeType = Xml.XmlNodeType.CDATA Then
                isElement = False
                Dim D As New dato

                D.valor = reader.Value
                D.key = nodeName
                D.parent = parent
                map.Add(map.Count + 1, D)
                nodeName = ""
            ElseIf reader.NodeType = Xml.XmlNodeType.Whitespace Then
                ' Whitespace right after a start tag, as in indented files, marks a non-empty
                ' element as a container; its children are read under its hash until its end tag.
                If isElement Then
                    'Check if has data inside
                    Dim D As dato = AgregaElemento(nodeName, parent, Not isEmptyEl)
                    If Not isEmptyEl Then readBranch(reader, D.GetHashCode, D.key)
                    isElement = False

                End If

            ElseIf reader.NodeType = Xml.XmlNodeType.EndElement Then
                If isElement Then
                    ' The pending element closed with no text: <e></e>, or <e/> just before this end tag.
                    AgregaElemento(nodeName, parent, False)
                    isElement = False
                End If
                ' Reaching the end tag of the container this call was reading ends the call.
                If reader.Name.Equals(parentName) Then Exit While
            End If
        End While


    End Sub

    ''' <summary>Adds an entry with no text under parent, at the next map key, and returns it.</summary>
    Private Function AgregaElemento(ByVal key As String, ByVal parent As Integer, ByVal hasChilds As Boolean) As dato
        Dim D As New dato
        D.hasChilds = hasChilds
        D.key = key
        D.parent = parent
        map.Add(map.Count + 1, D)
        Return D
    End Function

    ''' <summary>
    ''' Uses the same path rules as readXML; any existing file is deleted and then written again as
    ''' indented UTF-8.
    ''' </summary>
    Public Sub writeXML(ByVal archivo As String)
        If archivo = "" Then
            'Try to read Config.xml
            archivo = IO.Directory.GetCurrentDirectory & "\Config.xml"
        End If
        If System.IO.Path.GetFullPath(archivo) = "" Then
            'Is not the full path
            archivo = IO.Directory.GetCurrentDirectory & "\" & archivo
        End If

        If Not archivo.EndsWith(".xml") Then archivo = archivo & ".xml"
        Try
            If System.IO.File.Exists(archivo) Then
                Kill(archivo)
            End If
            Dim Codificacion As System.Text.Encoding = System.Text.Encoding.UTF8
            Dim startIndex As Integer = 0
            Dim writer As XmlTextWriter = New Xml.XmlTextWriter(archivo, Codificacion)
            Try
                writer.Formatting = Xml.Formatting.Indented
                writer.WriteStartDocument()
                ' Each pass adds the number of entries written, and the loop ends once that reaches
                ' map.Count or a pass writes nothing. Leaves marked by an earlier writeXML or getTxt are
                ' written again.
                For Each Elemento As DictionaryEntry In map
                    CType(Elemento.Value, dato).alreadyWrite = False
                Next
                While startIndex < map.Count
                    Dim written As Integer = WriteXMLBranch(writer, 0)
                    If written = 0 Then Exit While
                    startIndex = startIndex + written
                End While

                writer.WriteEndDocument()
                writer.Flush()
            Finally
                writer.Close()
            End Try
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Writes the children of hash in map order and returns how many elements it wrote, nested ones
    ''' included. For example, with a root container at key 1 and a leaf "a" under it at key 2, it
    ''' writes root with a inside and returns 2. Containers carry no alreadyWrite flag.
    ''' </summary>
    Private Function WriteXMLBranch(ByVal writer As XmlTextWriter, ByVal hash As Integer) As Integer
        Dim ContWrite As Integer = 0
        For i As Integer = 1 To map.Count
            Dim dt As dato = CType(map.Item(i), dato)
            If dt.parent = hash Then
                If dt.hasChilds Then
                    writer.WriteStartElement(dt.key)
                    ContWrite += 1
                    ContWrite += WriteXMLBranch(writer, dt.GetHashCode)
                    writer.WriteEndElement()
                Else
                    ' alreadyWrite is shared with getTxt; writeXML clears it before writing, so within
                    ' one write each leaf is written once.
                    If Not dt.alreadyWrite Then
                        dt.alreadyWrite = True
                        Me.WriteCHildXML(writer, dt.key, dt.valor)
                        ContWrite += 1
                    End If

                End If
            End If
        Next
        Return ContWrite
    End Function
    ''' <summary>
    ''' Emits VB statements that rebuild the subtree. Each container becomes a Dim variable named
    ''' after its element and holding addKE's returned hash, and its children pass that variable
    ''' name as parent; for example, leaf "a" with value "x" gives xml.addKE("a","x",root). At top
    ''' level parentName must be the text of the parent argument, e.g. "0".
    ''' </summary>
    Public Function getTxt(ByVal hash As Integer, ByVal parentName As String) As String
        Dim str As String = ""
        For i As Integer = 1 To map.Count
            Dim dt As dato = CType(map.Item(i), dato)
            If dt.parent = hash Then
                If dt.hasChilds Then
                    str &= "Dim " & dt.key & " as Integer = "
                    str &= "xml.addKE(" & Chr(34) & dt.key & Chr(34) & "," & Chr(34) & Chr(34) & "," & parentName & ",True)" & vbNewLine
                    str &= getTxt(dt.GetHashCode, dt.key)
                Else
                    If Not dt.alreadyWrite Then
                        dt.alreadyWrite = True
                        str += "xml.addKE(" & Chr(34) & dt.key & Chr(34) & "," & Chr(34) & EscapeVbString(dt.valor) & Chr(34) & "," & parentName & ")" & vbNewLine
                    End If

                End If
            End If
        Next
        Return str
    End Function

    ''' <summary>
    ''' Turns text into the inside of a VB string literal: quotes are doubled, so a"b becomes a""b,
    ''' and CR or LF become concatenations so the literal stays on one line.
    ''' </summary>
    Private Function EscapeVbString(ByVal texto As String) As String
        texto = Replace(texto, Chr(34), Chr(34) & Chr(34))
        texto = Replace(texto, vbCr, Chr(34) & " & vbCr & " & Chr(34))
        Return Replace(texto, vbLf, Chr(34) & " & vbLf & " & Chr(34))
    End Function
    ''' <summary>
    ''' WriteString escapes characters such as &lt; and &amp; in the text.
    ''' </summary>
    Private Sub WriteCHildXML(ByVal writer As XmlTextWriter, ByVal etiqueta As String, ByVal info As String)
        writer.WriteStartElement(etiqueta)
        writer.WriteString(info)
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Appends at the next consecutive key; the entry's parent link must already be set by the
    ''' caller.
    ''' </summary>
    Public Sub addKE(ByVal value As dato)

        Dim newIndex As Integer = map.Count + 1
        map.Add(newIndex, value)
    End Sub

    ''' <summary>
    ''' The returned hash is what child entries pass as their parent.
    ''' </summary>
    Public Function addKE(ByVal Nombre As String, ByVal valor As String,
                          ByVal parent As Integer, Optional ByVal hasChilds As Boolean = False) As Integer
        Dim D As New dato
        D.key = Nombre
        D.valor = valor
        D.parent = parent
        D.hasChilds = hasChilds
        addKE(D)
        Return D.GetHashCode
    End Function
    ''' <summary>
    ''' Hashtable enumeration does not follow insertion order, so when several entries share a name,
    ''' which one matches is not set by their position. Returns "" when no entry has that name.
    ''' </summary>
    Public Function getValue(ByVal key As String) As String
        For Each Elemento As DictionaryEntry In map
            Dim d As dato = Elemento.Value
            If d.key.Equals(key) Then
                Return d.valor
            End If

        Next
        Return ""
    End Function
    ''' <summary>
    ''' Empties the map; the next add starts again at key 1.
    ''' </summary>
    Public Sub clearMap()
        map.Clear()
    End Sub
End Class
