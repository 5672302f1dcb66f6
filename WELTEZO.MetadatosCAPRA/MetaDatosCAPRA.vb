Imports System.IO

''' <summary>
''' Metadata block of a CAPRA hazard file (AME). It is stored inside the AME head by escribirBinario
''' and read back, in the same order, by leerBinario. Intensities are indexed from 1 to NumInt.
''' </summary>
Public Class MetaDatosCAPRA

    Public Property Title As String = ""
    Public Property Abstract As String = ""
    Public Property IndividualName As String = ""
    Public Property Organization As String = ""
    Public Property PositionName As String = ""
    Public Property Phone As String = ""
    Public Property Fax As String = ""
    Public Property Address As String = ""
    Public Property City As String = ""
    Public Property AdministrativeArea As String = ""
    Public Property ZipCode As String = ""
    Public Property Country As String = ""
    Public Property Email As String = ""
    Public Property KeyWord As String = ""
    Public Property AccessConstrains As String = ""
    Public Property UseConstrains As String = ""
    Public Property Language As String = ""
    Public Property CharacterSet As String = ""
    Public Property Url As String = ""
    Public Property NorthBound As Double
    Public Property SouthBound As Double
    Public Property WestBound As Double
    Public Property EastBound As Double

    Private mvarIntensidades(0) As MDIntensidades

    ''' <summary>
    ''' Number of intensities. Setting it resizes the list and keeps the entries already set.
    ''' </summary>
    Public Property NumInt() As Integer
        Get
            Return UBound(mvarIntensidades)
        End Get
        Set(ByVal value As Integer)
            ReDim Preserve mvarIntensidades(value)
        End Set
    End Property

    Public Property Intensidades(ByVal index As Integer) As MDIntensidades
        Get
            Return mvarIntensidades(index)
        End Get
        Set(ByVal value As MDIntensidades)
            mvarIntensidades(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the metadata to a binary stream: the texts, the bounds (N, S, W, E), NumInt and the
    ''' description and units of each intensity.
    ''' </summary>
    Public Sub escribirBinario(ByVal bw As BinaryWriter)
        For Each t As String In {Title, Abstract, IndividualName, Organization, PositionName, Phone, Fax, _
                                 Address, City, AdministrativeArea, ZipCode, Country, Email, KeyWord, _
                                 AccessConstrains, UseConstrains, Language, CharacterSet, Url}
            bw.Write(t)
        Next
        bw.Write(NorthBound)
        bw.Write(SouthBound)
        bw.Write(WestBound)
        bw.Write(EastBound)
        bw.Write(NumInt)
        For i As Integer = 1 To NumInt
            bw.Write(mvarIntensidades(i).Descripcion & "")
            bw.Write(mvarIntensidades(i).Unidades & "")
        Next
    End Sub

    ''' <summary>
    ''' Reads metadata written by escribirBinario. Returns False if the stream does not hold it.
    ''' </summary>
    Public Function leerBinario(ByVal br As BinaryReader) As Boolean
        Try
            Title = br.ReadString : Abstract = br.ReadString : IndividualName = br.ReadString
            Organization = br.ReadString : PositionName = br.ReadString : Phone = br.ReadString
            Fax = br.ReadString : Address = br.ReadString : City = br.ReadString
            AdministrativeArea = br.ReadString : ZipCode = br.ReadString : Country = br.ReadString
            Email = br.ReadString : KeyWord = br.ReadString : AccessConstrains = br.ReadString
            UseConstrains = br.ReadString : Language = br.ReadString : CharacterSet = br.ReadString
            Url = br.ReadString
            NorthBound = br.ReadDouble
            SouthBound = br.ReadDouble
            WestBound = br.ReadDouble
            EastBound = br.ReadDouble
            ReDim mvarIntensidades(br.ReadInt32)
            For i As Integer = 1 To NumInt
                mvarIntensidades(i).Descripcion = br.ReadString
                mvarIntensidades(i).Unidades = br.ReadString
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Shared Sub Copiar(ByVal origen As MetaDatosCAPRA, ByVal destino As MetaDatosCAPRA)
        Dim ms As New MemoryStream
        origen.escribirBinario(New BinaryWriter(ms))
        ms.Position = 0
        destino.leerBinario(New BinaryReader(ms))
    End Sub

    Public Function SuperClon() As MetaDatosCAPRA
        Dim clon As New MetaDatosCAPRA
        Copiar(Me, clon)
        Return clon
    End Function

    ''' <summary>
    ''' Shows the metadata in the editor of WELTEZO.EditMDCapra (read-only unless allowEdit). That
    ''' assembly references this one, so it is found at run time by name, beside the program; the
    ''' values accepted in the editor replace these.
    ''' </summary>
    Public Sub Display(ByVal allowEdit As Boolean)
        Dim editor As Type = Type.GetType("WELTEZO.EditMDCapra.CAPRAMDEdition, WELTEZO.EditMDCapra", True)
        Dim args() As Object = {Me, allowEdit}
        If CBool(editor.GetMethod("Display").Invoke(Nothing, args)) Then
            Copiar(CType(args(0), MetaDatosCAPRA), Me)
        End If
    End Sub

End Class

''' <summary>
''' Metadata of one intensity of the AME. A structure, so that assigning it to Intensidades(k)
''' stores a copy.
''' </summary>
Public Structure MDIntensidades
    Public Descripcion As String
    Public Unidades As String
End Structure
