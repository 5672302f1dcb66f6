' Builds a runnable HazardModel from an XML-serializable description and reports every problem it
' meets as text instead of stopping. ToHazardModel copies the general settings and grid first,
' then builds attenuation models, then regions, which need the time frames already set. Each
' model, region, map, city list and site-effects grid is validated, and only the parts that pass
' are added to the model. GetXMLParameter goes the other way, wrapping one runtime parameter in
' the matching XML type. The public properties are the serialized state that both directions rely
' on.
Imports Crisis2008.NewSourceGeometry
Imports Crisis.Geometry
Imports Crisis2008.NewAttenuation
Imports Crisis2008.Parametros.Interfases
Imports Crisis2008.Seismicity
Imports Crisis2008.Parametros
Imports System.Xml.Serialization
Imports Crisis2008.NewAttenuation.AttenuationInterfaces


<Serializable()> _
<XmlInclude(GetType(XAttModel))> _
Public Class HMXml

    ''' <summary>
    ''' Clears errores on entry and fills it with one message per problem, so callers check
    ''' errores.Count rather than catching exceptions. SetDataFile runs first because relative paths
    ''' for seismicity, geometry, map, city and site-effects files are resolved against
    ''' HM.DataFilePath.
    ''' </summary>
    Public Function ToHazardModel(ByVal fileName As String, ByRef errores As ArrayList) As HazardModel

        Dim HM As New HazardModel

        errores = New ArrayList
        HM.SetDataFile(fileName)

        HM.TitGen = Me.GeneralTitle

        ' IIf returns Object, so each flag becomes 1 or 0 through late conversion into the
        ' integer-style output switches.
        HM.FileRes = IIf(Me.FileRES, 1, 0)
        HM.FileGra = IIf(Me.FileGRA, 1, 0)

        HM.FileFue = IIf(Me.FileFUE, 1, 0)
        HM.FileSmx = IIf(Me.FileSMX, 1, 0)
        HM.ComputationalGrid.IgualaCon(Me.ComputationGrid)

        ' Validate's array is read from index 1 on, so slot 0 never yields a message; an upper
        ' bound of 2 gives two "Computation grid:" entries.
        Dim Ls() As String = HM.ComputationalGrid.Validate
        For i As Integer = 1 To UBound(Ls)
            errores.Add("Computation grid: " & Ls(i))
        Next


        'SpectralOrdinates() 
        HM.NumIntensityPoints = Me.NumIntenisityPoints
        HM.Units = Me.Units

        For i As Integer = 1 To UBound(Me.SpectralOrdinates)
            HM.AddOspec(Me.SpectralOrdinates(i))
        Next
        'For Attenuation models
        HM.MaximumIntegrationDistance = Me.Rmax
        HM.DistanceSizeRatio = Me.FactMin
        HM.MinimumTriangleSize = Me.MinimumSize
        ' Set before the regions loop, because each seismicity is validated against HM.TimeFrames.
        HM.TimeFrames = TimeFrames

        'Models
        For i As Integer = 0 To Me.AttenuationModels.Count - 1
            Dim errFun As New ArrayList
            Dim Attmodel As XAttModel = Me.AttenuationModels(i)
            ' Any exception from the factory, from SetParameters or from Validate ends up in the
            ' catch below. A duplicate parameter name makes Hashtable.Add throw, so it is reported
            ' the same way.
            Try
                Dim pepe As IOuterAttenuationModel = AttenuationModelFactory.getAttenuationModel(Attmodel.ClassName)
                pepe.UserName = Attmodel.UserName
                Dim Pars As New Hashtable
                For Each Param As XParamPrimitive In Attmodel.Parameters
                    Pars.Add(Param.Name, Param.Value) ' This does handle Nothing value 
                Next Param
                errFun.AddRange(pepe.SetParameters(Pars))
                ' Validate runs only when parameter setting raised no errors, and the model is
                ' added only when both steps return empty lists.
                If errFun.Count = 0 Then
                    errFun.AddRange(pepe.Validate)
                    If errFun.Count = 0 Then HM.AddAttMod(pepe)
                End If
            Catch ex As Exception
                ' This message is used for every exception in the block, not only an unknown class
                ' name.
                errores.Add("Attenuation class " & Attmodel.ClassName & " does not exist")

            End Try

            errores.AddRange(errFun)
        Next

        For Each regionXmlItem As RegionXML In Me.Regions
            Dim Regionn As New RegionSismo
            Regionn.NombreReg = regionXmlItem.Name
            Regionn.Activa = regionXmlItem.Active
            ' The general model is stored at slot 0 and special polygons at slots 1..n, each
            ' carrying the attenuation model named by its Atributo.
            Regionn.SetImo(0, regionXmlItem.GeneralAttenuationModel)
            For i As Integer = 1 To UBound(regionXmlItem.SpecialAttenuationPolygons)
                Dim pol As Crisis.Geometry.Poligono = regionXmlItem.SpecialAttenuationPolygons(i)
                Regionn.SetAttenuationPolygon(i, pol, pol.Atributo)
            Next
            'seismicity
            Dim HasSeis As Boolean = False
            Dim HasGeo As Boolean = False
            Try

                Dim Seis As ISeismicity = SeismicityFactory.getSeismicityFromName(regionXmlItem.SeismicityClass)
                Dim Pars As New Hashtable

                ' Only primitive and polygon entries reach the table; entries of any other type
                ' are silently skipped.
                For Each Param As Object In regionXmlItem.SeismicityParameters
                    If TypeOf (Param) Is XParamPrimitive Then
                        Dim Par As XParamPrimitive = Param
                        Pars.Add(Par.Name, Par.Value) ' This does handle Nothing value 

                    End If
                    If TypeOf (Param) Is XParamPolygon Then
                        Dim Par As XParamPolygon = Param
                        Pars.Add(Par.Name, Par.Value) ' This does handle Nothing value 
                    End If

                Next Param
                ' SetParameters receives the data file path so file-valued parameters can be
                ' resolved relative to it.
                CType(Seis, IOutterSeismicity).SetParameters(HM.DataFilePath, Pars)

                Dim errSeis As ArrayList = CType(Seis, IInnerSeismicity).Validate(HM.TimeFrames)
                If errSeis.Count = 0 Then
                    Regionn.SetSeismicity(Seis)
                    HasSeis = True
                Else
                    errores.AddRange(errSeis)
                    HasSeis = False
                End If

            Catch ex As Exception
                errores.Add(ex.Message)
                HasSeis = False
            End Try
            'Geometry
            Try
                'Geometry
                Dim geo As IGeometry = GeometryFactory.getGeometryFromName(regionXmlItem.GeometryClass)
                Dim Pars As New Hashtable
                For Each Param As Object In regionXmlItem.GeometryParameters
                    If TypeOf (Param) Is XParamPrimitive Then
                        Dim Par As XParamPrimitive = Param
                        Pars.Add(Par.Name, Par.Value) ' This does handle Nothing value 

                    End If
                    If TypeOf (Param) Is XParamPolygon Then
                        Dim Par As XParamPolygon = Param
                        Pars.Add(Par.Name, Par.Value) ' This does handle Nothing value 
                    End If

                Next Param
                ' LoadData must come before Validate, because validation checks the data loaded
                ' here.
                CType(geo, IOutterGeometry).LoadData(Pars, HM.DataFilePath) ' before validating
                Dim errGeo As ArrayList = CType(geo, IInerGeometry).Validate
                If errGeo.Count = 0 Then
                    Regionn.SetGeometry(geo)
                    HasGeo = True
                Else
                    errores.AddRange(errGeo)
                    HasGeo = False
                End If




            Catch ex As Exception
                errores.Add(ex.Message)
                HasGeo = False
            End Try

            ' A region is added only when both its seismicity and its geometry passed. A failure
            ' in either drops the whole region, and the errors above explain why.
            If HasGeo And HasSeis Then HM.AddRegion(Regionn)

        Next

        ' The literal "Empty" is the marker for no map. Any other value is treated as a path
        ' relative to the data file.
        If Not Me.MapFile = "Empty" Then HM.Mapa.ReadMapFile(HM.GetAbsoluteFileName(Me.MapFile))
        If Not Me.CityFile = "Empty" Then HM.CityList.ReadListFile(HM.GetAbsoluteFileName(Me.CityFile))
        For Each mallaefecto As String In Me.SiteEffectsGrids
            Dim nnn As String = HM.GetAbsoluteFileName(mallaefecto)
            ' Each grid is checked by path before it is added, so a bad grid adds its messages and
            ' is skipped while the rest still load.
            Dim errSiteEff As ArrayList = WELTEZO.SiteEffects.MallaEfectosSitioSismo.Validate(nnn)
            If errSiteEff.Count = 0 Then
                HM.AddSiteEffectsGrid(nnn)
            Else
                errores.AddRange(errSiteEff)
            End If
        Next

        Return HM

    End Function

    ''' <summary>
    ''' Picks the XML wrapper from the parameter's class: polygon values are cast to Poligono, file
    ''' values are kept as their ToString text, and anything else is stored as a primitive value.
    ''' </summary>
    Public Shared Function GetXMLParameter(ByVal Par As IParameter) As Object


        If Par.getParameterClass.isPolygon Then
            Return New XParamPolygon(Par.Name, CType(Par.Value, Poligono))
        ElseIf Par.getParameterClass.isFile Then
            Return New XParamFile(Par.Name, CStr(Par.Value.ToString))
        Else
            Return New XParamPrimitive(Par.Name, Par.Value)
        End If


    End Function


#Region "PROPERTIES"

    Public Property GeneralTitle As String
    Public Property FileRES As Boolean
    Public Property FileGRA As Boolean
    Public Property FileFUE As Boolean
    Public Property FileSMX As Boolean
    Public Property ComputationGrid As MallaCalculo
    Public Property NumIntenisityPoints As Integer
    Public Property Units As String
    Public Property SpectralOrdinates As Ordenadas()
    ''' <summary>
    ''' Copied to HM.MaximumIntegrationDistance.
    ''' </summary>
    Public Property Rmax As Double ' maximum distance to make the integration
    ''' <summary>
    ''' Copied to HM.DistanceSizeRatio.
    ''' </summary>
    Public Property FactMin As Double
    Public Property MinimumSize As Double ' minimum linear dimension of the triangle that subdivides integration 
    Public Property TimeFrames As Double()
    Public Property AttenuationModels As List(Of XAttModel)
    Public Property Regions As List(Of RegionXML)
    Public Property MapFile As String
    Public Property CityFile As String
    ''' <summary>
    ''' Holds grid file paths, each resolved against the data file before validation.
    ''' </summary>
    Public Property SiteEffectsGrids As ArrayList

#End Region



End Class
