' Provides text formatting and parsing helpers as free functions: resolving relative file names
' against a folder, showing durations in seconds, minutes or hours, padding text and numbers to
' fixed widths, splitting delimited number lists, and joining arrays into CRLF-separated strings.
' Descifra relies on OurDecimalSeparator, turning '.' into ',' only under a comma culture.
' OurDecimalSeparator throws if VB's own number formatting disagrees with the culture. No state is
' shared between calls.
Imports System.IO

Public Module Text
    Public Function getAbsoluteFileName(ArchivoOriginal As String, pathName As String, exceptions As List(Of String)) As String
        ' Listed exceptions and rooted paths come back unchanged. Anything else gets pathName plus
        ' a backslash in front, so pathName should lack a trailing separator.
        If (exceptions.Contains(ArchivoOriginal)) Then Return ArchivoOriginal
        If Path.IsPathRooted(ArchivoOriginal) Then Return ArchivoOriginal
        Return pathName & "\" & ArchivoOriginal
    End Function
    
    Public Function FormateaTiempo(TiempoEnSeg As Double) As String
        Dim Tiempo = 0.0
        Dim UnidadesFinal As String = ""
        ' Example: 90 s gives "1.50 min". 7200 s is 120 minutes, not under 60, so it gives "2.00
        ' hr", with no larger unit.
        If TiempoEnSeg < 60 Then
            Tiempo = TiempoEnSeg
            UnidadesFinal = " seg"
        Else
            Dim Minutos = TiempoEnSeg / 60
            If Minutos < 60 Then
                Tiempo = Minutos
                UnidadesFinal = " min"
            Else
                Dim Horas = Minutos / 60
                Tiempo = Horas
                UnidadesFinal = " hr"
            End If
        End If
        Return Format(Tiempo, "0.00") & UnidadesFinal
    End Function

    Public Function QuitaExtension(ByVal A As String) As String
        If A = "" Then Return ""
        Dim NOMDIR = Path.GetDirectoryName(A)
        Dim NOM = Path.GetFileNameWithoutExtension(A)
        ' A bare name has no directory, so only the stem returns: "data.txt" gives "data", while
        ' "c:\x\data.txt" gives "c:\x\data".
        If String.IsNullOrEmpty(NOMDIR) Then Return NOM
        Return NOMDIR & "\" & NOM
    End Function

    Public Function Descifra(ByRef Texto As String, ByRef Valores() As String) As Integer
        'Devuelve el numero de valores, minimo = 0
        Dim DEL() As Char = {","c, " "c, ControlChars.Tab, " "c}
        ' The prefix makes Valores(0) always "0", so the returned last index equals the count of
        ' real values. For example, "1.5, 2" gives {"0","1.5","2"} and returns 2, and empty text
        ' returns 0.
        Dim A = "0," + Texto '<- Agrega un cero en caso de que solo trae ","
        Valores = A.Split(DEL, StringSplitOptions.RemoveEmptyEntries)
        Dim UltimoValor = Valores.Length - 1
        If OurDecimalSeparator() = "," Then
            For I = 1 To Valores.Length
                If Valores(I - 1).Contains(".") Then
                    Valores(I - 1) = Valores(I - 1).Replace(".", ",")
                End If
            Next
        End If
        Return UltimoValor
    End Function

    Public Function SignoValido(ByRef A As String) As Boolean
        Select Case Asc(A)
            ' Only the first character is tested: '+', '-', '.', digits and uppercase 'E' pass.
            Case 43, 45, 46, 48, 49, 50, 51, 52, 53, 54, 55, 56, 57, 69
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Function NumberRightJustified(ByRef Numero As Double, ByRef Fmt As String, ByRef Size As Integer) As String
        Dim F As String = Trim(Format(Numero, Fmt))
        Dim TF = Len(F)
        ' I1 is the 1-based start column. Size 8 with "12.50" gives 4, so three leading spaces.
        ' Wider text clamps to 1, and Mid keeps only the first Size characters.
        Dim I1 = Size - TF + 1
        If I1 < 1 Then I1 = 1
        Dim S As String = Space(Size)
        Mid(S, I1) = F
        Return S
    End Function

    Public Function TextRightJustified(ByVal A As String, ByVal Size As Integer) As String
        Dim S = ""
        If A = "" Then A = " "

        Dim L As Integer = Len(A)
        ' Text at least Size wide is returned uncut, and empty text became one space so it still
        ' fills a column.
        If L >= Size Then Return A
        For I As Integer = 1 To Size
            S &= " "
        Next
        Mid(S, Size - L + 1) = A
        Return S
    End Function

    Public Sub AgregaError(ByVal newError As String, ByRef S As String())
        ' Because S is ByRef, the caller's array is replaced by one a slot longer, holding
        ' newError last.
        Dim U As Integer = UBound(S)
        ReDim Preserve S(U + 1)
        S(U + 1) = newError
    End Sub

    Public Function ConvierteArregloEnCadena(ByVal Arreglo As String()) As String
        Dim C = ""
        ' Element 0 is skipped, and each later element is followed by CRLF.
        For I = 1 To UBound(Arreglo)
            C &= Arreglo(I) & vbCrLf
        Next
        Return C
    End Function

    Public Function ConvierteArrayListEnCadena(ByVal alist As ArrayList) As String
        Dim C = ""
        For I = 1 To alist.Count
            C = C & alist(I - 1).ToString & vbCrLf
        Next
        Return C
    End Function

    Public Function FmtSci(ByVal X As Double) As String
        Dim Fmt As String
        ' 1234.5 gives "1.23450E+003".
        Fmt = "0.00000E+000"
        FmtSci = Format(X, Fmt)
    End Function

    Public Function OurDecimalSeparator() As String
        Dim sys0 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ' CStr uses the current culture, so the second character of "1.1" is the separator VB
        ' actually writes.
        Dim our0 = CStr(1.1).Trim.Substring(1, 1)
        If (sys0 <> our0) Then Throw New InvalidCastException("Something is wrong with the decimal separators")
        Return our0
    End Function

    Public Function TextCentered(ByVal text As String, ByVal Size As Integer) As String
        ' The left pad takes the smaller half: "ab" in width 7 gets 2 spaces left and 3 right.
        ' Longer text comes back trimmed, not cut.
        Dim spa1 As Integer = Math.Max(0, (Size - text.Trim.Length) \ 2)
        Dim spa2 As Integer = Math.Max(0, Size - text.Trim.Length - spa1)
        Return Space(spa1) & text.Trim & Space(spa2)
    End Function
End Module
