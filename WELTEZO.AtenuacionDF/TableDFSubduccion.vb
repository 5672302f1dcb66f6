Imports System.Math
Imports System.Drawing
Imports Crisis2008.NewAttenuation
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.NewAttenuation.DimensionClasses
Imports Crisis.Geometry
Imports Crisis2008.Parametros
Imports Crisis2008.Seismicity
Imports WELTEZO.MiniGraph
Imports Crisis2008.NewAttenuation.AttenuationClasses
Imports WELTEZO.RandomFunctions
Imports Crisis2008.Text

''' <summary>
''' Atenuación calculada a partir de una tabla para Deformación cortical (DF)
'''     Análogo a TableDFCortical pero para DF-Subducción
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class TableDFSubduccion

    Inherits BaseAttenuation
    Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel

#Region "Constructor"

    Public Sub New()
        mvarUserName = ""

        Dim pf As New Parameters.ParFile _
                ("Attenuation Table", _
                 "Empty", _
                 "Attenuation Table", _
                 New ArrayList From {"*.atn", "*.asc"}, _
                 False)
        mvarParameters.Add(pf.Name, pf)
        ' The sigma truncation entry is removed from this model's parameter set.
        mvarParameters.Remove(SigmaTruncationName)
    End Sub
    ''' <summary>
    ''' Validation reads the table file again, reloading all model data, and appends each read
    ''' message after the base messages.
    ''' </summary>
    Public Overrides Function Validate() As System.Collections.ArrayList
        Dim msg As ArrayList = MyBase.Validate
        'Ahora leo la tabla
        'obtengo la tabla
        Dim tabla As ArrayList = LeeTablaAtenuacion()

        For i = 0 To tabla.Count - 1
            msg.Add(tabla(i).ToString())
        Next
        Return msg
    End Function

#End Region

#Region "Variables privadas"

    Private mvarTipoDis As TipoDistancia = TipoDistancia.Focal
    Private mvarMagMin, mvarDMag As Double ' Magnitud minima y delta de magnitud
    Private mvarNMag As Integer ' Numero de valores de magnitud
    Private mvarRMin, mvarDr As Double  ' Distancia minima y delta de la distancia
    Private mvarNr As Integer ' Numero de distancias
    Private mvarAcel() As Tabla2d 'Datos para aceleración y desviación estándar
    Private mvarSla() As Tabla2d 'Datos para desviación estándar en función de M
    Private mvarCoefH() As Double 'Coeficiente de dependencia lineal con h(Profundidad)
    Private mvarWAmax() As Double 'Limite maximo para las aceleraciones
    Private mvarResDis As TipoDistribucion = TipoDistribucion.LogNormal ' Tipo de distribución del término residual
    Private mvardescription As String = "Not available"
    Private mvarunits As String = "Not available"
    Private mvardimension As Dimensione = New Acceleration

    'Modificacion para el periodo predominante de la estructura
    Shared mvarSiteEffects As Curva

#End Region

#Region "Inicializador"
    ''' <summary>
    ''' This is the site amplification curve versus period (s) for the station named in
    ''' BriefDescription. Because it is Shared, every instance and every table file gets the
    ''' same factors, for example 3.40 at 1.0 s.
    ''' </summary>
    Shared Sub New()
        Dim y As Double()
        ' Index 0 is never assigned and stays 0. The twelve points sit at indices 1 to 12, in
        ' increasing period.
        Dim x As Double() = New Double(12) {}
        y = New Double(12) {}
        x(1) = 0.005 : y(1) = 0.6
        x(2) = 0.1 : y(2) = 0.7
        x(3) = 0.2 : y(3) = 0.915416666666667
        x(4) = 0.3 : y(4) = 1.18666666666667
        x(5) = 0.5 : y(5) = 1.45833333333333
        x(6) = 1.0 : y(6) = 3.40291666666667
        x(7) = 1.5 : y(7) = 4.79291666666667
        x(8) = 2.0 : y(8) = 6.05208333333333
        x(9) = 3.0 : y(9) = 6.0
        x(10) = 4.0 : y(10) = 2.8
        x(11) = 5.0 : y(11) = 2.0
        x(12) = 6.0 : y(12) = 1.3
        mvarSiteEffects = New Curva(1, Color.Azure)
        mvarSiteEffects.SetValues(x, y, 0)

    End Sub
