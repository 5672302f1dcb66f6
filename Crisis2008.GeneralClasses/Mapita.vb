' Loads a region map from a polygon shapefile or a text file into a GraphicsPath and answers
' whether a point lies inside that map. Each coordinate is shifted by an origin (mvarXmin,
' mvarYmin) and multiplied by mvarResol before it enters the path, so Bounds and EstaDentro must
' apply the same transform. ReadMapFile picks LeeSHP or LeeASCII by extension. Each reader sets
' the origin, rebuilds the path and builds RegioPais from it for hit testing.
Option Strict On

Imports Crisis2008.Text.Text
Imports WELTEZO.FileTypes
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class Mapita

    Private mvarRegionPath As GraphicsPath
    Dim mvarArchivo As String
    Dim mvarHasChanged As Boolean
    ''' <summary>
    ''' Scale factor applied after the shift: a point 0.25 units east of the origin becomes x = 2500
    ''' in path space.
    ''' </summary>
    Private mvarResol As Integer = 10000

    ''' <summary>
    ''' Origin subtracted from every coordinate before scaling. The readers set it, and Clear leaves
    ''' it unchanged.
    ''' </summary>
    Public mvarXmin, mvarYmin As Single
    ''' <summary>
    ''' Hit-test region built from mvarRegionPath by each reader. Clear does not reset it.
    ''' </summary>
    Public RegioPais As Region

    Public Sub New()
        mvarRegionPath = New GraphicsPath
        mvarRegionPath.Reset()
        mvarArchivo = ""
        mvarHasChanged = True
    End Sub

    Public Sub Clear()
        mvarRegionPath = New GraphicsPath
        mvarRegionPath.Reset()
        mvarArchivo = ""
        mvarHasChanged = True
    End Sub

    Public Property HasChanged() As Boolean
        Get
            Return mvarHasChanged
        End Get
        Set(value As Boolean)
            mvarHasChanged = value
        End Set
    End Property

    Public ReadOnly Property FileName() As String
        Get
            Return mvarArchivo
        End Get
    End Property

    Public ReadOnly Property Resolucion As Integer
        Get
            Return mvarResol
        End Get
    End Property

    Public ReadOnly Property Bounds() As RectangleF
        Get
            ' Maps path space back to map units by scaling by 1/10000 and then offsetting by the
            ' origin; for example, path x 5000 with Xmin -100 gives -99.5.
            Dim M As New Matrix(CSng(1.0 / mvarResol), 0.0!, 0.0!, CSng(1.0 / mvarResol), mvarXmin, mvarYmin)
            Return mvarRegionPath.GetBounds(M)
        End Get
    End Property

    Public Function ClonaRegion() As GraphicsPath
        ' Returns a clone, so callers can transform or dispose it without touching the stored
        ' path.
        ClonaRegion = CType(mvarRegionPath.Clone, GraphicsPath)
    End Function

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
    ''' Follows the same "MySelf" convention as Lista: an omitted argument rereads the current file.
    ''' FileName is blanked first and set again only by a reader that succeeds. The path is reset
    ''' inside the readers, not here, so a shapefile rejected before conversion leaves the previous
    ''' path and RegioPais in place.
    ''' </summary>
    Public Function ReadMapFile(Optional ByVal ArchMapa As String = "MySelf") As String()
        Dim i, tfin As Integer
        Dim Arr(0) As String
        Dim TmpArr(0) As String
        Dim Ext As String

        If ArchMapa = "MySelf" Then ArchMapa = mvarArchivo
        mvarArchivo = ""
        If ArchMapa = "" Then
            AgregaError("Map file name is blank", Arr)
            Return Arr
        End If

        If Not My.Computer.FileSystem.FileExists(ArchMapa) Then
            AgregaError("Map file " & ArchMapa & " does not exist", Arr)
            Return Arr
        End If

        Ext = UCase(Path.GetExtension(ArchMapa))
        If Ext = ".SHP" Then
            TmpArr = LeeSHP(ArchMapa)
        Else
            TmpArr = LeeASCII(ArchMapa)
        End If
        tfin = UBound(TmpArr)
        For i = 1 To tfin
            AgregaError(TmpArr(i), Arr)
        Next i
        mvarHasChanged = True
        Return Arr
    End Function

    ''' <summary>
    ''' Opens the shapefile by its name without extension and returns the opener's messages if there
    ''' are any. It closes and rejects a non-polygon file; otherwise it converts the shapes and then
    ''' closes the file.
    ''' </summary>
    Private Function LeeSHP(ByVal ArchMapa As String) As String()
        Dim ShapeMapa As Shape
        Dim Mensajes As New ArrayList
        Dim Arr(0) As String
        Dim Descrip As String

        Dim X As String = QuitaExtension(ArchMapa)
        ShapeMapa = Shape.getShapeOpenedToRead(QuitaExtension(ArchMapa), Mensajes)

        If Mensajes.Count > 0 Then
            For Each Descrip In Mensajes
                AgregaError(Descrip, Arr)
            Next Descrip
            Return Arr
        Else
            If ShapeMapa.ShapeType <> TiposShape.Polygon Then
                AgregaError("File " & ArchMapa & " does not contain polygons", Arr)
                ShapeMapa.Close()
                Return Arr
            End If
        End If

        From_SHP_to_Mapita(ShapeMapa)

        mvarArchivo = ArchMapa

        ShapeMapa.Close()

        Return Arr
    End Function

    ''' <summary>
    ''' Text format: the number of parts, then for each part a header line, its point count and that
    ''' many x,y pairs. The origin is the first point of the first part, so later points can map to
    ''' negative path coordinates. Each part is drawn as connected segments and then closed back to
    ''' its first point.
    ''' </summary>
    Private Function LeeASCII(ByVal ArchMapa As String) As String()
        Dim Unidad, i, j, NPuntos, NPart, NPts As Integer
        Dim P1, P2 As PointF
        Dim LineaGrupo As String
        Dim Dummy(0) As String

        ' The path is reset before reading, so an error partway through leaves only the parts read
        ' so far.
        mvarRegionPath.Reset()

        Try
            Unidad = FreeFile()
            FileOpen(Unidad, ArchMapa, OpenMode.Input)
            Input(Unidad, NPart)
            NPuntos = 0
            For i = 1 To NPart
                LineaGrupo = LineInput(Unidad)
                Input(Unidad, NPts)
                NPuntos = NPuntos + NPts
                mvarRegionPath.StartFigure()

                Input(Unidad, P1.X)
                Input(Unidad, P1.Y)
                If i = 1 Then
                    mvarXmin = P1.X
                    mvarYmin = P1.Y
                End If
                P1.X = (P1.X - mvarXmin) * mvarResol
                P1.Y = (P1.Y - mvarYmin) * mvarResol

                For j = 2 To NPts
                    Input(Unidad, P2.X)
                    Input(Unidad, P2.Y)
                    P2.X = (P2.X - mvarXmin) * mvarResol
                    P2.Y = (P2.Y - mvarYmin) * mvarResol
                    mvarRegionPath.AddLine(P1, P2)
                    P1.X = P2.X
                    P1.Y = P2.Y
                Next j

                mvarRegionPath.CloseFigure()
            Next i

            ' The region is built only after every part has been read; on an error the Catch
            ' branch leaves RegioPais as it was.
            RegioPais = New Region(mvarRegionPath)
            FileClose(Unidad)
            mvarArchivo = ArchMapa
            LeeASCII = Dummy
        Catch ex As Exception
            AgregaError("The following error was found reading map file " & ArchMapa & ": " + ex.Message, Dummy)
            FileClose(Unidad)
            mvarArchivo = ""
            LeeASCII = Dummy
        End Try

    End Function

    ''' <summary>
    ''' Takes the origin from the shapefile's bounding box and adds every part of every record to
    ''' the path as its own closed figure, using the same shift and scale as the text reader.
    ''' </summary>
    Private Sub From_SHP_to_Mapita(ByVal S As Shape)
        Dim Desp As Integer = 0
        Dim i, j, k, NPts As Integer
        Dim P1, P2 As Crisis.Geometry.PointType
        Dim bbox As Crisis.Geometry.BoundingBox
        Dim Cerrar As Boolean = False
        Dim NumRegs As Integer

        bbox = S.Bounds
        mvarXmin = CSng(bbox.Xmin)
        mvarYmin = CSng(bbox.Ymin)

        mvarRegionPath.Reset()

        NumRegs = S.NumRecords
        For i = 1 To NumRegs
            S.LeeRecordSHP(i)

            For j = 1 To S.RecordSHP.NumParts
                NPts = S.RecordSHP.NumPointsOfPart(j)
                Desp = Desp + NPts

                mvarRegionPath.StartFigure()
                P1 = S.RecordSHP.GetPoint(1, j)
                P1.x = (P1.x - mvarXmin) * mvarResol
                P1.y = (P1.y - mvarYmin) * mvarResol
                For k = 2 To NPts
                    P2 = S.RecordSHP.GetPoint(k, j)
                    P2.x = (P2.x - mvarXmin) * mvarResol
                    P2.y = (P2.y - mvarYmin) * mvarResol
                    ' The shifted and scaled PointType values are narrowed to Single for
                    ' GraphicsPath.
                    mvarRegionPath.AddLine(CSng(P1.x), CSng(P1.y), CSng(P2.x), CSng(P2.y))
                    P1.x = P2.x
                    P1.y = P2.y
                Next k
                mvarRegionPath.CloseFigure()
            Next j

            If Cerrar Then Exit For

        Next i

        RegioPais = New Region(mvarRegionPath)
    End Sub

    ''' <summary>
    ''' With no map file loaded, as judged by IsEmpty, every point counts as inside. Otherwise the
    ''' point goes through the same shift and scale as the path before RegioPais.IsVisible is asked.
    ''' </summary>
    Public Function EstaDentro(ByVal Punto As Crisis.Geometry.PointType) As Boolean
        If IsEmpty() Then
            EstaDentro = True
        Else
            If RegioPais.IsVisible(CSng(Punto.x - mvarXmin) * mvarResol, CSng(Punto.y - mvarYmin) * mvarResol) Then
                EstaDentro = True
            Else
                EstaDentro = False
            End If
        End If
    End Function

End Class
