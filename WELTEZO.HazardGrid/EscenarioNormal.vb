' Holds one scenario as a frequency, a name and a ModGRN grid per intensity and moment, indexed
' from 1. Write stores the name, the frequency and each grid in Surfer 6 form, with moment varying
' fastest. Read reverses this, but the caller must supply the counts because they are not in the
' stream.
Imports WELTEZO.FileTypes

Public Class EscenarioNormal

    Public mvarFrequency As Double
    Public mvarName As String
    Public mvarGrids(,) As ModGRN

    Public Sub New()
        mvarFrequency = 0.0
        mvarName = ""
        ' A (-1, -1) array makes UBound return -1, so NumIntensities and NumMoments report -1 here
        ' and after Close, and the loops in Write run zero times.
        ReDim mvarGrids(-1, -1)
    End Sub

    Public Sub New(ByVal numInt As Integer, ByVal numMom As Integer, ByVal frequency As Double, ByVal name As String)

        mvarFrequency = frequency
        mvarName = name
        ReDim mvarGrids(numInt, numMom)
    End Sub

    Public Sub New(ByVal numInt As Integer, ByVal numMom As Integer, ByVal frequency As Double, ByVal name As String, ByVal gh As GridHeader, ByVal tv As Enumeraciones.TipoVariable)

        mvarFrequency = frequency
        mvarName = name

        Dim tempgh As New GridHeader()

        ' The cloned header gets an inverted Z range, Zhi at -10^20 and Zlo at 10^20, before every
        ' grid is made from it.
        tempgh = gh.SuperClon()
        tempgh.SetZhi(-10 ^ 20)
        tempgh.SetZlo(10 ^ 20)

        ReDim mvarGrids(numInt, numMom)

        For j = 1 To NumIntensities()
            For k = 1 To NumMoments()
                mvarGrids(j, k) = New ModGRN(tv, tempgh)
            Next k
        Next j

    End Sub

    Public ReadOnly Property NumIntensities() As Integer
        Get
            If mvarGrids Is Nothing Then
                NumIntensities = 0
            Else
                NumIntensities = UBound(mvarGrids)
            End If
        End Get
    End Property

    Public ReadOnly Property NumMoments() As Integer
        Get
            If mvarGrids Is Nothing Then
                NumMoments = 0
            Else
                NumMoments = UBound(mvarGrids, 2)
            End If
        End Get
    End Property

    Public Sub Close()
        ReDim mvarGrids(-1, -1)
    End Sub

    Public Sub Write(ByVal fs As System.IO.FileStream)

        Dim bw As New System.IO.BinaryWriter(fs)

        bw.Write(mvarName)

        bw.Write(mvarFrequency)

        For j = 1 To NumIntensities()
            For k = 1 To NumMoments()
                mvarGrids(j, k).WriteNextGRN(fs, VersionesGRNSoportadas.Surfer6)
            Next k
        Next j

    End Sub

    ''' <summary>
    ''' Grids are read in sequence from fs, intensity outer and moment inner, so NumInt and NumMom
    ''' must equal the counts used when writing.
    ''' </summary>
    Public Sub Read(ByVal fs As System.IO.FileStream, ByVal VariableType As Enumeraciones.TipoVariable, ByVal NumInt As Integer, ByVal NumMom As Integer)

        ' Not disposed, which leaves fs open for the grid reads and later scenarios.
        Dim br As New System.IO.BinaryReader(fs)

        mvarName = br.ReadString
        mvarFrequency = br.ReadDouble
        ReDim mvarGrids(NumInt, NumMom)

        For j = 1 To NumInt
            For k = 1 To NumMom
                mvarGrids(j, k) = New ModGRN(VariableType)
                mvarGrids(j, k).ReadNextBinaryGRN(fs)
            Next k
        Next j

    End Sub

End Class
