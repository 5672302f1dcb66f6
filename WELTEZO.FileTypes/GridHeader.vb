''' <summary>
''' Header of a regular grid, as in a Surfer grid: Nx by Ny nodes from (Xlo, Ylo) to (Xhi, Yhi),
''' with the values ranging from Zlo to Zhi. Nodes are numbered from 1: node (i, j) lies at
''' Xlo + (i - 1) Dx, Ylo + (j - 1) Dy.
''' </summary>
<Serializable()> _
Public Class GridHeader
    Private mvarNx As Short
    Private mvarNy As Short
    Private mvarXlo, mvarXhi, mvarYlo, mvarYhi, mvarZlo, mvarZhi As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal nx As Short, ByVal ny As Short, ByVal xlo As Double, ByVal xhi As Double, ByVal ylo As Double, ByVal yhi As Double, ByVal zlo As Double, ByVal zhi As Double)
        mvarNx = nx : mvarNy = ny
        mvarXlo = xlo : mvarXhi = xhi : mvarYlo = ylo : mvarYhi = yhi
        mvarZlo = zlo : mvarZhi = zhi
    End Sub

    Public ReadOnly Property Nx() As Short
        Get
            Return mvarNx
        End Get
    End Property

    Public ReadOnly Property Ny() As Short
        Get
            Return mvarNy
        End Get
    End Property

    Public ReadOnly Property Xlo() As Double
        Get
            Return mvarXlo
        End Get
    End Property

    Public ReadOnly Property Xhi() As Double
        Get
            Return mvarXhi
        End Get
    End Property

    Public ReadOnly Property Ylo() As Double
        Get
            Return mvarYlo
        End Get
    End Property

    Public ReadOnly Property Yhi() As Double
        Get
            Return mvarYhi
        End Get
    End Property

    Public ReadOnly Property Zlo() As Double
        Get
            Return mvarZlo
        End Get
    End Property

    Public ReadOnly Property Zhi() As Double
        Get
            Return mvarZhi
        End Get
    End Property

    Public Sub SetZlo(ByVal zlo As Double)
        mvarZlo = zlo
    End Sub

    Public Sub SetZhi(ByVal zhi As Double)
        mvarZhi = zhi
    End Sub

    ''' <summary>
    ''' Spacing between nodes in x; 0 for a grid of one column.
    ''' </summary>
    Public ReadOnly Property Dx() As Double
        Get
            If mvarNx <= 1 Then Return 0.0
            Return (mvarXhi - mvarXlo) / (mvarNx - 1)
        End Get
    End Property

    Public ReadOnly Property Dy() As Double
        Get
            If mvarNy <= 1 Then Return 0.0
            Return (mvarYhi - mvarYlo) / (mvarNy - 1)
        End Get
    End Property

    Public ReadOnly Property Ancho() As Double
        Get
            Return mvarXhi - mvarXlo
        End Get
    End Property

    Public ReadOnly Property Alto() As Double
        Get
            Return mvarYhi - mvarYlo
        End Get
    End Property

    ''' <summary>
    ''' Width in metres of a grid in degrees, measured at its middle latitude.
    ''' </summary>
    Public ReadOnly Property AnchoEnMetros() As Double
        Get
            Dim yMedio As Double = (mvarYlo + mvarYhi) / 2
            Return New PointType(mvarXhi, yMedio).KiloNormaliza(New PointType(mvarXlo, yMedio)).x * 1000.0
        End Get
    End Property

    ''' <summary>
    ''' Height in metres of a grid in degrees.
    ''' </summary>
    Public ReadOnly Property AltoEnMetros() As Double
        Get
            Return New PointType(mvarXlo, mvarYhi).KiloNormaliza(New PointType(mvarXlo, mvarYlo)).y * 1000.0
        End Get
    End Property

    ''' <summary>
    ''' Centre of the grid, at z = 0.
    ''' </summary>
    Public ReadOnly Property MidPoint() As PointType
        Get
            Return New PointType((mvarXlo + mvarXhi) / 2, (mvarYlo + mvarYhi) / 2, 0.0)
        End Get
    End Property

    ''' <summary>
    ''' Coordinates of node (i, j), at z = 0.
    ''' </summary>
    Public Function GetCoordinates(ByVal i As Integer, ByVal j As Integer) As PointType
        Return New PointType(mvarXlo + (i - 1) * Dx, mvarYlo + (j - 1) * Dy, 0.0)
    End Function

    ''' <summary>
    ''' Bounds included.
    ''' </summary>
    Public Function InsideGrid(ByVal P As PointType) As Boolean
        Return ToBoundingBox().Inside(P)
    End Function

    ''' <summary>
    ''' Node that P falls to. Bilineal gives the lower-left node of the cell that holds P, kept
    ''' within 1..Nx - 1 so that the cell exists; any other mode gives the nearest node, within
    ''' 1..Nx. Points outside the grid take the node at the nearest edge.
    ''' </summary>
    Public Function SacaIndices(ByVal P As PointType, ByVal tipo As TipoInterpolacion) As System.Drawing.Point
        Dim u As Double = 0, v As Double = 0
        If Dx <> 0 Then u = (P.x - mvarXlo) / Dx
        If Dy <> 0 Then v = (P.y - mvarYlo) / Dy
        If tipo = TipoInterpolacion.Bilineal Then
            Return New System.Drawing.Point(Acota(Math.Floor(u) + 1, mvarNx - 1), Acota(Math.Floor(v) + 1, mvarNy - 1))
        End If
        Return New System.Drawing.Point(Acota(Math.Round(u) + 1, mvarNx), Acota(Math.Round(v) + 1, mvarNy))
    End Function

    Private Shared Function Acota(ByVal k As Double, ByVal kMax As Integer) As Integer
        Return CInt(Math.Max(1, Math.Min(k, kMax)))
    End Function

    ''' <summary>
    ''' The same grid in kilometres from KNPoint (as PointType.KiloNormaliza gives them), with both
    ''' ends of its Z range at Depth, the depth of the plane it lies on.
    ''' </summary>
    Public Function KiloNormalized(ByVal KNPoint As PointType, ByVal Depth As Double) As GridHeader
        Dim lo As PointType = New PointType(mvarXlo, mvarYlo).KiloNormaliza(KNPoint)
        Dim hi As PointType = New PointType(mvarXhi, mvarYhi).KiloNormaliza(KNPoint)
        Return New GridHeader(mvarNx, mvarNy, lo.x, hi.x, lo.y, hi.y, Depth, Depth)
    End Function

    ''' <summary>
    ''' Node indices (inclusive) of the nodes that lie in bb: Left..Right in x, Bottom..Top in y.
    ''' When no node does, Left > Right or Bottom > Top, so NumColumns or NumRows is not positive.
    ''' </summary>
    Public Function SubIntHeader(ByVal bb As BoundingBox) As IBoundingBox
        Dim L, R, B, T As Integer
        RangoDeNodos(bb.Xmin, bb.Xmax, mvarXlo, Dx, mvarNx, L, R)
        RangoDeNodos(bb.Ymin, bb.Ymax, mvarYlo, Dy, mvarNy, B, T)
        Return New IBoundingBox(L, R, B, T)
    End Function

    Private Shared Sub RangoDeNodos(ByVal a As Double, ByVal b As Double, ByVal lo As Double, ByVal d As Double, ByVal n As Integer, ByRef k1 As Integer, ByRef k2 As Integer)
        If d = 0 Then
            k1 = 1
            k2 = If(a <= lo And lo <= b, n, 0)
        Else
            k1 = CInt(Math.Max(1, Math.Min(n + 1, Math.Ceiling((a - lo) / d) + 1)))
            k2 = CInt(Math.Min(n, Math.Max(0, Math.Floor((b - lo) / d) + 1)))
        End If
    End Sub

    ''' <summary>
    ''' Same Nx and Ny, and the same limits once rounded to decimales digits; Zlo and Zhi count
    ''' only when compareZ is True.
    ''' </summary>
    Public Function IsEqualTo(ByVal otro As GridHeader, ByVal compareZ As Boolean, ByVal decimales As Integer) As Boolean
        If mvarNx <> otro.Nx Or mvarNy <> otro.Ny Then Return False
        Dim a() As Double = {mvarXlo, mvarXhi, mvarYlo, mvarYhi, mvarZlo, mvarZhi}
        Dim b() As Double = {otro.Xlo, otro.Xhi, otro.Ylo, otro.Yhi, otro.Zlo, otro.Zhi}
        Dim n As Integer = If(compareZ, 6, 4)
        For k As Integer = 0 To n - 1
            If Math.Round(a(k), decimales) <> Math.Round(b(k), decimales) Then Return False
        Next
        Return True
    End Function

    Public Function ToBoundingBox() As BoundingBox
        Return New BoundingBox(mvarXlo, mvarXhi, mvarYlo, mvarYhi)
    End Function

    Public Function SuperClon() As GridHeader
        Return CType(MemberwiseClone(), GridHeader)
    End Function

    ''' <summary>
    ''' Reads the ID and the header of the grid at the stream's position, in the given version, and
    ''' leaves the stream after the header (for Surfer 7, after its GRID section).
    ''' </summary>
    Public Shared Function Read(ByVal fs As Stream, Optional ByVal version As VersionesGRNSoportadas = VersionesGRNSoportadas.Surfer6) As GridHeader
        Dim br As New BinaryReader(fs)
        Dim id As String = System.Text.Encoding.ASCII.GetString(br.ReadBytes(4))
        If id <> New String(ModGRN.getID(version)) Then Throw New InvalidDataException("Grid ID " & id & " is not the one of version " & version.ToString)
        Return LeeCabeza(br, version)
    End Function

    ''' <summary>
    ''' Header fields that follow the ID.
    ''' </summary>
    Friend Shared Function LeeCabeza(ByVal br As BinaryReader, ByVal version As VersionesGRNSoportadas) As GridHeader
        If version <> VersionesGRNSoportadas.Surfer7 Then
            Dim nx As Short = br.ReadInt16
            Dim ny As Short = br.ReadInt16
            Dim v(5) As Double
            For k As Integer = 0 To 5
                v(k) = br.ReadDouble
            Next
            Return New GridHeader(nx, ny, v(0), v(1), v(2), v(3), v(4), v(5))
        End If
        ' Surfer 7: the rest of the DSRB section, then sections up to GRID (nRow, nCol, xLL, yLL,
        ' xSize, ySize, zMin, zMax, rotation, blank value).
        br.ReadBytes(br.ReadInt32)
        SaltaHastaSeccion(br, "GRID")
        Dim nRow As Integer = br.ReadInt32
        Dim nCol As Integer = br.ReadInt32
        Dim g(7) As Double
        For k As Integer = 0 To 7
            g(k) = br.ReadDouble
        Next
        Return New GridHeader(CShort(nCol), CShort(nRow), g(0), g(0) + g(2) * (nCol - 1), g(1), g(1) + g(3) * (nRow - 1), g(4), g(5))
    End Function

    ''' <summary>
    ''' Skips Surfer 7 sections (tag, Int32 size, data) until the one tagged seccion, and leaves the
    ''' stream after its tag and size.
    ''' </summary>
    Friend Shared Sub SaltaHastaSeccion(ByVal br As BinaryReader, ByVal seccion As String)
        Do
            Dim tag As String = System.Text.Encoding.ASCII.GetString(br.ReadBytes(4))
            Dim tam As Integer = br.ReadInt32
            If tag = seccion Then Exit Do
            br.ReadBytes(tam)
        Loop
    End Sub
End Class