#End Region

#Region "Métodos"
    ''' <summary>
    ''' The steps run in a fixed order: interpolate between the bracketing table periods,
    ''' multiply the median by the site curve at the requested period, divide by the units
    ''' coefficient, then cap. Only Central changes after interpolation, and the cap applies to
    ''' the amplified, converted value.
    ''' </summary>
    Public Overrides Function getAcceleration(ByVal Period As Double, ByVal Site As Crisis.Geometry.PointType, ByVal SiteInDegrees As Crisis.Geometry.PointType, ByVal hypocenter As Crisis2008.Seismicity.Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria
        Dim Ilow, Ihi As Integer
        Dim Amedia As New VariableAleatoria(TipoDistribucion.LogNormal)
        Dim Acmedia, Aclow As New VariableAleatoria(TipoDistribucion.LogNormal)
        Dim wlow, whi As Double
        'Obtengo los periodos de interpolacion
        SacaPeriodosInterpolacion(Period, wlow, whi, Ilow, Ihi)
        'calcula la aceleración media para el primero
        Amedia = Me.getAccelerationIndexedPeriod(Ilow, Site, hypocenter)

        If Ilow = Ihi Then
            Acmedia = Amedia
        Else
            'calcula la aceleración media para el segundo
            Aclow = Me.getAccelerationIndexedPeriod(Ihi, Site, hypocenter)
            Acmedia = Me.InterExtraPolate(Period, Amedia, wlow, Aclow, whi)
        End If
        'Returns the value of the mini-graph for the applied period.

        Acmedia.Central *= mvarSiteEffects.GetY(Period)


        'Convierto pues se no han pasado bien las unidades para las normalizadas
        Acmedia.Central /= CType(Me.Parameter("Units coefficient").Value, Double)

        'Obtiene el limite de aceleraciones
        Dim wAmax As Double
        ' Equal bracketing periods take the lower limit directly, which also avoids dividing
        ' by zero below. Otherwise the limit is linear in period: limits of 100 and 200 at 0.5
        ' s and 1.0 s give 150 at 0.75 s.
        If wlow = whi Then
            wAmax = mvarWAmax(Ilow)
        Else
            wAmax = mvarWAmax(Ilow) + (Period - wlow) * (mvarWAmax(Ihi) - mvarWAmax(Ilow)) / (whi - wlow)
        End If

        'Trunco en función del límite de aceleraciones
        Return Trunca(Acmedia, wAmax)

    End Function
    ''' <summary>
    ''' The layout read here is: optional "#:KEYWORD:value" header lines, with blank lines
    ''' skipped; a magnitude line (min, max, count); a distance line (min, max, count, optional
    ''' type); then one block per period. Errors inside the Try come back as messages.
    ''' </summary>
    Public Function LeeTablaAtenuacion() As System.Collections.ArrayList

        Dim msg As New ArrayList
        Dim fileattenuation As String = CType(Me.Parameter("Attenuation Table").Value, String)
        Dim fnum As Integer = FreeFile()
        'Leo la tabla de atenuacion llena
        Try
            Dim nval(100) As String, sline, scadena As String
            Dim xmin, xmax As Double
            Dim Ndatos, IndI, DatCol, i, j As Integer
            Dim Xcat2 As Double
            Dim valores() As String, KeyWord As String

            'Si no se ha definido nombre del fichero no lo leo
            If fileattenuation = "" Then
                msg.Add("Blank file for attenuation model")
                FileClose(fnum)
                Return msg
            End If

            'Si el fichero no existe no lo leo
            If Not My.Computer.FileSystem.FileExists(fileattenuation) Then
                msg.Add("File " + fileattenuation + " does not exist")
                FileClose(fnum)
                Return msg
            End If

            'Me situo al principio del fichero
            FileOpen(fnum, fileattenuation, OpenMode.Input)
            'Ahora leo partes 
            Do
                scadena = LineInput(fnum)

                If scadena.Trim <> "" Then
                    ' Check for a KeyWord line
                    valores = scadena.Split(CType(":", Char))

                    If valores(0).Trim() = "#" Then
                        KeyWord = UCase(valores(1).Trim)

                        If KeyWord = "DESCRIPTION" Then
                            Me.mvardescription = valores(2).Trim
                        ElseIf KeyWord = "UNITS" Then
                            Me.mvarunits = valores(2).Trim
                        ElseIf KeyWord = "DISTRIBUTION" Then
                            ' The distribution is given as an integer code and cast to the
                            ' enum.
                            Me.mvarResDis = CInt(valores(2).Trim)
                        ElseIf KeyWord = "DIMENSION" Then
                            Dim d As Dimensione
                            d = DimensionClassFactory.getDimension(valores(2).Trim)

                            If d Is Nothing Then
                                msg.Add(valores(2).Trim + " is not a valid dimension for the intensities of GM models")
                            Else
                                ' VB names are case-insensitive, so this is the same field as
                                ' mvardimension.
                                Me.mvarDimension = d
                            End If
                        End If
                    Else
                        ' The first line whose first ':' field is not "#" ends the header and
                        ' is left in scadena as the magnitude line.
                        Exit Do
                    End If
                End If
            Loop

            'La primera línea de datos
            'Magnitud
            'Xmin,Xmax,Nint
            DatCol = Descifra(scadena, nval)

            mvarMagMin = CType(Val(nval(1)), Double)
            xmax = CType(Val(nval(2)), Double)
            mvarNMag = CInt(nval(3))
            ' Example: magnitudes from 5.0 to 8.0 with 7 values give a step of 0.5.
            mvarDMag = (xmax - mvarMagMin) / (mvarNMag - 1)
            If mvarNMag < 2 Then
                msg.Add("Wrong number of magnitudes in attenuation model " + fileattenuation + ". Number of magnitudes must be equal or greater than 2")
            End If
            'La segunda línea de datos
            'Distancia
            'Xmin,Xmax,Nint, tipo de distancia
            scadena = LineInput(fnum)
            DatCol = Descifra(scadena, nval)

            mvarRMin = CType(Val(nval(1)), Double)
            Xcat2 = CType(Val(nval(2)), Double) : mvarNr = CInt(nval(3))

            ' The optional fourth value selects the distance type: 0, 1, 3 or 4 gives Focal and 2
            ' JyB. Any other code leaves the current type
            ' unchanged.
            If DatCol = 4 Then
                'El parametro opcional
                Select Case CInt(nval(4))
                    Case 0, 1
                        mvarTipoDis = TipoDistancia.Focal
                    Case 2
                        mvarTipoDis = TipoDistancia.JyB
                    Case 3
                        mvarTipoDis = TipoDistancia.Focal
                    Case 4
                        mvarTipoDis = TipoDistancia.Focal
                End Select
            Else
                'Si no está definido el tipo supongo que es la distancia a la fuente
                mvarTipoDis = TipoDistancia.Focal
            End If

            'Las distancias las uso en logaritmico
            mvarRMin = Log(mvarRMin) : Xcat2 = Log(Xcat2)
            ' The min and max are stored as natural logs, so the step is in log distance.
            ' Example: 10 to 1000 with 21 values gives (ln 1000 - ln 10)/20 ≈ 0.230.
            mvarDr = (Xcat2 - mvarRMin) / (mvarNr - 1)
            If mvarNr < 2 Then
                msg.Add("Wrong number of distances in attenuation model " + fileattenuation + ". Number of distances must be greater or equal than 2")
            End If

            'Ahora leo los datos
            ReDim mvarAcel(0)
            IndI = 0
            i = 0
            'Mientras el fichero tenga datos leo
            Do
                'leo periodo, sigma y wAmax
                Dim regresult As Integer

                ' Blank lines before a period line are skipped, and only blank text left at the
                ' end of the file ends the read.
                scadena = LineInput(fnum)
                Do While scadena.Trim = "" AndAlso Not EOF(fnum)
                    scadena = LineInput(fnum)
                Loop
                If scadena.Trim = "" Then Exit Do

                ' Period indices start at 1, and slot 0 of every per-period array is unused.
                ' Each block grows the arrays by one.
                i = i + 1
                ReDim Preserve mvarAcel(i)
                ' Acceleration rows 1..NMag and columns 1..Nr hold the data, while row and
                ' column 0 stay unused. In the sigma table, (0,0) holds the period's sigma and
                ' rows 1..NMag hold the per-magnitude values.
                ReDim mvarAcel(i).Value(mvarNMag, mvarNr)
                ReDim Preserve mvarSla(i)
                ReDim mvarSla(i).Value(mvarNMag, 0)
                ReDim Preserve mvarPeriodo(i)
                ReDim Preserve mvarCoefH(i)
                ReDim Preserve mvarWAmax(i)

                ' Blocks repeat until end of file, so any non-blank text after the last block is
                ' read as another period line.
                ' The period line holds the period, the sigma, an optional acceleration limit
                ' and an optional depth coefficient. Missing optional values become 0.
                regresult = Descifra(scadena, nval)

                mvarPeriodo(i) = CType(Val(nval(1)), Double)

                mvarSla(i).Value(0, 0) = CType(Val(nval(2)), Double)

                If regresult >= 3 Then
                    mvarWAmax(i) = CType(Val(nval(3)), Double)
                Else
                    mvarWAmax(i) = 0
                End If

                If regresult >= 4 Then
                    mvarCoefH(i) = CType(Val(nval(4)), Double)
                Else
                    mvarCoefH(i) = 0
                End If



                'Pero ahora leo la matriz de aceleraciones
                For IndI = 1 To mvarNMag
                    ' Input reads the next delimited value regardless of line breaks, so rows
                    ' may wrap freely. All distances for one magnitude must still come before
                    ' the next magnitude. xmax is reused here as scratch.
                    For J = 1 To mvarNr
                        'lee la intensidad
                        Input(fnum, xmax)
                        ' A zero or negative value is reported, and the logarithm of a tiny
                        ' placeholder is stored where its logarithm would go.
                        If xmax <= 0 Then
                            msg.Add("Null acceleration value found for element " + CStr(i) + "," + CStr(IndI) + "," + CStr(J) + "in file " + fileattenuation)
                            mvarAcel(i).Value(IndI, J) = Log(1.0E-20)
                        Else
                            mvarAcel(i).Value(IndI, J) = Log(xmax)
                        End If
                    Next J
                Next IndI

                'lee la sigma
                If mvarSla(i).Value(0, 0) <= 0 Then
                    'Leo la sigma de cada magnitud
                    For IndI = 1 To mvarNMag
                        ' Per-magnitude sigmas follow the matrix only when the period's sigma
                        ' is zero or negative. Values that are not positive are reported but
                        ' kept.
                        Input(fnum, mvarSla(i).Value(IndI, 0))
                        If mvarSla(i).Value(IndI, 0) <= 0 Then
                            msg.Add("Negative sigma value found in element " + CStr(i) + "," + CStr(IndI) + " of file " + fileattenuation)
                        End If
                    Next IndI
                End If

            Loop Until EOF(fnum)

            FileClose(fnum)
            ' mvarHasChanged is cleared only after a full read. A failure leaves it unchanged
            ' and keeps whatever arrays were already filled.
            mvarHasChanged = False
            Return msg
        Catch ex As Exception
            ' The exception message and the file name are returned together as a single entry.
            msg.Add(ex.Message + "  " + fileattenuation)
            FileClose(fnum) 'cierro el fichero si existe
            Return msg
        End Try
    End Function

#End Region

#Region "Interface INtensidades"


    Public ReadOnly Property TectonicRegion() As Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.TectonicRegion
        Get
            Return Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime.Subduction
        End Get
    End Property

    Public ReadOnly Property ShortName() As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.ShortName
        Get
            Return "Table DF Subduction"
        End Get
    End Property

    Public ReadOnly Property DistanceType() As Crisis2008.Enumeraciones.Enumeraciones.TipoDistancia Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.DistanceType
        Get
            Return Me.mvarTipoDis
        End Get
    End Property

    'Aceleración espectral calculada para un periodo dado (s) y un sitio dado.
    'En los casos en los que el modelo de reparto modal no admita ese periodo
    'se devuelve una aceleración espectral sólo si el periodo es menor que el 
    'mínimo de la región o mayor que el máximo, en cuyo caso se calcula el valor
    'de la aceleración espectral en el periodo del modelo de reparto modal más 
    'próximo. Si el periodo está dentro del rango, se interpola.

    Public ReadOnly Property MinimumValidDistance() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidDistance
        Get
            ' Distances are stored as logs, so Exp returns the bound in the file's own units.
            Return Exp(Me.mvarRMin)
        End Get
    End Property

    Public ReadOnly Property MaximumValidDistance() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidDistance
        Get
            ' With the example above, ln 10 + 20 × 0.230 gives back 1000.
            Return Exp(Me.mvarRMin + (Me.mvarNr - 1) * Me.mvarDr)
        End Get
    End Property
    Public ReadOnly Property MaximumValidMagnitude() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MaximumValidMagnitude
        Get
            ' With the example above, 5.0 + 6 × 0.5 gives 8.0.
            Return mvarMagMin + (mvarNMag - 1) * mvarDMag
        End Get
    End Property
    Public ReadOnly Property MinimumValidMagnitude() As Double Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.MinimumValidMagnitude
        Get
            Return Me.mvarMagMin
        End Get
    End Property

    Public ReadOnly Property OriginalUnits() As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.OriginalUnits
        Get
            Return mvarunits
        End Get
    End Property
    Public ReadOnly Property BriefDescription() As String Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.BriefDescription
        Get
            Return Me.mvarDescription + ". Includes site effects for station CU, Mexico City, obtained for subduction events"

        End Get
    End Property

    Public ReadOnly Property ResidualDistribution() As WELTEZO.RandomFunctions.TipoDistribucion Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.ResidualDistribution
        Get
            Return Me.mvarResDis
        End Get
    End Property

    Public ReadOnly Property PhysicalDimension() As Crisis2008.NewAttenuation.DimensionClasses.Dimensione Implements Crisis2008.NewAttenuation.AttenuationInterfaces.IAttenuationModel.PhysicalDimension
        Get
            Return mvarDimension
        End Get
    End Property

    ''' <summary>
    ''' Devuelve la aceleración (media y sigma) para un periodo del modelo; calcula la aceleración espectral
    ''' para un evento, un sitio y un periodo dados. Se utiliza en el ALEA
    ''' </summary>
    ''' <param name="It">Indice para el periodo</param>
    ''' <param name="Sitio">Sitio de interes</param>
    ''' <param name="foco">Evento a considerar</param>
    ''' <value></value>
    ''' <returns>Una variable aleatoria con la aceleración espectral</returns>
    ''' <remarks></remarks>
    ''' 
    Public Overrides Function getAccelerationIndexedPeriod(ByVal It As Integer, ByVal Sitio As Crisis.Geometry.PointType, ByVal foco As Crisis2008.Seismicity.Hypocenter) As WELTEZO.RandomFunctions.VariableAleatoria
        Dim Amedia As Double, disti, Proft, MagVal, valmagL, valdisL As Double 'disti = distancia del foco al sitio, Proft para guardar la profundidad, Magval para guardar la magnitud del evento, ValmagL valor inferior de la magnitud a interpolar, ValdisL valor inferior de la distancia a interpolar 
        Dim IntMag, Intdis As Integer 'indice 
        Dim xalfa, xdelta, VariosAlfa, VariosDelta As Double ' xalfa variable auxiliar para los valores de la distancia, VariosAlfa-variable auxiliar para los valores de la magnitud, VariosDelta- variable auxiliar para los valores de la distancia
        Dim Wam As VariableAleatoria = New VariableAleatoria(TipoDistribucion.LogNormal)


        disti = foco.GetDistance(Sitio, mvarTipoDis) 'guardo en disti la distancia al foco o a la ruptura
        Proft = foco.GetProf(Sitio) 'calculo la profundidad del foco
        MagVal = foco.Magnitud 'obtengo el valor de la magnitud de calculo
        ' Distances below the table minimum are raised to it, so the table is never
        ' extrapolated toward shorter distances.
        If disti < Exp(mvarRMin) Then   'Aqui estudio si la distancia es menor a la minima aceptable
            VariosDelta = Exp(mvarRMin)
            'si la distancia esta fuera de rango, considero el valor minimo
        Else
            VariosDelta = disti
            'si la distancia esta en el rango, considero el valor obtenido
        End If

        ' The magnitude cell index is 1-based and clamped to 1..NMag-1 so that IntMag+1 stays
        ' inside the table. The magnitude itself is not clamped, so values outside the grid
        ' are extrapolated from the edge cell. Example: MagMin 5.0, DMag 0.5 and M 6.2 give
        ' Int(2.4)+1 = 3, a lower node of 6.0 and a fraction of 0.4.
        IntMag = CInt(Int((MagVal - mvarMagMin) / mvarDMag) + 1)
        IntMag = Math.Max(IntMag, 1) ' Evita un INDEX OUT OF RANGE
        'Averigua en que posicion de la tabla se ubica la magnitud
        IntMag = Min(IntMag, mvarNMag - 1)
        xalfa = Log(VariosDelta)
        ' The same scheme is applied to the natural-log distance. Distances past the last node
        ' are extrapolated from the last cell.
        Intdis = CInt(Int((xalfa - mvarRMin) / mvarDr) + 1)
        'Averigua en que posicion de la tabla se ubica la distancia
        Intdis = Max(Intdis, 1)
        Intdis = Min(Intdis, (mvarNr - 1))
        valmagL = mvarMagMin + (IntMag - 1) * mvarDMag
        valdisL = mvarRMin + (Intdis - 1) * mvarDr

        'Estudio para valores fuera de los anclados
        VariosAlfa = (MagVal - valmagL) / mvarDMag
        ' VariosDelta is reused here. It no longer holds the distance but the fractional
        ' position inside the distance cell, which can exceed 1 past the last node.
        VariosDelta = (xalfa - valdisL) / mvarDr

        ' This is bilinear interpolation of ln(acceleration) over magnitude and ln(distance),
        ' using the four corners IntMag..IntMag+1 by Intdis..Intdis+1.
        Amedia = (1 - VariosAlfa) * (1 - VariosDelta) * mvarAcel(It).Value(IntMag, Intdis) _
                        + VariosAlfa * (1 - VariosDelta) * mvarAcel(It).Value(IntMag + 1, Intdis) _
                        + VariosAlfa * VariosDelta * mvarAcel(It).Value(IntMag + 1, Intdis + 1) _
                      + (1 - VariosAlfa) * VariosDelta * mvarAcel(It).Value(IntMag, Intdis + 1)

        ' The depth term is added in log space, so it multiplies the median by
        ' Exp(CoefH*|depth|). With CoefH 0, which is the value when the column is missing from
        ' the file, depth has no effect.
        Amedia = Amedia + mvarCoefH(It) * Math.Abs(Proft)

        Wam.Central = Math.Exp(Amedia)

        'Miro si hay dispersion para el modelo
        If mvarSla(It).Value(0, 0) > 0 Then
            Wam.Dispersion = mvarSla(It).Value(0, 0)
        Else
            Wam.Dispersion = (1 - VariosAlfa) * mvarSla(It).Value(IntMag, 0) _
            + VariosAlfa * mvarSla(It).Value(IntMag + 1, 0)
        End If
        Return Wam
    End Function

#End Region

    '------------------------------------------------------------
    ' Estructuras para la matriz variable
    '------------------------------------------------------------
    <Serializable()> _
    Private Structure Tabla2d
        ''' <summary>
        ''' This wraps a 2D array so each period owns a separate matrix, resized with ReDim
        ''' through its array element.
        ''' </summary>
        Dim Value(,) As Double
    End Structure
End Class
