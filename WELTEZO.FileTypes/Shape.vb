Imports System.Globalization

''' <summary>
''' ESRI shapefile: geometry in name.shp (indexed by name.shx) and attributes in name.dbf. It is
''' opened to read (OpenRead, getShapeOpenedToRead) or created (OpenCreate, AddRecord, Close).
''' Records and fields are numbered from 1. Text in the .dbf is Latin-1.
''' </summary>
Public Class Shape
    Private Shared ReadOnly Latin1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)
    Private mvarTipo As TiposShape
    Private mvarBounds As New BoundingBox
    Private mvarZ As New BoundingBox    ' Z range in X, M range in Y, of the records added
    Private mvarCampos As New List(Of DBFFieldDescriptor)
    Private mvarInicios As New List(Of Long)
    Private mvarNumRegistros As Integer
    Private mvarLargoCabezaDBF As Integer
    Private mvarLargoRegistroDBF As Integer
    Private mvarShp, mvarShx, mvarDbf As FileStream
    Private mvarEscribiendo As Boolean
    Private mvarRecordSHP As ShapeRecord
    Private mvarRecordDBF As DBFRecord

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Opens nombre (.shp optional) to read. What prevents it goes to mensajes, and a Shape is
    ''' returned anyway, so that closing it does no harm.
    ''' </summary>
    Public Shared Function getShapeOpenedToRead(ByVal nombre As String, ByRef mensajes As ArrayList) As Shape
        Dim s As New Shape
        Dim base As String = SinExtension(nombre)
        Dim faltan As Boolean = False
        For Each ext As String In New String() {".shp", ".dbf"}
            If Not File.Exists(base & ext) Then
                mensajes.Add("File " & base & ext & " does not exist")
                faltan = True
            End If
        Next
        If faltan Then Return s
        Try
            s.OpenRead(base)
        Catch ex As Exception
            s.Close()
            mensajes.Add("Shape file " & base & ".shp could not be read: " & ex.Message)
        End Try
        Return s
    End Function

    Private Shared Function SinExtension(ByVal nombre As String) As String
        If Path.GetExtension(nombre).ToLower = ".shp" Then Return nombre.Substring(0, nombre.Length - 4)
        Return nombre
    End Function

    Public Sub OpenRead(ByVal nombre As String)
        Close()
        Dim base As String = SinExtension(nombre)
        mvarShp = New FileStream(base & ".shp", FileMode.Open, FileAccess.Read)
        Dim br As New BinaryReader(mvarShp)
        If LeeIntBE(br) <> 9994 Then Throw New InvalidDataException(base & ".shp is not a shapefile")
        mvarShp.Position = 24
        Dim largo As Long = Math.Min(2L * LeeIntBE(br), mvarShp.Length)
        br.ReadInt32()
        mvarTipo = CType(br.ReadInt32, TiposShape)
        Dim xmin As Double = br.ReadDouble, ymin As Double = br.ReadDouble
        mvarBounds = New BoundingBox(xmin, br.ReadDouble, ymin, br.ReadDouble)
        ' Record headers: number and content length in 16-bit words, both big-endian.
        mvarShp.Position = 100
        mvarInicios.Clear()
        Do While mvarShp.Position + 8 <= largo
            br.ReadInt32()
            Dim palabras As Integer = LeeIntBE(br)
            mvarInicios.Add(mvarShp.Position)
            mvarShp.Position += 2L * palabras
        Loop
        mvarNumRegistros = mvarInicios.Count

        mvarDbf = New FileStream(base & ".dbf", FileMode.Open, FileAccess.Read)
        Dim bd As New BinaryReader(mvarDbf)
        mvarDbf.Position = 8
        mvarLargoCabezaDBF = bd.ReadInt16
        mvarLargoRegistroDBF = bd.ReadInt16
        mvarDbf.Position = 32
        mvarCampos.Clear()
        Do While mvarDbf.Position + 32 <= mvarLargoCabezaDBF
            Dim d() As Byte = bd.ReadBytes(32)
            If d(0) = &HD Then Exit Do
            mvarCampos.Add(New DBFFieldDescriptor(Latin1.GetString(d, 0, 11).Split(ChrW(0))(0).Trim, ChrW(d(11)), d(16), d(17)))
        Loop
    End Sub

    ''' <summary>
    ''' Creates nombre.shp, .shx and .dbf (nombre with or without .shp). campos may be any list of
    ''' DBFFieldDescriptor; Nothing entries (such as slot 0 of a 1-based array) are skipped.
    ''' </summary>
    Public Sub OpenCreate(ByVal nombre As String, ByVal tipo As TiposShape, ByVal campos As IEnumerable)
        Close()
        Dim base As String = SinExtension(nombre)
        mvarTipo = tipo
        mvarCampos.Clear()
        For Each c As DBFFieldDescriptor In campos
            If c IsNot Nothing Then mvarCampos.Add(c)
        Next
        mvarShp = New FileStream(base & ".shp", FileMode.Create, FileAccess.Write)
        mvarShx = New FileStream(base & ".shx", FileMode.Create, FileAccess.Write)
        mvarDbf = New FileStream(base & ".dbf", FileMode.Create, FileAccess.Write)
        mvarShp.Write(New Byte(99) {}, 0, 100)
        mvarShx.Write(New Byte(99) {}, 0, 100)
        mvarBounds = BoundingBox.Null
        mvarZ = BoundingBox.Null
        mvarNumRegistros = 0
        mvarEscribiendo = True

        ' dBase III header: version, date, record count (set by Close), header and record lengths,
        ' language driver 3 (Windows ANSI), then 32 bytes per field and 0x0D.
        Dim bw As New BinaryWriter(mvarDbf)
        Dim hoy As Date = Date.Today
        bw.Write(New Byte() {3, CByte(hoy.Year - 1900), CByte(hoy.Month), CByte(hoy.Day)})
        bw.Write(0)
        bw.Write(CShort(32 + 32 * mvarCampos.Count + 1))
        bw.Write(CShort(1 + mvarCampos.Sum(Function(c) CInt(c.Longitud))))
        Dim resto(19) As Byte
        resto(17) = 3
        bw.Write(resto)
        For Each c As DBFFieldDescriptor In mvarCampos
            Dim d(31) As Byte
            Dim n() As Byte = Latin1.GetBytes(c.Nombre)
            Array.Copy(n, d, Math.Min(n.Length, 10))
            d(11) = CByte(AscW(c.Tipo))
            d(16) = c.Longitud
            d(17) = c.Decimales
            bw.Write(d)
        Next
        bw.Write(CByte(&HD))
        bw.Flush()
    End Sub

    ''' <summary>
    ''' Ends reading, or completes the headers of the files being created and closes them. A Shape
    ''' that is not open is left as it is.
    ''' </summary>
    Public Sub Close()
        If mvarEscribiendo Then
            ' Boxes still Null (no points, or no Z and M) are written as zeros.
            If mvarBounds.Xmin > mvarBounds.Xmax Then mvarBounds = New BoundingBox
            If mvarZ.Xmin > mvarZ.Xmax Then mvarZ = New BoundingBox
            EscribeCabecera(mvarShp)
            EscribeCabecera(mvarShx)
            mvarDbf.Position = 4
            Dim bw As New BinaryWriter(mvarDbf)
            bw.Write(mvarNumRegistros)
            mvarDbf.Seek(0, SeekOrigin.End)
            bw.Write(CByte(&H1A))
            bw.Flush()
            mvarEscribiendo = False
        End If
        For Each fs As FileStream In New FileStream() {mvarShp, mvarShx, mvarDbf}
            If fs IsNot Nothing Then fs.Close()
        Next
        mvarShp = Nothing : mvarShx = Nothing : mvarDbf = Nothing
    End Sub

    Private Sub EscribeCabecera(ByVal fs As FileStream)
        fs.Position = 0
        Dim bw As New BinaryWriter(fs)
        For Each v As Integer In New Integer() {9994, 0, 0, 0, 0, 0, CInt(fs.Length \ 2)}
            EscribeIntBE(bw, v)
        Next
        bw.Write(1000)
        bw.Write(CInt(mvarTipo))
        For Each v As Double In New Double() {mvarBounds.Xmin, mvarBounds.Ymin, mvarBounds.Xmax, mvarBounds.Ymax, mvarZ.Xmin, mvarZ.Xmax, mvarZ.Ymin, mvarZ.Ymax}
            bw.Write(v)
        Next
        bw.Flush()
    End Sub

    Public ReadOnly Property ShapeType() As TiposShape
        Get
            Return mvarTipo
        End Get
    End Property

    Public ReadOnly Property NumRecords() As Integer
        Get
            Return mvarNumRegistros
        End Get
    End Property

    Public ReadOnly Property Bounds() As BoundingBox
        Get
            Return mvarBounds
        End Get
    End Property

    Public ReadOnly Property NumCampos() As Integer
        Get
            Return mvarCampos.Count
        End Get
    End Property

    Public ReadOnly Property Field(ByVal i As Integer) As DBFFieldDescriptor
        Get
            Return mvarCampos(i - 1)
        End Get
    End Property

    ''' <summary>
    ''' Number of the field so named (case aside); 0 if there is none.
    ''' </summary>
    Public Function GetFieldIndex(ByVal nombre As String) As Integer
        Return mvarCampos.FindIndex(Function(c) String.Compare(c.Nombre, nombre, True) = 0) + 1
    End Function

    ''' <summary>
    ''' Geometry of the last record read.
    ''' </summary>
    Public ReadOnly Property RecordSHP() As ShapeRecord
        Get
            Return mvarRecordSHP
        End Get
    End Property

    ''' <summary>
    ''' Attributes of the last record read with LeeRecord.
    ''' </summary>
    Public ReadOnly Property RecordDBF() As DBFRecord
        Get
            Return mvarRecordDBF
        End Get
    End Property

    Public Sub LeeRecordSHP(ByVal i As Integer)
        mvarRecordSHP = LeeSHP(i)
    End Sub

    ''' <summary>
    ''' Reads geometry and attributes of record i; of the attributes only the fields numbered in
    ''' campos, or all of them when campos is Nothing.
    ''' </summary>
    Public Sub LeeRecord(ByVal i As Integer, ByVal campos As IList(Of Integer))
        mvarRecordSHP = LeeSHP(i)
        mvarDbf.Position = mvarLargoCabezaDBF + CLng(i - 1) * mvarLargoRegistroDBF
        Dim b() As Byte = New BinaryReader(mvarDbf).ReadBytes(mvarLargoRegistroDBF)
        mvarRecordDBF = New DBFRecord(b(0) <> 42, mvarCampos.Count)
        Dim pos As Integer = 1
        For k As Integer = 1 To mvarCampos.Count
            Dim c As DBFFieldDescriptor = mvarCampos(k - 1)
            Dim s As String = Latin1.GetString(b, pos, c.Longitud).TrimEnd(" "c, ChrW(0))
            pos += c.Longitud
            If campos IsNot Nothing AndAlso Not campos.Contains(k) Then Continue For
            Dim d As Double
            If (c.Tipo = "N"c Or c.Tipo = "F"c) AndAlso Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
                mvarRecordDBF.Valor(k) = d
            Else
                mvarRecordDBF.Valor(k) = If(c.Tipo = "C"c, s, s.Trim)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads record i of the .shp. Record content: type, then for a point X, Y (Z, M); for the
    ''' others the box, the part count (lines and polygons), the point count, the first point of
    ''' each part, the X, Y pairs, then the Z range and values and the M range and values.
    ''' </summary>
    Private Function LeeSHP(ByVal i As Integer) As ShapeRecord
        mvarShp.Position = mvarInicios(i - 1)
        Dim br As New BinaryReader(mvarShp)
        Dim tipo As Integer = br.ReadInt32
        Dim rec As New ShapeRecord(CType(tipo, TiposShape))
        If tipo = 0 Then Return rec
        Dim conZ As Boolean = tipo > 10 And tipo < 20
        Dim conM As Boolean = tipo > 10
        If tipo Mod 10 = 1 Then
            Dim x As Double = br.ReadDouble, y As Double = br.ReadDouble
            Dim z As Double = If(conZ, br.ReadDouble, 0.0)
            rec.AddPoint(New PointType(x, y, z), If(conM And mvarShp.Position < Fin(i), br.ReadDouble, 0.0))
            Return rec
        End If
        br.ReadBytes(32)
        Dim numPartes As Integer = If(tipo Mod 10 = 8, 1, br.ReadInt32)
        Dim n As Integer = br.ReadInt32
        Dim partes(numPartes) As Integer
        partes(numPartes) = n
        If tipo Mod 10 <> 8 Then
            For k As Integer = 0 To numPartes - 1
                partes(k) = br.ReadInt32
            Next
        End If
        Dim v(3, n - 1) As Double
        For k As Integer = 0 To n - 1
            v(0, k) = br.ReadDouble : v(1, k) = br.ReadDouble
        Next
        For e As Integer = 2 To 3
            If (e = 2 And conZ) Or (e = 3 And conM And mvarShp.Position < Fin(i)) Then
                br.ReadBytes(16)
                For k As Integer = 0 To n - 1
                    v(e, k) = br.ReadDouble
                Next
            End If
        Next
        For p As Integer = 0 To numPartes - 1
            rec.StartPart()
            For k As Integer = partes(p) To partes(p + 1) - 1
                rec.AddPoint(New PointType(v(0, k), v(1, k), v(2, k)), v(3, k))
            Next
        Next
        Return rec
    End Function

    Private Function Fin(ByVal i As Integer) As Long
        Return If(i < mvarInicios.Count, mvarInicios(i) - 8, mvarShp.Length)
    End Function

    ''' <summary>
    ''' Appends a record: its geometry is written in the file's shape type (a record without
    ''' points as a null shape) and its attributes in the fields of the file.
    ''' </summary>
    Public Sub AddRecord(ByVal dbf As DBFRecord, ByVal shp As ShapeRecord)
        Dim c() As Byte = ContenidoSHP(shp)
        mvarNumRegistros += 1
        Dim bx As New BinaryWriter(mvarShx)
        EscribeIntBE(bx, CInt(mvarShp.Position \ 2))
        EscribeIntBE(bx, c.Length \ 2)
        bx.Flush()
        Dim bw As New BinaryWriter(mvarShp)
        EscribeIntBE(bw, mvarNumRegistros)
        EscribeIntBE(bw, c.Length \ 2)
        bw.Write(c)
        bw.Flush()

        mvarDbf.WriteByte(If(dbf.Vigente, CByte(32), CByte(42)))
        For k As Integer = 1 To mvarCampos.Count
            Dim b() As Byte = TextoCampo(mvarCampos(k - 1), If(k <= dbf.NumCampos, dbf.Valor(k), Nothing))
            mvarDbf.Write(b, 0, b.Length)
        Next
    End Sub

    Private Function ContenidoSHP(ByVal rec As ShapeRecord) As Byte()
        Dim tipo As Integer = CInt(mvarTipo)
        Dim n As Integer = rec.NumPoints
        Using ms As New MemoryStream
            Dim bw As New BinaryWriter(ms)
            If n = 0 Then
                bw.Write(0)
                Return ms.ToArray
            End If
            Dim conZ As Boolean = tipo > 10 And tipo < 20
            Dim conM As Boolean = tipo > 10
            If tipo Mod 10 = 1 Then n = 1
            Dim caja As BoundingBox = BoundingBox.Null
            Dim rangoZ As BoundingBox = BoundingBox.Null
            For k As Integer = 1 To n
                Dim P As PointType = rec.GetPoint(k, 0)
                caja.JoinWith(P)
                rangoZ.JoinWith(New PointType(P.z, rec.M(k)))
            Next
            mvarBounds.JoinWith(caja)
            If conZ Or conM Then mvarZ.JoinWith(rangoZ)
            bw.Write(tipo)
            If tipo Mod 10 = 1 Then
                Dim P As PointType = rec.GetPoint(1, 0)
                bw.Write(P.x) : bw.Write(P.y)
                If conZ Then bw.Write(P.z)
                If conM Then bw.Write(rec.M(1))
                Return ms.ToArray
            End If
            For Each v As Double In New Double() {caja.Xmin, caja.Ymin, caja.Xmax, caja.Ymax}
                bw.Write(v)
            Next
            If tipo Mod 10 <> 8 Then
                bw.Write(rec.NumParts)
                bw.Write(n)
                For p As Integer = 1 To rec.NumParts
                    bw.Write(rec.PrimerPunto(p))
                Next
            Else
                bw.Write(n)
            End If
            For k As Integer = 1 To n
                Dim P As PointType = rec.GetPoint(k, 0)
                bw.Write(P.x) : bw.Write(P.y)
            Next
            If conZ Then
                bw.Write(rangoZ.Xmin) : bw.Write(rangoZ.Xmax)
                For k As Integer = 1 To n
                    bw.Write(rec.GetPoint(k, 0).z)
                Next
            End If
            If conM Then
                bw.Write(rangoZ.Ymin) : bw.Write(rangoZ.Ymax)
                For k As Integer = 1 To n
                    bw.Write(rec.M(k))
                Next
            End If
            Return ms.ToArray
        End Using
    End Function

    ''' <summary>
    ''' The field's text: a number right-aligned with the field's decimals, anything else
    ''' left-aligned; padded with blanks or cut to the field's width.
    ''' </summary>
    Private Shared Function TextoCampo(ByVal c As DBFFieldDescriptor, ByVal valor As Object) As Byte()
        Dim numerico As Boolean = c.Tipo = "N"c Or c.Tipo = "F"c
        Dim s As String
        If valor Is Nothing Then
            s = ""
        ElseIf numerico And Not TypeOf valor Is String Then
            s = CDbl(valor).ToString("F" & c.Decimales, CultureInfo.InvariantCulture)
        Else
            s = CStr(valor)
        End If
        s = If(numerico, s.Trim.PadLeft(c.Longitud), s.PadRight(c.Longitud))
        Return Latin1.GetBytes(s.Substring(0, c.Longitud))
    End Function

    ''' <summary>
    ''' True if P lies in a polygon of some record (the rings of a record by the even-odd rule, so
    ''' that holes are outside).
    ''' </summary>
    Public Function InsideShape(ByVal P As PointType) As Boolean
        For r As Integer = 1 To mvarNumRegistros
            Dim rec As ShapeRecord = LeeSHP(r)
            Dim dentro As Boolean = False
            For k As Integer = 1 To rec.NumParts
                Dim n As Integer = rec.NumPointsOfPart(k)
                For a As Integer = 1 To n
                    Dim p1 As PointType = rec.GetPoint(a, k), p2 As PointType = rec.GetPoint(If(a = n, 1, a + 1), k)
                    If (p1.y > P.y) <> (p2.y > P.y) AndAlso P.x < p1.x + (p2.x - p1.x) * (P.y - p1.y) / (p2.y - p1.y) Then dentro = Not dentro
                Next
            Next
            If dentro Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' One polygon per part, with every point the part has, from 1. numRecord 0 takes every
    ''' record, numPart 0 every part of each.
    ''' </summary>
    Public Function ConvertToPolygons(ByVal numRecord As Integer, ByVal numPart As Integer) As Poligono()
        Dim l As New List(Of Poligono)
        For r As Integer = If(numRecord = 0, 1, numRecord) To If(numRecord = 0, mvarNumRegistros, numRecord)
            Dim rec As ShapeRecord = LeeSHP(r)
            For k As Integer = If(numPart = 0, 1, numPart) To If(numPart = 0, rec.NumParts, Math.Min(numPart, rec.NumParts))
                Dim pol As New Poligono(rec.NumPointsOfPart(k))
                For a As Integer = 1 To rec.NumPointsOfPart(k)
                    pol.SetVertex(a, rec.GetPoint(a, k))
                Next
                l.Add(pol)
            Next
        Next
        l.Insert(0, Nothing)
        Return l.ToArray
    End Function

    Private Shared Function LeeIntBE(ByVal br As BinaryReader) As Integer
        Dim b() As Byte = br.ReadBytes(4)
        Array.Reverse(b)
        Return BitConverter.ToInt32(b, 0)
    End Function

    Private Shared Sub EscribeIntBE(ByVal bw As BinaryWriter, ByVal v As Integer)
        Dim b() As Byte = BitConverter.GetBytes(v)
        Array.Reverse(b)
        bw.Write(b)
    End Sub
End Class
