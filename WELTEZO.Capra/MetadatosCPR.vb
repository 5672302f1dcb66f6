' Builds one ISO 19115 metadata record for each risk result shapefile of a CAPRA project and
' writes each record to an XML file beside that shapefile. The constructor first assembles the
' parts every record shares: language, character set, creation date, a responsible party built
' from the account's user name, four keyword groups and the reference system. It then loops over
' the risk maps and, for each one that opens, fills a fresh MD_Metadata in _Metadatos_ISO19115.
' writeXML serializes whatever that field holds when it is called, so each record is written
' before the next iteration replaces it.
Imports WELTEZO.HazardGrid
Imports System.Xml.Serialization

Public Class MetadatosCPR
    ''' <summary>
    ''' Holds the record most recently started; writeXML serializes this field, and it is replaced
    ''' at the top of every loop pass.
    ''' </summary>
    Private _Metadatos_ISO19115 As MD_Metadata
    ''' <summary>
    ''' All the work happens here: building the records and writing every XML file, with no later
    ''' call needed.
    ''' </summary>
    Public Sub New(cpr As ClaseProyectoCapra)

        Dim leng As New Language
        leng.CharacterString = "Spanish"
        Dim Lenguajes() As Language = {leng}

        ' The metadata properties take arrays, so single values are wrapped in one-element arrays
        ' here and throughout.
        Dim mdConjuntoCaracteres As gmd_Code() = {New gmd_Code()}
        mdConjuntoCaracteres(0).Value = "UTF-8"
        mdConjuntoCaracteres(0).codeListValue = "utf8"

        ' Date.Now is read once per constructor call, so every record written by one call shares
        ' this creation date.
        Dim citDate() As CI_Date = {New CI_Date()}
        With citDate(0)
            .ddate = New gco_Date
            ' The date text uses the yyyy-MM-dd pattern regardless of the current culture.
            .ddate.Date = Date.Now.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)
            .dateType = {New gmd_Code()}
            .dateType(0).Value = "creation"
            .dateType(0).codeListValue = "creation"

        End With
        Dim roleResPar(0) As gmd_Code
        roleResPar(0) = New gmd_Code()
        roleResPar(0).Value = "publisher"
        roleResPar(0).codeListValue = "publisher"



        ' Contact fields get objects holding empty text rather than being left as Nothing.
        Dim contact_Phone(0) As CI_ContactPhone
        contact_Phone(0) = New CI_ContactPhone()
        contact_Phone(0).voice = {New gco_CharacterString}
        contact_Phone(0).voice(0).CharacterString = ""
        contact_Phone(0).facsimile = {New gco_CharacterString}
        contact_Phone(0).facsimile(0).CharacterString = ""

        Dim citContactAddress(0) As CI_ContactAddress
        citContactAddress(0) = New CI_ContactAddress()
        citContactAddress(0).deliveryPoint = {New gco_CharacterString}
        citContactAddress(0).deliveryPoint(0).CharacterString = ""
        citContactAddress(0).country = {New gco_CharacterString}
        citContactAddress(0).country(0).CharacterString = ""
        citContactAddress(0).city = {New gco_CharacterString}
        citContactAddress(0).city(0).CharacterString = ""
        citContactAddress(0).administrativeArea = {New gco_CharacterString}
        citContactAddress(0).administrativeArea(0).CharacterString = ""
        citContactAddress(0).postalCode = {New gco_CharacterString}
        citContactAddress(0).postalCode(0).CharacterString = ""
        citContactAddress(0).electronicMailAddress = {New gco_CharacterString}
        citContactAddress(0).electronicMailAddress(0).CharacterString = ""

        Dim citContact_Info(0) As CI_Contact
        citContact_Info(0) = New CI_Contact()
        With citContact_Info(0)
            .phone = contact_Phone
            .address = citContactAddress
        End With

        ' This one instance is reused below as cited party, point of contact and metadata contact
        ' in every record.
        Dim citResponsibleParty As New CI_ResponsibleParty
        citResponsibleParty.individualName = New gco_CharacterString
        With citResponsibleParty
            .individualName.CharacterString = Environment.UserName.ToString
            .organisationName = New gco_CharacterString
            .organisationName.CharacterString = Environment.UserName.ToString
            .positionName = New gco_CharacterString
            .positionName.CharacterString = "Responsable"
            .role = roleResPar
            .contactInfo = citContact_Info
        End With

        ' Each of the four keyword groups holds one keyword and one type code ("place", "theme" or
        ' "discipline").
        Dim principalKeyword As New gco_CharacterString
        principalKeyword.CharacterString = "Región"
        Dim principalKeywordType As New gmd_Code
        principalKeywordType.codeListValue = "place"
        principalKeywordType.Value = "place"
        Dim principalMD_Keywords As New MD_Keywords
        principalMD_Keywords.keyword = {principalKeyword}
        principalMD_Keywords.type = {principalKeywordType}

        Dim principalKeyword2 As New gco_CharacterString
        principalKeyword2.CharacterString = "País"
        Dim principalKeywordType2 As New gmd_Code
        principalKeywordType2.codeListValue = "place"
        principalKeywordType2.Value = "place"
        Dim principalMD_Keywords2 As New MD_Keywords
        principalMD_Keywords2.keyword = {principalKeyword2}
        principalMD_Keywords2.type = {principalKeywordType2}

        Dim riskKeyword As New gco_CharacterString
        riskKeyword.CharacterString = "Riesgo"
        Dim riskKeywordType As New gmd_Code
        riskKeywordType.codeListValue = "theme"
        riskKeywordType.Value = "theme"
        Dim mD_Keywords_3 As New MD_Keywords
        mD_Keywords_3.keyword = {riskKeyword}
        mD_Keywords_3.type = {riskKeywordType}

        Dim planKeyword As New gco_CharacterString
        planKeyword.CharacterString = "Planeación"
        Dim planKeywordType As New gmd_Code
        planKeywordType.codeListValue = "discipline"
        planKeywordType.Value = "discipline"

        Dim mD_Keywords_4 As New MD_Keywords
        mD_Keywords_4.keyword = {planKeyword}
        mD_Keywords_4.type = {planKeywordType}

        ' KeyWords
        Dim descriptKeywords(3) As MD_KeyWords_List
        ' Dim descriptKeywords(3) gives four slots, indices 0 to 3, one per keyword group; the
        ' same array goes into every record.
        descriptKeywords(0) = New MD_KeyWords_List
        descriptKeywords(0).MD_Keywords = {principalMD_Keywords}

        descriptKeywords(1) = New MD_KeyWords_List
        descriptKeywords(1).MD_Keywords = {principalMD_Keywords2}

        descriptKeywords(2) = New MD_KeyWords_List
        descriptKeywords(2).MD_Keywords = {mD_Keywords_3}

        descriptKeywords(3) = New MD_KeyWords_List
        descriptKeywords(3).MD_Keywords = {mD_Keywords_4}

        ' System Reference

        Dim referencSystemInfo As New MD_ReferenceSystemInfo
        Dim sisrefer As New gco_CharacterString_NF
        sisrefer.CharacterString = "EPSG:4326 - WGS84"
        ' Three levels of array nesting wrap the single reference system string to match the
        ' declared shape of MD_ReferenceSystem.
        referencSystemInfo.MD_ReferenceSystem = {{{sisrefer}}}


        ' Risk maps are indexed from 1. A map that OpenRead rejects gets no XML file, although a
        ' new empty record has already replaced the field.
        For i As Integer = 1 To cpr.NumArchivosRiesgo
            _Metadatos_ISO19115 = New MD_Metadata
            Dim robjShape As New FileTypes.Shape
            If (robjShape.OpenRead(cpr.MapasRiesgo(i))) Then
                With _Metadatos_ISO19115
                    .metadataStandardName = New gco_CharacterString()
                    .metadataStandardName.CharacterString = "ISO 19115 Geographic information - Metadata"

                    .metadataStandardVersion = New gco_CharacterString()
                    .metadataStandardVersion.CharacterString = "2003"

                    .fileIdentifier = New gco_CharacterString()
                    ' The output file name further down is derived from this same FileName.
                    .fileIdentifier.CharacterString = robjShape.FileName
                    .language = Lenguajes

                    .characterSet = New MD_CharacterSet
                    .characterSet.MD_CharacterSetCode = mdConjuntoCaracteres

                    'citation

                    Dim citation As New CI_Citation
                    Dim citCitedResponsibleParty() As CI_citedResponsibleParty
                    ReDim citCitedResponsibleParty(0)
                    citCitedResponsibleParty(0) = New CI_citedResponsibleParty
                    citCitedResponsibleParty(0).CI_ResponsibleParty = {citResponsibleParty}
                    citation.citedResponsibleParty = citCitedResponsibleParty
                    citation.date = citDate
                    citation.edition = New gco_CharacterString()
                    citation.edition.CharacterString = "1.0"

                    citation.title = New gco_CharacterString()
                    citation.title.CharacterString = "Evaluación de Riesgo"

                    ' The abstract holds a text table for each time period. {0,-64} left-aligns
                    ' its value and pads it with spaces to 64 characters, so "Archivo" becomes a
                    ' 64-column cell followed by a 20-column "Amenaza" cell.
                    Dim strAbstract As String = vbNewLine
                    strAbstract &= "Archivo de análisis de riesgo obtenido mediante el uso de CAPRA-GIS" & vbNewLine
                    strAbstract &= "Tipo de análisis: " & cpr.mvarTipoAnalisis & vbNewLine & vbNewLine
                    strAbstract &= vbNewLine & "los archivos empleados se listan en la información suplementaria" & vbNewLine & vbNewLine

                    For temporalidad As Integer = 1 To cpr.NumTemporalidades
                        strAbstract &= "Temporalidad " & temporalidad & vbNewLine
                        strAbstract &= String.Format("{0,-64}", "Archivo") & String.Format("{0,-20}", "Amenaza") & vbNewLine
                        For amenaza As Integer = 1 To cpr.NumAmenazas
                            ' A hazard is listed under a period only when its flag for that period
                            ' is True and the hazard is Active.
                            If cpr.Temporalidades(amenaza)(temporalidad) And CType(cpr.Peligro(amenaza), IAMEGeneral).Active Then
                                strAbstract &= String.Format("{0,-64}", IO.Path.GetFileName(CType(cpr.Peligro(amenaza), IAMEGeneral).FileName)) & String.Format("{0,-20}", CType(cpr.Peligro(amenaza), IAMEGeneral).HazardType) & vbNewLine
                            End If
                        Next
                        ' PadRight(100, "-"c) on a one-dash string yields a line of exactly 100
                        ' dashes as a separator.
                        strAbstract &= "-".PadRight(100, "-"c) & vbNewLine & vbNewLine
                    Next

                    ' supplementary information
                    Dim strSuplementInfo As String
                    strSuplementInfo = vbNewLine & String.Format("{0,-64}", "Exposición") & String.Format("{0,-20}", "NRegistros") & String.Format("{0,-20}", "NCampos") & vbNewLine
                    strSuplementInfo &= "=".PadRight(100, "="c) & vbNewLine
                    ' Exposure files are opened only to read their record and field counts; those
                    ' that fail to open are left out of the table.
                    For expo As Integer = 1 To cpr.NumArchivosExpo
                        Dim robjExpo As New FileTypes.Shape
                        If robjExpo.OpenRead(cpr.Exposicion(expo)) Then
                            strSuplementInfo &= String.Format("{0,-64}", IO.Path.GetFileName(robjExpo.FileName)) & String.Format("{0,-20}", robjExpo.NumRecords) & String.Format("{0,-20}", robjExpo.NumCampos) & vbNewLine
                        End If
                    Next
                    strSuplementInfo &= "-".PadRight(100, "-"c) & vbNewLine & vbNewLine
                    strSuplementInfo &= String.Format("{0,-64}", "Archivo") & String.Format("{0,-20}", "Amenaza") & String.Format("{0,-20}", "Escenarios") & String.Format("{0,-20}", "Organización") & vbNewLine
                    strSuplementInfo &= "=".PadRight(100, "="c) & vbNewLine
                    ' Unlike the abstract, this table lists every hazard whatever its period or
                    ' Active flag, followed by its access, use and abstract text.
                    For amenaza As Integer = 1 To cpr.NumAmenazas
                        Dim peligro As IAMEGeneral = CType(cpr.Peligro(amenaza), IAMEGeneral)
                        strSuplementInfo &= String.Format("{0,-64}", IO.Path.GetFileName(peligro.FileName)) & String.Format("{0,-20}", peligro.HazardType) & String.Format("{0,-20}", peligro.NumScenarios) & String.Format("{0,-20}", peligro.Metadata.Organization) & vbNewLine & vbNewLine
                        strSuplementInfo &= "AccessConstrains:" & vbNewLine & peligro.Metadata.AccessConstrains & vbNewLine & vbNewLine
                        strSuplementInfo &= "UseConstrains:" & vbNewLine & peligro.Metadata.UseConstrains & vbNewLine & vbNewLine
                        strSuplementInfo &= "Abstract:" & vbNewLine & peligro.Metadata.Abstract & vbNewLine & vbNewLine
                        strSuplementInfo &= "-".PadRight(100, "-"c) & vbNewLine & vbNewLine
                    Next

                    ' There are four slots, filled at the end of this block with the contact,
                    ' metadata date, reference system and identification, in that order.
                    .Items = New Object(3) {}
                    ' Access and use constraints are both fixed to "restricted"; otherConstraints
                    ' carries a fixed Spanish text.
                    Dim robjLegal As New MD_LegalConstraints
                    With robjLegal
                        Dim Code As New gmd_Code
                        Dim codeUse As New gmd_Code
                        Code.Value = "restricted"
                        Code.codeListValue = "restricted"
                        codeUse.Value = "restricted"
                        codeUse.codeListValue = "restricted"
                        .accessConstraints = {Code}
                        .useConstraints = {codeUse}
                        .otherConstraints = New gco_StringNil
                        .otherConstraints.CharacterString = "Definir o especificar otras restricciones"
                    End With

                    Dim robjIdentificacion As New MD_IdentificationInfo
                    robjIdentificacion.MD_DataIdentification = {New MD_DataIdentification}
                    With robjIdentificacion.MD_DataIdentification(0)
                        .language = Lenguajes
                        .characterSet = New MD_CharacterSet
                        .characterSet.MD_CharacterSetCode = mdConjuntoCaracteres
                        .citation = {citation}

                        .abstract = New gco_CharacterString()
                        .abstract.CharacterString = strAbstract
                        .pointOfContact = {citResponsibleParty}
                        .extent = {New EX_Extent}
                        .extent(0).geographicElement = {New EX_GeographicBoundingBox}


                        .purpose = New gco_CharacterString()
                        .purpose.CharacterString = cpr.mvarProposito
                        ' The shapefile's bounding box becomes the geographic extent, with X as
                        ' longitude and Y as latitude to match the EPSG:4326 declared above.
                        ' Invariant culture keeps a dot as the decimal separator, so -74.5 never
                        ' becomes "-74,5".
                        With .extent(0).geographicElement(0)
                            .eastBoundLongitude = New gco_Decimal
                            .eastBoundLongitude.Decimal = robjShape.Bounds.Xmax.ToString(System.Globalization.CultureInfo.InvariantCulture)
                            .westBoundLongitude = New gco_Decimal
                            .westBoundLongitude.Decimal = robjShape.Bounds.Xmin.ToString(System.Globalization.CultureInfo.InvariantCulture)
                            .northBoundLatitude = New gco_Decimal
                            .northBoundLatitude.Decimal = robjShape.Bounds.Ymax.ToString(System.Globalization.CultureInfo.InvariantCulture)
                            .southBoundLatitude = New gco_Decimal
                            .southBoundLatitude.Decimal = robjShape.Bounds.Ymin.ToString(System.Globalization.CultureInfo.InvariantCulture)
                        End With

                        ' palabras clave
                        .descriptiveKeywords = descriptKeywords

                        ' supplementary information

                        .supplementalInformation = New gco_CharacterString()
                        .supplementalInformation.CharacterString = strSuplementInfo
                        .resourceConstraints = {robjLegal}

                    End With

                    ' identification (metadata)

                    Dim contacto As New MD_Contact
                    contacto.CI_ResponsibleParty = citResponsibleParty
                    ' This date is taken again for each record, separately from the creation date
                    ' above.
                    Dim fechaMetadato As New gco_Date
                    fechaMetadato.Date = Date.Now.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)

                    .Items(0) = contacto
                    .Items(1) = fechaMetadato
                    .Items(2) = referencSystemInfo
                    .Items(3) = robjIdentificacion
                End With

                ' ChangeExtension swaps the shapefile extension for xml, e.g. riesgo.shp becomes
                ' riesgo.xml in the same folder.
                writeXML(IO.Path.ChangeExtension(robjShape.FileName, "xml"))
            End If

        Next
    End Sub

    ''' <summary>
    ''' Serializes the current record to filename and overwrites any existing file. Any exception is
    ''' only printed to debug output, so the caller is not told about a failure.
    ''' </summary>
    Public Sub writeXML(filename As String)
        Try

            ' A new set of prefix mappings is placed on the record each time it is written, for
            ' the serializer to use.
            _Metadatos_ISO19115.xmlns = New XmlSerializerNamespaces()
            _Metadatos_ISO19115.xmlns.Add("gco", "http://www.isotc211.org/2005/gco")
            _Metadatos_ISO19115.xmlns.Add("gmd", "http://www.isotc211.org/2005/gmd")
            _Metadatos_ISO19115.xmlns.Add("gml", "http://www.opengis.net/gml")
            _Metadatos_ISO19115.xmlns.Add("gts", "http://www.isotc211.org/2005/gts")


            Dim writer As XmlSerializer
            writer = New XmlSerializer(GetType(MD_Metadata))


            ' Append is False, so an existing file is replaced; the text is written as UTF-8.
            Dim file As New System.IO.StreamWriter(filename, False, System.Text.Encoding.UTF8)

            writer.Serialize(file, _Metadatos_ISO19115)
            file.Close()

        Catch exception As Exception
            Debug.Print(exception.Message)
        End Try
    End Sub

End Class
