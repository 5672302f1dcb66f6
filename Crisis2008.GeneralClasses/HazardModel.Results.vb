' Holds the hazard model's map-extent computation together with the containers used for
' calculation output. GetRegionsLimits collects the bounds of the chosen regions, and optionally
' their attenuation polygons, then projects them onto the drawing plane. ResResults gathers text
' lines for the results listing. HazardResults holds non-exceedance probabilities and
' per-time-frame maxima for one site, and writes them to binary files and to a fixed-width SMX
' text file. The two delegates carry progress reports, and the per-site one also lets the handler
' pass back a stop request through killProcess.
#Region "Imports"

Imports WELTEZO.SiteEffects
Imports System.Xml.Serialization
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Text
Imports Crisis2008.Seismicity
Imports Crisis2008.NewSourceGeometry
Imports Crisis2008.NewAttenuation
Imports crisis2008.Enumeraciones
Imports Crisis2008.DivisionRecursiva
Imports Crisis.Geometry
#End Region
Partial Public Class HazardModel

#Region "MACROS"

 

#End Region

    ''' <summary>
    ''' killProcess is ByRef, so a handler can set it and the raising code can read it after the
    ''' call.
    ''' </summary>
    Public Delegate Sub SiteIsFinishedEventHandler(ByVal percentageCompleted As Double, ByVal timeElapsedInMinutes As Double, ByVal timeRemainingInMinutes As Double, ByRef killProcess As Boolean)
    Public Delegate Sub DisRegionIsFinishedEventHandler(percentageCompleted As Double)


#Region "FC"


    ''' <summary>
    ''' Returns the 2-D box to draw. It starts from BoundingBox3D.Null's extremes and lets each
    ''' included region and polygon update Pmax and Pmin through GetBounds.
    ''' </summary>
    Public Function GetRegionsLimits(options As MapDrawingSettings) As BoundingBox


        Dim Pmin As PointType
        Dim LimitesRegiones As BoundingBox3D = BoundingBox3D.Null
        Dim Pmax As PointType


        Pmin = New PointType(LimitesRegiones.Xmin, LimitesRegiones.Ymin, LimitesRegiones.Zmin)

        Pmax = New PointType(LimitesRegiones.Xmax, LimitesRegiones.Ymax, LimitesRegiones.Zmax)

        ' Region indices are 1-based. None leaves both at 0, which skips the region loop through
        ' the guard below. Selection scans every region but keeps only the selected ones.
        Dim ideb, ifin As Short
        Dim Selected As Boolean = False
        Select Case options.drawSources
            Case Is = SourcesToDraw.none
                ideb = 0
                ifin = 0
            Case Is = SourcesToDraw.Active
                ideb = options.activeRegion
                ifin = options.activeRegion
            Case Is = SourcesToDraw.all
                ideb = 1
                ifin = NumRegions("", False)
            Case Is = SourcesToDraw.Range
                ideb = options.initialRegion
                ifin = options.finalRegion
            Case Is = SourcesToDraw.Selection
                ideb = 1
                ifin = NumRegions("", False)
                Selected = True
        End Select

        If ideb > 0 And ifin > 0 Then
            For iR As Short = ideb To ifin
                If Selected Then
                    If Reg(iR).IsSelected Then

                        Reg(iR).GetBounds(Pmax, Pmin)
                    End If
                Else
                    Reg(iR).GetBounds(Pmax, Pmin)
                End If
            Next
        End If

        'para los poligonos de atenuacion
        If options.drawAttenuationPolYgons And options.plane = Crisis.Graph2.GraphicPlaneEnum.XY Then
            For iR As Int16 = ideb To ifin

                If Selected Then
                    If Reg(iR).IsSelected() Then
                        For j As Int16 = 1 To Reg(iR).Npolate
                            Reg(iR).AttenuationPolygon(j).GetBounds(Pmax, Pmin, False)


                        Next
                    End If
                Else

                    For j As Int16 = 1 To Reg(iR).Npolate
                        Reg(iR).AttenuationPolygon(j).GetBounds(Pmax, Pmin, False)

                    Next
                End If
            Next

        End If

        ' In vertical sections the screen's upward axis is -Z, so minimum and maximum swap. For
        ' depths 5 to 40, XZ gives Ymin = -40 and Ymax = -5.
        Dim limitesPlano As BoundingBox = BoundingBox.Null
        With limitesPlano
            Select Case options.plane
                Case Is = Crisis.Graph2.GraphicPlaneEnum.XY
                    .Xmax = Pmax.x
                    .Xmin = Pmin.x
                    .Ymax = Pmax.y
                    .Ymin = Pmin.y
                Case Is = Crisis.Graph2.GraphicPlaneEnum.XZ
                    .Xmax = Pmax.x
                    .Xmin = Pmin.x
                    'El eje vertical para una vista es -Z
                    .Ymin = -Pmax.z
                    .Ymax = -Pmin.z
                Case Is = Crisis.Graph2.GraphicPlaneEnum.YZ

                    .Xmin = Pmin.y
                    .Xmax = Pmax.y
                    'El eje vertical para una vista es -Z
                    .Ymin = -Pmax.z
                    .Ymax = -Pmin.z

            End Select
        End With
        Return limitesPlano
    End Function

#End Region

End Class 'Hazard Model

#Region "calculation results"

