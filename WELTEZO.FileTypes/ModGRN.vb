''' <summary>
''' Grid of values in memory with its header. Values are indexed from 1 like the header's nodes:
''' GetZ(i, j) is the value at node (i, j). In binary files the values go row by row from Ylo up,
''' each row from Xlo to Xhi; NaN is written as Surfer's blank value and read back as NaN.
''' </summary>
<Serializable()> _
Public Class ModGRN
    Private Const Blanco As Double = 1.70141E+38
    Private mvarTipo As TipoVariable
    Private mvarCabeza As New GridHeader
    Private mvarZ(0, 0) As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal tipo As TipoVariable)
        mvarTipo = tipo
    End Sub

    ''' <summary>
    ''' All values 0, on a copy of gh.
    ''' </summary>
    Public Sub New(ByVal tipo As TipoVariable, ByVal gh As GridHeader)
        mvarTipo = tipo
        mvarCabeza = gh.SuperClon
        ReDim mvarZ(gh.Nx, gh.Ny)
    End Sub

    Public Sub New(ByVal tipo As TipoVariable, ByVal nx As Short, ByVal ny As Short, ByVal xlo As Double, ByVal xhi As Double, ByVal ylo As Double, ByVal yhi As Double, ByVal zlo As Double, ByVal zhi As Double)
        Me.New(tipo, New GridHeader(nx, ny, xlo, xhi, ylo, yhi, zlo, zhi))
    End Sub

    Public ReadOnly Property Tipo() As TipoVariable
        Get
            Return mvarTipo
        End Get
    End Property

    Public ReadOnly Property MyGridHeader() As GridHeader
        Get
            Return mvarCabeza
        End Get
    End Property

    Public ReadOnly Property Nx() As Short
        Get
            Return mvarCabeza.Nx
        End Get
    End Property

    Public ReadOnly Property Ny() As Short
        Get
            Return mvarCabeza.Ny
        End Get
    End Property

    Public ReadOnly Property Xlo() As Double
        Get
            Return mvarCabeza.Xlo
        End Get
    End Property

    Public ReadOnly Property Xhi() As Double
        Get
            Return mvarCabeza.Xhi
        End Get
    End Property

    Public ReadOnly Property Ylo() As Double
        Get
            Return mvarCabeza.Ylo
        End Get
    End Property

    Public ReadOnly Property Yhi() As Double
        Get
            Return mvarCabeza.Yhi
        End Get
    End Property

    Public ReadOnly Property Zlo() As Double
        Get
            Return mvarCabeza.Zlo
        End Get
    End Property

    Public ReadOnly Property Zhi() As Double
        Get
            Return mvarCabeza.Zhi
        End Get
    End Property

    Public Sub SetZlo(ByVal zlo As Double)
        mvarCabeza.SetZlo(zlo)
    End Sub

    Public Sub SetZhi(ByVal zhi As Double)
        mvarCabeza.SetZhi(zhi)
    End Sub

    ''' <summary>
    ''' True while the grid has no nodes, as before a grid file is read.
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return Nx <= 0 Or Ny <= 0
        End Get
    End Property

    Public Function GetCoordinates(ByVal i As Integer, ByVal j As Integer) As PointType
        Return mvarCabeza.GetCoordinates(i, j)
    End Function

    Public Function InsideGrid(ByVal P As PointType) As Boolean
        Return mvarCabeza.InsideGrid(P)
    End Function

    Public Function SacaIndices(ByVal P As PointType, ByVal tipo As TipoInterpolacion) As System.Drawing.Point
        Return mvarCabeza.SacaIndices(P, tipo)
    End Function

    Public Function GetZ(ByVal i As Integer, ByVal j As Integer) As Double
        Return mvarZ(i, j)
    End Function

    ''' <summary>
    ''' A value outside Zlo..Zhi widens them (blanks aside): callers that start from inverted
    ''' limits (Zlo 1E20, Zhi -1E20) get the range of the values they set.
    ''' </summary>
    Public Sub SetZValue(ByVal i As Integer, ByVal j As Integer, ByVal valor As Double)
        mvarZ(i, j) = valor
        If Double.IsNaN(valor) OrElse valor = Blanco Then Exit Sub
        If valor < Zlo Then SetZlo(valor)
        If valor > Zhi Then SetZhi(valor)
    End Sub

    ''' <summary>
    ''' Value at P (see TipoInterpolacion). Near the edges the nodes beyond the grid repeat the edge
    ''' nodes; outside the grid the edge cell's formula goes on.
    ''' </summary>
    Public Function GetZValue(ByVal P As PointType, ByVal tipo As TipoInterpolacion) As Double
        If tipo = TipoInterpolacion.VecinoMasCercano Or tipo = TipoInterpolacion.Deltas Then
            Dim k As System.Drawing.Point = SacaIndices(P, tipo)
            Return mvarZ(k.X, k.Y)
        End If
        Dim c As System.Drawing.Point = SacaIndices(P, TipoInterpolacion.Bilineal)
        Dim tx As Double = 0, ty As Double = 0
        If mvarCabeza.Dx <> 0 Then tx = (P.x - Xlo) / mvarCabeza.Dx - (c.X - 1)
        If mvarCabeza.Dy <> 0 Then ty = (P.y - Ylo) / mvarCabeza.Dy - (c.Y - 1)
        Dim wx() As Double = Pesos(tx, tipo = TipoInterpolacion.Cubica)
        Dim wy() As Double = Pesos(ty, tipo = TipoInterpolacion.Cubica)
        Dim z As Double = 0
        For m As Integer = 0 To 3
            For n As Integer = 0 To 3
                If wx(n) <> 0 And wy(m) <> 0 Then
                    z += wx(n) * wy(m) * mvarZ(Math.Max(1, Math.Min(c.X - 1 + n, Nx)), Math.Max(1, Math.Min(c.Y - 1 + m, Ny)))
                End If
            Next
        Next
        Return z
    End Function

    ''' <summary>
    ''' Weights of the nodes k - 1, k, k + 1, k + 2 for a point at fraction t from node k: linear,
    ''' or Catmull-Rom's cubic.
    ''' </summary>
    Private Shared Function Pesos(ByVal t As Double, ByVal cubica As Boolean) As Double()
        If Not cubica Then Return New Double() {0, 1 - t, t, 0}
        Return New Double() {(-t + 2 * t ^ 2 - t ^ 3) / 2, (2 - 5 * t ^ 2 + 3 * t ^ 3) / 2, (t + 4 * t ^ 2 - 3 * t ^ 3) / 2, (t ^ 3 - t ^ 2) / 2}
    End Function

    Public Shared Function Surfer6HeaderLength() As Integer
        Return FuncionesGRN.Surfer6HeaderLength()
    End Function

    ''' <summary>
    ''' The 4 characters that open a grid of this version.
    ''' </summary>
    Public Shared Function getID(ByVal version As VersionesGRNSoportadas) As Char()
        Select Case version
            Case VersionesGRNSoportadas.Surfer6 : Return "DSBB".ToCharArray
            Case VersionesGRNSoportadas.Surfer7 : Return "DSRB".ToCharArray
            Case VersionesGRNSoportadas.Ver3 : Return "GRN3".ToCharArray
            Case Else : Return "GLSC".ToCharArray
        End Select
    End Function

    ''' <summary>
    ''' Reads the grid file; returns "" or the reason it could not be read. The version names the
    ''' format the caller expects, but each file carries its ID, so a grid of any supported version
    ''' is read. If the read fails the grid keeps what it had.
    ''' </summary>
    Public Function ReadGRNFromFile(ByVal nombre As String, Optional ByVal version As VersionesGRNSoportadas = VersionesGRNSoportadas.Surfer6) As String
        Try
            Using fs As New FileStream(nombre, FileMode.Open, FileAccess.Read)
                ReadNextBinaryGRN(fs)
            End Using
            Return ""
        Catch ex As Exception
            Return "Error reading grid file " & nombre & ": " & ex.Message
        End Try
    End Function

    Public Sub WriteToFile(ByVal nombre As String, Optional ByVal version As VersionesGRNSoportadas = VersionesGRNSoportadas.Surfer6)
        Using fs As New FileStream(nombre, FileMode.Create, FileAccess.Write)
            WriteNextGRN(fs, version)
        End Using
    End Sub

    ''' <summary>
    ''' Reads the grid that starts at the stream's position, in the version its ID names, and
    ''' leaves the stream after it.
    ''' </summary>
    Public Sub ReadNextBinaryGRN(ByVal fs As Stream)
        Dim br As New BinaryReader(fs)
        Dim id As String = System.Text.Encoding.ASCII.GetString(br.ReadBytes(4))
        Dim version As VersionesGRNSoportadas = VersionDeID(id)
        Dim cab As GridHeader = GridHeader.LeeCabeza(br, version)
        Dim z(cab.Nx, cab.Ny) As Double
        If version = VersionesGRNSoportadas.Surfer7 Then GridHeader.SaltaHastaSeccion(br, "DATA")
        For j As Integer = 1 To cab.Ny
            For i As Integer = 1 To cab.Nx
                If version = VersionesGRNSoportadas.Surfer7 Then z(i, j) = br.ReadDouble Else z(i, j) = br.ReadSingle
                If z(i, j) >= 1.7014E+38 Then z(i, j) = Double.NaN
            Next
        Next
        mvarCabeza = cab
        mvarZ = z
    End Sub

    ''' <summary>
    ''' Writes the grid at the stream's position: a Surfer 6 grid is its header and the values as
    ''' Single; a Surfer 7 grid its DSRB, GRID and DATA sections with the values as Double; the
    ''' program's own versions as Surfer 6 under their ID.
    ''' </summary>
    Public Sub WriteNextGRN(ByVal fs As Stream, ByVal version As VersionesGRNSoportadas)
        Dim bw As New BinaryWriter(fs)
        bw.Write(getID(version))
        If version = VersionesGRNSoportadas.Surfer7 Then
            bw.Write(4) : bw.Write(1)
            bw.Write("GRID".ToCharArray) : bw.Write(72)
            bw.Write(CInt(Ny)) : bw.Write(CInt(Nx))
            For Each v As Double In New Double() {Xlo, Ylo, mvarCabeza.Dx, mvarCabeza.Dy, Zlo, Zhi, 0.0, Blanco}
                bw.Write(v)
            Next
            bw.Write("DATA".ToCharArray) : bw.Write(CInt(Nx) * Ny * 8)
        Else
            bw.Write(Nx) : bw.Write(Ny)
            For Each v As Double In New Double() {Xlo, Xhi, Ylo, Yhi, Zlo, Zhi}
                bw.Write(v)
            Next
        End If
        For j As Integer = 1 To Ny
            For i As Integer = 1 To Nx
                Dim v As Double = If(Double.IsNaN(mvarZ(i, j)), Blanco, mvarZ(i, j))
                If version = VersionesGRNSoportadas.Surfer7 Then bw.Write(v) Else bw.Write(CSng(v))
            Next
        Next
        bw.Flush()
    End Sub

    Private Shared Function VersionDeID(ByVal id As String) As VersionesGRNSoportadas
        For Each v As VersionesGRNSoportadas In [Enum].GetValues(GetType(VersionesGRNSoportadas))
            If New String(getID(v)) = id Then Return v
        Next
        Throw New InvalidDataException("Unknown grid ID """ & id & """")
    End Function
End Class
