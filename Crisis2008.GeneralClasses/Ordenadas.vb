' Holds the range and period that define a set of intensity levels spaced geometrically from Amin
' to Amax. The setters and Fill raise HasChanged only when a value actually differs. The flag is
' left out of XML serialization, and Iguala copies values without touching it.
Option Strict On
Imports System.Xml.Serialization

<Serializable> _
Public Class Ordenadas

    Private mvarAmin As Double
    Private mvarAmax As Double
    Private mvarT As Double
    Private mvarHasChanged As Boolean

    ''' <summary>
    ''' HasChanged is not set here and starts as False.
    ''' </summary>
    Public Sub New()
        mvarAmin = 0.01
        mvarAmax = 1.0
        mvarT = 0.05
    End Sub

    Public Property Amax() As Double
        Get
            Return mvarAmax
        End Get
        Set(value As Double)
            If mvarAmax <> value Then mvarHasChanged = True
            mvarAmax = value
        End Set
    End Property

    Public Property Amin() As Double
        Get
            Return mvarAmin
        End Get
        Set(value As Double)
            If mvarAmin <> value Then mvarHasChanged = True
            mvarAmin = value
        End Set
    End Property

    Public Property T() As Double
        Get
            Return mvarT
        End Get
        Set(value As Double)
            If mvarT <> value Then mvarHasChanged = True
            mvarT = value
        End Set
    End Property

    <XmlIgnore> _
    Public Property HasChanged() As Boolean
        Get
            Return mvarHasChanged
        End Get
        Set(value As Boolean)
            mvarHasChanged = value
        End Set
    End Property

    Public Function ComparedTo(ByVal o As Ordenadas) As ArrayList
        Dim d As New ArrayList
        If mvarAmin <> o.mvarAmin Then d.Add("Different minimum intensity value")
        If mvarAmax <> o.mvarAmax Then d.Add("Different maximum intensity value")
        If mvarT <> o.mvarT Then d.Add("Different period")
        Return d
    End Function

    Public Sub Iguala(ByVal newOspec As Ordenadas)
        mvarAmin = newOspec.mvarAmin
        mvarAmax = newOspec.mvarAmax
        mvarT = newOspec.mvarT
    End Sub

    Private ReadOnly Property Delta(ByVal Na As Integer) As Double
        Get
            ' Logarithmic step between Na levels. Na must be at least 2, or the divisor is zero.
            Return Math.Log(mvarAmax / mvarAmin) / (Na - 1)
        End Get
    End Property

    ''' <summary>
    ''' Example with Amin 0.01, Amax 1 and Na 3: Delta = ln(100)/2, so levels 1 to 3 are 0.01, 0.1
    ''' and 1.
    ''' </summary>
    Public Function IntensityLevel(ByVal Ia As Integer, ByVal Na As Integer) As Double
        Return Amin * Math.Exp((Ia - 1) * Delta(Na))
    End Function

    Public Function IsValid() As ArrayList
        Dim e As New ArrayList
        If mvarAmin <= 0 Then e.Add("The minimum value for the intensity must be greater than 0")
        If mvarAmax <= 0 Then e.Add("The maximum value for the intensity must be greater than 0")
        If mvarAmax <= mvarAmin Then e.Add("The maximum value of the intensity must be greater than its minimum value")
        Return e
    End Function

    ''' <summary>
    ''' Writes T, Amin and Amax in that order, each followed by the separator, including after the
    ''' last value.
    ''' </summary>
    Public Function ToLine(Optional ByVal Separador As String = "  ") As String
        Dim ret As String = ""
        ret &= Format(mvarT, "scientific") & Separador
        ret &= Format(mvarAmin, "scientific") & Separador
        ret &= Format(mvarAmax, "scientific") & Separador
        Return ret
    End Function

    Public Sub Fill(ByVal newAmin As Double, ByVal newAmax As Double, ByVal newT As Double)
        If (mvarAmin <> newAmin) Or (mvarAmax <> newAmax) Or (mvarT <> newT) Then mvarHasChanged = True
        mvarAmin = newAmin
        mvarAmax = newAmax
        mvarT = newT
    End Sub

    ''' <summary>
    ''' Sets every value to zero and clears the flag; the result fails IsValid until it is filled
    ''' again.
    ''' </summary>
    Public Sub Clear()
        mvarAmin = 0.0
        mvarAmax = 0.0
        mvarT = 0.0
        mvarHasChanged = False
    End Sub

End Class
