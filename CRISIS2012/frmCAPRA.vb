' Builds parametric CAPRA AME files of earthquake scenarios from the model in HM, in three ways.
' It can make one scenario at a picked site and source, many scenarios from every active region of
' one model, or one AME per logic-tree branch with each scenario's rate scaled by the branch
' weight. Each route validates input, builds metadata with CreaMetadatos, generates a list of
' Hypocenter foci, writes them to a .ESC text file and a point shapefile through
' ImprimeEscenariosValidos, then writes the AME through GeneraAMESismo. Map clicks and Locate fill
' the source list that GetRegionNumber parses. The text boxes registered in CC are saved to and
' reloaded from a .dac file as name/value pairs.
Imports Crisis2008.GeneralClasses
Imports Crisis.Geometry
Imports Crisis2008.Seismicity
Imports System.IO
Imports Crisis.Graph2
Imports WELTEZO.FileTypes
Imports Crisis2008.NewAttenuation
Imports WELTEZO.MetadatosCAPRA
Imports AMECR2012
Imports WELTEZO.EditMDCapra
Imports WELTEZO.HazardGrid

''' <summary>
''' Forma para generar las familias de eventos sísmicos en la
''' metodología CAPRA. Hay que indicar los campos de intensidad
''' </summary>
Public Class frmCAPRA

    ''' <summary>
    ''' Replaced by Dibujar; its PixToLogX/PixToLogY turn mouse pixels into map coordinates, and its
    ''' bitmap BM is what picMapa_Paint copies to the screen.
    ''' </summary>
    Dim G_PicMapa As New GraficaWELTEZO
    ''' <summary>
    ''' Maps each registered control's Name to the control, so SaveData and ReadData can pair values
    ''' with controls by name rather than by position.
    ''' </summary>
    Dim CC As New Hashtable()

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Produces an AME holding a single scenario, built by GeneraEscenarioSimple from the source
    ''' chosen in listSources, with a Poisson rate of one.
    ''' </summary>
    Sub EQSingleScenario(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdComputeEQSingleScenario.Click
        If Not ValidaDatosSingleModel() Then
            Exit Sub
        End If

        List1.Items.Clear()
        Dim MD As MetaDatosCAPRA = CreaMetadatos(TipoCaso.EQSingleScenario)
        CAPRAMDEdition.Display(MD, True)

        Dim Focos As New List(Of Hypocenter) 'Lista de focos que vamos a generar
        Dim Foco As Hypocenter = GeneraEscenarioSimple()
        ' Nothing after a bad magnitude or without a source; the user has been told already.
        If Foco Is Nothing Then Exit Sub
        Focos.Add(Foco)
        ImprimeEscenariosValidos(Focos)

        ' Grid nodes are 0.1 apart in both directions, in the de-normalised coordinates used by
        ' GeneraAMESismo.
        GeneraAMESismo(Focos, 0.1, 0.1, txtAME.Text, MD)


        ' Reopens the file just written, so it must be called after GeneraAMESismo has closed it.
        PruebaAME()
        MsgBox("AME file " & txtAME.Text & " has been generated", vbInformation, "AME generation")

    End Sub

    ''' <summary>
    ''' Generates every admissible scenario of the whole model currently in HM and writes them all
    ''' into one AME named in txtAME.
    ''' </summary>
    Sub EQSingleModel(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdComputeEQSingle.Click

        If Not ValidaDatosSingleModel() Then
            Exit Sub
        End If

        List1.Items.Clear()
        Dim MD As MetaDatosCAPRA = CreaMetadatos(TipoCaso.EQSingleModel)
        CAPRAMDEdition.Display(MD, True)
        Dim Focos As List(Of Hypocenter)


        ' Arguments are the minimum kept magnitude, the number of magnitudes and the sub-source
        ' size in km, matching the notes CreaMetadatos adds for this case.
        Focos = GeneraEscenariosMultiples(CDbl(txtMmin.Text), CInt(txtNM.Text), CDbl(txtTamMin.Text))

        ImprimeEscenariosValidos(Focos)

        GeneraAMESismo(Focos, 0.1, 0.1, txtAME.Text, MD)

        PruebaAME()
        MsgBox("AME file " & txtAME.Text & " has been generated", vbInformation, "AME generation")

    End Sub


    ''' <summary>
    ''' Each line of listDataFiles is either "file, weight" or just "file"; lines without a weight
    ''' get 1/n of the probability. For example, "a.dat, 0.5", "b.dat, 0.3" and "c.dat" give 0.5 +
    ''' 0.3 + 0.333 = 1.133, so the run is refused. Valid trees produce one AME per branch, named
    ''' &lt;AME name&gt;_Part k.ame.
    ''' </summary>
    Private Sub CalcularAMELogicTree(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLTC.Click
        Dim Focos As List(Of Hypocenter)
        Dim i, Salida, salida1, Ctl As String
        Dim j, I1, k As Integer
        Dim Nomb As Boolean
        Dim k1, NumModel As Integer
        Dim NumModelos As Integer
        Dim MDCapra As MetaDatosCAPRA
        Dim Descripcion, Texto, Parte As String
        Dim NombArch() As String
        Dim Opc() As String
        Dim PesosArbol() As Double
        Dim Pos As Integer
        Dim SumaProb As Double
        Dim MDCapra2 As MetaDatosCAPRA
        Dim NumMinimo, NumMaximo As Integer
        Dim VD As Boolean
        Dim DescFinal As String
        Dim NombreArchAME, NombArchSinExt As String
        Dim NomDirectorio As String
        Dim NombArchAMELote As String


        List1.Items.Clear()
        I1 = listDataFiles.Items.Count
        ' Both arrays are used from index 1 to I1; index 0 stays empty.
        ReDim NombArch(I1)
        ReDim PesosArbol(I1)
        SumaProb = 0
        For j = 1 To I1
            listDataFiles.SelectedIndex = j - 1
            Descripcion = CStr(listDataFiles.Items(j - 1))
            Pos = InStr(Descripcion, ",")
            ' A weight is taken only when a comma exists and something follows it; the text after
            ' the comma must convert with CDbl.
            If Pos > 0 And Pos < Len(Descripcion) Then
                NombArch(j) = Trim(Mid(Descripcion, 1, Pos - 1))
                PesosArbol(j) = CDbl(Mid(Descripcion, Pos + 1))
            Else
                NombArch(j) = Trim(Descripcion)
                PesosArbol(j) = 1 / I1
            End If

            SumaProb = SumaProb + PesosArbol(j)

        Next
        ' A tolerance of ±0.001 lets rounded weights pass; three branches of 0.333 sum to 0.999
        ' and are accepted.
        VD = SumaProb < 0.999 Or SumaProb > 1.001

        If VD Then
            MsgBox("The total probability of the models does not add-up to one. Please check these values", vbCritical)
            List1.Items.Add("Logic-tree AME generation was not performed")
            Exit Sub
        End If


        ' DatosValidos reloads HM for each branch file in turn, so after it returns HM holds the
        ' last branch, and CreaMetadatos below takes its periods and units from that file.
        If Not DatosValidos(NombArch) Then
            List1.Items.Add("AME generation of logic-tree branches will not be performed")
            Exit Sub
        End If
        MDCapra2 = CreaMetadatos(TipoCaso.EQMultipleModel)
        CAPRAMDEdition.Display(MDCapra2, True)


        ' The base title is kept so each part gets "; Part k of n" appended to the original rather
        ' than to the previous part's title.
        DescFinal = MDCapra2.Title
        NombArchSinExt = Path.GetFileNameWithoutExtension(txtAME.Text)
        NomDirectorio = Path.GetDirectoryName(txtAME.Text)

        NombArchAMELote = "The following AMEs have been generated: " & vbCrLf
        For k1 = 1 To I1
            MDCapra2.Title = DescFinal & String.Format("; Part {0} of {1}", k1, I1)
            ' HM is rebuilt per branch because GeneraEscenariosMultiples, ImprimeEscenariosValidos
            ' and GeneraAMESismo all read the model from HM.
            HM = New HazardModel
            HM.SetDataFile(NombArch(k1))
            HM.ReadDataFile(NombArch(k1))
            HM.ValidateData()
            Dim Focos2 As List(Of Hypocenter)
            Focos2 = GeneraEscenariosMultiples(CDbl(txtMmin.Text), CInt(txtNM.Text), CDbl(txtTamMin.Text))
            For Nx = 0 To Focos2.Count - 1
                ' Scales each rate by the branch weight; for example, a rate of 0.02 with weight
                ' 0.25 becomes 0.005, so adding all parts gives the weighted combination of
                ' models.
                Focos2(Nx).SetPoissonProbabilities(Focos2(Nx).PoissonRate * PesosArbol(k1))
            Next
            ImprimeEscenariosValidos(Focos2)
            ' With txtAME set to C:\m\x.AME, part 2 is written as C:\m\x_Part 2.ame.
            NombreArchAME = NomDirectorio & "\" & NombArchSinExt & "_Part " & k1.ToString & ".ame"
            GeneraAMESismo(Focos2, 0.1, 0.1, NombreArchAME, MDCapra2)
            NombArchAMELote = NombArchAMELote & NombreArchAME & vbCrLf
        Next
        MsgBox(NombArchAMELote, vbInformation, "AME generation")

    End Sub



    ''' <summary>
    ''' Returns Nothing, after listing the messages, when HM fails validation. Otherwise it collects
    ''' the events of every active region whose attenuation models have no GAF. It keeps those
    ''' events with magnitude at least Mmin and some non-zero probability, restated as an equivalent
    ''' Poisson rate.
    ''' </summary>
    Private Function GeneraEscenariosMultiples(ByVal Mmin As Double, ByVal NMagCal As Integer, ByVal tamMin As Double) As List(Of Hypocenter)


        Dim Focos As List(Of Hypocenter)
        Dim Errores As ArrayList

        Errores = HM.ValidateData()
        If Errores.Count > 0 Then
            List1.Items.Add("Wrong data file. Please validate data. Computation ends")
            For Each mens As String In Errores
                List1.Items.Add(mens)
            Next
            Return Nothing
        End If

        List1.Items.Add("No errors found in data file")
        Focos = New List(Of Hypocenter)
        Dim Mag As Double
        Dim RegionOrigen As Integer
        Dim CentroLocal, CentroGeneral As PointType
        Dim Ctl As Integer
        Dim SrcAtts As Integer
        Dim TieneGAF As Boolean
        Dim IC As List(Of Hypocenter)
        For R = 1 To HM.NumRegions("", False)
            If HM.Reg(R).Activa Then
                TieneGAF = False
                ' Npolate is an upper bound included in the loop, so entries 0 through Npolate of
                ' Imo are checked.
                For Na = 0 To HM.Reg(R).Npolate
                    If CType(HM.AttMod(HM.Reg(R).Imo(Na)), AttenuationInterfaces.IOuterAttenuationModel).IsGAF Then
                        TieneGAF = True
                    End If
                Next
                ' One GAF model anywhere in the region excludes all of that region's scenarios.
                If TieneGAF Then
                    List1.Items.Add("Region " & R.ToString & " requires a GAF, which cannot be represented in parametric AME. Corresponding scenarios will be ignored")
                Else
                    ' The event set is generated in kilo-normalised coordinates around the
                    ' region's KNPoint. GeneraAMESismo and ImprimeEscenariosValidos de-normalise
                    ' the foci with that same point.
                    CentroLocal = New PointType(0, 0, 0)

                    CentroGeneral = HM.Reg(R).KNPoint

                    SrcAtts = HM.Reg(R).GetAttenuationModel(CentroGeneral, HM.AttMod)
                    IC = HM.Reg(R).GetCRISISEventSet(CentroLocal, CentroGeneral, NMagCal, 40000, 10 ^ 20, tamMin, HM.AttMod(SrcAtts))
                    For Each F In IC
                        If F.Magnitud >= Mmin Then
                            ' Events whose probabilities are all zero are dropped, so no scenario
                            ' with a zero rate reaches the AME.
                            If Not F.Probabilities.AllZero Then
                                ' RegionOrigen is what later steps use to find the region's
                                ' KNPoint, name and attenuation polygons, so every kept focus must
                                ' carry it.
                                F.RegionOrigen = R
                                ' The focus's probabilities are replaced by a Poisson description
                                ' at the equivalent rate derived from HM.TimeFrame(1).
                                F.SetPoissonProbabilities(F.Probabilities.EquivalentPoissonRate(1, HM.TimeFrame(1)))
                                Focos.Add(F)
                            End If
                        End If
                    Next
                End If
            End If
        Next
        Ctl = Focos.Count
        List1.Items.Add(CStr(Ctl) & " scenarios have been generated")
        GeneraEscenariosMultiples = Focos
    End Function


    ''' <summary>
    ''' Uses the region selected in listSources and the magnitude in txtMag. The magnitude must lie
    ''' within the region's range, bounds included: with Mmin 5.0 and Mmax 8.0, 8.0 is accepted and
    ''' 8.1 is rejected.
    ''' </summary>
    Private Function GeneraEscenarioSimple() As Hypocenter

        Dim Numreg As Integer
        Dim Mag, Mmin, Mmax As Double

        Numreg = GetRegionNumber()

        If Numreg <= 0 Then
            MsgBox("Point does not belong to an active source", vbCritical)
            GeneraEscenarioSimple = Nothing
        Else
            Mmin = HM.Reg(Numreg).MinimumMagnitude
            Mmax = HM.Reg(Numreg).MaximumMagnitude
            Mag = CDbl(txtMag.Text)
            If Mag < Mmin Or Mag > Mmax Then
                MsgBox("Invalid magnitude value", vbCritical)
                GeneraEscenarioSimple = Nothing
            Else
                ' The focus is the point of the source closest to the chosen site, in the
                ' kilonormalised coordinates of the region (as GeneraAMESismo de-normalises them),
                ' with the rupture size of the magnitude and a frequency of one.
                Dim Sitio As New PointType(CDbl(txtLong.Text), CDbl(txtLat.Text), 0)
                Dim Foco As Hypocenter = HM.Reg(Numreg).getClosestHypocenter(Sitio.KiloNormaliza(HM.Reg(Numreg).KNPoint))
                Foco.SetMagnitude(Mag)
                Foco.SetRuptureSize(HM.Reg(Numreg).RuptureSize(Mag))
                Foco.SetPoissonProbabilities(1.0)
                Foco.RegionOrigen = Numreg
                GeneraEscenarioSimple = Foco
            End If

        End If
    End Function



    ''' <summary>
    ''' Writes one parametric scenario per focus into AMEName. Each grid is a square extending
    ''' HM.MaximumIntegrationDistance on each side of the focus centre in kilo-normalised
    ''' coordinates. It is converted to map coordinates with the region's KNPoint and sampled every
    ''' Dlong by Dlat.
    ''' </summary>
    Private Sub GeneraAMESismo(ByVal Focos As List(Of Hypocenter), ByVal Dlong As Double, ByVal Dlat As Double, ByVal AMEName As String, ByVal metaData As MetaDatosCAPRA)


        Dim CentroGlobal, CentroLocal As PointType
        Dim Malla As GridHeader
        Dim PtoInf, ptoSup, PtoInf2, ptoSup2, ptoFin As PointType
        Dim Sx, Sy, NSx, NSy As Double
        Dim Inx, Iny As Short
        Dim SrcAtts As Integer
        Dim CountScen As Integer
        Dim mensaje As String
        Dim DE2012 As DatosExtra2012
        ' Sized to NumPeriods + 1 so periods sit at indices 1 to NumPeriods, matching HM.Ospec.
        Dim Periods(HM.NumPeriods) As Double
        Dim AMEParam As AMEParametrico2012
        Dim ScenMap() As Integer
        Dim k As Integer

        For k = 1 To HM.NumPeriods
            Periods(k) = HM.Ospec(k).T
        Next

        AMEParam = New AMEParametrico2012()
        DE2012 = New DatosExtra2012(HM.AttMod, Periods)
        ' The AME carries the edited metadata, the attenuation models and the period list.
        AMEParam = New AMEParametrico2012(metaData, HM.AttMod, Periods)

        ' The file is opened before any AddScenario call and closed only after the loop.
        AMEParam.OpenWrite(AMEName)

        'PASO 2: LEER UN FOCO
        PtoInf = New PointType
        CentroLocal = New PointType
        CentroGlobal = New PointType
        PtoInf2 = New PointType
        ptoSup2 = New PointType
        ptoSup = New PointType
        ptoFin = New PointType
        ' One counter per region, indexed by RegionOrigen, numbers scenarios within their own
        ' region, for example "Name_3 M=6.500".
        ReDim ScenMap(HM.NumRegions("", False))
        CountScen = 0

        For Each F In Focos
            ' Lets the form repaint and respond during long runs.
            My.Application.DoEvents()

            SrcAtts = F.RegionOrigen

            ' The region's KNPoint is the reference for de-normalising this focus's grid corners,
            ' and it is also passed to the scenario.
            PtoInf = HM.Reg(SrcAtts).KNPoint
            ScenMap(SrcAtts) += 1
            Dim Nombre As String = HM.Reg(SrcAtts).NombreReg.Trim() & "_" & CStr(ScenMap(SrcAtts)) & " M=" & Format(F.Magnitud, "0.000")
            CentroGlobal = F.CentroKn
            Sx = CentroGlobal.x - HM.MaximumIntegrationDistance
            NSx = CentroGlobal.x + HM.MaximumIntegrationDistance
            Sy = CentroGlobal.y - HM.MaximumIntegrationDistance
            NSy = CentroGlobal.y + HM.MaximumIntegrationDistance
            PtoInf2 = New PointType(Sx, Sy, 0)
            ptoSup2 = New PointType(NSx, NSy, 0)


            ptoSup = PtoInf2.DesKiloNormaliza(PtoInf)
            ptoFin = ptoSup2.DesKiloNormaliza(PtoInf)

            ' Node counts include both ends. For example, corners at x = -100.5 and -99.5 with
            ' Dlong = 0.1 give CShort(1.0 / 0.1 + 1) = 11 columns.
            Inx = CShort((ptoFin.x - ptoSup.x) / Dlong + 1)
            Iny = CShort((ptoFin.y - ptoSup.y) / Dlat + 1)

            Malla = New GridHeader(Inx, Iny, ptoSup.x, ptoFin.x, ptoSup.y, ptoFin.y, 0, 0)
            ' Each scenario gets its grid, the focus, the origin region's attenuation polygon
            ' data, the shared DatosExtra2012 and the focus's Poisson rate as its frequency.
            Dim ESC As New EscenarioParametrico2012 _
            (Malla, F, PtoInf, HM.Reg(SrcAtts).Npolate, HM.Reg(SrcAtts).Imos, _
            HM.Reg(SrcAtts).AttenuationPolygons, DE2012, F.PoissonRate, Nombre)
            AMEParam.AddScenario(ESC)


            CountScen = CountScen + 1
            ' Trims the log once it passes 10000 lines so very large scenario sets do not keep
            ' growing the list box.
            If List1.Items.Count > 10000 Then
                List1.Items.Clear()
            End If

            ' Progress is reported every 500 scenarios.
            If (CountScen Mod 500) = 0 Then
                List1.Items.Add("Grid for scenario " & CStr(CountScen) & " has been generated")
                List1.SelectedIndex = List1.Items.Count - 1
                List1.Refresh()
                My.Application.DoEvents()
            End If
        Next

        AMEParam.Close()
        List1.Items.Add("Sucessful scenario generation")

        List1.SelectedIndex = List1.Items.Count - 1
        List1.Refresh()
        Cursor.Current = Cursors.Default

    End Sub


    ''' <summary>
    ''' Writes HM's data file name with a .ESC extension. The first line holds " 1   1   1" followed
    ''' by the focus count. Then each focus gets one line with its rate, de-normalised x, y, z and
    ''' GeneralSourceIndex. A point shapefile with the same base name is then written, with NOMBRE
    ''' and MAG fields for each focus.
    ''' </summary>
    Private Sub ImprimeEscenariosValidos(ByVal Focos As List(Of Hypocenter))

        Dim Arch As Integer
        Dim j As Integer
        Dim Pto As PointType
        Dim ptoreg As PointType
        Dim PtoDeref As PointType
        Dim RegionOrigen As Integer
        Dim DBFDescriptor() As DBFFieldDescriptor
        Dim ShapeReg As Shape
        Dim ShapeRec As ShapeRecord
        Dim DBFRec As DBFRecord
        Dim k As Integer

        Arch = FreeFile()
        ' OpenMode.Output replaces any existing .ESC file of the same name.
        FileOpen(Arch, HM.DataFileWithoutExtension & ".ESC", OpenMode.Output)
        Print(Arch, " 1   1   1")
        PrintLine(Arch, Focos.Count)
        List1.Items.Add("Generating scenario description file...")
        For j = 0 To Focos.Count - 1
            Pto = Focos(j).CentroKn
            Print(Arch, CStr(Focos(j).PoissonRate) & ", ")
            RegionOrigen = Focos(j).RegionOrigen
            ptoreg = HM.Reg(RegionOrigen).KNPoint
            ' De-normalised with the origin region's KNPoint, as in GeneraAMESismo, so the file's
            ' points match the AME scenario centres.
            PtoDeref = Pto.DesKiloNormaliza(ptoreg)
            PrintLine(Arch, PtoDeref.x.ToString & ", " & PtoDeref.y.ToString & ", " & PtoDeref.z.ToString & " , " & CStr(Focos(j).GeneralSourceIndex))
            If (j Mod 10000) = 0 Then
                My.Application.DoEvents()
            End If
        Next
        FileClose(Arch)
        List1.Items.Add("Scenario description file has been generated")
        ShapeReg = New Shape
        ' Descriptors are used from index 1: a 50-character text field and a numeric field of
        ' width 10 with 3 decimals.
        ReDim DBFDescriptor(2)
        DBFDescriptor(1) = New DBFFieldDescriptor("NOMBRE", "C"c, CByte(50), CByte(0))
        DBFDescriptor(2) = New DBFFieldDescriptor("MAG", "N"c, CByte(10), CByte(3))
        ShapeReg.OpenCreate(HM.DataFileWithoutExtension, TiposShape.Point, DBFDescriptor)
        List1.Items.Add("Generating scenario shape file...")
        For k = 0 To Focos.Count - 1
            ShapeRec = New ShapeRecord(TiposShape.Point)
            DBFRec = New DBFRecord(True, 2)
            Pto = Focos(k).CentroKn
            RegionOrigen = Focos(k).RegionOrigen
            ptoreg = HM.Reg(RegionOrigen).KNPoint
            PtoDeref = Pto.DesKiloNormaliza(ptoreg)
            ShapeRec.AddPoint(PtoDeref, 0)
            ' Every record gets the same name text; only MAG differs between points.
            DBFRec.Valor(1) = "Escenario Name"
            DBFRec.Valor(2) = Focos(k).Magnitud
            ShapeReg.AddRecord(DBFRec, ShapeRec)
            If (k Mod 10000) = 0 Then
                My.Application.DoEvents()
            End If
        Next
        List1.Items.Add("Scenario shape file has been generated")
        ShapeReg.Close()


    End Sub

    ''' <summary>
    ''' Builds the metadata for an AME. Each earthquake case sets the title, sets NumInt to
    ''' HM.NumPeriods, and fills Intensidades 1..NumPeriods from the Ospec periods and HM.Units.
    ''' Case-specific notes are added before all notes are joined into Abstract.
    ''' </summary>
    Function CreaMetadatos(ByVal caso As TipoCaso) As MetaDatosCAPRA
        Dim MDCapra As New MetaDatosCAPRA
        Dim Notas As ArrayList
        Dim MDI As MDIntensidades
        Dim k, j As Integer

        Notas = New ArrayList

        Notas.Add("AME file created by program " & NOMBRE_VER)
        Notas.Add("Original AME file name: " & Path.GetFileName(txtAME.Text))

        Select Case caso
            Case TipoCaso.EQSingleModel
                MDCapra.Title = "AME file associated to CRISIS model " & HM.DataFileWithoutPathAndExtension
                Notas.Add("AME file associated to CRISIS model " & HM.DataFileWithoutPathAndExtension)
                Notas.Add("Multi-scenario earthquake AME of parametric type")
                MDCapra.NumInt = HM.NumPeriods
                MDI = New MDIntensidades
                For k = 1 To HM.NumPeriods
                    MDI.Descripcion = "T=" & Format(HM.Ospec(k).T, "0.000")
                    MDI.Unidades = HM.Units
                    MDCapra.Intensidades(k) = MDI
                Next
                Notas.Add("Minimun magnitude: " & txtMmin.Text)
                Notas.Add("Number of magnitudes: " & txtNM.Text)
                Notas.Add("Sub-source size (km): " & txtTamMin.Text)


            Case TipoCaso.EQSingleScenario

                MDCapra.Title = "AME file associated to CRISIS model " & HM.DataFileWithoutPathAndExtension
                Notas.Add("Single-scenario earthquake AME of parametric type")
                MDCapra.NumInt = HM.NumPeriods
                MDI = New MDIntensidades
                For j = 1 To HM.NumPeriods
                    MDI.Descripcion = "T=" & Format(HM.Ospec(j).T, "0.000")
                    MDI.Unidades = HM.Units
                    MDCapra.Intensidades(j) = MDI
                Next

            Case TipoCaso.EQMultipleModel

                ' The logic-tree title uses the full path of the tree file, not an individual
                ' model.
                MDCapra.Title = "AME file associated to CRISIS logic-tree file " & txtLogicTree.Text
                Notas.Add("Multi-scenario earthquake AME of parametric type, associated to a logic tree")
                MDCapra.NumInt = HM.NumPeriods
                MDI = New MDIntensidades
                For j = 1 To HM.NumPeriods
                    MDI.Descripcion = "T=" & Format(HM.Ospec(j).T, "0.000")
                    MDI.Unidades = HM.Units
                    MDCapra.Intensidades(j) = MDI
                Next
                Notas.Add("Minimun magnitude: " & txtMmin.Text)
                Notas.Add("Number of magnitudes: " & txtNM.Text)
                Notas.Add("Sub-source size (km): " & txtTamMin.Text)
            ' TipoCaso.Tsunami falls here, leaving title and intensities unset and the abstract
            ' with only the two common notes.
            Case Else

        End Select
        ' Notes are joined with a CRLF after each one, so two notes give "note1\r\nnote2\r\n".
        MDCapra.Abstract = ""
        For j = 1 To Notas.Count
            MDCapra.Abstract = MDCapra.Abstract & Notas(j - 1).ToString & vbCrLf
        Next
        ' Contact and usage fields are fixed text, identical in every case.
        MDCapra.IndividualName = "Hazard modelling staff"
        MDCapra.Organization = "Example Consulting Group"
        MDCapra.PositionName = "CRISIS operator"
        MDCapra.Phone = "+1(555)0100100"
        MDCapra.Fax = "+1(555)0100100"
        MDCapra.Address = "1 Example Street"
        MDCapra.City = "Example City"
        MDCapra.AdministrativeArea = "Example District"
        MDCapra.ZipCode = "00000"
        MDCapra.Country = "Mexico"
        MDCapra.Email = "info@hazard.example"

        MDCapra.KeyWord = "AME file"
        MDCapra.AccessConstrains = "None"
        MDCapra.UseConstrains = "Please, quote the information source"
        MDCapra.Language = "Español"
        MDCapra.CharacterSet = "-"
        MDCapra.NorthBound = -10 ^ 20
        MDCapra.SouthBound = 10 ^ 20
        MDCapra.WestBound = 10 ^ 20
        MDCapra.EastBound = -10 ^ 20
        MDCapra.Url = "http://www.hazard.example/"

        Return MDCapra

    End Function

    ''' <summary>
    ''' Chooses the metadata branch in CreaMetadatos; Tsunami has no branch of its own there.
    ''' </summary>
    Public Enum TipoCaso
        EQSingleModel = 1
        EQSingleScenario = 2
        EQMultipleModel = 3
        Tsunami = 4
    End Enum

    ''' <summary>
    ''' Draws all sources with region 1 active into G_PicMapa at picMapa's size, then copies the
    ''' result to the picture box.
    ''' </summary>
    Private Sub Dibujar()
        Dim ConfigBitmap As New MapDrawingSettings
        Dim BBMapa As BoundingBox
        ConfigBitmap.SetSimpleSettings(True, False, True, True)
        ConfigBitmap.drawSources = SourcesToDraw.All
        ConfigBitmap.activeRegion = 1
        BBMapa = BoundingBox.Null()

        G_PicMapa = FuncionesDibujo.DibujaModelo(BBMapa, picMapa.Width, picMapa.Height, HM, ConfigBitmap, GS)

        G_PicMapa.DibujaAPictureBox(picMapa)

    End Sub

    ''' <summary>
    ''' Parses the number after the last "Source" in the selected item, in the format Locate writes,
    ''' "&lt;name&gt; Source &lt;k&gt;". For "Fault A Source 12", Mid from the found position + 6
    ''' gives " 12" and CInt gives 12. It returns 0 when nothing is selected.
    ''' </summary>
    Function GetRegionNumber() As Integer

        Dim SourceSelection As String

        Dim Finder, Numreg As Integer

        SourceSelection = CStr(listSources.SelectedItem)
        If SourceSelection = "" Then
            Return 0
        End If


        ' The search looks for the last occurrence, case-sensitively, so a source name that itself
        ' contains "Source" still parses.
        Finder = InStrRev(SourceSelection, "Source", , CompareMethod.Binary)

        Numreg = CInt(Mid(SourceSelection, Finder + 6))


        GetRegionNumber = Numreg

    End Function

    ''' <summary>
    ''' Nombres is used from index 1 to UBound. Each file is loaded into a fresh HM, read and
    ''' validated. A file counts as read when ReadDataFile returns an array whose upper bound is 0.
    ''' The check stops at the first failing file and returns False.
    ''' </summary>
    Private Function DatosValidos(ByVal Nombres() As String) As Boolean

        Dim Cn As Integer
        Dim ErroresModelo As ArrayList
        Dim Mensaje As String
        Dim k As Integer
        Dim datos() As String
        Dim j As Integer

        Cn = UBound(Nombres)

        List1.Items.Clear()
        For k = 1 To Cn
            List1.Items.Add("------------------------------------------")
            List1.Items.Add("Data file: " & Nombres(k))
            Mensaje = ""
            HM = New HazardModel
            HM.SetDataFile(Nombres(k))
            datos = HM.ReadDataFile(Nombres(k))
            If UBound(datos) = 0 Then
                List1.Items.Add("Successful data reading")
                ErroresModelo = HM.ValidateData()
                If ErroresModelo.Count = 0 Then
                    List1.Items.Add("Successful data validation")
                Else
                    List1.Items.Add("Errors while reading data:")
                    For j = 1 To ErroresModelo.Count
                        List1.Items.Add(ErroresModelo(j - 1))
                    Next
                    DatosValidos = False
                    Exit Function
                End If
            Else
                List1.Items.Add("Impossible to read data file " & Nombres(k))
                DatosValidos = False
                Exit Function
            End If

            List1.Items.Add("    ")
            List1.Refresh()
            List1.SelectedIndex = List1.Items.Count - 1
        Next
        DatosValidos = True
    End Function

    ''' <summary>
    ''' Requires HM to validate without errors, listing any in List1, and requires a non-empty AME
    ''' file name.
    ''' </summary>
    Private Function ValidaDatosSingleModel() As Boolean

        Dim ErroresModelo As ArrayList
        Dim Mensaje As String

        ErroresModelo = HM.ValidateData()
        If ErroresModelo.Count > 0 Then
            For Each Mensaje In ErroresModelo
                List1.Items.Add(Mensaje)
            Next
            MsgBox("There are errors in the CRISIS data. AME generation cannot proceed")
            Return (False)
        Else
            If txtAME.Text = "" Then
                MsgBox("You must give a name for the AME file", vbCritical)
                Return (False)
            Else

                Return (True)

            End If
        End If
    End Function


    ''' <summary>
    ''' Opens the AME named in txtAME through AMEFactory, reads scenarios 1, 2 and NumScenarios - 1,
    ''' and displays the stored metadata before closing the file.
    ''' </summary>
    Private Sub PruebaAME()
        Dim AME As IAME
        Dim MD2012 As MetaDatosCAPRA

        AME = AMEFactory.getAME(txtAME.Text)

        CType(AME, IAMEParticular).OpenRead(txtAME.Text)
        CType(AME, IAMEGeneral).ReadScenario(1)

        CType(AME, IAMEGeneral).ReadScenario(2)
        CType(AME, IAMEGeneral).ReadScenario(CType(AME, IAMEGeneral).NumScenarios - 1)

        MD2012 = CType(AME, IAMEGeneral).Metadata
        CAPRAMDEdition.Display(MD2012, False)
        CType(AME, IAMEParticular).Close()

    End Sub

    ''' <summary>
    ''' Sets the default AME and .dac names from HM's data file and registers the text boxes in CC.
    ''' It marks every region selected before drawing the map.
    ''' </summary>
    Private Sub CargarForma(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim P As New Point(25, 122)

        txtAME.Text = HM.DataFileWithoutExtension & "_Parametrico.AME"

        ' Clearing first keeps Hashtable.Add from throwing on duplicate keys if the handler runs
        ' again.
        CC.Clear()
        CC.Add(txtCAPRADataFile.Name, txtCAPRADataFile)
        CC.Add(txtNM.Name, txtNM)
        CC.Add(txtMmin.Name, txtMmin)
        CC.Add(txtTamMin.Name, txtTamMin)
        CC.Add(txtLat.Name, txtLat)
        CC.Add(txtLong.Name, txtLong)
        CC.Add(txtMag.Name, txtMag)
        CC.Add(txtAME.Name, txtAME)
        CC.Add(txtLogicTree.Name, txtLogicTree)

        txtCAPRADataFile.Text = HM.DataFileWithoutExtension & ".dac"


        For k = 1 To HM.NumRegions("", False)
            HM.Reg(k).IsSelected = True
        Next
        Dibujar()
    End Sub

    ''' <summary>
    ''' Rounds the clicked point to 5 decimals, writes it as longitude and latitude, then runs
    ''' Locate to list the sources that may contain it.
    ''' </summary>
    Private Sub SiteSelection(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMapa.MouseClick

        Dim X, Y As Double

        X = Math.Round(G_PicMapa.PixToLogX(e.X), 5)
        Y = Math.Round(G_PicMapa.PixToLogY(e.Y), 5)
        ToolTip1.SetToolTip(picMapa, "X= " & CStr(X) & ", Y= " & CStr(Y))

        txtLong.Text = CStr(X)
        txtLat.Text = CStr(Y)

        cmdComputeEQSingleScenario.Enabled = False
        listSources.Items.Clear()
        Locate("Desde Site Selection", New System.EventArgs)


    End Sub

    Private Sub picMapa_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMapa.MouseMove
        Dim X, Y As Double


        X = Math.Round(G_PicMapa.PixToLogX(e.X), 5)
        Y = Math.Round(G_PicMapa.PixToLogY(e.Y), 5)
        ToolTip1.SetToolTip(picMapa, "X= " & CStr(X) & ", Y= " & CStr(Y))


    End Sub

    ''' <summary>
    ''' Nothing is drawn until Dibujar has set BM. Only the clip rectangle is copied, pixel for
    ''' pixel.
    ''' </summary>
    Private Sub picMapa_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picMapa.Paint

        If G_PicMapa.BM Is Nothing Then
        Else
            e.Graphics.DrawImage(G_PicMapa.BM, e.ClipRectangle, e.ClipRectangle, GraphicsUnit.Pixel)
        End If

    End Sub


    ''' <summary>
    ''' Lists every region whose bounds contain the point in x and y. This is a box test, so a
    ''' listed source may not enclose the point itself; GeneraEscenarioSimple then uses the source's
    ''' closest hypocenter.
    ''' </summary>
    Private Sub Locate(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLocate.Click
        Dim pto As New PointType
        Dim msg As String

        pto.x = CDbl(txtLong.Text)
        pto.y = CDbl(txtLat.Text)

        cmdComputeEQSingleScenario.Enabled = False
        listSources.Items.Clear()

        For k = 1 To HM.NumRegions("", False)
            If HM.Reg(k).Bounds.InsideX(pto.x) And HM.Reg(k).Bounds.InsideY(pto.y) Then
                listSources.Items.Add(HM.Reg(k).NombreReg & " Source " & CStr(k))
            End If
        Next

        msg = ""
        Select Case listSources.Items.Count
            Case 0
                msg = "Selected location is not inside a model source"
                cmdComputeEQSingleScenario.Enabled = False
            ' Selecting the only entry fires listSources_SelectedIndexChanged, which fills the
            ' magnitude range and default magnitude.
            Case 1
                msg = ""
                listSources.SelectedIndex = 0
                cmdComputeEQSingleScenario.Enabled = True
            ' The button is enabled, but GetRegionNumber returns 0 until the user picks one of the
            ' listed sources.
            Case Else
                msg = "Selected location is inside several model sources. Please select one"
                cmdComputeEQSingleScenario.Enabled = True
        End Select

        If msg <> "" Then
            MsgBox(msg, MsgBoxStyle.Information, "Selecting EQ location")
        End If
    End Sub

    ''' <summary>
    ''' Shows the chosen region's magnitude range and defaults txtMag to its maximum, which always
    ''' passes GeneraEscenarioSimple's range check.
    ''' </summary>
    Private Sub listSources_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles listSources.SelectedIndexChanged
        Dim Mmin, Mmax As Double
        Dim R As Integer

        R = GetRegionNumber()
        If R <= 0 Then
            Exit Sub
        End If
        Mmin = HM.Reg(R).MinimumMagnitude
        Mmax = HM.Reg(R).MaximumMagnitude

        lblMinMax.Text = "Mmin= " & Format(Mmin, "0.000") & ", Mmax=" & Format(Mmax, "0.000")
        txtMag.Text = Format(Mmax, "0.000")

    End Sub

    ''' <summary>
    ''' Writes each control in CC as a quoted name/value pair with WriteLine. The order follows the
    ''' Hashtable's enumeration, not registration; ReadData matches by name, so order does not
    ''' matter.
    ''' </summary>
    Private Sub SaveData(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSaveFile.Click

        Dim Numfic, k As Integer
        Dim DicEntry As DictionaryEntry
        Dim txtB As TextBox
        Dim Ra As RadioButton
        Dim ch As CheckBox

        If txtCAPRADataFile.Text = "" Then
            MsgBox("Please give a name for the CAPRA data file")
            Exit Sub
        End If

        Numfic = FreeFile()
        FileOpen(Numfic, txtCAPRADataFile.Text, OpenMode.Output, OpenAccess.Write)

        For Each DicEntry In CC

            If TypeOf (DicEntry.Value) Is TextBox Then
                txtB = CType(DicEntry.Value, TextBox)
                WriteLine(Numfic, txtB.Name, txtB.Text)
            End If
            If TypeOf (DicEntry.Value) Is RadioButton Then
                Ra = CType(DicEntry.Value, RadioButton)
                WriteLine(Numfic, Ra.Name, Ra.Checked)
            End If
            If TypeOf (DicEntry.Value) Is CheckBox Then
                ch = CType(DicEntry.Value, CheckBox)
                WriteLine(Numfic, ch.Name, ch.Checked)
            End If
        Next
        FileClose(Numfic)

    End Sub

    ''' <summary>
    ''' Reads name/value pairs until end of file and assigns each value to the control registered
    ''' under that name; names not in CC are skipped.
    ''' </summary>
    Private Sub ReadData(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCAPRADataFile.DoubleClick

        Dim ffile As DialogResult
        Dim txt As TextBox
        Dim Numfic As Integer
        Dim Name As String
        Dim Valor As Object
        Dim value As RadioButton
        Dim cB As CheckBox

        dial1.CheckFileExists = True
        dial1.FileName = "*.dac"

        ffile = dial1.ShowDialog
        ' Any dialog result other than OK or Yes leaves the current settings untouched.
        If ffile <> DialogResult.OK And ffile <> DialogResult.Yes Then Exit Sub

        txtCAPRADataFile.Text = dial1.FileName

        Name = ""
        Valor = ""
        Numfic = FreeFile()

        FileOpen(Numfic, txtCAPRADataFile.Text, OpenMode.Input, OpenAccess.Read)

        While Not EOF(Numfic)
            Input(Numfic, Name)
            Input(Numfic, Valor)
            If CC.ContainsKey(Name) Then
                If TypeOf (CC.Item(Name)) Is TextBox Then
                    txt = CType(CC.Item(Name), TextBox)
                    txt.Text = CStr(Valor)
                End If
                If TypeOf (CC.Item(Name)) Is RadioButton Then
                    value = CType(CC.Item(Name), RadioButton)
                    value.Checked = CBool(Valor)
                End If
                If TypeOf (CC.Item(Name)) Is CheckBox Then
                    cB = CType(CC.Item(Name), CheckBox)
                    cB.Checked = CBool(Valor)
                End If

            End If

        End While

        FileClose(Numfic)
    End Sub

    ''' <summary>
    ''' Loads the chosen logic-tree file one line per list entry, replacing the previous list;
    ''' CalcularAMELogicTree later parses each line as a data file name with an optional weight.
    ''' </summary>
    Private Sub txtLogicTree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLogicTree.DoubleClick

        Dim ffile As DialogResult
        Dim NumFichero As Integer
        Dim InStrin As String


        dial1.CheckFileExists = True
        dial1.FileName = "*.*"


        ffile = dial1.ShowDialog
        If ffile <> DialogResult.OK And ffile <> DialogResult.Yes Then Exit Sub
        txtLogicTree.Text = dial1.FileName
        listDataFiles.Items.Clear()

        NumFichero = FreeFile()
        FileOpen(NumFichero, dial1.FileName, OpenMode.Input)
        While Not EOF(NumFichero)
            InStrin = LineInput(NumFichero)
            listDataFiles.Items.Add(InStrin)
        End While
        FileClose(NumFichero)

    End Sub

End Class
