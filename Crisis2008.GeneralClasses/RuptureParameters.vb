' Loads rupture-parameter records (author, K1, K2, K3, K4) once per application, when the type is
' first used, and serves them through shared members. The shared constructor resets the arrays and
' calls LeeRpr, which reads the file and appends each record through AddParameter. AddParameter
' gives records consecutive indices from 1, leaving slot 0 empty, and registers keys in
' mvarIndices. K1/K2 look up keys "A"+n and K3/K4 look up keys "L"+n. RuptureParameterOptions
' lists records in the same order as those keys.
Imports WELTEZO.FileTypes
Imports Crisis2008.Enumeraciones.Enumeraciones
Imports Crisis2008.NewSourceGeometry
Imports Crisis2008.Seismicity


Public Class RuptureParameters
Public Shared ReadOnly Property K1(ByVal index As Integer) As Double
  Get
    Dim key As String
    key = "A" & Trim(index.ToString)
    Dim ind As Integer
    ' A missing key makes the Hashtable return Nothing, and CInt turns that into 0, so the unused
    ' slot 0 is read and the result is 0.
    ind = CInt(mvarIndices.Item(key))
    Return mvarK1(ind)
  End Get
End Property

Public Shared ReadOnly Property K2(ByVal index As Integer) As Double
  Get
    Dim key As String
    key = "A" & Trim(index.ToString)
    Dim ind As Integer
    ind = CInt(mvarIndices.Item(key))
    Return mvarK2(ind)
  End Get
End Property

Public Shared ReadOnly Property K3(ByVal index As Integer) As Double
  Get
    Dim key As String
    key = "L" & Trim(index.ToString)
    Dim ind As Integer
    ind = CInt(mvarIndices.Item(key))
    Return mvarK3(ind)
  End Get
End Property

Public Shared ReadOnly Property K4(ByVal index As Integer) As Double
  Get
    Dim key As String
    key = "L" & Trim(index.ToString)
    Dim ind As Integer
    ind = CInt(mvarIndices.Item(key))
    Return mvarK4(ind)
  End Get
End Property

Private Shared mvarAuthor() As String
Private Shared mvarK1() As Double
Private Shared mvarK2() As Double
Private Shared mvarK3() As Double
Private Shared mvarK4() As Double

Private Shared mvarIndices As New Hashtable
Private Shared NArea As Integer = 0
Private Shared NLinea As Integer = 0

''' <summary>
''' Grows every array by one, so the arrays stay the same length and NumParameters stays equal to
''' the last record index.
''' </summary>
Private Shared Sub AddParameter(ByVal newAuthor As String, ByVal newK1 As Double, ByVal newK2 As Double, _
                                ByVal newK3 As Double, ByVal newK4 As Double)

  Dim I As Integer
  I = NumParameters

  ReDim Preserve mvarAuthor(I + 1)
  ReDim Preserve mvarK1(I + 1)
  ReDim Preserve mvarK2(I + 1)
  ReDim Preserve mvarK3(I + 1)
  ReDim Preserve mvarK4(I + 1)

  mvarAuthor(I + 1) = newAuthor
  mvarK1(I + 1) = newK1
  mvarK2(I + 1) = newK2
  mvarK3(I + 1) = newK3
  mvarK4(I + 1) = newK4

  Dim keyA As String
  Dim keyL As String

  ' The area and line counters advance separately. For example, record 1 with K3=K4=0 gets only
  ' "A1"→1, and record 2 with all values nonzero gets "A2"→2 and "L1"→2, so K3(1) reads mvarK3(2).
  If newK1 <> 0 And newK2 <> 0 Then
    NArea = NArea + 1
    keyA = "A" & Trim(NArea.ToString)
    mvarIndices.Add(keyA, I + 1)
  End If

  If newK3 <> 0 And newK4 <> 0 Then
    NLinea = NLinea + 1
    keyL = "L" & Trim(NLinea.ToString)
    mvarIndices.Add(keyL, I + 1)
  End If

End Sub

Private Shared Function LeeRpr() As String
  '--------------------------------------------------------------------
  'Lee el archivo rpr correspondiente al nombre especificado
  'Los parámetros son:
  '---------------------
  'Author, K1, K2, K3, K4
  '--------------------------------------------------------------------

  Dim Archivo As String = "\Crisis2012IniFiles\Crisis2012.rpr" 'carpeta Crisis
  ' If the fixed ini path is absent, the file next to the executable is used instead.
  If Not System.IO.File.Exists(Archivo) Then
    Archivo = My.Application.Info.DirectoryPath & "\Crisis2012.rpr"
  End If

  Dim Error1 As String = ""
  Dim FilNum As Integer
  FilNum = FreeFile()
  Try
    FileOpen(FilNum, Archivo, OpenMode.Input, OpenAccess.Read)

    Dim K1, K2, K3, K4 As Double
    Dim Author As String
    Author = ""

    ' Each record is read as five consecutive fields in the order author, K1, K2, K3, K4.
    While Not EOF(FilNum)
      Input(FilNum, Author)
      Input(FilNum, K1)
      Input(FilNum, K2)
      Input(FilNum, K3)
      Input(FilNum, K4)
      AddParameter(Trim(Author), K1, K2, K3, K4)
    End While
    Dim FilNums(0) As Integer
    FilNums(0) = FilNum
    FileClose(FilNums)
    Return Error1

  Catch ex As Exception
    ' Closes the file even when reading fails, and returns the exception message as the error
    ' text.
    Dim FilNums(0) As Integer
    FilNums(0) = FilNum
    FileClose(FilNums)
    Return ex.Message
  End Try

End Function

Shared Sub New()
  ReDim mvarAuthor(0)
  ReDim mvarK1(0)
  ReDim mvarK2(0)
  ReDim mvarK3(0)
  ReDim mvarK4(0)
  mvarIndices = New Hashtable
  NArea = 0
  NLinea = 0

  ' Any non-empty error is thrown from the shared constructor, so the first access to this type
  ' fails with a TypeInitializationException.
  Dim err As String = LeeRpr()
  If err <> "" Then
    Throw New Exception("Errors reading rpr file: " & err)
  End If
End Sub

Public Shared ReadOnly Property NumParameters() As Integer
  Get
    Return UBound(mvarAuthor)
  End Get
End Property

Public Shared Function RuptureParameterOptions(ByVal RuptureType As TipoRuptura) As ArrayList

  Dim lst As New ArrayList

  Dim Cadena As String
  Select Case RuptureType

    Case TipoRuptura.Area
      ' Uses the same nonzero test and order as the "A" keys, so list position p (from 0)
      ' corresponds to K1(p+1) and K2(p+1).
      For i As Integer = 1 To NumParameters
        If mvarK1(i) <> 0 And mvarK2(i) <> 0 Then
          Cadena = mvarAuthor(i) & ", K1= " & Format(mvarK1(i), "0.00000") & ", K2= " & Format(mvarK2(i), "0.00000")
          lst.Add(Cadena)
        End If
      Next

    Case TipoRuptura.Line
      For i As Integer = 1 To NumParameters
        If mvarK3(i) <> 0 And mvarK4(i) <> 0 Then
          Cadena = mvarAuthor(i) & ", K3= " & Format(mvarK3(i), "0.00000") & ", K4= " & Format(mvarK4(i), "0.00000")
          lst.Add(Cadena)
        End If
      Next

  End Select

  Return lst

End Function
End Class
