' Keeps a 1-based list of DatoCiudad sites loaded from a point shapefile or a plain text file, and
' answers bounding-box and nearest-site queries over it. ReadListFile is the entry point: it
' clears the list, then sends the file to LeeSHP or LeeASCII depending on its extension. Both
' readers fill the array through AddSite and record the file name only after reading gets through.
' Slot 0 of mvarSitio is never filled, so UBound equals the site count. Calls that change the list
' set HasChanged to True.
Option Strict On

Imports Crisis2008.Text.Text
Imports WELTEZO.FileTypes
Imports Crisis.Geometry
Imports System.IO
Imports System.Drawing

Public Class Lista

    ''' <summary>
    ''' Sites live at indexes 1..UBound and index 0 stays Nothing, so ReDim mvarSitio(0) means an
    ''' empty list.
    ''' </summary>
    Private mvarSitio() As DatoCiudad
    Dim mvarArchivo As String
    Dim mvarHasChanged As Boolean

    Public Sub New()
        mvarArchivo = ""
        ReDim mvarSitio(0)
        mvarHasChanged = True
    End Sub

    ''' <summary>
    ''' Rebuilds each site as a new DatoCiudad filled from the source, so the two lists share no
    ''' DatoCiudad objects. The copy is skipped when this list's array is Nothing, while the
    ''' constructor and Clear always leave an array in place.
    ''' </summary>
    Public Sub IgualaCon(ByVal newLista As Lista)
        Dim NS, i As Integer

        mvarArchivo = newLista.mvarArchivo
        If mvarSitio Is Nothing Then
        Else
            NS = UBound(newLista.mvarSitio)
            ReDim mvarSitio(NS)
            For i = 1 To NS
                mvarSitio(i) = New DatoCiudad
                mvarSitio(i).IgualaCon(newLista.mvarSitio(i))
            Next i
        End If

        mvarHasChanged = newLista.mvarHasChanged
    End Sub

    Public Property HasChanged() As Boolean
        Get
            Return mvarHasChanged
        End Get
        Set(value As Boolean)
            mvarHasChanged = value
        End Set
    End Property

    ''' <summary>
    ''' The index is 1-based, as in NumberOfSites: 0 returns Nothing, and a value above the count
    ''' raises IndexOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property Sitio(ByVal index As Integer) As DatoCiudad
        Get
            Return mvarSitio(index)
        End Get
    End Property

    Public ReadOnly Property FileName() As String
        Get
            Return mvarArchivo
        End Get
    End Property

    Public ReadOnly Property NumberOfSites() As Integer
        Get
            ' UBound gives the highest index, which equals the site count because slot 0 is
            ' unused; an array ReDim'd to (3) holds sites 1..3 and reports 3.
            Dim NS As Integer
            If mvarSitio Is Nothing Then
                NS = 0
            Else
                NS = UBound(mvarSitio)
            End If
            If NS < 0 Then NS = 0
            NumberOfSites = NS
        End Get
    End Property

    Public ReadOnly Property Bounds() As RectangleF
        Get
            Dim b As Crisis.Geometry.BoundingBox
            b = GetBounds()
            ' Converts the Double box from GetBounds to a single-precision rectangle, taking left
            ' and top from the minima and right and bottom from the maxima.
            Bounds = RectangleF.FromLTRB(CSng(b.Xmin), CSng(b.Ymin), CSng(b.Xmax), CSng(b.Ymax))
        End Get
    End Property

    ''' <summary>
    ''' Appends a new DatoCiudad filled from newSitio at index count+1. With 2 sites the array grows
    ''' to (3) and the new site lands at 3, while ReDim Preserve keeps the existing entries.
    ''' </summary>
    Public Sub AddSite(ByVal newSitio As DatoCiudad)
        Dim NumSitios As Integer
        NumSitios = NumberOfSites()
        ReDim Preserve mvarSitio(NumSitios + 1)
        mvarSitio(NumSitios + 1) = New DatoCiudad(newSitio)
        mvarHasChanged = True
    End Sub

    Public Sub Clear()
        mvarArchivo = ""
        ReDim mvarSitio(0)
        mvarHasChanged = True
    End Sub

    Public Sub SetFile(ByVal Arch As String)
        ' Only a different name marks the list as changed, so setting the same name twice leaves
        ' HasChanged untouched.
        If mvarArchivo <> Arch Then mvarHasChanged = True
        mvarArchivo = Arch
    End Sub

    ''' <summary>
    ''' Widens the box returned by BoundingBox.Null() with each site's x and y through Math.Max and
    ''' Math.Min. With no sites, that starting box is returned unchanged.
    ''' </summary>
    Public Function GetBounds() As Crisis.Geometry.BoundingBox
        Dim i, n As Integer
        Dim bb As Crisis.Geometry.BoundingBox
        n = NumberOfSites()
        bb = Crisis.Geometry.BoundingBox.Null()
        If n <= 0 Then
            GetBounds = bb
        Else
            For i = 1 To n
                bb.Xmax = Math.Max(bb.Xmax, mvarSitio(i).Posicion.x)
                bb.Ymax = Math.Max(bb.Ymax, mvarSitio(i).Posicion.y)
                bb.Xmin = Math.Min(bb.Xmin, mvarSitio(i).Posicion.x)
                bb.Ymin = Math.Min(bb.Ymin, mvarSitio(i).Posicion.y)
            Next i
            GetBounds = bb
        End If
    End Function

    ''' <summary>
    ''' Judges emptiness from the file name alone: it is empty if the name is blank or points to a
    ''' file no longer on disk. Sites already held in memory are not counted.
    ''' </summary>
    Public Function IsEmpty() As Boolean
        If mvarArchivo = "" Then
            Return True
        End If
        If My.Computer.FileSystem.FileExists(mvarArchivo) Then
            IsEmpty = False
        Else
            IsEmpty = True
        End If
    End Function

    ''' <summary>
    ''' Calling with no argument (the "MySelf" default) rereads the current file. The list and its
    ''' name are cleared before any check, so a failed call leaves an empty list with a blank
    ''' FileName. The reader's messages are taken from index 1 on, and a UBound of 0 means it
    ''' reported none.
    ''' </summary>
    Public Function ReadListFile(Optional ByVal ArchSitios As String = "MySelf") As String()
        Dim i As Integer
        Dim Mensajes(0), LineasArchivo(0) As String
        Dim Extension As String

        If ArchSitios = "MySelf" Then ArchSitios = mvarArchivo
        mvarArchivo = ""
        Clear()

        If ArchSitios = "" Then
            AgregaError("List file name is blank", Mensajes)
            Return Mensajes
        End If

        If Not My.Computer.FileSystem.FileExists(ArchSitios) Then
            AgregaError("List file " & ArchSitios & " does not exist", Mensajes)
            Return Mensajes
        End If

        ' The extension test ignores case, and any extension other than .shp is read as the text
        ' format.
        Extension = UCase(Path.GetExtension(ArchSitios))
        If Extension = ".SHP" Then
            LineasArchivo = LeeSHP(ArchSitios)
        Else
            LineasArchivo = LeeASCII(ArchSitios)
        End If
        If UBound(LineasArchivo) > 0 Then
            Dim tf As Integer = UBound(LineasArchivo)
            For i = 1 To tf
                AgregaError(LineasArchivo(i), Mensajes)
            Next i
        End If

        mvarHasChanged = True
        Return Mensajes
    End Function

    ''' <summary>
    ''' Finds the CITY and STATE attribute columns, ignoring case and keeping the last match, then
    ''' turns each point record into a site. Because Clear leaves the array empty, the site appended
    ''' for record i sits at index i, which lets the loop rebuild mvarSitio(i) with its names. A
    ''' missing column falls back to "City i" or "State 1"; for example, record 4 without a CITY
    ''' column becomes "City 4".
    ''' </summary>
    Private Sub From_SHP_to_Lista(ByVal S As Shape)
        Dim NRecs, i, CiudadInd, EstadoInd As Integer
        Dim Estado, Ciudad As String
        Dim P1 As New Crisis.Geometry.PointType
        Dim P2 As New Crisis.Geometry.PointType
        Dim NewSit As New DatoCiudad

        Clear()

        For i = 1 To S.NumCampos
            If UCase(S.Field(i).Nombre) = "CITY" Then CiudadInd = i
            If UCase(S.Field(i).Nombre) = "STATE" Then EstadoInd = i
        Next i

        NRecs = S.NumRecords
        For i = 1 To NRecs

            S.LeeRecord(i, Nothing)

            P1 = S.RecordSHP.GetPoint(1, 0)
            ' Only the x and y of the record's first point are kept, and z is set to 0.
            P2 = New Crisis.Geometry.PointType(P1.x, P1.y, 0.0)
            NewSit = New DatoCiudad(P2, "", "")
            AddSite(NewSit)

            If CiudadInd = 0 And EstadoInd = 0 Then
                Estado = "State 1"
                Ciudad = "City " & CStr(i)
                mvarSitio(i) = New DatoCiudad(mvarSitio(i).Posicion, Ciudad, Estado)
            Else
                If CiudadInd = 0 Then
                    Ciudad = "City " & CStr(i)
                Else
                    Ciudad = Trim(CStr(S.RecordDBF.Valor(CiudadInd)))
                End If

                If EstadoInd = 0 Then
                    Estado = "State 1"
                Else
                    Estado = Trim(CStr(S.RecordDBF.Valor(EstadoInd)))
                End If

                mvarSitio(i) = New DatoCiudad(mvarSitio(i).Posicion, Ciudad, Estado)
            End If

        Next i

    End Sub

    ''' <summary>
    ''' Opens the shapefile by its name passed through QuitaExtension. Any message from the opener
    ''' stops the read and is returned, and a file whose shape type is not Point is closed and
    ''' rejected. The Finally block closes the file even if conversion throws, in which case
    ''' FileName stays blank.
    ''' </summary>
    Private Function LeeSHP(ByVal ArchSitios As String) As String()
        Dim ListaSHP As Shape
        Dim Mensajes As ArrayList
        Dim Arr(0) As String
        Dim Descrip As String
        Dim NombreBase As String

        NombreBase = QuitaExtension(ArchSitios)
        Mensajes = New ArrayList
        ListaSHP = WELTEZO.FileTypes.Shape.getShapeOpenedToRead(NombreBase, Mensajes)

        If Mensajes.Count > 0 Then
            For Each Descrip In Mensajes
                AgregaError(Descrip, Arr)
            Next Descrip
            Return Arr
        Else
            If ListaSHP.ShapeType <> TiposShape.Point Then
                AgregaError("File " & ArchSitios & " does not contain points", Arr)
                ListaSHP.Close()
                Return Arr
            End If
        End If

        Try
            From_SHP_to_Lista(ListaSHP)
            mvarArchivo = ArchSitios
        Finally
            ListaSHP.Close()
        End Try
        Return Arr

    End Function

    ''' <summary>
    ''' Reads a text list with VB Input: first the site count, then the state, city, x and y of each
    ''' site. On any exception the unit is closed, FileName is set blank and the message is
    ''' returned, but sites read before the failure stay in the list.
    ''' </summary>
    Private Function LeeASCII(ByVal ArchSitios As String) As String()
        Dim Unidad, NL, i As Integer
        Dim Dummy(0) As String
        Dim Ciudad, Estado As String
        Dim P1 As Crisis.Geometry.PointType
        Dim NewCiudad As DatoCiudad

        If ArchSitios = "MySelf" Then ArchSitios = mvarArchivo
        Clear()

        If ArchSitios = "" Then
            AgregaError("List filename is blank", Dummy)
            Return Dummy
        End If

        If Not My.Computer.FileSystem.FileExists(ArchSitios) Then
            AgregaError("List file " & ArchSitios & " does not exist", Dummy)
            Return Dummy
        End If


        Try
            Unidad = FreeFile()
            FileOpen(Unidad, ArchSitios, OpenMode.Input)
            Input(Unidad, NL)

            Estado = ""
            Ciudad = ""
            P1 = New Crisis.Geometry.PointType
            NewCiudad = New DatoCiudad
            Clear()

            For i = 1 To NL
                Input(Unidad, Estado)
                Input(Unidad, Ciudad)
                Input(Unidad, P1.x)
                Input(Unidad, P1.y)
                NewCiudad = New DatoCiudad(P1, Ciudad, Estado)
                AddSite(NewCiudad)
            Next i

            FileClose(Unidad)
            mvarArchivo = ArchSitios

            Return Dummy
        Catch ex As Exception
            AgregaError("The following error was found reading list file " & ArchSitios & ": " + ex.Message, Dummy)
            FileClose(Unidad)
            mvarArchivo = ""
            Return Dummy
        End Try

    End Function

    ''' <summary>
    ''' Scans every site for the smallest Magnitud of the difference from P. It returns 0 when the
    ''' list is empty, and on ties it keeps the lower index because only a strictly smaller distance
    ''' replaces the best. For example, sites at distances 5, 2 and 2 give index 2.
    ''' </summary>
    Public Function ClosestSiteIndex(ByVal P As Crisis.Geometry.PointType) As Integer
        Dim i As Integer
        Dim min As Integer = 0
        Dim d As Double = 0.0
        Dim D_Minimum As Double = 1.0E+20
        For i = 1 To NumberOfSites()
            d = (mvarSitio(i).Posicion - P).Magnitud()
            If d < D_Minimum Then
                D_Minimum = d
                min = i
            End If
        Next i
        ClosestSiteIndex = min
    End Function

End Class
