Imports System.IO
Imports Crisis.Geometry
Imports WELTEZO.FileTypes

''' <summary>
''' Site-effect grids of an area, read in full from the binary file ArchivoBase &amp; ".ft": the
''' number of structural periods and of reference levels (Int32 each), the periods and the levels
''' (Double each, ascending), then grids as ModGRN.WriteNextGRN writes them one after another: the
''' fundamental period of the soil, and for each period and within it for each level, the
''' amplification followed by its sigma. All grids cover the area of the fundamental-period grid.
''' The reference level is the intensity on rock at which the amplification applies.
''' </summary>
Public Class MallaEfectosSitioSismo
    Private mvarArchivoBase As String = ""
    Private mvarPeriodos() As Double
    Private mvarNiveles() As Double
    Private mvarFundamental As ModGRN
    ' (period, level, 1 = amplification / 2 = sigma)
    Private mvarMallas(,,) As ModGRN

    ''' <summary>Reads the grids of file nombre &amp; ".ft" (or ".FT"); returns the errors found, none if it was read.</summary>
    Public Function OpenRead(ByVal nombre As String) As ArrayList
        Dim errores As New ArrayList
        mvarArchivoBase = nombre
        Dim archivo As String = nombre & ".ft"
        If Not File.Exists(archivo) AndAlso File.Exists(nombre & ".FT") Then archivo = nombre & ".FT"
        Try
            Using fs As New FileStream(archivo, FileMode.Open, FileAccess.Read)
                Dim br As New BinaryReader(fs)
                Dim np As Integer = br.ReadInt32, nn As Integer = br.ReadInt32
                If np < 1 Or nn < 1 Then
                    errores.Add("Invalid number of periods (" & np & ") or levels (" & nn & ") in site-effects file " & archivo)
                    Return errores
                End If
                ReDim mvarPeriodos(np), mvarNiveles(nn), mvarMallas(np, nn, 2)
                For p As Integer = 1 To np
                    mvarPeriodos(p) = br.ReadDouble
                    If p > 1 AndAlso mvarPeriodos(p) <= mvarPeriodos(p - 1) Then errores.Add("Periods are not ascending in site-effects file " & archivo)
                Next
                For n As Integer = 1 To nn
                    mvarNiveles(n) = br.ReadDouble
                    If n > 1 AndAlso mvarNiveles(n) <= mvarNiveles(n - 1) Then errores.Add("Levels are not ascending in site-effects file " & archivo)
                Next
                mvarFundamental = New ModGRN
                mvarFundamental.ReadNextBinaryGRN(fs)
                For p As Integer = 1 To np
                    For n As Integer = 1 To nn
                        For m As Integer = 1 To 2
                            mvarMallas(p, n, m) = New ModGRN
                            mvarMallas(p, n, m).ReadNextBinaryGRN(fs)
                        Next
                    Next
                Next
            End Using
        Catch ex As Exception
            errores.Add("Error reading site-effects file " & archivo & ": " & ex.Message)
        End Try
        Return errores
    End Function

    Public Sub Close()
        mvarFundamental = Nothing
        mvarMallas = Nothing
    End Sub

    ''' <summary>Errors of the site-effects file nombre &amp; ".ft"; none if it can be used.</summary>
    Public Shared Function Validate(ByVal nombre As String) As ArrayList
        Dim m As New MallaEfectosSitioSismo
        Validate = m.OpenRead(nombre)
        m.Close()
    End Function

    Public ReadOnly Property ArchivoBase As String
        Get
            Return mvarArchivoBase
        End Get
    End Property

    Public ReadOnly Property NumPeriodos As Integer
        Get
            Return UBound(mvarPeriodos)
        End Get
    End Property

    Public ReadOnly Property Periodo(ByVal i As Integer) As Double
        Get
            Return mvarPeriodos(i)
        End Get
    End Property

    Public ReadOnly Property PeriodoFundamental As ModGRN
        Get
            Return mvarFundamental
        End Get
    End Property

    Public Function ContainsSite(ByVal sitio As PointType) As Boolean
        Return mvarFundamental.InsideGrid(sitio)
    End Function

    ''' <summary>
    ''' Amplifications at sitio for periodos (from 1), by level: linear in period between the grid
    ''' periods around each one; beyond the first or last grid period, that period's values.
    ''' </summary>
    Public Function GetSiteEffects(ByVal sitio As PointType, ByVal periodos() As Double) As FTSitioSismo
        Return GetFT(sitio, periodos, 1)
    End Function

    ''' <summary>Sigmas of the amplifications at sitio, as GetSiteEffects gives these.</summary>
    Public Function GetSigmas(ByVal sitio As PointType, ByVal periodos() As Double) As FTSitioSismo
        Return GetFT(sitio, periodos, 2)
    End Function

    ''' <summary>
    ''' Amplification at sitio for the grid period numPeriodo at the reference level nivel, linear
    ''' between the levels around it; tipo is the TipoInterpolacion used within the grids.
    ''' </summary>
    Public Function getFTInterLevel(ByVal sitio As PointType, ByVal tipo As Integer, ByVal nivel As Double, ByVal numPeriodo As Integer) As Double
        Dim v(UBound(mvarNiveles)) As Double
        For n As Integer = 1 To UBound(v)
            v(n) = mvarMallas(numPeriodo, n, 1).GetZValue(sitio, CType(tipo, TipoInterpolacion))
        Next
        Return FTSitioSismo.Interpola(mvarNiveles, v, nivel)
    End Function

    Private Function GetFT(ByVal sitio As PointType, ByVal periodos() As Double, ByVal momento As Integer) As FTSitioSismo
        Dim np As Integer = NumPeriodos, nn As Integer = UBound(mvarNiveles)
        Dim ft As New FTSitioSismo(mvarFundamental.GetZValue(sitio, TipoInterpolacion.Bilineal), UBound(periodos), nn)
        ft.mvarNiveles = CType(mvarNiveles.Clone, Double())
        For n As Integer = 1 To nn
            Dim v(np) As Double
            For p As Integer = 1 To np
                v(p) = mvarMallas(p, n, momento).GetZValue(sitio, TipoInterpolacion.Bilineal)
            Next
            For i As Integer = 1 To UBound(periodos)
                ft.mvarValores(i, n) = FTSitioSismo.Interpola(mvarPeriodos, v, periodos(i))
            Next
        Next
        Return ft
    End Function
End Class
