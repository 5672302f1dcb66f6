Imports Crisis.Geometry
Imports Crisis.GeneralFunctions
Imports Crisis.GeneralFunctions.Enumerations
Imports Crisis.GeneralClasses
Imports Crisis.Attenuation
Imports WELTEZO.FileTypes
Imports WELTEZO.RandomFunctions
Imports System.IO

''' <summary>
''' Parametric earthquake scenario. The intensity at a point comes from the attenuation model picked
''' by the polygon containing the point.
''' </summary>
Public Class SismoParametrico

    ''' <summary>
    ''' Polygons are indexed from 1, with slot 0 left empty. mvarImo(0) is the model index for
    ''' points inside no polygon, and mvarImo(i) is the index for polygon i.
    ''' </summary>
    Private mvarCabeza As New GridHeader
    Private mvarFoco As New Clases.ParamJB
    Private mvarOrigen As New PointType
    Private mvarMagnitud As Double = 0
    Private mvarTipoFuente As TipoSource = TipoSource.FUENTENormal
    Private mvarK1 As Double = 0
    Private mvarK2 As Double = 0

    ' ESTA ES LA ZONA PERMALINKED
    Private mvarImo() As Integer
    Private mvarPolate() As Poligono

    Public Sub IgualaCon(newsp As SismoParametrico)
        mvarCabeza = newsp.mvarCabeza.SuperClon
        mvarFoco.IgualaCon(newsp.mvarFoco)
        mvarOrigen.IgualaCon(newsp.mvarOrigen)
        mvarMagnitud = newsp.mvarMagnitud
        mvarTipoFuente = newsp.mvarTipoFuente
        mvarK1 = newsp.mvarK1
        mvarK2 = newsp.mvarK2


        ' newsp must have both arrays allocated, for example by Lee. UBound on an unallocated
        ' array throws.
        Dim numintensidades = UBound(newsp.mvarImo)
        ReDim mvarImo(0 To numintensidades)
        For i = 0 To numintensidades
            mvarImo(i) = newsp.mvarImo(i)
        Next

        Dim num1 = UBound(newsp.mvarPolate)
        ReDim mvarPolate(0 To num1)
        ' Slot 0 of the polygon array stays Nothing, as in Lee.
        For i = 1 To num1
            mvarPolate(i) = New Crisis.Geometry.Poligono(0)
            Dim num2 = newsp.mvarPolate(i).Nver
            For j = 1 To num2
                mvarPolate(i).AddVertice(j, newsp.mvarPolate(i).Vertice(j))
            Next
        Next

    End Sub

    Public Sub New()
    End Sub

    Public Sub New(grdHeader As GridHeader, foco As Clases.ParamJB, newOrigen As PointType, newAttMod As Attenuation.ModeloAtenuacion, newMag As Double, newTipo As TipoSource, newK1 As Double, newK2 As Double)
        mvarCabeza = grdHeader.SuperClon()
        mvarFoco = New Clases.ParamJB
        mvarFoco.IgualaCon(foco)
        mvarOrigen = New PointType(newOrigen)
        mvarMagnitud = newMag
        mvarTipoFuente = newTipo
        mvarK1 = newK1
        mvarK2 = newK2
        ' No polygons yet: slot 0 of the polygon array stays Nothing and mvarImo(0) holds the default model index.
        ReDim mvarPolate(0 To 0)
        ReDim mvarImo(0 To 0)
    End Sub

    Public Sub Close()
    End Sub

    Public Sub Lee(fs As FileStream)
        Dim br As New BinaryReader(fs)
        Dim ae As New PointType
        Dim be As New PointType
        Dim ce As New PointType
        Dim de As New PointType
        Dim tr As New Triangulo
        Dim n As Integer

        ' GridHeader.Read consumes the GRN ID and the header fields that Write emits first. n is
        ' then the size value that Write computes.
        mvarCabeza = GridHeader.Read(fs)
        n = br.ReadInt32
        mvarMagnitud = br.ReadDouble
        ae.x = br.ReadDouble
        ae.y = br.ReadDouble
        ae.z = br.ReadDouble
        be.x = br.ReadDouble
        be.y = br.ReadDouble
        be.z = br.ReadDouble
        ce.x = br.ReadDouble
        ce.y = br.ReadDouble
        ce.z = br.ReadDouble
        de.x = br.ReadDouble
        de.y = br.ReadDouble
        de.z = br.ReadDouble


        ' The three points read after the focus centre are the focus unit vectors, in the order
        ' Write emits them.
        tr = Triangulo.LlenaConVertices(be, ce, de)

        mvarFoco = New Clases.ParamJB(tr, ae, 0, 0, 1, 1)

        mvarOrigen.x = br.ReadDouble
        mvarOrigen.y = br.ReadDouble
        mvarOrigen.z = br.ReadDouble

        mvarTipoFuente = br.ReadInt32
        mvarK1 = br.ReadDouble
        mvarK2 = br.ReadDouble

        Dim num As Int32

        Dim imo As Int32
        imo = br.ReadInt32
        Dim CantidadDePoligonos As Int32 = br.ReadInt32
        ReDim mvarPolate(0 To CantidadDePoligonos)
        ReDim mvarImo(0 To CantidadDePoligonos)
        ' The default model index is read before the polygon count, matching Write.
        mvarImo(0) = imo
        For l = 1 To CantidadDePoligonos
            num = br.ReadInt32
            mvarPolate(l) = New Poligono(num)
            Dim px, py As Double
            For j = 1 To num

                px = br.ReadDouble
                py = br.ReadDouble

                mvarPolate(l).AddVertice(j, New PointType(px, py, 0))
            Next
            mvarImo(l) = br.ReadInt32
        Next

    End Sub

    Public Sub Write(fs As FileStream)
        Dim bw As New BinaryWriter(fs)

        ' Primero se escribe el ID del GRN del que depende esta subclase
        bw.Write(ModGRN.getID(VersionesGRNSoportadas.Ver040))

        ' Luego se escribe el encabezado del GridHeader
        bw.Write(mvarCabeza.Nx)
        bw.Write(mvarCabeza.Ny)
        bw.Write(mvarCabeza.Xlo)
        bw.Write(mvarCabeza.Xhi)
        bw.Write(mvarCabeza.Ylo)
        bw.Write(mvarCabeza.Yhi)
        bw.Write(mvarCabeza.Zlo)
        bw.Write(mvarCabeza.Zhi)

        ' Calcula el tamaño de la información
        Dim size As Integer

        ' The size counts the header plus the fields listed here. Every field added to or removed
        ' from the writes below must be reflected here. Two polygons with 4 and 5 vertices add 72
        ' + 88 = 160 bytes.
        size = ModGRN.Surfer6HeaderLength
        size += 4   ' Entero que identifica la versión del archivo
        size += 8   ' La magnitud sísmica
        size += 24 ' Punto foco
        size += 72     ' Vector unitario del foco
        size += 24       ' Tres doubles: xx,yy,zz
        size += 4        ' Un int para el tipo de fuente
        size += 16      ' Dos doubles : k1 y k2
        size += 4                ' Un entero con la intensidad minima
        size += 4        'Un entero con la cantidad de poligonos
        For i = 1 To Me.NumPolate
            size += 4       ' Un entero con el numero de vertices
            For j = 1 To Me.NumVertices(i)
                size += 16
            Next

            size += 4
        Next

        ' Escribe el tamaño de los datos con  esta función
        bw.Write(size)

        bw.Write(mvarMagnitud) 'Setean la magnitud
        bw.Write(Me.Foco.Centro.x)
        bw.Write(Me.Foco.Centro.y)
        bw.Write(Me.Foco.Centro.z)

        For i = 1 To 3
            bw.Write(Me.Foco.VectorUnitario(i).x)
            bw.Write(Me.Foco.VectorUnitario(i).y)
            bw.Write(Me.Foco.VectorUnitario(i).z)
        Next i

        bw.Write(Me.Origen.x)
        bw.Write(Me.Origen.y)
        bw.Write(Me.Origen.z)

        bw.Write(CInt(mvarTipoFuente))
        bw.Write(mvarK1)
        bw.Write(mvarK2)

        ' mvarImo must hold at least slot 0 before writing.
        bw.Write(Me.mvarImo(0))
        bw.Write(Me.NumPolate)

        For i = 1 To Me.NumPolate
            ' Only x and y of each vertex are written. Lee rebuilds vertices with z = 0.
            bw.Write(Me.NumVertices(i))
            For j = 1 To Me.NumVertices(i)
                bw.Write(Me.mvarPolate(i).Vertice(j).x)
                bw.Write(Me.mvarPolate(i).Vertice(j).y)
            Next
            bw.Write(mvarImo(i))
        Next

    End Sub

    Public Function GetIntensidad(posicion As PointType, numint As Integer, nummoment As Integer, Atmod() As Attenuation.ModeloAtenuacion, Periodos() As Double) As Double
        Dim cosa As New PointType
        Dim Imo As Integer
        Dim IntRand As VariableAleatoria

        ' Proyecta los puntos dentro del grid
        If mvarCabeza.InsideGrid(posicion) Then
            ' The distance and depth use the point made relative to mvarOrigen, while the polygon
            ' test below uses the original position.
            cosa = New PointType(posicion.KiloNormaliza(mvarOrigen))

            ' Revisa para ver en que poligono quedó incluido el punto
            Dim nl As Int32 = Poligono.InsideArrayOfPolygons(posicion, Me.mvarPolate, False)

            ' A point inside no polygon uses the default model in mvarImo(0).
            If nl <= 0 Then
                Imo = mvarImo(0)
            Else
                Imo = mvarImo(nl)
            End If

            ' Imo is an index into Atmod, so Atmod must cover every value stored in mvarImo.
            ' numint indexes Periodos.
            Dim dist As Double = mvarFoco.SacaRDCalaca(Me.mvarTipoFuente, Me.mvarK1, Me.mvarK2, Atmod(Imo).TipoDis, cosa, mvarMagnitud, TipoDistancia.R_JB, True)
            Dim prof As Double = mvarFoco.SacaProf(cosa)
            IntRand = Atmod(Imo).Calaca(Periodos(numint), mvarMagnitud, dist, prof)

            ' The result is treated as lognormal whatever the model returns, so moment 1 is its
            ' central value and moment 2 its dispersion.
            IntRand.Tipo = TipoDistribucion.LogNormal
            Select Case nummoment
                Case 1
                    GetIntensidad = IntRand.Central
                Case 2
                    GetIntensidad = IntRand.Dispersion
                Case Else
                    Throw New Exception("No hay momentos mayores a 2 en sismo paramétrico")
            End Select

        Else
            ' Points outside the grid give 0, not NaN.
            GetIntensidad = 0
        End If
    End Function

    ''' <summary>
    ''' Devuelve la cabeza del grid de sismos paramétricos
    ''' </summary>
    ''' <value>Cabeza del Grid</value>
    ''' <returns>GridHeader del sismo paramétrico</returns>
    ReadOnly Property Encabezado() As GridHeader
        Get
            Encabezado = mvarCabeza
        End Get
    End Property

    ''' <summary>
    ''' El número de polígonos incluidos en el sismo paramétrico
    ''' </summary>
    ''' <returns>Integer</returns>
    ReadOnly Property NumPolate() As Integer
        Get
            If mvarPolate Is Nothing Then Return 0
            Return UBound(mvarPolate)
        End Get
    End Property

    ''' <summary>
    ''' Devuelve el número de vértices que tiene un polígono numerado con polygonIndex
    ''' </summary>
    ''' <param name="polygonIndex">El polígono por el cual se pregunta</param>
    ''' <returns>Entero </returns>
    Default ReadOnly Property NumVertices(ByVal polygonIndex As Integer) As Integer
        Get
            ' Indices above the polygon count give 0.
            If Me.NumPolate <= 0 Or polygonIndex > Me.NumPolate Then
                Return 0
            Else
                Return mvarPolate(polygonIndex).Nver
            End If
        End Get
    End Property

    ' ESTA ES LA ZONA LINKED

    ReadOnly Property Magnitud As Double
        Get
            Magnitud = mvarMagnitud
        End Get
    End Property

    ReadOnly Property Foco() As Clases.ParamJB
        Get
            Foco = mvarFoco
        End Get
    End Property

    ReadOnly Property Origen() As PointType
        Get
            Origen = mvarOrigen
        End Get
    End Property


    ReadOnly Property TipoFuente() As TipoSource
        Get
            TipoFuente = mvarTipoFuente
        End Get
    End Property

    ReadOnly Property K1() As Double
        Get
            K1 = mvarK1
        End Get
    End Property
    ReadOnly Property K2() As Double
        Get
            K2 = mvarK2
        End Get
    End Property
    ReadOnly Property Imo(ByVal index As Integer) As Integer
        Get
            Imo = mvarImo(index)
        End Get
    End Property

    ''' <summary>
    ''' Only the 280-byte header and 8 bytes per intensity are counted. With 3 intensities this
    ''' gives 304.
    ''' </summary>
    Public Shared ReadOnly Property LongitudEnBytes(numIntensities As Integer) As Long
        Get
            ' 280 = cabecera GridHeader
            '   4 = ID GRN
            '   4 = tamaño de los datos
            '   8 = proporcion del área de la fuente del sismo
            ' 24 * 12 = Punto foco cada eje XYZ 
            ' 72 9 double vector unitario del foco
            '  8 doubles para X/Y el punto donde se origino el foco
            '  4 el tipo de fuente
            ' 16 K1 y K2
            '  4 intensidades mílimas
            '  4 numero de poligonos
            '  8 cada dato de intensidad


            Return 280 + 8 * numIntensities
        End Get
    End Property


End Class
