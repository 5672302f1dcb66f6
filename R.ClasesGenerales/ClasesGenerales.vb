'*****************************************************************************'
'*****************************************************************************'
'                                                                             '
'        Condiciones de seguro determina los limites de responsabilidad,      '
'        asi como las condiciones de la poliza                                '
'                                                                             '
'*****************************************************************************'
'*****************************************************************************'
<CLSCompliant(True)> Public Structure CondicionesDeSeguro
    ''' <summary>
    ''' This is a value type, so a SetX call on a copy, such as one returned by a function, changes
    ''' only that copy.
    ''' </summary>
    Friend mvarAsegurable, mvarLimite, mvarDeducible, mvarRetencion, mvarCoaseguro As Double

    Public ReadOnly Property Coaseguro() As Double
        Get
            Return mvarCoaseguro
        End Get
    End Property
    Public ReadOnly Property Retencion() As Double
        Get
            Return mvarRetencion
        End Get
    End Property
    Public ReadOnly Property Asegurable() As Double
        Get
            Return mvarAsegurable
        End Get
    End Property

    Public ReadOnly Property Limite() As Double
        Get
            Return mvarLimite
        End Get
    End Property
    Public ReadOnly Property Deducible() As Double
        Get
            Return mvarDeducible
        End Get
    End Property
    Public Shared Function Llena(ByVal A As Double, ByVal L As Double, ByVal D As Double, ByVal R As Double, ByVal C As Double) As CondicionesDeSeguro
        'Metodo limpio para asignar las condiciones de seguro
        Llena.mvarAsegurable = A
        Llena.mvarLimite = L
        Llena.mvarDeducible = D
        Llena.mvarRetencion = R
        Llena.mvarCoaseguro = C
    End Function

    'Estos SetX se utilizaran para asignar las
    'condiciones de seguro modificadas por un 
    'grupo de coberturas o de capas. Dichos valores
    'iniciales pueden o no, ser modificados de 
    'p.ejemplo limite, deducible, coaseguro, etc.
    'según sea el tipo de seguro.
    Public Sub SetDeducible(ByVal D As Double)
        mvarDeducible = D
    End Sub
    Public Sub SetAsegurable(ByVal A As Double)
        mvarAsegurable = A
    End Sub
    Public Sub SetLimite(ByVal L As Double)
        mvarLimite = L
    End Sub
    Public Sub SetRetencion(ByVal R As Double)
        mvarRetencion = R
    End Sub
    Public Sub SetCoaseguro(ByVal C As Double)
        mvarCoaseguro = C
    End Sub
End Structure