#Region "ResResults"


''' <summary>
''' Results listing kept as one text entry per line.
''' </summary>
<Serializable()> _
Public Class ResResults
    Inherits ArrayList

    ''' <summary>
    ''' Appends N lines of three spaces; if N is 0 or less, nothing is added.
    ''' </summary>
    Public Sub Brinca(ByVal N As Integer)
        For i As Integer = 1 To N
            Me.Add("   ")
        Next i
    End Sub

    Public Function Line(ByVal index As Integer) As String
        Return Me(index).ToString
    End Function

End Class

#End Region

#Region "HazardResults"
''' <summary>
''' Results for one site: probabilities indexed as (region, intensity, period, exposure time) and
''' maxima indexed as (time frame, epsilon), with indices starting at 1 except the reserved region
''' slot 0.
''' </summary>
Public Structure HazardResults

    Public NONExceedanceProb(,,,) As Double

    Public SisMaxAce(,) As Double     ' (Ntiempos,nepsilon) valor  maximo 
    Public SisMaxSrc(,) As Integer    ' (Ntiempos,nepsilon) fuente que gener el maximo
    Public SisMaxMag(,) As Double     ' (Ntiempos,nepsilon) magnitud  de la fuente que gener el maximo
    Public SisMaxDis(,) As Double     ' (Ntiempos,nepsilon) distancia  de la fuente que gener el maximo


    'Funtion to create arrays 
    Public Sub New(ByVal Nreg As Integer, ByVal Na As Integer, ByVal Nt As Integer, ByVal NumTExpo As Integer, ByVal NEps As Integer, Optional ByVal initializeToCero As Boolean = False)
        'the lowest value of the first index is '0' for compatibily with matlab results
        'Dim Na As Integer = Cantidad de aceleraciones a calcular
        'Dim Nt As Integer = Cantidad de Periodos de retorno

        ReDim NONExceedanceProb(Nreg, Na, Nt, NumTExpo)

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer

        Dim x As Double
        If initializeToCero Then
            x = 0
        Else
            x = 1

        End If

        For i = 0 To Nreg
            For j = 0 To Na
                For k = 0 To Nt
                    For m = 0 To NumTExpo
                        NONExceedanceProb(i, j, k, m) = x
                    Next m
                Next k
            Next j
        Next i

        ReDim SisMaxAce(Nt, NEps)
        ReDim SisMaxSrc(Nt, NEps)
        ReDim SisMaxMag(Nt, NEps)
        ReDim SisMaxDis(Nt, NEps)

    End Sub

    'Funtion to write results into binary files *.bb,#.R  *.s#,*.R  for each IM 
    Public Sub WriteToBinaryFiles(ByVal BFiles() As Integer)

        ' The locals take the upper bounds of dimensions 2, 3 and 4 in turn, and the loops below
        ' use them for those same dimensions.
        Dim Nreg As Integer = UBound(NONExceedanceProb, 2)
        Dim Nt As Integer = UBound(NONExceedanceProb, 3)
        Dim Na As Integer = UBound(NONExceedanceProb, 4)

        Dim Tx As Integer
        Dim Ax As Integer
        Dim Rx As Integer

        ' For each third-dimension index Tx, writes 1 minus the region-0 probability as a 4-byte
        ' Single to file number BFiles(Tx). Within each file the fourth index runs outer and the
        ' second index inner, and index 0 of each is skipped.
        For Tx = 1 To Nt
            For Ax = 1 To Na
                For Rx = 1 To Nreg
                    FilePut(BFiles(Tx), CSng(1 - NONExceedanceProb(0, Rx, Tx, Ax)))
                Next Rx
            Next Ax
        Next Tx

    End Sub

    ' write results into a SMX file 
    Public Sub WriteSMXFIle(ByVal ifile As Integer, ByVal LetreroCiudad As String)
        Dim Nt As Integer = UBound(SisMaxAce, 1)
        Dim NEp As Integer = UBound(SisMaxAce, 2)

        Dim Itiempo As Integer
        Dim Iepsilon As Integer
        Dim Line As String

        PrintLine(ifile, "Site:   " & LetreroCiudad)
        ' The header repeats the four column titles once per epsilon, to match the row layout
        ' below.
        Line = "  IT"
        For Iepsilon = 1 To NEp
            Line += "      Sa      Mag     R    Src"
        Next

        PrintLine(ifile, Line)

        For Itiempo = 1 To Nt

            ' Each row is the time-frame number (width 4), then, for each epsilon, Sa (11),
            ' magnitude (7), distance (7) and source (5). These widths must stay in step with the
            ' header text.
            Print(ifile, NumberRightJustified(Itiempo, "#0", 4))
            For Iepsilon = 1 To NEp
                Print(ifile, NumberRightJustified(SisMaxAce(Itiempo, Iepsilon), "0.000E+00", 11))
                Print(ifile, NumberRightJustified(SisMaxMag(Itiempo, Iepsilon), "0.000", 7))
                Print(ifile, NumberRightJustified(SisMaxDis(Itiempo, Iepsilon), "0.00", 7))
                Print(ifile, NumberRightJustified(SisMaxSrc(Itiempo, Iepsilon), "0", 5))
            Next

            PrintLine(ifile, " ")
        Next

        PrintLine(ifile, " ")
    End Sub




End Structure
#End Region

#End Region
