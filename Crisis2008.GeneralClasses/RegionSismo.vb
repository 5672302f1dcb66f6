Imports WELTEZO.FileTypes
Imports Crisis.Geometry
Imports Crisis.Graph2
Imports WELTEZO.SiteEffects
Imports Crisis2008.Seismicity
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.Text
Imports Crisis2008.Exceptions.Validations
Imports Crisis2008.Enumeraciones.Enumeraciones

Imports Crisis2008.NewSourceGeometry
Imports Crisis2008.Parametros
Imports System.Xml.Serialization
Imports System.IO

''' <summary>Encapsulates the information given for a seismic source, including geometry, attenuation and seismicity model</summary>
''' <remarks>
''' Note that the geometries are newly coded.
'''  </remarks>
''' <history>28/02/2003
''' Modified 12/01/2005
''' Separacion de la zona mecanica
''' agregar o quitar sublayers (antes se tenia que crear todo el objeto de nuevo
''' plano de geometria mas flexible  (nada mas dependia de Px) ahora es por evento completo no relacionado con el resto
''' la asignacion de modelos de atenuacion existia para la zona mecanica solamente
''' modelos de atenuación por región 
''' </history>
<Serializable()> _
Public Class RegionSismo
#Region "Atributos"
    Private mvarNombreReg As String = ""
    Private mvarActiva As Boolean = True 'Source is active
    Private mvarSeleccionada As Boolean = True 'Option selected for grid sensitivity
    ''' <summary>
    ''' Starts True, so a newly created or deserialized source counts as modified. Setters here
    ''' raise it only when a value really changes; only the HasChanged setter lowers it.
    ''' </summary>
    Private mvarHasChanged As Boolean = True 'Option selected for grid sensitivity
    Private mvarInitialDirectory As String = ""
    ''' <summary>
    ''' New sources start with a ModifiedGR seismicity and an area geometry. The members that
    ''' cast Sismicidad and Geometria therefore have an object before any data is loaded.
    ''' </summary>
    Private Sismicidad As ISeismicity = New Seismicity.ModifiedGR()
    Private Geometria As IGeometry = New GeometryArea()
    ''' <summary>
    ''' Special attenuation polygons are stored from index 1, and slot 0 is not a polygon.
    ''' Npolate is the upper bound, so a one-element array means no special polygons.
    ''' </summary>
    Private mvarPolAte() As Poligono = New Poligono(0) {}
    ''' <summary>
    ''' Index 0 is the base region's attenuation model and index i that of polygon i; 0 means no
    ''' model is assigned. This array and mvarPolAte must keep matching upper bounds.
    ''' </summary>
    Private mvarImo() As Short = New Short(0) {} 'Attenuation model assigned to the region
#End Region
    ''' <summary>
    ''' Copies another source into this one. Geometry and seismicity are cloned with SuperClon
    ''' and each polygon is copied into a new Poligono, so later edits to R do not reach this
    ''' object. HasChanged and the initial directory are not copied.
    ''' </summary>
    Public Sub IgualaCon(ByVal R As RegionSismo)
        Dim N As Integer = R.Npolate
        Me.mvarNombreReg = R.mvarNombreReg
        Me.Geometria = CType(R.Geometria, IInerGeometry).SuperClon
        Me.mvarActiva = R.mvarActiva
        Me.mvarSeleccionada = R.mvarSeleccionada
        Me.Sismicidad = CType(R.Sismicidad, IOutterSeismicity).SuperClon
        ' Both arrays are sized to R's count, and slot 0 of the polygon array stays Nothing.
        ' R's model array must hold at least N + 1 entries.
        ReDim mvarPolAte(N)
        ReDim mvarImo(N)
        ' The base model is copied apart because the loop starts at 1.
        Me.mvarImo(0) = R.Imo(0)
        For i = 1 To N
            Me.mvarPolAte(i) = New Poligono(0)
            Me.mvarPolAte(i).IgualaCon(R.mvarPolAte(i))
            mvarImo(i) = R.mvarImo(i)
        Next
    End Sub
#Region "Propiedades"

    ''' <summary>Gets or sets if the seismic source is active or not. If a source is inactive it is not used to generate events</summary>
    Public Property Activa() As Boolean
        Get
            Activa = mvarActiva
        End Get
        Set(ByVal value As Boolean)
            ' Marks the source changed only on a real change.
            If mvarActiva <> value Then mvarHasChanged = True
            mvarActiva = value
        End Set
    End Property

    ''' <summary>Gets or sets the name of the seismic source</summary>
    Public Property NombreReg() As String
        Get
            NombreReg = mvarNombreReg
        End Get
        Set(ByVal Value As String)
            If mvarNombreReg <> Value Then mvarHasChanged = True
            mvarNombreReg = Value
        End Set
    End Property

    ''' <summary>Internally used for xml serialization of the class information</summary>
    ''' <remarks></remarks>
    ''' <history>05/02/2015 </history>
    Public Property XMLSeismicity() As XParametricModel
        Get
            ' The serializer writes the seismicity as class name, short name and parameter
            ' list; the setter rebuilds it from the same three.
            Return New XParametricModel(SeismicityClass, SeismicityShortName, getSeismicityParameters)
        End Get
        Set(ByVal Value As XParametricModel)
            Try
                ' The factory creates the class named in the file. Only primitive, polygon and
                ' file parameters are read; other entries are ignored.
                Dim sis As ISeismicity = Seismicity.SeismicityFactory.getSeismicityFromName(Value.ClassName)
                Dim parameters As New Hashtable
                For Each p As Object In Value.Parameters
                    If TypeOf p Is XParamPrimitive Then
                        Dim oParam As XParamPrimitive = CType(p, XParamPrimitive)
                        ' Hashtable.Add throws on a repeated name, so two parameters with the
                        ' same name fail the whole load.
                        parameters.Add(oParam.Name, oParam.Value)
                    End If
                    If TypeOf p Is XParamPolygon Then
                        Dim oParam As XParamPolygon = CType(p, XParamPolygon)
                        parameters.Add(oParam.Name, oParam.Value)
                    End If
                    If TypeOf p Is XParamFile Then
                        Dim oParam As XParamFile = CType(p, XParamFile)
                        parameters.Add(oParam.Name, oParam.Value)
                    End If
                Next
                CType(sis, IOutterSeismicity).SetParameters("", parameters)
                ' SetSeismicity stores a clone, so sis itself is not kept.
                SetSeismicity(sis)
            Catch ex As Exception
                ' Every failure reaches the caller as InvalidCastException carrying only the
                ' original message. This includes an unknown class name, a repeated parameter
                ' name and an error while loading.
                Throw New InvalidCastException(ex.Message)
            End Try
        End Set
    End Property

    ''' <summary>Internally used for xml serialization of the class information</summary>
    ''' <remarks></remarks>
    ''' <history>05/02/2015 </history>
    Public Property XMLGeometry() As XParametricModel
        Get
            Return New XParametricModel(GeometryFullClassName, GeometryShortName, getGeometryParameters)
        End Get
        Set(ByVal Value As XParametricModel)
            Try
                ' Same scheme as XMLSeismicity: the factory builds the named geometry class,
                ' and a repeated parameter name makes Hashtable.Add throw.
                Dim geometry As IGeometry = GeometryFactory.getGeometryFromName(Value.ClassName)
                Dim parameters As New Hashtable
                For Each p As Object In Value.Parameters
                    If TypeOf p Is XParamPrimitive Then
                        Dim oParam As XParamPrimitive = CType(p, XParamPrimitive)
                        parameters.Add(oParam.Name, oParam.Value)
                    End If
                    If TypeOf p Is XParamPolygon Then
                        Dim oParam As XParamPolygon = CType(p, XParamPolygon)
                        parameters.Add(oParam.Name, oParam.Value)
                    End If
                    If TypeOf p Is XParamFile Then
                        Dim oParam As XParamFile = CType(p, XParamFile)
                        parameters.Add(oParam.Name, oParam.Value)
                    End If
                Next
                CType(geometry, IOutterGeometry).LoadData(parameters, "")
                ' SetGeometry stores a clone of the loaded geometry.
                SetGeometry(geometry)
            Catch ex As Exception
                ' Any failure surfaces as InvalidCastException with only the original message.
                Throw New InvalidCastException(ex.Message)
            End Try
        End Set
    End Property
    ''' <summary>Gets or sets the special attenuation polygons for this seismic zone (if any)</summary>
    Public Property AttenuationPolygons() As Poligono()
        Get
            ' Returns the stored array itself, so changes made through it do not set
            ' HasChanged.
            Return mvarPolAte
        End Get
        Set(ByVal Value As Poligono())
            ' Npolate follows this array's upper bound while mvarImo is not resized. Imos must
            ' therefore be set to a matching length.
            mvarPolAte = Value
        End Set
    End Property

    ''' <summary>Gets or sets the attenuation models assigned to the 1=base region and to its special attenuation areas</summary>
    Public Property Imos() As Short()
        Get
            ' Index 0 holds the base region's model and indices 1..Npolate those of the
            ' special polygons.
            Return mvarImo
        End Get
        Set(ByVal Value As Short())
            mvarImo = Value
        End Set
    End Property

    ''' <summary>Gets or sets wether a source is selected for global operations (not used by this class)</summary>
    <XmlIgnore()> Public Property IsSelected() As Boolean
        Get
            Return mvarSeleccionada
        End Get
        Set(ByVal Value As Boolean)
            mvarSeleccionada = Value
        End Set
    End Property

    ''' <summary>
    ''' Not serialized, so a loaded source keeps the field's initial True.
    ''' </summary>
    <XmlIgnore()> Public Property HasChanged() As Boolean
        Get
            Return mvarHasChanged
        End Get
        Set(ByVal value As Boolean)
            mvarHasChanged = value
        End Set
    End Property

    ''' <summary>Obtains de size of the rupture given the minimu size and the size of the whole geometry</summary>
    ''' <param name="Mag">Event magnitude</param>
    ''' <value>  ARegionSismo(mag)=</value>
    ''' <remarks></remarks>
    Default Public ReadOnly Property RuptureSize(ByVal Mag As Double) As Double
        Get
            ' Default property, so r(Mag) on a RegionSismo gives this value.
            RuptureSize = CType(Geometria, IInerGeometry).RuptureSize(Mag)
        End Get
    End Property

    ''' <summary>Gets the wave extraction point of the geometry</summary>
    ''' <history>26/03/04 </history>
    Public ReadOnly Property KNPoint() As PointType
        Get
            Return CType(Geometria, IInerGeometry).KNPoint
        End Get
    End Property

    ''' <summary>Gets the rupture type of the seismic source</summary>
    ''' <history>26/03/04 </history>
    Public ReadOnly Property RuptureType() As TipoRuptura
        Get
            Return CType(Geometria, IInerGeometry).RuptureType
        End Get
    End Property

    ''' <summary>
    ''' Number of vertex of the main polygon defining the geometry
    ''' </summary>
    Public ReadOnly Property NumVertex() As Integer
        Get
            Return CType(Geometria, IInerGeometry).NumVertex
        End Get
    End Property

    ''' <summary>Short name of the seismicity class</summary>
    ''' <history> 28/02/03  </history>
    Public ReadOnly Property SeismicityShortName() As String
        Get
            Return CType(Sismicidad, IInnerSeismicity).ShortName
        End Get
    End Property

    Public ReadOnly Property SeismicityClass() As String
        Get
            Return CType(Sismicidad, IOutterSeismicity).MyClassName
        End Get
    End Property

    ''' <summary>Total geometry class name</summary>
    Public ReadOnly Property GeometryFullClassName() As String
        Get
            Return CType(Geometria, IOutterGeometry).MyClassName
        End Get
    End Property

    ''' <summary>Short geometry class name</summary>
    ''' <remarks></remarks>
    ''' <history>05/02/2015 </history>
    Public ReadOnly Property GeometryShortName() As String
        Get
            Return CType(Geometria, IInerGeometry).ShortName
        End Get
    End Property
    ''' <summary>Description of the geometry (ShortName)</summary>
    ''' <remarks></remarks>
    ''' <history>05/02/2015 </history>
    Public ReadOnly Property GeometryDescription() As String
        Get
            Return CType(Geometria, IInerGeometry).Description
        End Get
    End Property

    ''' <summary>Attenuation index(>=1) of the iN special attenuation polygon of the seismic source</summary>
    ''' <param name="index"></param>
    Public ReadOnly Property Imo(ByVal index As Integer) As Short
        Get
            ' No bounds check: index must lie in 0..UBound(mvarImo), otherwise
            ' IndexOutOfRangeException is thrown.
            Imo = mvarImo(index)
        End Get
    End Property

    ''' <summary>Retunrs the coordinates of the i-th attenuation polygon (i>=1) or zero if it does not exist, or calculates the maximum size of a rupture (in kilometers) to be considered, given the magnitud of an eartquake. Magnitudes are limited to be in between the minmax range of the seismicity, whereas areas are limited to the maximum area of the seismic zone.</summary>
    ''' <value>the Maximum size of a rupture (in kilometers) for a given magnitude</value>
    ''' <history>[27/02/03]</history>
    Public ReadOnly Property AttenuationPolygon(ByVal index As Integer) As Poligono
        Get
            ' Index 0, a negative index or one past Npolate gives Nothing. The stored polygon
            ' itself is returned, so editing it does not set HasChanged.
            If index >= 1 And index <= Npolate Then
                Return mvarPolAte(index)

            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>The typical size (in km.) of the geometry for the calculation of moment rate</summary>
    Public ReadOnly Property SourceSizeForMomentRate() As Double
        Get
            Return CType(Geometria, IInerGeometry).SourceSizeForSlipRate
        End Get
    End Property

    ''' <summary>Number of special attenuation polygons</summary>
    Public ReadOnly Property Npolate() As Short
        Get
            If mvarPolAte Is Nothing Then
                Return 0
            Else
                ' A one-element array gives 0 and an empty array gives -1. The Integer from
                ' UBound is narrowed to Short.
                Return UBound(mvarPolAte)
            End If
        End Get
    End Property

    ''' <summary>Minimum magnitude of the seismicity of the seismic source</summary>
    ''' <history>26/03/04 </history>
    Public ReadOnly Property MinimumMagnitude() As Double
        Get
            Return CType(Sismicidad, IInnerSeismicity).MinimumMagnitude
        End Get
    End Property

    ''' <summary>Maximum magnitude of the seismicity of the seismic source</summary>
    ''' <history>26/03/04 </history>
    Public ReadOnly Property MaximumMagnitude() As Double
        Get
            Return CType(Sismicidad, IInnerSeismicity).MaximumMagnitude
        End Get
    End Property

    ''' <summary>Bouning box of the seimic source</summary>
    ''' <history>26/03/04 </history>
    Public ReadOnly Property Bounds() As BoundingBox3D
        Get
            Return CType(Geometria, IInerGeometry).Bounds
        End Get
    End Property

#End Region

#Region "Sets"
    Public Sub SetSeismicity(ByVal newSeism As ISeismicity)
        ' Stores a clone, so later changes to newSeism do not reach this source. HasChanged is
        ' not set here or in SetGeometry.
        Me.Sismicidad = CType(newSeism, IOutterSeismicity).SuperClon
    End Sub
    Public Sub SetGeometry(ByVal newGeom As IGeometry)
        Me.Geometria = CType(newGeom, IInerGeometry).SuperClon
    End Sub

    ''' <summary>Sets attenuation index(>=1) for the iN special attenuation polygon of the seismic source</summary>
    ''' <param name="index">NumAttenuationModel</param>
    ''' <param name="NumAttenuationModel">index of the Attenuation Model to be assigned to the index polygon. NumAttenuationModel=0 if no attenuation model has been given</param>
    Public Sub SetImo(ByVal index As Integer, ByVal NumAttenuationModel As Short)
        ' No range check. Index 0 sets the base model, and the source is marked changed only
        ' if the model differs.
        If Me.mvarImo(index) <> NumAttenuationModel Then
            mvarHasChanged = True
            mvarImo(index) = NumAttenuationModel
        End If
    End Sub


    ''' <summary>Removes a vertex of a special attenuation polygon of the seismic source</summary>
    ''' <param name="polygonIndex">Index (>=1) of the special attenuation polygon. Nothing happens if index does not exist.</param>
    ''' <param name="vertexIndex">Index (>=1) of the vertice to be removed. Nothing happens if index does not exist.</param>
    ''' <remarks></remarks>
    ''' <history>02/02/2015 </history>
    Public Sub RemoveAtPolVertex(ByVal polygonIndex As Integer, ByVal vertexIndex As Integer)
        If polygonIndex > 0 And polygonIndex <= Npolate Then
            mvarPolAte(polygonIndex).RemoveVertice(vertexIndex)
            ' Marked changed whenever the polygon index exists, even if vertexIndex does not.
            mvarHasChanged = True
        End If
    End Sub

    ''' <summary>Changes the geographic coordinates of a vertice of a special attenuation polygon of the seismic source</summary>
    ''' <param name="polygonIndex">Index (>=1) of the special attenuation polygon. Nothing happens if index does not exist.</param>
    ''' <param name="vertexIndex">Index (>=1) of the vertice to be changed. Nothing happens if index does not exist.</param>
    ''' <param name="newPoint">New geographical coordinates</param>
    ''' <remarks></remarks>
    ''' <history>02/02/2015 </history>
    Public Sub SetAtPolVertex(ByVal polygonIndex As Integer, ByVal vertexIndex As Integer, ByVal newPoint As PointType)
        If polygonIndex > 0 And polygonIndex <= Npolate Then
            mvarPolAte(polygonIndex).SetVertex(vertexIndex, newPoint)
            mvarHasChanged = True
        End If
    End Sub

    ''' <summary>Deletes and attenuation polygon</summary>
    ''' <param name="index">Index (>=1) of the special attenuation polygon to be deleted. If the index does not exist nothing is done</param>
    Public Sub RemoveAttenuationPolygon(ByVal index As Integer)
        Dim i As Integer
        ' Example: with N = 3, removing 1 copies polygon 2 into slot 1 and 3 into slot 2, then
        ' cuts the array to 2. Contents are copied with IgualaCon rather than references
        ' moved. A Poligono obtained earlier from AttenuationPolygon(1) therefore now holds
        ' the former polygon 2.
        Dim N As Integer = Npolate
        If index <= 0 Or index > N Then
            Exit Sub
        End If

        For i = index To N - 1
            mvarPolAte(i).IgualaCon(mvarPolAte(i + 1))
        Next
        ReDim Preserve mvarPolAte(N - 1)
        ' Model indices shift the same way only when mvarImo has an entry for every polygon;
        ' otherwise mvarImo is left as it was.
        If mvarImo IsNot Nothing AndAlso UBound(mvarImo) >= N Then
            For i = index To N - 1
                mvarImo(i) = mvarImo(i + 1)
            Next
            ReDim Preserve mvarImo(N - 1)
        End If
        mvarHasChanged = True
    End Sub


    ''' <summary>Sets the coordinates of iN attenuation polygon to a new polygon with newImo number of attenuation model assigned to it. Thus, this propery is used to add a new special attenuation polygon</summary>
    ''' <param name="index">Index of the polygon to be set(>=1)</param>
    ''' <param name="newAttPolygon">new coordinates</param>
    ''' <param name="newImo">New attenuation model assigned to the special polygon</param>
    ''' <remarks>If the polygon i does not exist then a polygon is created and set to newAttPolygon</remarks>
    Public Sub SetAttenuationPolygon(ByVal index As Integer, ByVal newAttPolygon As Poligono, ByVal newImo As Short)
        ' index must be ≥ 1; 0 would write slot 0 and overwrite the base model in mvarImo(0).
        Dim N As Integer = Npolate
        If index > N Then
            ' Growing past N + 1 leaves the slots in between as Nothing with model 0. Those
            ' slots fail in loops that read every polygon.
            ReDim Preserve mvarPolAte(index)
            ReDim Preserve mvarImo(index)
        End If
        ' The polygon is stored as a new copy, so later changes to newAttPolygon do not reach
        ' this source.
        mvarPolAte(index) = New Poligono(newAttPolygon.Nver)
        mvarPolAte(index).IgualaCon(newAttPolygon)
        mvarImo(index) = newImo
        mvarHasChanged = True
    End Sub

    ''' <summary>Changes the name of a special attenuation polygon</summary>
    ''' <param name="index">Index (>=1) of the special attenuation polygon. Nothing happens if index does not exist.</param>
    ''' <param name="newName">New name</param>
    ''' <remarks></remarks>
    ''' <history>02/02/2015 </history>
    Public Sub RenameAttenuationPolygon(ByVal index As Integer, ByVal newName As String)
        If index < 1 Or index > Npolate Then
            Exit Sub
        End If
        ' Marked changed only if the name differs.
        If mvarPolAte(index).NombrePol <> newName Then mvarHasChanged = True
        mvarPolAte(index).NombrePol = newName
    End Sub

#End Region
#Region "Output and Validation"

    ''' <summary>
    ''' Validates the definition of the seismicity
    ''' </summary>
    ''' <param name="TFrames">Validation cannot be excecuted if no TFrames information is given</param>
    ''' <returns>An array with the warning messages. If no warning is generated the array contains zero elements.</returns>
    ''' <remarks>Throws exception Crisis2008.Exceptions.Validations if there is severe validation error.</remarks>
    ''' <history>
    ''' 02/26/2015  Created
    ''' </history>
    Public Function ValidateSeismicity(Optional TFrames As Double() = Nothing) As ArrayList
        ' TFrames is passed through unchanged and may be Nothing.
        Return CType(Sismicidad, IInnerSeismicity).Validate(TFrames)
    End Function

    ''' <summary>
    ''' Validates the definition of the special attenuation areas
    ''' </summary>
    ''' <param name="index">Validates only one special region if index >0. All regions are validated is index=0 (default)</param>
    ''' <returns>An array with the warning messages. If no warning is generated the array contains zero elements.</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 02/26/2015  Created
    ''' </history>
    Public Function ValidateAttenuationPolygons(Optional ByVal index As Integer = 0) As ArrayList
        Dim first As Integer, last As Integer
        ' index 0 validates every special polygon; with none it returns an empty list.
        If index = 0 Then
            first = 1
            last = Npolate
        Else
            ' An index out of range throws instead of adding a message.
            If index < 1 Or index > Npolate Then Throw New IndexOutOfRangeException("Trying to validate an unexisting special attenuation region")
            first = index
            last = index
        End If
        Dim ret As New ArrayList
        For i As Integer = first To last
            ' Every slot 1..Npolate must hold a polygon, otherwise NullReferenceException is
            ' thrown.
            If Me.AttenuationPolygon(i).Nver < 3 Then
                ret.Add("Number of vertex in the special attenuation region " & i & ", from seismic source " & NombreReg & " is less than 3")
            End If
            ' A model of 0 or less means none assigned, which is the state the shapefile
            ' loaders leave.
            If Me.Imo(i) <= 0 Then ret.Add("No attenuation model has been assigned to particular attenuation region " & i & ", from seismic source " & NombreReg)
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Validates the geometry definition of the seismic source
    ''' </summary>
    ''' <returns>An array with the warning messages. If no warning is generated the array contains zero elements.</returns>
    ''' <remarks>Throws exception Crisis2008.Exceptions.Validations if there is severe validation error.</remarks>
    ''' <history>
    ''' 02/26/2015  Created
    ''' </history>
    Public Function ValidateGeometry() As ArrayList
        Dim ret As ArrayList = CType(Geometria, IInerGeometry).Validate
        Return ret
    End Function

    ''' <summary>Checks coherency between geometry, seismicity and attenuation</summary>
    ''' <param name="AtMods">Array with all the Attenuation models of the study</param>
    ''' <remarks>Attenuation and geometry should be coherent</remarks>
    ''' <history>
    ''' 02/26/2015  Created
    ''' </history>
    Public Function CheckCoherencyGeometrySeismicityAttenuation(ByVal AtMods() As Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel) As ArrayList
        Dim ret As New ArrayList
        ' Starts at 0, so the base region's model is checked along with the special polygons.
        ' Each model is checked against the whole source's geometry and seismicity, not
        ' against its own polygon.
        For i As Integer = 0 To Npolate
            Dim tAt As Integer = Imo(i)
            Select Case True
                ' Select Case True runs the first case that holds, so index ≤ 0 is reported
                ' before the upper bound is tested. AtMods(0) is never used.
                Case tAt <= 0
                    ret.Add("Impossible to check geom/seism/att because an attenuation model has not been assigned to region " & NombreReg & " or to one of its special attenuation regions")
                    Continue For
                Case tAt > UBound(AtMods)
                    ret.Add("Region " & NombreReg & " or one of its special attenuation regions has been assigned an attenuation model index that does not exist (" & _
                                         tAt & ")")
                    Continue For
            End Select
            Dim errors As ArrayList = CType(AtMods(tAt), NewAttenuation.AttenuationInterfaces.IOuterAttenuationModel).CheckCoherencyGeometrySeismicityAttenuation(Geometria, Sismicidad, False)
            ' ArrayList is zero-based, hence c0 - 1.
            For c0 As Integer = 1 To errors.Count
                ret.Add("Incoherent geo/att/seism in region " & NombreReg & ": " & errors(c0 - 1).ToString)
            Next
        Next
        Return ret
    End Function

    Public Function getSeismicityImage(ByVal width As Integer, ByVal height As Integer) As Drawing.Bitmap
        Return CType(Sismicidad, IInnerSeismicity).GetImage(width, height)
    End Function

    Public Function getMomentRate(ByVal TimeFrames() As Double) As Double()
        Return CType(Sismicidad, IInnerSeismicity).GetMomentRate(TimeFrames)
    End Function

    ''' <summary>Returns the seismicity parameters in line for the dat file</summary>
    ''' <history>26/03/04 </history>
    Public Function getSeismicityParametersInLine() As String
        Return CType(Sismicidad, IInnerSeismicity).GetParametersForDatFile()
    End Function

    ''' <summary>Returns the seismicity parameters formatted for the listing file</summary>
    ''' <history>26/03/04 </history>
    Public Function getSeismicityParametersFormatted() As String
        Return CType(Sismicidad, IInnerSeismicity).GetParametersForResFile
    End Function

    Public Function getSeismicityParameter(ByVal parameterName As String) As IParameter
        Return CType(Sismicidad, IOutterSeismicity).Parameter(parameterName)
    End Function

    ''' <summary>Returns the seismicity description(generally the Short Class name)</summary>
    ''' <history>26/03/04 </history>
    Public Function getSeismicityDescription() As String
        Return CType(Sismicidad, IInnerSeismicity).Description
    End Function

    ''' <summary>Returns the seismicity parameters of the active seismicity model</summary>
    ''' <returns>A colection of parameter objects implementing Crisis2008.Parametros.IParameter</returns>
    ''' <remarks></remarks>
    ''' <history>11/08/2015</history>
    Public Function getSeismicityParameters() As IList(Of IParameter)
        Return CType(Sismicidad, IInnerSeismicity).Parameters
    End Function

    Public Function getClosestHypocenter(ByVal SiteKn As PointType) As Hypocenter
        Return CType(Geometria, IInerGeometry).getClosestHypocenter(SiteKn)
    End Function

    Public Function getGeometryParameter(ByVal name As String) As Parametros.Interfases.IParameter
        Return CType(Geometria, IOutterGeometry).Parameter(name)
    End Function

    Public Function getGeometryParameters() As System.Collections.Generic.IList(Of Parametros.Interfases.IParameter)
        Return CType(Geometria, IInerGeometry).Parameters
    End Function

    ''' <summary>Draws a threedimensional geometry object in GrapherWELTEZO graphic object.</summary>
    Public Sub DrawGeometry(ByRef G As GraficaWELTEZO, ByVal iplane As Short, ByVal alive As Boolean, ByVal lineColor As Drawing.Color, ByVal fillColor As Drawing.Color, ByVal triangulated As Boolean, ByVal drawCircles As Boolean)
        CType(Geometria, IInerGeometry).Draw(G, iplane, alive, lineColor, fillColor, triangulated, drawCircles)
    End Sub

#End Region

#Region "Outputs"

    ''' <summary>Writes the seismic source to the results file</summary>
    ''' <history> 04/25/03 </history>
    Public Sub WriteToRes(ByRef Rr As ResResults, ByVal N As Integer, ByVal AttMod() As Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel)
        Dim I As Integer
        Dim G As String = "###0.0000"
        Rr.Brinca(1)
        Rr.Add("----------")
        Rr.Add("REGION: " & Format(N, "##0") & "  " & Me.NombreReg)
        Rr.Add("  Geometry class  : " & Me.GeometryFullClassName)
        Rr.Add("  Seismicity class: " & Me.SeismicityClass)
        If Me.Activa Then
            Rr.Add("  SOURCE IS ACTIVE")
        Else
            Rr.Add("  SOURCE IS NOT ACTIVE")
        End If
        ' A base model is required: Imo(0) must index an existing entry of AttMod, otherwise
        ' this throws.
        Rr.Add("  Base Attenuation model: " & CType(AttMod(Me.Imo(0)), NewAttenuation.AttenuationInterfaces.IOuterAttenuationModel).UserName)
        Rr.Add("  Geometry parameters: ")
        Rr.AddRange(CType(Geometria, IInerGeometry).WriteToResFile)

        If Npolate > 0 Then
            Rr.Brinca(1)
            Rr.Add("    This region has special attenuation polygons:")
            Rr.Add("    No. of special poligons: " & Npolate)
            For I = 1 To Npolate
                Rr.Brinca(1)
                Rr.Add("       Polygon " & I & "    " & Me.AttenuationPolygon(I).NombrePol)
                Rr.Add("       Number of vertex: " & Me.AttenuationPolygon(I).Nver)
                Rr.Add("          Long          Lat ")
                For iver As Integer = 1 To Me.AttenuationPolygon(I).Nver
                    ' Vertices are 1-based and written as longitude then latitude with format
                    ' G.
                    Rr.Add(Text.NumberRightJustified(Me.AttenuationPolygon(I).Vertice(iver).x, G, 9) & "    " & Text.NumberRightJustified(Me.AttenuationPolygon(I).Vertice(iver).y, G, 9) & "    ")
                Next

                Rr.Add("        Attenuation model assigned: " & Me.Imo(I))
            Next
        End If
    End Sub

    ''' <summary>Writes the seismic source to the data file of CRISIS2007 engine</summary>
    ''' <history>26/03/04 </history>
    Public Function WriteGeometryToDat() As ArrayList
        Return CType(Geometria, IInerGeometry).WriteToDatFile
    End Function

    ''' <summary>
    ''' Writes the seismic source to a shape file object
    ''' </summary>
    ''' <param name="InitialGeometryField">The starting number of field objects for Geometry Attributes</param>
    ''' <param name="InitialSeismicityField">The starting number of field objects for Geometry Attributes</param>
    ''' <param name="shRec">The shape recrd where the geometry will be written</param>
    ''' <param name="DBRec">The record of the associated dbf file where the seismic source attributes will be written</param>
    ''' <remarks></remarks>
    ''' <history>06/18/2015 </history>
    Public Sub WriteToShape(ByVal InitialGeometryField As Integer, ByVal InitialSeismicityField As Integer, ByRef shRec As ShapeRecord, ByRef DBRec As DBFRecord)
        ' Geometry fields start at InitialGeometryField and seismicity fields at
        ' InitialSeismicityField in the same DBRec; the caller chooses both starts.
        CType(Geometria, IInerGeometry).WriteToShape(InitialGeometryField, shRec, DBRec)
        'Fijamos los atributos asociados con la sismicidad
        CType(Sismicidad, IInnerSeismicity).WriteToShape(InitialSeismicityField, DBRec)
    End Sub

    ''' <summary>Generates an events set of the seismic zone, external function to this class</summary>
    ''' <param name="SitioActual">geographical coordinates of the extraction point</param>
    ''' <param name="SitioActualKN">kilonormalized coordinates of the extraction point</param>
    ''' <param name="NMagCal">points for the evaluation of the probabilities and magnitudes associated to each event</param>
    ''' <param name="Rmax">Maximum distance(in Kilometers) to be considered for this event set</param>
    ''' <param name="Qmin">MInimum probability of a focus to be considered</param>
    ''' <param name="TamMin">Minimum typical size (in kilometers) of an event to be considered </param>
    ''' <param name="AtMod">Attenuation model that codifies the type of distance measure to be used by this object and by the GrupoFocal classes</param>
    ''' <value>A GrupoFocal object</value>
    ''' <remarks></remarks>
    Public Function GetCRISISEventSet(ByVal SitioActualKN As PointType, ByVal sitioActual As PointType, ByVal NMagCal As Integer, ByVal Rmax As Double, ByVal Qmin As Double, ByVal TamMin As Double, ByVal AtMod As NewAttenuation.AttenuationInterfaces.IAttenuationModel) As List(Of Hypocenter)

        ' GAF attenuation models get their own event set, which ignores NMagCal, Qmin, TamMin
        ' and the distance type. This method takes the kilonormalized site first; the builders
        ' below take the geographic site first.
        If CType(AtMod, NewAttenuation.AttenuationInterfaces.IOuterAttenuationModel).IsGAF Then
            Return Me.GAFEventSet(sitioActual, SitioActualKN, Rmax)
        Else
            Return Me.NormalEventSet(sitioActual, SitioActualKN, NMagCal, CType(AtMod, NewAttenuation.AttenuationInterfaces.IInnerAttenuationModel).DistanceType, Rmax, Qmin, TamMin)
        End If
    End Function

    ''' <summary>Returns an event set for methods of calculation using GAF attenuation type</summary>
    ''' <param name="Site">geographical coordinates of the extraction point</param>
    ''' <param name="SitioActualKn">kilonormalized coordinates of the extraction point</param>
    ''' <param name="Rmax">Maximum distance(in Kilometers) to be considered for this event set</param>
    ''' <value>A GrupoFocal object</value>
    ''' <remarks>The event set semmians the seismic zone with hipocenters that follow a circular distribution (for the SSG source). The rupture size and the distribution parameters of the hypocenters are calculated by this function</remarks>
    ''' <history> 09/26/03 </history>
    Private Function GAFEventSet(ByVal Site As PointType, ByVal SitioActualKn As PointType, ByVal Rmax As Double) As List(Of Hypocenter)
        ' Under GAF, only the SSG geometry with GeneralizedNP or GeneralizedPoisson seismicity
        ' is accepted; every other pair throws InvalidCastException. Seismicity is matched by
        ' full class name and geometry by short name, both as exact, case-sensitive strings.
        Select Case Me.SeismicityClass
            Case "Crisis2008.Seismicity.GeneralizedNP"
                Select Case Me.GeometryShortName
                    Case "SSG"
                        Return EventSetSmoothedNP(Site, SitioActualKn, Rmax)
                    Case Else
                        Throw New InvalidCastException("Attenuation/Geometry combination GAF/" & GeometryShortName & " is not permitted")
                End Select
            Case "Crisis2008.Seismicity.GeneralizedPoisson"
                Select Case Me.GeometryShortName
                    Case "SSG"
                        Return EventSetSmoothedGenPoisson(Site, SitioActualKn, Rmax)
                    Case Else
                        Throw New InvalidCastException("Attenuation/Geometry combination GAF/" & GeometryShortName & " is not permitted")
                End Select
            Case Else
                Throw New InvalidCastException("Attenuation/Seismicity combination GAF/" & Me.SeismicityShortName & " is not permitted")
        End Select
    End Function

    ''' <summary>Returns an event set for methods of calculation using normal attenuation type (not GAF), except for the random simulations procedure (if RandomSimulation returns true, see classes CalcEscenarios or CalcAGITerremoto).</summary>
    ''' <param name="SitioActual">geographical coordinates of the extraction point</param>
    ''' <param name="SitioActualKn">kilonormalized coordinates of the extraction point</param>
    ''' <param name="NMagCal">points for the evaluation of the probabilities and magnitudes associated to each event</param>
    ''' <param name="DistanceType">Type of distance measure (See TipoDistancia enumeration in file CrisisEnumerations.vb</param>
    ''' <param name="Rmax">Maximum distance(in Kilometers) to be considered for this event set</param>
    ''' <param name="Qmin">MInimum probability of a focus to be considered</param>
    ''' <param name="TamMin">Minimum typical size (in kilometers) of an event to be considered </param>
    ''' <value>A GrupoFocal object</value>
    ''' <remarks>The event set semmians the seismic zone with hipocenters that follow a given distribution depending on the geometry and seismicity models. The event set also depends on the R, Qmin and TamMin settings. </remarks>
    ''' <history> 09/26/03 </history>
    Private Function NormalEventSet(ByVal SitioActual As PointType, ByVal SitioActualKn As PointType, ByVal NMagCal As Integer, ByVal distanceType As TipoDistancia, ByVal Rmax As Double, ByVal Qmin As Double, ByVal TamMin As Double) As List(Of Hypocenter)
        ' Dispatch is by geometry short name, then by full seismicity class name.
        ' GriddedSeismicity pairs only with Grid, and Grid only with GriddedSeismicity. A new
        ' geometry or seismicity class needs a case in every block here, or it throws
        ' InvalidCastException.
        Select Case Me.GeometryShortName
            Case "AreaPlanes"
                Select Case SeismicityClass

                    Case "Crisis2008.Seismicity.ModifiedGR"
                        Return EventSetAreaPlanesGRCE(SitioActual, SitioActualKn, NMagCal, distanceType, Rmax, Qmin, TamMin)

                    Case "Crisis2008.Seismicity.CharacteristicEarthquake"
                        Return EventSetAreaPlanesGRCE(SitioActual, SitioActualKn, NMagCal, distanceType, Rmax, Qmin, TamMin)

                    Case "Crisis2008.Seismicity.GeneralizedNP"
                        Return EventSetAreaPlanesNP(SitioActual, SitioActualKn, NMagCal, distanceType, Rmax, Qmin, TamMin)

                    Case "Crisis2008.Seismicity.GeneralizedPoisson"
                        Return EventSetAreaPlanesGenPoisson(SitioActual, SitioActualKn, NMagCal, distanceType, Rmax, Qmin, TamMin)

                    Case "Crisis2008.Seismicity.GriddedSeismicity"
                        Throw New InvalidCastException("Geometry/Seismicity combination " & Me.GeometryShortName & "/" & Me.SeismicityShortName & " is not permitted")

                    Case Else
                        Throw New InvalidCastException("Seismicity class " & Me.SeismicityShortName & " not recognized when generating normal event set")

                End Select
            Case "Area"
                Select Case SeismicityClass
                    Case "Crisis2008.Seismicity.ModifiedGR"
                        Return EventSetAreaGR(SitioActual, SitioActualKn, NMagCal, distanceType, Rmax, Qmin, TamMin)

                    Case "Crisis2008.Seismicity.CharacteristicEarthquake"
                        Return EventSetAreaCE(SitioActual, SitioActualKn, NMagCal, distanceType, Rmax, Qmin, TamMin)

                    Case "Crisis2008.Seismicity.GeneralizedNP"
                        Return EventSetAreaNP(SitioActual, SitioActualKn, NMagCal, distanceType, Rmax, Qmin, TamMin)

                    Case "Crisis2008.Seismicity.GeneralizedPoisson"
                        Return EventSetAreaGenPoisson(SitioActual, SitioActualKn, NMagCal, distanceType, Rmax, Qmin, TamMin)

                    Case "Crisis2008.Seismicity.GriddedSeismicity"
                        Throw New InvalidCastException("Geometry/Seismicity combination " & Me.GeometryShortName & "/" & Me.SeismicityShortName & " is not permitted")

                    Case Else
                        Throw New InvalidCastException("Seismicity class " & Me.SeismicityShortName & " not recognized when generating normal event set")
                End Select
            Case "Line"
                Select Case Me.SeismicityClass
                    Case "Crisis2008.Seismicity.ModifiedGR"
                        Return EventSetLineGR(SitioActual, SitioActualKn, NMagCal, distanceType, Rmax, Qmin, TamMin)

                    Case "Crisis2008.Seismicity.CharacteristicEarthquake"
                        Return EventSetLineCE(SitioActual, SitioActualKn, NMagCal, distanceType, Rmax, Qmin, TamMin)

                    Case "Crisis2008.Seismicity.GeneralizedNP"
                        Return EventSetLineNP(SitioActual, SitioActualKn, NMagCal, distanceType, Rmax, Qmin, TamMin)

                    Case "Crisis2008.Seismicity.GeneralizedPoisson"
                        Return EventSetLineGenPoisson(SitioActual, SitioActualKn, NMagCal, distanceType, Rmax, Qmin, TamMin)

                    Case "Crisis2008.Seismicity.GriddedSeismicity"
                        Throw New InvalidCastException("Geometry/Seismicity combination " & Me.GeometryShortName & "/" & Me.SeismicityShortName & " is not permitted")

                    Case Else
                        Throw New InvalidCastException("Seismicity class " & Me.SeismicityShortName & " not recognized when generating normal event set")
                End Select

            Case "SSG"
                Select Case Me.SeismicityClass
                    Case "Crisis2008.Seismicity.ModifiedGR"
                        Return EventSetSmoothedGR(SitioActual, SitioActualKn, Rmax, NMagCal)

                    Case "Crisis2008.Seismicity.CharacteristicEarthquake"
                        Return EventSetSmoothedCE(SitioActual, SitioActualKn, Rmax, NMagCal)

                    Case "Crisis2008.Seismicity.GeneralizedNP"
                        Return EventSetSmoothedNP(SitioActual, SitioActualKn, Rmax)

                    Case "Crisis2008.Seismicity.GeneralizedPoisson"
                        Return EventSetSmoothedGenPoisson(SitioActual, SitioActualKn, Rmax)

                    Case "Crisis2008.Seismicity.GriddedSeismicity"
                        Throw New InvalidCastException("Geometry/Seismicity combination " & Me.GeometryShortName & "/" & Me.SeismicityShortName & " is not permitted")

                    Case Else
                        Throw New InvalidCastException("Seismicity class " & Me.SeismicityShortName & " not recognized when generating normal event set")
                End Select
            Case "Grid"
                Select Case Me.SeismicityClass
                    Case "Crisis2008.Seismicity.ModifiedGR"
                        Throw New InvalidCastException("Geometry/Seismicity combination " & Me.GeometryShortName & "/" & Me.SeismicityShortName & " is not permitted")
                    Case "Crisis2008.Seismicity.CharacteristicEarthquake"
                        Throw New InvalidCastException("Geometry/Seismicity combination " & Me.GeometryShortName & "/" & Me.SeismicityShortName & " is not permitted")
                    Case "Crisis2008.Seismicity.GeneralizedNP"
                        Throw New InvalidCastException("Geometry/Seismicity combination " & Me.GeometryShortName & "/" & Me.SeismicityShortName & " is not permitted")
                    Case "Crisis2008.Seismicity.GeneralizedPoisson"
                        Throw New InvalidCastException("Geometry/Seismicity combination " & Me.GeometryShortName & "/" & Me.SeismicityShortName & " is not permitted")
                    Case "Crisis2008.Seismicity.GriddedSeismicity"
                        Return EventSetGriddedGriddedGR(SitioActual, SitioActualKn, Rmax, NMagCal)
                    Case Else
                        Throw New InvalidCastException("Seismicity class " & Me.SeismicityShortName & " not recognized when generating normal event set")
                End Select
            Case Else
                Throw New InvalidCastException("Geometry class " & Me.GeometryShortName & " not recognized when generating normal event set")
        End Select
    End Function


    ''' <summary>
    ''' Area-planes source with GR or characteristic seismicity: every magnitude is crossed with
    ''' every uniform focus. Example: 20 magnitudes and 150 foci give 3000 hypocenters, ordered
    ''' by magnitude and then by focus.
    ''' </summary>
    Private Function EventSetAreaPlanesGRCE(ByVal SitioActual As PointType, ByVal SitioActualKn As PointType, ByVal NMagCal As Integer, ByVal DistanceType As TipoDistancia, ByVal Rmax As Double, ByVal Qmin As Double, ByVal TamMin As Double) As List(Of Hypocenter)
        'Genera los focos equiespaciados en el plano
        Dim fociiGeometria As New List(Of Hypocenter)
        fociiGeometria = (CType(Geometria, IInerGeometry)).getUniformFocii(SitioActual, SitioActualKn, Rmax, TamMin, Qmin, False)
        Dim ListaMagnitudes As List(Of MagProbs) = (CType(Sismicidad, IInnerSeismicity)).GetMagnitudesAndProbabilities(NMagCal, Nothing)
        Dim ret As New List(Of Hypocenter)
        For Each oProbsMag As MagProbs In ListaMagnitudes
            For Each oHypo As Hypocenter In fociiGeometria

                Dim h As Hypocenter = oHypo.Copia
                Dim ruptSize As Double = Me.RuptureSize(oProbsMag.Magnitude)
                h.SetRuptureSize(Me.RuptureSize(oProbsMag.Magnitude))
                h.SetMagnitude(oProbsMag.Magnitude)
                ' The magnitude's rate is split over the foci by their weight. Example: rate
                ' 0.02 and Peso 0.01 give 0.0002 for this hypocenter. Zero-rate magnitudes
                ' still produce hypocenters here.
                Dim DLambda As Double = oProbsMag.Probabilities.PoissonRate * oHypo.Peso
                h.SetPoissonProbabilities(DLambda)
                ret.Add(h)
            Next
        Next

        Return ret

    End Function

    Private Function EventSetAreaPlanesNP(ByVal SitioActual As PointType, ByVal SitioActualKn As PointType, ByVal NMagCal As Integer, ByVal DistanceType As TipoDistancia, ByVal Rmax As Double, ByVal Qmin As Double, ByVal TamMin As Double) As List(Of Hypocenter)
        ' Declara variables locales
        Dim GFDisp As List(Of Hypocenter)
        ' These casts require the geometry object to be a GeometryArea; any other class throws
        ' InvalidCastException.
        Dim isSmoothed As Boolean = CType(Geometria, GeometryArea).BreaksAlways
        Dim treatAsFault As Boolean = CType(Geometria, GeometryArea).TreatAsFault
        'Genera los focos equiespaciados en el plano
        GFDisp = (CType(Geometria, IInerGeometry)).getUniformFocii(SitioActual, SitioActualKn, Rmax, TamMin, Qmin, False)
        ' Non-Poisson models are queried with 0 as the first argument, so NMagCal has no
        ' effect. Magnitudes whose probabilities are all zero are skipped.
        Dim ListaMagnitudes As List(Of MagProbs) = (CType(Sismicidad, IInnerSeismicity)).GetMagnitudesAndProbabilities(0, 1)
        Dim ret As New List(Of Hypocenter)
        For Each oProbsMag As MagProbs In ListaMagnitudes
            If Not oProbsMag.Probabilities.AllZero Then
                For Each oHypo As Hypocenter In GFDisp
                    Dim h As Hypocenter = oHypo.Copia
                    h.SetMagnitude(oProbsMag.Magnitude)
                    h.SetRuptureSize(Me.RuptureSize(oProbsMag.Magnitude))
                    ' The probabilities are attached whole to each focus, not scaled by Peso
                    ' as the Poisson rates are.
                    h.SetProbabilities(oProbsMag.Probabilities)
                    ret.Add(h)
                Next
            End If
        Next
        Return ret
    End Function

    Private Function EventSetAreaPlanesGenPoisson(ByVal SitioActual As PointType, ByVal SitioActualKn As PointType, ByVal NMagCal As Integer, ByVal DistanceType As TipoDistancia, ByVal Rmax As Double, ByVal Qmin As Double, ByVal TamMin As Double) As List(Of Hypocenter)
        Dim GFDisp As List(Of Hypocenter) = (CType(Geometria, IInerGeometry)).getUniformFocii(SitioActual, SitioActualKn, Rmax, TamMin, Qmin, False)
        Dim ListaMagnitudes As List(Of MagProbs) = (CType(Sismicidad, IInnerSeismicity)).GetMagnitudesAndProbabilities(0, 1)
        Dim ret As New List(Of Hypocenter)
        For Each oProbsMag As MagProbs In ListaMagnitudes
            ' Zero-rate magnitudes are dropped; the remaining rates are split by focus weight
            ' as in the GR case.
            If oProbsMag.Probabilities.PoissonRate > 0 Then
                For Each oHypo As Hypocenter In GFDisp
                    Dim h As Hypocenter = oHypo.Copia
                    h.SetMagnitude(oProbsMag.Magnitude)
                    h.SetRuptureSize(Me.RuptureSize(oProbsMag.Magnitude))
                    h.SetPoissonProbabilities(oProbsMag.Probabilities.PoissonRate * oHypo.Peso)
                    ret.Add(h)
                Next
            End If
        Next
        Return ret
    End Function
    ''' <summary>Returns an event set for methods of calculation using normal attenuation type (not GAF or random simulations) and Gridded Seismicity Geometry and a Gridded seismicity</summary>
    ''' <param name="Site">geographical coordinates of the extraction point</param>
    ''' <param name="SiteKn">kilonormalized coordinates of the extraction point</param>
    ''' <param name="Rmax">Maximum distance(in Kilometers) to be considered for this event set</param>
    ''' <param name="NMagCal">points for the evaluation of the probabilities and magnitudes associated to each event</param>
    ''' <value>A GrupoFocal object</value>
    ''' <remarks>The event set is a list of all the cells in the gridded seismicity. Each cell is a seismic source with its own smoothed seismicity (see class SourceSmoothSeismicity). The Rmax parameters is used to cut the list off at some distance from the site. The Qmin and Tamin parameters are not used by this method</remarks>
    ''' <history>02/06/2005   </history>
    Public Function EventSetGriddedGriddedGR(ByVal Site As PointType, ByVal SiteKn As PointType, ByVal Rmax As Double, ByVal NMagCal As Integer) As List(Of Hypocenter)

        'Coge el array de Focii de la geometria
        Dim bigEventSet As List(Of Hypocenter) = CType(Geometria, IInerGeometry).getUniformFocii(Site, SiteKn, Rmax, 0, 0, True)

        Dim retListSet As New List(Of Hypocenter)
        'Now calculates the event set for each subCrisisseismic source of the object
        For Each oHypo As Hypocenter In bigEventSet
            ' Each cell asks the seismicity for its own magnitudes and rates at the cell's
            ' geographic centre, so the seismicity is queried once per cell. Only Rmax limits
            ' which cells take part, since Qmin and TamMin are passed as 0.
            Dim listOfMagProb As List(Of MagProbs) = CType(Sismicidad, IInnerSeismicity).GetMagnitudesAndProbabilities(NMagCal, oHypo.CentroGeo)

            For Each oProbsMag As MagProbs In listOfMagProb
                If oProbsMag.Probabilities.PoissonRate > 0.0 Then
                    Dim hypo As New Hypocenter
                    ' A new hypocenter gets weight 1.0, because the cell weight is folded into
                    ' the rate two lines below. The cell's plane, centres, rupture type and
                    ' source index are kept.
                    hypo.FillHypoGeometry(oHypo.Plano, oHypo.CentroKn, 1.0, oHypo.RuptureType, oHypo.GeneralSourceIndex, 1.0, oHypo.CentroGeo)
                    hypo.SetRuptureSize(Me.RuptureSize(oProbsMag.Magnitude))
                    hypo.SetMagnitude(oProbsMag.Magnitude)
                    hypo.SetPoissonProbabilities(oProbsMag.Probabilities.PoissonRate * oHypo.Peso)
                    retListSet.Add(hypo)

                End If
            Next
        Next
        Return retListSet
    End Function

    ''' <summary>
    ''' SSG source with GR seismicity: all magnitudes over all foci, with Qmin and TamMin passed
    ''' as 0. Zero-rate magnitudes are kept. EventSetSmoothedCE has the same body.
    ''' </summary>
    Public Function EventSetSmoothedGR(ByVal Site As PointType, ByVal SitioActualKn As PointType, ByVal Rmax As Double, ByVal NmagCal As Integer) As List(Of Hypocenter)
        Dim GFDisp As List(Of Hypocenter) = (CType(Geometria, IInerGeometry)).getUniformFocii(Site, SitioActualKn, Rmax, 0, 0, False)
        Dim listMagnProbs As List(Of MagProbs) = (CType(Sismicidad, IInnerSeismicity)).GetMagnitudesAndProbabilities(NmagCal, Nothing)
        Dim Arre As New List(Of Hypocenter)
        For Each oProbsMag As MagProbs In listMagnProbs
            For Each oHypo As Hypocenter In GFDisp
                Dim h As Hypocenter = oHypo.Copia
                h.SetRuptureSize(Me.RuptureSize(oProbsMag.Magnitude))
                h.SetMagnitude(oProbsMag.Magnitude)
                Dim DLambda As Double = oProbsMag.Probabilities.PoissonRate * oHypo.Peso
                h.SetPoissonProbabilities(DLambda)
                Arre.Add(h)
            Next
        Next
        Return Arre
    End Function

    Public Function EventSetSmoothedCE(ByVal Site As PointType, ByVal SitioActualKn As PointType, ByVal Rmax As Double, ByVal NmagCal As Integer) As List(Of Hypocenter)
        Dim GFDisp As List(Of Hypocenter) = (CType(Geometria, IInerGeometry)).getUniformFocii(Site, SitioActualKn, Rmax, 0, 0, False)
        Dim listMagnProbs As List(Of MagProbs) = (CType(Sismicidad, IInnerSeismicity)).GetMagnitudesAndProbabilities(NmagCal, Nothing)
        Dim Ensa As New List(Of Hypocenter)
        For Each oProbsMag As MagProbs In listMagnProbs
            For Each oHypo As Hypocenter In GFDisp
                Dim h As Hypocenter = oHypo.Copia
                h.SetRuptureSize(Me.RuptureSize(oProbsMag.Magnitude))
                h.SetMagnitude(oProbsMag.Magnitude)
                Dim DLambda As Double = oProbsMag.Probabilities.PoissonRate * oHypo.Peso
                h.SetPoissonProbabilities(DLambda)
                Ensa.Add(h)
            Next
        Next
        Return Ensa
    End Function

    ''' <summary>
    ''' Each focus of the smoothed grid carries a GeneralSourceIndex. That index selects its own
    ''' cell's seismicity, so the magnitudes can differ from focus to focus.
    ''' </summary>
    Public Function EventSetSmoothedNP(ByVal Site As PointType, ByVal SitioActualKn As PointType, ByVal Rmax As Double) As List(Of Hypocenter)
        Dim GFDisp As List(Of Hypocenter) = (CType(Geometria, IInerGeometry)).getUniformFocii(Site, SitioActualKn, Rmax, 0, 0, True)
        Dim Ensa As New List(Of Hypocenter)
        'Now calculates the event set for each subCrisisseismic source of the object
        Dim listForMag As List(Of MagProbs)
        For Each oHipo As Hypocenter In GFDisp
            Dim Iindex As Integer = CType(oHipo, Hypocenter).GeneralSourceIndex
            listForMag = CType(Sismicidad, IInnerSeismicity).GetMagnitudesAndProbabilities(0, Iindex)
            For Each oProbsMag As MagProbs In listForMag
                If Not oProbsMag.Probabilities.AllZero Then

                    Dim h As Hypocenter = oHipo.Copia
                    h.SetMagnitude(oProbsMag.Magnitude)
                    h.SetRuptureSize(Me.RuptureSize(oProbsMag.Magnitude))
                    h.SetProbabilities(oProbsMag.Probabilities)
                    Ensa.Add(h)
                End If
            Next
        Next
        Return Ensa
    End Function


    Public Function EventSetSmoothedGenPoisson(ByVal Site As PointType, ByVal SitioActualKn As PointType, ByVal Rmax As Double) As List(Of Hypocenter)
        Dim GFDisp As List(Of Hypocenter) = (CType(Geometria, IInerGeometry)).getUniformFocii(Site, SitioActualKn, Rmax, 0, 0, True)
        Dim Ensa As New List(Of Hypocenter)
        'Now calculates the event set for each subCrisisseismic source of the object
        For Each oHipo As Hypocenter In GFDisp
            Dim Iindex As Integer = CType(oHipo, Hypocenter).GeneralSourceIndex
            Dim listForMag As List(Of MagProbs) = CType(Sismicidad, IInnerSeismicity).GetMagnitudesAndProbabilities(0, Iindex)
            For Each oProbsMag As MagProbs In listForMag
                If oProbsMag.Probabilities.PoissonRate > 0 Then
                    Dim h As Hypocenter = oHipo.Copia
                    h.SetMagnitude(oProbsMag.Magnitude)
                    h.SetRuptureSize(Me.RuptureSize(oProbsMag.Magnitude))
                    ' The cell's rate is used as returned and is not multiplied by Peso,
                    ' unlike in EventSetSmoothedGR.
                    h.SetPoissonProbabilities(oProbsMag.Probabilities.PoissonRate)
                    Ensa.Add(h)
                End If
            Next
        Next
        Return Ensa
    End Function

    ''' <summary>
    ''' There are three cases. With TreatAsFault and a rupture or dislocation distance, each
    ''' magnitude gets fault foci from GetFaultFocii carrying its rate. Otherwise, with
    ''' BreaksAlways and such a distance, the whole rate goes on one focus at the geometry's
    ''' point closest to the site. Otherwise uniform foci are used. TreatAsFault is tested
    ''' first, so it wins when both flags are set.
    ''' </summary>
    Private Function EventSetAreaGR(ByVal SitioActual As PointType, ByVal SitioActualKn As PointType, ByVal NMagCal As Integer, ByVal DistanceType As TipoDistancia, ByVal Rmax As Double, ByVal Qmin As Double, ByVal TamMin As Double) As List(Of Hypocenter)

        Dim GFDisp As List(Of Hypocenter)
        Dim Probs As List(Of MagProbs)
        Dim F1 As List(Of Hypocenter)
        Dim MagProb As MagProbs
        Dim isSmoothed As Boolean = CType(Geometria, GeometryArea).BreaksAlways
        Dim treatAsFault As Boolean = CType(Geometria, GeometryArea).TreatAsFault
        If treatAsFault And (DistanceType = TipoDistancia.JyB Or DistanceType = TipoDistancia.Rrup) Then
            GFDisp = New List(Of Hypocenter)
            Probs = CType(Sismicidad, IInnerSeismicity).GetMagnitudesAndProbabilities(NMagCal, Nothing)
            For Each MagProb In Probs
                ' The fault foci keep the rupture size GetFaultFocii gave them; it is not
                ' reset to RuptureSize(Mag).
                F1 = Me.GetFaultFocii(MagProb.Magnitude, MagProb.Probabilities.PoissonRate, SitioActual, SitioActualKn, DistanceType, Rmax, Qmin, TamMin)
                GFDisp.AddRange(F1)
            Next
            Return GFDisp
        Else
            GFDisp = New List(Of Hypocenter)
            If isSmoothed And (DistanceType = TipoDistancia.Rrup Or DistanceType = TipoDistancia.JyB) Then
                Dim cente As New Hypocenter
                ' The single focus is kept only when the closest point lies within Rmax;
                ' beyond that the event set is empty.
                Dim site As PointType = (CType(Geometria, IInerGeometry)).getClosestSite(SitioActualKn, DistanceType)
                Dim DToSite As Double = (site - SitioActualKn).Magnitud
                If DToSite <= Rmax Then
                    ' An empty plane, weight 1.0 and source index 1, so the full magnitude
                    ' rate goes to this one focus.
                    cente.FillHypoGeometry(New Triangulo, site, 1.0, CType(Geometria, IInerGeometry).RuptureType, 1, 1.0, Nothing)
                    GFDisp.Add(cente)
                End If
            Else
                GFDisp = CType(Geometria, IInerGeometry).getUniformFocii(SitioActual, SitioActualKn, Rmax, TamMin, Qmin, False)
            End If
            Dim MagProbs As List(Of MagProbs) = CType(Sismicidad, IInnerSeismicity).GetMagnitudesAndProbabilities(NMagCal, Nothing)
            Dim Arre As New List(Of Hypocenter)
            For Each MagProb In MagProbs
                For Each oHipo As Hypocenter In GFDisp
                    Dim focoTemp As Hypocenter = oHipo.Copia
                    focoTemp.SetRuptureSize(Me.RuptureSize(MagProb.Magnitude))
                    focoTemp.SetMagnitude(MagProb.Magnitude)
                    Dim DLambda As Double = MagProb.Probabilities.PoissonRate * oHipo.Peso
                    focoTemp.SetPoissonProbabilities(DLambda)
                    Arre.Add(focoTemp)
                Next
            Next
            Return Arre
        End If
    End Function

    Private Function EventSetAreaCE(ByVal SitioActual As PointType, ByVal SitioActualKn As PointType, ByVal NMagCal As Integer, ByVal DistanceType As TipoDistancia, ByVal Rmax As Double, ByVal Qmin As Double, ByVal TamMin As Double) As List(Of Hypocenter)
        Dim GFDisp As List(Of Hypocenter)
        Dim Probs As List(Of MagProbs)
        Dim F1 As List(Of Hypocenter)
        Dim MagProb As MagProbs
        Dim isSmoothed As Boolean = CType(Geometria, GeometryArea).BreaksAlways
        Dim treatAsFault As Boolean = CType(Geometria, GeometryArea).TreatAsFault
        'Genera los focos equiespaciados en el plano
        If treatAsFault And (DistanceType = TipoDistancia.JyB Or DistanceType = TipoDistancia.Rrup) Then
            'Si se trata como fallas y debe ser el rango mas cercano entonces
            ' Se genera una coleccion de eventos alineada de falla por cada una
            ' de las magnitudes
            GFDisp = New List(Of Hypocenter)
            Probs = CType(Sismicidad, IInnerSeismicity).GetMagnitudesAndProbabilities(NMagCal, Nothing)
            For Each MagProb In Probs
                F1 = Me.GetFaultFocii(MagProb.Magnitude, MagProb.Probabilities.PoissonRate, SitioActual, SitioActualKn, DistanceType, Rmax, Qmin, TamMin)
                GFDisp.AddRange(F1)
            Next
            Return GFDisp
        Else
            ' En tres casos se debe disponer de un conjunto equiespaciado 
            ' de focos sobre el plano de la fuente
            GFDisp = New List(Of Hypocenter)
            If isSmoothed And (DistanceType = TipoDistancia.Rrup Or DistanceType = TipoDistancia.JyB) Then
                Dim cente As New Hypocenter
                Dim site As PointType = CType(Geometria, IInerGeometry).getClosestSite(SitioActualKn, DistanceType)
                Dim DToSite As Double = (site - SitioActualKn).Magnitud
                If DToSite <= Rmax Then
                    cente.FillHypoGeometry(New Triangulo, site, 1.0, CType(Geometria, IInerGeometry).RuptureType, 1, 1.0, Nothing)
                    GFDisp.Add(cente)
                End If
            Else
                GFDisp = CType(Geometria, IInerGeometry).getUniformFocii(SitioActual, SitioActualKn, Rmax, TamMin, Qmin, False)
            End If

            ' En todos los casos el perfil de los focos es el mismo, el 
            ' receptor y la fuente, en otras palabras R/D=1/N, con N como el 
            ' numero de divisiones dentro de la fuente. Se debe considerar cada
            ' uno de los focos generados como una nueva fuente, de esta manera 
            ' se aplica la posiblidad de que la probabilidad de que ocurra un 
            ' sismo se encuentre en el area o en alguna de estas fuentes. Para 
            ' cada una de estas nuevas fuentes se debe generar un perfil de 
            ' magnitudes, ya que dependiendo de su posicion respecto al receptor 
            ' y de las demas fuentes pueden variar sus probabilidades.
            Dim MagProbs As List(Of MagProbs) = CType(Sismicidad, IInnerSeismicity).GetMagnitudesAndProbabilities(NMagCal, Nothing)
            Dim Arre As New List(Of Hypocenter)

            ' Here the loops run focus first and magnitude second, so the list is ordered by
            ' focus. The rates equal those of EventSetAreaGR.
            For Each oHipo As Hypocenter In GFDisp
                For Each MagProb In MagProbs
                    Dim focoTemp As Hypocenter = oHipo.Copia
                    focoTemp.SetRuptureSize(Me.RuptureSize(MagProb.Magnitude))
                    focoTemp.SetMagnitude(MagProb.Magnitude)
                    Dim DLambda As Double = MagProb.Probabilities.PoissonRate * focoTemp.Peso
                    focoTemp.SetPoissonProbabilities(DLambda)
                    Arre.Add(focoTemp)
                Next
            Next
            Return Arre
        End If
    End Function

    Private Function EventSetAreaNP(ByVal SitioActual As PointType, ByVal SitioActualKn As PointType, ByVal NMagCal As Integer, ByVal DistanceType As TipoDistancia, ByVal Rmax As Double, ByVal Qmin As Double, ByVal TamMin As Double) As List(Of Hypocenter)
        ' Declara variables locales
        Dim ListaMagnitudes As List(Of MagProbs)

        Dim GFDisp As List(Of Hypocenter)
        Dim isSmoothed As Boolean = CType(Geometria, GeometryArea).BreaksAlways
        Dim treatAsFault As Boolean = CType(Geometria, GeometryArea).TreatAsFault

        If treatAsFault And (DistanceType = TipoDistancia.JyB Or DistanceType = TipoDistancia.Rrup) Then
            'Si se trata como fallas y debe ser el rango mas cercano entonces

            ListaMagnitudes = (CType(Sismicidad, IInnerSeismicity)).GetMagnitudesAndProbabilities(0, 1)
            Dim RetFaults As New List(Of Hypocenter)
            For Each oProbsMag As MagProbs In ListaMagnitudes
                If Not oProbsMag.Probabilities.AllZero Then
                    ' Fault foci are built with rate 0. Each copy then receives the
                    ' magnitude's probabilities and a rupture size recomputed from the
                    ' magnitude, replacing the ones GetFaultFocii set.
                    Dim focos As List(Of Hypocenter) = Me.GetFaultFocii(oProbsMag.Magnitude, 0, SitioActual, SitioActualKn, DistanceType, Rmax, Qmin, TamMin)
                    For Each oHypo As Hypocenter In focos
                        Dim h As Hypocenter = oHypo.Copia
                        h.SetMagnitude(oProbsMag.Magnitude)
                        h.SetRuptureSize(Me.RuptureSize(oProbsMag.Magnitude))
                        h.SetProbabilities(oProbsMag.Probabilities)
                        RetFaults.Add(h)
                    Next
                End If
            Next
            Return (RetFaults)

        Else
            ' En tres casos se debe disponer de un conjunto equiespaciado 
            ' de focos sobre el plano de la fuente
            GFDisp = New List(Of Hypocenter)
            If isSmoothed And (DistanceType = TipoDistancia.Rrup Or DistanceType = TipoDistancia.JyB) Then
                Dim cente As New Hypocenter
                Dim site As PointType = CType(Geometria, IInerGeometry).getClosestSite(SitioActualKn, DistanceType)
                Dim DToSite As Double = (site - SitioActualKn).Magnitud
                If DToSite <= Rmax Then
                    cente.FillHypoGeometry(New Triangulo, site, 1.0, CType(Geometria, IInerGeometry).RuptureType, 1, 1.0, Nothing)
                    GFDisp.Add(cente)
                End If
            Else
                GFDisp = CType(Geometria, IInerGeometry).getUniformFocii(SitioActual, SitioActualKn, Rmax, TamMin, Qmin, False)
            End If

            ' En todos los casos el perfil de los focos es el mismo, el 
            ' receptor y la fuente, en otras palabras R/D=1/N, con N como el 
            ' numero de divisiones dentro de la fuente. Se debe considerar cada
            ' uno de los focos generados como una nueva fuente, de esta manera 
            ' se aplica la posiblidad de que la probabilidad de que ocurra un 
            ' sismo se encuentre en el area o en alguna de estas fuentes. Para 
            ' cada una de estas nuevas fuentes se debe generar un perfil de 
            ' magnitudes, ya que dependiendo de su posicion respecto al receptor 
            ' y de las demas fuentes pueden variar sus probabilidades.
            ListaMagnitudes = (CType(Sismicidad, IInnerSeismicity)).GetMagnitudesAndProbabilities(0, 1)
            Dim Arre As New List(Of Hypocenter)
            For Each oProbsMag As MagProbs In ListaMagnitudes
                If Not oProbsMag.Probabilities.AllZero Then
                    For Each oHypo As Hypocenter In GFDisp
                        Dim focoTemp As Hypocenter = oHypo.Copia
                        focoTemp.SetMagnitude(oProbsMag.Magnitude)
                        focoTemp.SetRuptureSize(Me.RuptureSize(oProbsMag.Magnitude))
                        focoTemp.SetProbabilities(oProbsMag.Probabilities)
                        Arre.Add(focoTemp)
                    Next
                End If
            Next
            Return Arre
        End If
    End Function

    Private Function EventSetAreaGenPoisson(ByVal SitioActual As PointType, ByVal SitioActualKn As PointType, ByVal NMagCal As Integer, ByVal DistanceType As TipoDistancia, ByVal Rmax As Double, ByVal Qmin As Double, ByVal TamMin As Double) As List(Of Hypocenter)
        Dim GFDisp As List(Of Hypocenter)
        Dim isSmoothed As Boolean = CType(Geometria, GeometryArea).BreaksAlways
        Dim treatAsFault As Boolean = CType(Geometria, GeometryArea).TreatAsFault

        If treatAsFault And (DistanceType = TipoDistancia.JyB Or DistanceType = TipoDistancia.Rrup) Then
            'Si se trata como fallas y debe ser el rango mas cercano entonces
            Dim ListPoints As List(Of MagProbs) = CType(Sismicidad, IInnerSeismicity).GetMagnitudesAndProbabilities(0, 1)
            Dim myRet As New List(Of Hypocenter)
            For Each MagProb As MagProbs In ListPoints
                If MagProb.Probabilities.PoissonRate > 0 Then
                    ' Rate 0 is passed here. The rate is set afterwards to the magnitude's
                    ' rate times each fault focus weight, and the rupture size is recomputed
                    ' from the magnitude.
                    Dim focos As List(Of Hypocenter) = Me.GetFaultFocii(MagProb.Magnitude, 0, SitioActual, SitioActualKn, DistanceType, Rmax, Qmin, TamMin)
                    For Each oHipo As Hypocenter In focos
                        Dim h As Hypocenter = oHipo.Copia
                        h.SetMagnitude(MagProb.Magnitude)
                        h.SetRuptureSize(Me.RuptureSize(MagProb.Magnitude))
                        h.SetPoissonProbabilities(MagProb.Probabilities.PoissonRate * oHipo.Peso)
                        myRet.Add(h)
                    Next
                End If
            Next
            Return (myRet)
        Else
            ' En tres casos se debe disponer de un conjunto equiespaciado 
            ' de focos sobre el plano de la fuente
            GFDisp = New List(Of Hypocenter)
            If isSmoothed And (DistanceType = TipoDistancia.Rrup Or DistanceType = TipoDistancia.JyB) Then
                Dim cente As New Hypocenter
                Dim site As PointType = CType(Geometria, IInerGeometry).getClosestSite(SitioActualKn, DistanceType)
                Dim DToSite As Double = (site - SitioActualKn).Magnitud
                If DToSite <= Rmax Then
                    cente.FillHypoGeometry(New Triangulo, site, 1.0, CType(Geometria, IInerGeometry).RuptureType, 1, 1.0, Nothing)
                    GFDisp.Add(cente)
                End If
            Else
                GFDisp = CType(Geometria, IInerGeometry).getUniformFocii(SitioActual, SitioActualKn, Rmax, TamMin, Qmin, False)
            End If

            ' En todos los casos el perfil de los focos es el mismo, el 
            ' receptor y la fuente, en otras palabras R/D=1/N, con N como el 
            ' numero de divisiones dentro de la fuente. Se debe considerar cada
            ' uno de los focos generados como una nueva fuente, de esta manera 
            ' se aplica la posiblidad de que la probabilidad de que ocurra un 
            ' sismo se encuentre en el area o en alguna de estas fuentes. Para 
            ' cada una de estas nuevas fuentes se debe generar un perfil de 
            ' magnitudes, ya que dependiendo de su posicion respecto al receptor 
            ' y de las demas fuentes pueden variar sus probabilidades.
            Dim ListaMagnitudes As List(Of MagProbs) = CType(Sismicidad, IInnerSeismicity).GetMagnitudesAndProbabilities(0, 1)
            Dim Arre As New List(Of Hypocenter)
            For Each oProbsMag As MagProbs In ListaMagnitudes
                If oProbsMag.Probabilities.PoissonRate > 0 Then
                    For Each oHipo As Hypocenter In GFDisp
                        Dim f As Hypocenter = oHipo.Copia
                        f.SetMagnitude(oProbsMag.Magnitude)
                        f.SetRuptureSize(Me.RuptureSize(oProbsMag.Magnitude))
                        f.SetPoissonProbabilities(oProbsMag.Probabilities.PoissonRate * oHipo.Peso)
                        Arre.Add(f)
                    Next
                End If
            Next
            Return Arre
        End If
    End Function

    Private Function EventSetLineGR(ByVal SitioActual As PointType, ByVal SitioActualKn As PointType, ByVal NMagCal As Integer, ByVal DistanceType As TipoDistancia, ByVal Rmax As Double, ByVal Qmin As Double, ByVal TamMin As Double) As List(Of Hypocenter)
        Dim DLambda As Double
        Dim ListaMagnitudes As List(Of MagProbs), GFDisp As List(Of Hypocenter)
        ' Line sources read BreaksAlways through the generic parameter list. The parameter
        ' must exist and its value must convert to Boolean, or this throws. Lines have no
        ' fault branch.
        Dim isSmoothed As Boolean = CType(Geometria, IOutterGeometry).Parameter("BreaksAlways").Value
        GFDisp = New List(Of Hypocenter)
        'Genera los focos equiespaciados en el plano
        If isSmoothed And (DistanceType = TipoDistancia.Rrup Or DistanceType = TipoDistancia.JyB) Then
            Dim cente As New Hypocenter
            Dim site As PointType = CType(Geometria, IInerGeometry).getClosestSite(SitioActualKn, DistanceType)
            Dim DToSite As Double = (site - SitioActualKn).Magnitud
            If DToSite <= Rmax Then
                cente.FillHypoGeometry(New Triangulo, site, 1.0, CType(Geometria, IInerGeometry).RuptureType, 1, 1.0, Nothing)
                GFDisp.Add(cente)
            End If
        Else
            GFDisp = CType(Geometria, IInerGeometry).getUniformFocii(SitioActual, SitioActualKn, Rmax, TamMin, Qmin, False)
        End If

        ' En todos los casos el perfil de los focos es el mismo, el 
        ' receptor y la fuente, en otras palabras R/D=1/N, con N como el 
        ' numero de divisiones dentro de la fuente. Se debe considerar cada
        ' uno de los focos generados como una nueva fuente, de esta manera 
        ' se aplica la posiblidad de que la probabilidad de que ocurra un 
        ' sismo se encuentre en el area o en alguna de estas fuentes. Para 
        ' cada una de estas nuevas fuentes se debe generar un perfil de 
        ' magnitudes, ya que dependiendo de su posicion respecto al receptor 
        ' y de las demas fuentes pueden variar sus probabilidades.
        ListaMagnitudes = CType(Sismicidad, IInnerSeismicity).GetMagnitudesAndProbabilities(NMagCal, Nothing)
        Dim _lstEnsambles As New List(Of Hypocenter)
        For Each ensamble As MagProbs In ListaMagnitudes
            For Each GF As Hypocenter In GFDisp
                Dim gfTemp As Hypocenter = GF.Copia
                gfTemp.SetRuptureSize(Me.RuptureSize(ensamble.Magnitude))
                gfTemp.SetMagnitude(ensamble.Magnitude)
                DLambda = ensamble.Probabilities.PoissonRate * GF.Peso
                gfTemp.SetPoissonProbabilities(DLambda)
                _lstEnsambles.Add(gfTemp)
            Next
        Next
        Return _lstEnsambles
    End Function

    Private Function EventSetLineCE(ByVal SitioActual As PointType, ByVal SitioActualKn As PointType, ByVal NMagCal As Integer, ByVal DistanceType As TipoDistancia, ByVal Rmax As Double, ByVal Qmin As Double, ByVal TamMin As Double) As List(Of Hypocenter)
        Dim DLambda As Double
        Dim ListaMagnitudes As List(Of MagProbs)
        Dim GFDisp As List(Of Hypocenter)
        Dim isSmoothed As Boolean = CType(Geometria, IOutterGeometry).Parameter("BreaksAlways").Value
        GFDisp = New List(Of Hypocenter)

        'Genera los focos equiespaciados en el plano
        If isSmoothed And (DistanceType = TipoDistancia.Rrup Or DistanceType = TipoDistancia.JyB) Then
            Dim cente As New Hypocenter
            Dim site As PointType = CType(Geometria, IInerGeometry).getClosestSite(SitioActualKn, DistanceType)
            Dim DToSite As Double = (site - SitioActualKn).Magnitud
            If DToSite <= Rmax Then
                cente.FillHypoGeometry(New Triangulo, site, 1.0, CType(Geometria, IInerGeometry).RuptureType, 1, 1.0, Nothing)
                GFDisp.Add(cente)
            End If
        Else
            GFDisp = CType(Geometria, IInerGeometry).getUniformFocii(SitioActual, SitioActualKn, Rmax, TamMin, Qmin, False)
        End If
        ' En todos los casos el perfil de los focos es el mismo, el 
        ' receptor y la fuente, en otras palabras R/D=1/N, con N como el 
        ' numero de divisiones dentro de la fuente. Se debe considerar cada
        ' uno de los focos generados como una nueva fuente, de esta manera 
        ' se aplica la posiblidad de que la probabilidad de que ocurra un 
        ' sismo se encuentre en el area o en alguna de estas fuentes. Para 
        ' cada una de estas nuevas fuentes se debe generar un perfil de 
        ' magnitudes, ya que dependiendo de su posicion respecto al receptor 
        ' y de las demas fuentes pueden variar sus probabilidades.
        ListaMagnitudes = CType(Sismicidad, IInnerSeismicity).GetMagnitudesAndProbabilities(NMagCal, Nothing)
        Dim _lstEnsambles As New List(Of Hypocenter)
        For Each ensamble As MagProbs In ListaMagnitudes
            For Each GF As Hypocenter In GFDisp
                Dim gfTemp As Hypocenter = GF.Copia
                gfTemp.SetRuptureSize(Me.RuptureSize(ensamble.Magnitude))
                gfTemp.SetMagnitude(ensamble.Magnitude)
                DLambda = ensamble.Probabilities.PoissonRate * GF.Peso
                gfTemp.SetPoissonProbabilities(DLambda)
                _lstEnsambles.Add(gfTemp)
            Next
        Next
        Return _lstEnsambles
    End Function

    Private Function EventSetLineNP(ByVal SitioActual As PointType, ByVal SitioActualKn As PointType, ByVal NMagCal As Integer, ByVal DistanceType As TipoDistancia, ByVal Rmax As Double, ByVal Qmin As Double, ByVal TamMin As Double) As List(Of Hypocenter)
        Dim ListaMagnitudes As List(Of MagProbs)
        Dim GFDisp As List(Of Hypocenter)
        Dim isSmoothed As Boolean = CType(Geometria, IOutterGeometry).Parameter("BreaksAlways").Value
        GFDisp = New List(Of Hypocenter)

        'Genera los focos equiespaciados en el plano
        If isSmoothed And (DistanceType = TipoDistancia.Rrup Or DistanceType = TipoDistancia.JyB) Then
            Dim cente As New Hypocenter
            Dim site As PointType = CType(Geometria, IInerGeometry).getClosestSite(SitioActualKn, DistanceType)
            Dim DToSite As Double = (site - SitioActualKn).Magnitud
            If DToSite <= Rmax Then
                cente.FillHypoGeometry(New Triangulo, site, 1.0, CType(Geometria, IInerGeometry).RuptureType, 1, 1.0, Nothing)
                GFDisp.Add(cente)
            End If
        Else
            GFDisp = CType(Geometria, IInerGeometry).getUniformFocii(SitioActual, SitioActualKn, Rmax, TamMin, Qmin, False)
        End If

        ' En todos los casos el perfil de los focos es el mismo, el 
        ' receptor y la fuente, en otras palabras R/D=1/N, con N como el 
        ' numero de divisiones dentro de la fuente. Se debe considerar cada
        ' uno de los focos generados como una nueva fuente, de esta manera 
        ' se aplica la posiblidad de que la probabilidad de que ocurra un 
        ' sismo se encuentre en el area o en alguna de estas fuentes. Para 
        ' cada una de estas nuevas fuentes se debe generar un perfil de 
        ' magnitudes, ya que dependiendo de su posicion respecto al receptor 
        ' y de las demas fuentes pueden variar sus probabilidades.
        ListaMagnitudes = CType(Sismicidad, IInnerSeismicity).GetMagnitudesAndProbabilities(0, 1)
        Dim _lstEnsambles As New List(Of Hypocenter)
        ' Ordered by focus, then magnitude. NMagCal has no effect because the seismicity is
        ' queried with 0.
        For Each F As Hypocenter In GFDisp
            For Each ensamble As MagProbs In ListaMagnitudes
                If Not ensamble.Probabilities.AllZero Then
                    Dim gfTemp As Hypocenter = F.Copia
                    gfTemp.SetMagnitude(ensamble.Magnitude)
                    gfTemp.SetRuptureSize(Me.RuptureSize(ensamble.Magnitude))
                    gfTemp.SetProbabilities(ensamble.Probabilities)
                    _lstEnsambles.Add(gfTemp)
                End If
            Next
        Next
        Return _lstEnsambles
    End Function

    Private Function EventSetLineGenPoisson(ByVal SitioActual As PointType, ByVal SitioActualKn As PointType, ByVal NMagCal As Integer, ByVal DistanceType As TipoDistancia, ByVal Rmax As Double, ByVal Qmin As Double, ByVal TamMin As Double) As List(Of Hypocenter)
        Dim ListaMagnitudes As List(Of MagProbs)
        Dim GFDisp As List(Of Hypocenter)
        Dim isSmoothed As Boolean = CType(Geometria, IOutterGeometry).Parameter("BreaksAlways").Value
        GFDisp = New List(Of Hypocenter)

        'Genera los focos equiespaciados en el plano
        If isSmoothed And (DistanceType = TipoDistancia.Rrup Or DistanceType = TipoDistancia.JyB) Then
            Dim cente As New Hypocenter
            Dim site As PointType = CType(Geometria, IInerGeometry).getClosestSite(SitioActualKn, DistanceType)
            Dim DToSite As Double = (site - SitioActualKn).Magnitud
            If DToSite <= Rmax Then
                cente.FillHypoGeometry(New Triangulo, site, 1.0, CType(Geometria, IInerGeometry).RuptureType, 1, 1.0, Nothing)
                GFDisp.Add(cente)
            End If
        Else
            GFDisp = CType(Geometria, IInerGeometry).getUniformFocii(SitioActual, SitioActualKn, Rmax, TamMin, Qmin, False)
        End If
        ' En todos los casos el perfil de los focos es el mismo, el 
        ' receptor y la fuente, en otras palabras R/D=1/N, con N como el 
        ' numero de divisiones dentro de la fuente. Se debe considerar cada
        ' uno de los focos generados como una nueva fuente, de esta manera 
        ' se aplica la posiblidad de que la probabilidad de que ocurra un 
        ' sismo se encuentre en el area o en alguna de estas fuentes. Para 
        ' cada una de estas nuevas fuentes se debe generar un perfil de 
        ' magnitudes, ya que dependiendo de su posicion respecto al receptor 
        ' y de las demas fuentes pueden variar sus probabilidades.
        ListaMagnitudes = CType(Sismicidad, IInnerSeismicity).GetMagnitudesAndProbabilities(0, 1)
        Dim _lstEnsambles As New List(Of Hypocenter)
        For Each F As Hypocenter In GFDisp
            For Each ensamble As MagProbs In ListaMagnitudes
                ' Only positive rates are kept, each split by the focus weight.
                If ensamble.Probabilities.PoissonRate > 0 Then
                    Dim gfTemp As Hypocenter = F.Copia
                    gfTemp.SetMagnitude(ensamble.Magnitude)
                    gfTemp.SetRuptureSize(Me.RuptureSize(ensamble.Magnitude))
                    gfTemp.SetPoissonProbabilities(ensamble.Probabilities.PoissonRate * F.Peso)
                    _lstEnsambles.Add(gfTemp)
                End If
            Next
        Next
        Return _lstEnsambles
    End Function

#End Region


    ''' <summary>
    ''' Builds the foci of one magnitude on a four-cornered source treated as a fault. The
    ''' source is rotated into a local frame. The magnitude's rupture area is then compared with
    ''' the ellipse inscribed in the source. If the rupture is larger, one focus sits at the
    ''' centre; otherwise a grid of foci covers a shrunken rectangle. DLambda is the rate for
    ''' the whole set; callers that pass 0 attach their own probabilities afterwards.
    ''' </summary>
    Private Function GetFaultFocii(ByVal Mag As Double, ByVal DLambda As Double, ByVal SitioActual As PointType, ByVal SiteKn As PointType, ByVal DistanceType As TipoDistancia, ByVal Rmax As Double, ByVal Qmin As Double, ByVal TamMin As Double) As List(Of Hypocenter)
        Dim Distancia As Double, Area As Double
        Dim TargetPolygon As Poligono
        Dim lado1 As Double, lado2 As Double
        Dim pol As Poligono
        Dim polAjustado As Poligono
        Dim K2 As Double
        Dim R As List(Of Hypocenter)
        Dim P1 As PointType, P2 As PointType, P3 As PointType
        Dim Area2 As Double, TamRup As Double, TamRup2 As Double
        Dim i, j As Integer
        R = New List(Of Hypocenter)
        ' The "Vertex" parameter must hold a polygon with at least four vertices. Only the
        ' first four are used, kilonormalized about the geometry's KNPoint so distances below
        ' share the units of SiteKn.
        Dim TargetPolygonTemp As Poligono = CType(Geometria, IOutterGeometry).Parameter("Vertex").Value
        TargetPolygon = New Poligono(4)
        For z = 1 To 4
            TargetPolygon.SetVertex(z, (TargetPolygonTemp.Vertice(z)).KiloNormaliza((CType(Geometria, IInerGeometry).KNPoint)))
        Next

        lado1 = (TargetPolygon.Vertice(2) - TargetPolygon.Vertice(1)).Magnitud
        ' P1, P2 and the normalized P3 = P1 & P2 form the frame used by Rota. AntiRota uses
        ' the same three vectors to map points back, so they must not change between the two
        ' calls.
        P1 = TargetPolygon.Vertice(2).Normaliza
        P2 = TargetPolygon.Vertice(4).Normaliza
        P3 = P1 & P2
        P3 = P3.Normaliza
        pol = New Poligono(CType(Geometria, IInerGeometry).NumVertex)
        For j = 1 To 4
            ' After rotation the code below assumes this corner layout: vertex 1 has the least
            ' x and least y, 2 lies along +x, 3 is opposite 1, and 4 lies along +y. The shrink
            ' step moves each corner inward by those signs.
            pol.SetVertex(j, TargetPolygon.Vertice(j).Rota(P1, P2, P3))
        Next
        ' lado2 is the x extent (side 1-2) of the rotated source and Distancia its y extent
        ' (side 1-4).
        lado2 = (pol.Vertice(2) - pol.Vertice(1)).Magnitud
        Distancia = (pol.Vertice(4) - pol.Vertice(1)).Magnitud
        ' This is the area of the ellipse inscribed in the lado2 by Distancia rectangle, with
        ' semi-axes lado2/2 and Distancia/2. Example: lado2 = 40 and Distancia = 20 give Area
        ' = π·40·20/4 ≈ 628.3. Then TamRup = √(628.3/π) ≈ 14.14, the radius of a circle with
        ' the same area.
        Area = Math.PI * lado2 * Distancia / 4
        TamRup = Math.Sqrt(Area / Math.PI)
        ' TamRup2 is the magnitude's rupture radius; Area2 below is the area of that circle.
        TamRup2 = Me.RuptureSize(Mag)
        ' Ajustes de areas para que la magnitud coincida con el area original
        Area2 = Math.PI * TamRup2 * TamRup2 ' area del elipsoide que corresponde a la magnirud
        ' Aspect ratio of the source, x over y; it is also stored on every focus. Two
        ' coincident corners 1 and 4 make Distancia 0 and this ratio infinite or NaN.
        K2 = lado2 / Distancia
        If Area2 > Area Then               ' Se cambia de criterio y si el area del circulo es superior a la de la fuente entonces se proyecta en la fuente
            'Calculate the site projected into the normalized target
            Dim Suma As New PointType
            'Calcula el punto medio de la fuente
            For i = 1 To pol.Nver
                Suma = Suma + pol.Vertice(i)
            Next i
            ' Centre as the mean of the corners. It sums pol.Nver vertices but divides by
            ' NumVertex, so both counts must be four for this to be the centroid.
            Suma = Suma / CType(Geometria, IInerGeometry).NumVertex

            'Antinormalize Target y Sitio respecto a P1,P2,P3
            Dim SitioProy As PointType = Suma.AntiRota(P1, P2, P3)

            'Calculate the distance between the Projected Site and the Site
            Dim DProySitio As Double = (SitioProy - SiteKn).Magnitud
            ' Si el sitio se encuentra muy deslazado del punto medio, Se cancela dibuj del parche

            If DProySitio <= Rmax Then

                'Calculate the rupture size as function of the event magnitude
                Dim targetNormal As Triangulo = Triangulo.LlenaConVertices(P1, P2, P3)
                Dim mvarHipocentro As New Hypocenter
                ' Weight 1.0, source index 1 and aspect K2. The full DLambda goes to this
                ' single focus.
                mvarHipocentro.FillHypoGeometry(targetNormal, SitioProy, 1.0, CType(Geometria, IInerGeometry).RuptureType, 1, K2, Nothing)
                mvarHipocentro.SetMagnitude(Mag)
                ' In this branch the magnitude's rupture does not fit. The rupture size is
                ' therefore TamRup, the equivalent radius of the source itself, not TamRup2.
                mvarHipocentro.SetRuptureSize(TamRup)          'set rupture size
                Dim AddedHipocentro As Double = DLambda * 1
                mvarHipocentro.SetPoissonProbabilities(AddedHipocentro)       'set probabilities
                R.Add(mvarHipocentro)
            End If
        Else
            'Se ajusto a la fuente el tamaño que le corresponde segun la magnitud
            'La Mecanica aqui debe ser igualmente considerada, pues se ajusta la 
            'proyeccion igualando areas 
            Dim R_proy As Double, Rx As Double, Ry As Double
            ' The semi-axes give the ellipse the magnitude's area and the source's aspect:
            ' π·Rx·Ry = π·K2·R_proy² = Area2. Example: TamRup2 = 10 gives Area2 ≈ 314.16. With
            ' K2 = 2, R_proy = √50 ≈ 7.07, Rx ≈ 14.14 and Ry ≈ 7.07.
            R_proy = Math.Sqrt(Area2 / Math.PI / K2)
            Rx = K2 * R_proy
            Ry = R_proy
            'Ajusta la fuente cuando el tamaño esta limitado por la magnitud
            polAjustado = New Poligono(4)
            ' Each corner moves inward by the semi-axes, so a rupture centred anywhere in
            ' polAjustado stays inside the source. This branch has Area2 ≤ Area, hence Rx ≤
            ' lado2/2 and Ry ≤ Distancia/2. The rectangle therefore never turns inside out,
            ' and at Area2 = Area it collapses to a point.
            polAjustado.SetVertex(1, New PointType(pol.Vertice(1).x + Rx, pol.Vertice(1).y + Ry, pol.Vertice(1).z))
            polAjustado.SetVertex(2, New PointType(pol.Vertice(2).x - Rx, pol.Vertice(2).y + Ry, pol.Vertice(2).z))
            polAjustado.SetVertex(3, New PointType(pol.Vertice(3).x - Rx, pol.Vertice(3).y - Ry, pol.Vertice(3).z))
            polAjustado.SetVertex(4, New PointType(pol.Vertice(4).x + Rx, pol.Vertice(4).y - Ry, pol.Vertice(4).z))
            'Lo proyecta
            Dim polAjustadoProjected As New Poligono(4)
            For j = 1 To 4
                polAjustadoProjected.SetVertex(j, polAjustado.Vertice(j).AntiRota(P1, P2, P3))
            Next
            'Ahora crea los triangulos de la figura
            Dim a(2) As Triangulo
            ' Two triangles split along the diagonal 2-4 cover the shrunken rectangle. They
            ' sit at indices 1 and 2; a(0) stays Nothing.
            a(1) = Triangulo.LlenaConVertices(polAjustadoProjected.Vertice(4), polAjustadoProjected.Vertice(1), polAjustadoProjected.Vertice(2))
            a(2) = Triangulo.LlenaConVertices(polAjustadoProjected.Vertice(2), polAjustadoProjected.Vertice(3), polAjustadoProjected.Vertice(4))

            'Divide la figura en focos proyectados
            Dim dista As New DivisionRecursiva.DivisionRecursiva(SiteKn, Rmax, TamMin, Qmin, TipoRuptura.Area)
            Dim GFProy As New List(Of Hypocenter)

            GFProy = dista.GetUniformFocii(a, Nothing)
            For Each oHypo As Hypocenter In GFProy
                Dim hip As New Hypocenter
                ' Each focus keeps its subdivision weight. Its rate is DLambda times that
                ' weight, and its rupture size is the magnitude's TamRup2.
                hip.FillHypoGeometry(oHypo.Plano, oHypo.CentroKn, oHypo.Peso, TipoRuptura.Area, 1, K2, Nothing)
                hip.SetRuptureSize(TamRup2)
                hip.SetMagnitude(Mag)
                Dim DLambda2t As Double = DLambda * oHypo.Peso
                hip.SetPoissonProbabilities(DLambda2t)       'set probabilities
                R.Add(hip)
            Next
        End If

        GetFaultFocii = R
    End Function

    ''' <summary>Gets the attenuation model assigned to SiteKN, the function uses a function to locate the point inside an array of polygons</summary>
    ''' <param name="SitioActual">Actual geographic coordinates site</param>
    ''' <returns>The attenuation model assigned to SiteKn</returns>
    ''' <remarks></remarks>
    ''' <history>02/06/2005   </history>
    Public Function GetAttenuationModel(ByVal SitioActual As PointType, ByVal Atmod() As Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel) As Integer
        ' With no special polygons the base model is returned without searching.
        If Npolate = 0 Then
            Return mvarImo(0)
        End If
        ' The site must be geographic, like the polygon vertices, which WriteToRes prints as
        ' longitude and latitude. A non-negative result indexes mvarImo directly, so it must
        ' match the 1-based polygon slots. A negative result gives the base model.
        Dim ret As Integer = Poligono.InsideArrayOfPolygons(SitioActual, mvarPolAte, False)
        If ret >= 0 Then
            Return mvarImo(ret)
        Else
            Return mvarImo(0)
        End If
    End Function

    ''' <summary>
    ''' Widens Pmax and Pmin to include this source's bounding box, so the caller seeds both
    ''' before looping over sources. Example: Pmax.x = -98 and B.Xmax = -97.5 leave Pmax.x =
    ''' -97.5.
    ''' </summary>
    Public Sub GetBounds(ByRef Pmax As PointType, ByRef Pmin As PointType)
        Dim B As BoundingBox3D
        B = CType(Geometria, IInerGeometry).Bounds

        Pmax.x = Math.Max(Pmax.x, B.Xmax)
        Pmax.y = Math.Max(Pmax.y, B.Ymax)
        Pmax.z = Math.Max(Pmax.z, B.Zmax)
        Pmin.x = Math.Min(Pmin.x, B.Xmin)
        Pmin.y = Math.Min(Pmin.y, B.Ymin)
        Pmin.z = Math.Min(Pmin.z, B.Zmin)
    End Sub

    ''' <summary>
    ''' Appends every polygon read from the shapefile after the existing special polygons, each
    ''' with model 0. ValidateAttenuationPolygons reports them until SetImo assigns a model.
    ''' Errors are collected in the returned array through AgregaError.
    ''' </summary>
    Public Function LoadAttenuationPolygonsFromShape(ByVal shpFile As String, ByVal numPolygon As Integer) As String()
        Dim LogErrores(0) As String
        Dim msgErr As ArrayList
        msgErr = New ArrayList
        ' The path is passed as given, whereas LoadSpecificAttenuationPolygonFromShape strips
        ' the extension first.
        Dim shape1 As Shape = WELTEZO.FileTypes.Shape.getShapeOpenedToRead(shpFile, msgErr)
        If msgErr.Count > 0 Then
            For Each msg As String In msgErr
                AgregaError(msg, LogErrores)
            Next
            AgregaError("Shape object " & shpFile & " could not be opened", LogErrores)
            Return LogErrores
        End If
        ' Shapefile type 5 is Polygon.
        If shape1.ShapeType <> 5 Then
            AgregaError("Shape object " & shpFile & " is not of Polygon type", LogErrores)
            ' The shape is closed on every path after it has been opened.
            shape1.Close()
            Return LogErrores
        End If
        ' Si el tipo de shape es correcto entonces sigues
        Dim Polys(0) As Poligono
        Try

            Polys = shape1.ConvertToPolygons(numPolygon, 1)
            If UBound(Polys) >= 1 Then
                For i As Integer = 1 To UBound(Polys)
                    ' Npolate + 1 is read afresh on each pass, so the polygons land in
                    ' consecutive slots.
                    SetAttenuationPolygon(Npolate + 1, Polys(i), 0)
                Next
            Else
                AgregaError("Loading attenuation polygons from shape file " + shpFile + " failed ", LogErrores)
            End If
            shape1.Close()
            ' HasChanged is also set on this path when no polygon was loaded.
            mvarHasChanged = True
            Return LogErrores
        Catch ex As Exception
            shape1.Close()
            AgregaError("An error was found while reading shp file " + shpFile + " : " + ex.Message, LogErrores)
            Return LogErrores
        End Try
    End Function

    ''' <summary>
    ''' Reads only the first polygon in the file and places it at numSpecialRegion, either
    ''' replacing that polygon or growing the arrays. Its model is reset to 0 in both cases.
    ''' </summary>
    Public Function LoadSpecificAttenuationPolygonFromShape(ByVal shpFile As String, ByVal numSpecialRegion As Integer) As String()

        Dim LogErrores(0) As String
        Dim Polys(0) As Poligono

        Dim msgErr As ArrayList
        msgErr = New ArrayList
        Dim shape1 As Shape = Shape.getShapeOpenedToRead(QuitaExtension(shpFile), msgErr)
        If msgErr.Count > 0 Then
            For Each msg As String In msgErr
                AgregaError(msg, LogErrores)
            Next
            AgregaError("Shape object " & shpFile & " could not be opened", LogErrores)
            Return LogErrores
        End If
        If shape1.ShapeType <> 5 Then
            AgregaError("Shape object " & shpFile & " is not of Polygon type", LogErrores)
            shape1.Close()
            Return LogErrores
        End If
        ' Si el tipo de shape es correcto entonces sigues
        Try
            Polys = shape1.ConvertToPolygons(1, 1)
            If UBound(Polys) >= 1 Then
                SetAttenuationPolygon(numSpecialRegion, Polys(1), 0)
            Else
                AgregaError("Loading attenuation polygons from shape file " + shpFile + " failed ", LogErrores)
            End If
            shape1.Close()
            mvarHasChanged = True
            Return LogErrores
        Catch ex As Exception
            shape1.Close()
            AgregaError("An error was found while reading shp file " + shpFile + " : " + ex.Message, LogErrores)
            Return LogErrores
        End Try
    End Function

End Class