''' <summary>
''' Estructura con informacion que caracteriza
''' las propiedades de un edificio en particular. 
''' Únicamente se incluyen las variables de riesgo,
''' los valores estatales y municipales de fenomenos
''' meteorológicos se incluyen en una estructura
''' separada
''' </summary>
''' <remarks></remarks>
<CLSCompliant(True)> Public Structure DatosEdificio
    Dim NumPoliza As String                     'PRIMARY KEY EN BASE DE DATOS
    Dim NumRegistro As Integer                  ' Alternate Key in BD no aplica a modulo de riesgo
    Dim Tipo_Primer_Riesgo As Integer           'Se utiliza unicamente para el tipo de primer riesgo
    Dim PesoInm As Single           'Se utiliza para primer riesgo absoluto
    Dim PesoCont As Single          '           "
    Dim PesoConsec As Single        '           "
    Dim PesoConvenio As Single      '           "
    ''' <summary>
    ''' Equivalente is a field, so calling its setters here changes this building's value in place.
    ''' </summary>
    Dim Equivalente As CondicionesDeSeguro             'Condiciones específicas (No requiere)
    Dim LimiteConsec As Single      '           "
    Dim LimiteConvenio As Single    '           "
    Dim CoaseguroCont As Single     '          "
    Dim CoaseguroConsec As Single   '          "
    Dim CoaseguroConvenio As Single '          "
    Dim DeducibleCont As Single     '          "
    Dim DeducibleConsec As Single   '          "
    Dim DeducibleConvenio As Single '          "
    Dim FactorDevengado As Single              'FactorRefacc/decl si o refacc/decl no (No Requiere)
    Dim FactorNoDevengado As Single            'FactorRefacc/decl si o refacc/decl no (No Requiere)
    Dim Posicion As Punto                       'Localización del edificio (Requiere)
    Dim Piso As Byte                    'Piso donde se encuentra la propiedad
    Dim TipoCubierta As Byte            'Material de la cubierta
    Dim NoPisos As Byte                 'Numero de pisos del edificio (Requiere, default 1)
    Dim UsoInmueble As Byte             'Uso del inmueble
    Dim PorcCristalFachada As Byte      'porc.cristal en la fachada
    Dim PorcOtrosFachada As Byte        'porc. otros en la fachada
    Dim FormaCubierta As Byte           'Forma de la cubierta
    Dim IrrePlanta As Byte
    Dim ObjetosCerca As Byte
    Dim Azotea As Byte
    Dim TamañoCristal As Byte
    Dim TipoVentanas As Byte            'Tipo y proteccion de las ventanas
    Dim TipoDomos As Byte
    Dim PorcentajeDomos As Byte
    Dim SoporteVentana As Byte
    Dim MurosContencion As Byte
    Dim Municipio As Short      'Codigo del municipio donde se ubica el inmueble
    Dim Estado As Short         'Codigo del estado donde se ubica el inmueble


    Dim TIPO_ESTRUCTURAL As Byte
    'POSICION: 3
    'DESCRIPCION: Tipos de estructuras

    Dim EDI_SUELO As Byte
    ' POSICION : 24
    ' DESCRIPCION: Tipo Suelo

    Dim EDI_FECHA_CONSTRUCCION As Long
    ' POSICION: 25
    ' DESCRIPCION: Fecha Construccion


    ' POSICION:  48
    '> OTR_COLUMNAS_CORTAS(Columnas roto - Cortas)
    Dim OTR_COLUMNAS_CORTAS As Byte

    ' POSICION:  49
    '> OTR_SOBREPESO(Elementos en sobrepeso)
    Dim OTR_SOBREPESO As Byte

    ' POSICION:  50
    '> OTR_GOLPETEO(Golpeteo de edificaciones colindantes)
    Dim OTR_GOLPETEO As Byte

    '  POSICION:  51
    '> OTR_ESQUINA (Columnas localizadas en esquinas)
    Dim OTR_ESQUINA As Byte

    '  POSICION:  52
    '> OTR_IRRE_ELEVACION  (Irregularidades en elevación)
    Dim OTR_IRRE_ELEVACION As Byte

    '  POSICION:  53
    '> OTR_HUNDIMIENTOS (Hundimientos diferenciales)
    Dim OTR_HUNDIMIENTOS As Byte

    '  POSICION:  54
    '> OTR_ESQUINAOTR_DA_PREVIOS (Dano previo a sismo)
    Dim OTR_ESQUINAOTR_DA_PREVIOS As Byte

    '  POSICION:  55
    '> OTR_DA_REPARADO (Reparado/Retrofitting)
    Dim OTR_DA_REPARADO As Byte

    '  POSICION:  56
    '> OTR_REFORZADA (Reforzadas)
    Dim OTR_REFORZADA As Byte

    '  POSICION:  57
    '> OTR_Fecha (Fecha del dano o reparacion)
    Dim OTR_FECHA As Byte

    Dim VulnerabilidadSismo As ParamVulnerabilidad

    Function GetPesos() As Double()
        ' Five slots put the weights at 1 to 4. Element 0 stays 0.
        Dim res(4) As Double
        res(1) = PesoInm
        res(2) = PesoCont
        res(3) = PesoConsec
        res(4) = PesoConvenio
        Return res
    End Function

End Structure

<CLSCompliant(True)> _
Public Structure ParamVulnerabilidad
    Dim Gbar, eta As Single
    ''' <summary>
    ''' The three arrays keep the same length and are used from index 1. AddPeriod never writes
    ''' index 0, which stays zero.
    ''' </summary>
    Private mvarT() As Double, mvarW() As Single, mvarFi() As Single
    Dim h, D0, Vmax, B1B2, modificador, C As Single
    ''' <summary>
    ''' Throws if no period was added yet or if index is outside 0 to NumPeriodos.
    ''' </summary>
    Public ReadOnly Property T(index As Integer) As Double
        Get
            Return mvarT(index)
        End Get

    End Property

    Public ReadOnly Property W(index As Integer) As Single
        Get
            Return mvarW(index)
        End Get

    End Property
    Public ReadOnly Property Fi(index As Integer) As Single
        Get
            Return mvarFi(index)
        End Get

    End Property
    ''' <summary>
    ''' Returns the internal array itself, so writes through it change this structure's periods.
    ''' </summary>
    Public ReadOnly Property T() As Double()
        Get
            Return mvarT
        End Get

    End Property
    Public Sub AddPeriod(ByVal newT As Single, ByVal newWeight As Single, ByVal newFi As Single)
        ' On an empty structure NumPeriodos is 0, so the first period goes to index 1 and each
        ' call grows the arrays by one. After three calls UBound is 3 and NumPeriodos is 3.
        Dim LB As Integer = NumPeriodos
        ' ReDim Preserve allocates new arrays, so an earlier copy of this structure shares the old
        ' arrays only until one side adds a period.
        ReDim Preserve mvarT(LB + 1)
        ReDim Preserve mvarW(LB + 1)
        ReDim Preserve mvarFi(LB + 1)
        mvarT(LB + 1) = newT
        mvarW(LB + 1) = newWeight
        mvarFi(LB + 1) = newFi
    End Sub

    Public ReadOnly Property NumPeriodos As Integer
        Get
            If mvarT Is Nothing Then Return 0
            ' UBound gives the period count, not the element count, because index 0 is unused.
            Return UBound(mvarT)
        End Get
    End Property
End Structure

''' <summary>
''' Punto is a class, so copies of DatosEdificio share the same Posicion object, and a change
''' through one shows in the others.
''' </summary>
<CLSCompliant(True)> Public Class Punto
    Public Pais As Short
    Public Estado As Byte
    Public Municipio As Short
    Public Sobreelevacion As Single            'ALTURA SOBRE EL NIVEL DEL MAR
    Public PrimeraLineaMar As Byte
    Public PrimeraLineaLago As Byte
    Public Coordenadas As New Crisis.Geometry.PointType
    Public Shadows EfectosSitioHidro As New WELTEZO.SiteEffects.EfectosDeSitioHidro(0, 0)
    Public shadows EfectosSitioSismo As New WELTEZO.SiteEffects.FTSitioSismo(0, 0, 0)
    Public shadows ZonaMicroSismo As Byte
    Public shadows ZonaAgrupacionSismo As Byte
    Public shadows ZonaAgrupacionHidro As Byte


    ''' <summary>
    ''' Coordenadas and the site-effect objects are updated through their own Iguala methods, so
    ''' this object keeps its own instances rather than sharing P's. P must not be Nothing.
    ''' </summary>
    Public Sub Iguala(ByVal P As Punto)
        ' Este prodecimiento asigna los valores de Un objeto punto carta a este objeto punto carta
        Pais = P.Pais
        Estado = P.Estado
        Municipio = P.Municipio
        Sobreelevacion = P.Sobreelevacion
        PrimeraLineaMar = P.PrimeraLineaMar
        PrimeraLineaLago = P.PrimeraLineaLago
        Coordenadas.IgualaCon(P.Coordenadas)
        EfectosSitioSismo.Iguala(P.EfectosSitioSismo)
        EfectosSitioHidro.Iguala(P.EfectosSitioHidro)
        ZonaMicroSismo = P.ZonaMicroSismo
        ZonaAgrupacionSismo = P.ZonaAgrupacionSismo
        ZonaAgrupacionHidro = P.ZonaAgrupacionHidro

    End Sub

End Class

<CLSCompliant(True)> Public Structure CabezaPoliza

    ''' <summary>
    ''' LeeBinario does not read EdificioInicial, so it keeps whatever value the caller set.
    ''' </summary>
    Dim EdificioInicial As Integer
    Dim NumEdificios As Integer
    Dim Numcapas As Integer
    Dim Tipo As Short
    Dim Capas As GrupoDeCapas

    ''' <summary>
    ''' k must be a file number already opened with FileOpen. The reads follow the file layout and
    ''' must keep this order: layer count (Integer), building count (Integer), type (Short), then
    ''' for each layer L (Double), Ret (Single) and Coa (Single), which is 16 bytes per layer.
    ''' </summary>
    Sub LeeBinario(ByVal k As Integer)
        FileGet(k, Numcapas)

        ' A negative count from the file is treated as no layers, which leaves only the zeroed
        ' slot 0.
        If Numcapas < 0 Then Numcapas = 0
        Capas.initialize(Numcapas)

        FileGet(k, NumEdificios)

        FileGet(k, Tipo)

        ' Slot 0 stands for no layer. Layers from the file fill slots 1 to Numcapas.
        Capas.L(0) = 0
        Capas.Ret(0) = 0
        Capas.Coa(0) = 0

        If Numcapas > 0 Then
            For i As Integer = 1 To Numcapas
                FileGet(k, Capas.L(i))
                FileGet(k, Capas.Ret(i))
                FileGet(k, Capas.Coa(i))
            Next

        End If

    End Sub

End Structure

<CLSCompliant(True)> Public Structure GrupoDeCapas
    ' Para arreglos de cients -insureds- (imported /reinsurance)

    Dim L() As Double
    Dim Ret() As Single
    Dim Coa() As Single

    Public Sub initialize(ByVal Num As Integer)
        ' ReDim without Preserve discards any earlier layers. Num = 3 gives four elements, 0 to 3,
        ' in each of the three arrays.
        ReDim L(0 To Num)
        ReDim Ret(0 To Num)
        ReDim Coa(0 To Num)
        For i As Integer = 0 To Num
            L(i) = 0
            Ret(i) = 0
            Coa(i) = 0
        Next
    End Sub


End Structure
