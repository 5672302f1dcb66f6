''' <summary>
''' Shared helpers for file paths and names, a temporary-copy cache for database files, string
''' filtering and replacement, number-base conversion, time formatting and waiting, combo-box
''' completion, and a text-formula evaluator. Many helpers stand alone, while BuscaReemplaza,
''' NombreFILE, EliminaNovalidos, ValNum and Check are called by others here. Evaluar turns a
''' formula into a token array, then reduces the innermost parenthesised group pass by pass until
''' one value remains, and reports problems through its TipErrorEvaluar argument. NomSeguroDBF and
''' Intervalo keep Static state that lasts for the whole process and is shared by every caller.
''' </summary>
Module modManFiles
    Public Const BaseMotor As String = "Microsoft.Ace.OLEDB.12.0"

    Public Declare Function GetAsyncKeyState Lib "user32.dll" (ByVal vKey As Integer) As UShort

    ''' <summary>
    ''' Reports whether a key is held down at the moment of the call, by testing the high bit
    ''' (&amp;H8000) of GetAsyncKeyState. Mouse buttons are given as logical buttons, so when the
    ''' user has swapped them the physical button is queried instead and LButton still means the
    ''' primary button.
    ''' </summary>
    Public Function KeyStatus(ByVal Key As System.Windows.Forms.Keys) As Boolean
        If Key = Keys.LButton AndAlso My.Computer.Mouse.ButtonsSwapped Then
            Key = Keys.RButton
        ElseIf Key = Keys.RButton AndAlso My.Computer.Mouse.ButtonsSwapped Then
            Key = Keys.LButton
        End If

        Return (GetAsyncKeyState(Key) And &H8000) <> 0

    End Function

    ''' <summary>
    ''' Accepts a name only if it is non-empty and contains none of the characters the platform
    ''' rejects in paths; it does not check that the file or its folder exists.
    ''' </summary>
    Public Function NomFileValido(ByVal Nombre As String) As Boolean
        Dim c As Char

        If Nombre = "" Then Return False

        For Each c In System.IO.Path.GetInvalidPathChars
            If InStr(Nombre, c) > 0 Then Return False
        Next

        Return True
    End Function

    ''' <summary>
    ''' Maps 0 to 61 onto one character each: 0-9 to "0"-"9" (48 + n), 10-35 to "A"-"Z" (55 + 10 =
    ''' 65) and 36-61 to "a"-"z" (61 + 36 = 97). From 62 up the result is Chr(0), and negative
    ''' values fall into the first branch.
    ''' </summary>
    Public Function CARADIVAL(ByVal Num As Integer) As Char
        If Num < 10 Then
            CARADIVAL = Chr(48 + Num)
        ElseIf Num >= 10 And Num < 36 Then
            CARADIVAL = Chr(55 + Num)
        ElseIf Num >= 36 And Num < 62 Then
            CARADIVAL = Chr(61 + Num)
        Else
            CARADIVAL = Chr(0)
        End If

    End Function

    ''' <summary>
    ''' Opening for Append creates the file or leaves an existing one as it is; only a file created
    ''' here is deleted again. Any failure returns False.
    ''' </summary>
    Public Function FileDisponible(ByVal Nombre As String) As Boolean
        Dim F As Integer, E As Exception, Existia As Boolean

        If Not NomFileValido(Nombre) Then Return False

        ' FreeFile supplies a file number not in use by other FileOpen calls.
        F = FreeFile()

        Try
            ' Existence must be read before FileOpen, because Append mode creates a missing file
            ' and a check made afterwards would see it in every case.
            Existia = My.Computer.FileSystem.FileExists(Nombre)
            FileOpen(F, Nombre, OpenMode.Append)
            FileClose(F)
            If Not Existia Then My.Computer.FileSystem.DeleteFile(Nombre)

            FileDisponible = True
        Catch E
            FileDisponible = False
        End Try
    End Function


    ''' <summary>
    ''' Returns the path of a private copy of Original in the temporary folder, reusing a copy made
    ''' earlier in this process while the original's last-write time is unchanged. Returns an empty
    ''' string when Original does not exist.
    ''' </summary>
    Public Function NomSeguroDBF(ByVal Original As String, Optional ByVal Crear As Boolean = False) As String
        ' Process-wide cache with one column per copy: row 0 holds the original path, row 1 the
        ' copy's path, row 2 the original's last-write time as an OLE date string. It starts with
        ' no columns, so UBound(n, 2) is -1.
        Static n(2, -1) As String         'Matriz donde se guardan los nombres de los archivos
        Dim i As Integer

        Dim Destino As String
        Dim FI As System.IO.FileInfo

        Dim SubDir As String
        Dim sdTemp As String

        If Not My.Computer.FileSystem.FileExists(Original) Then

            Return ""

        End If

        NomSeguroDBF = ""
        SubDir = NombreFILE(Original)


        If Len(SubDir) > 12 Or InStr(SubDir, " ") > 0 Or True Then
            'Nombre del archivo original
            FI = My.Computer.FileSystem.GetFileInfo(Original)
            ' Lookup ignores case in the path, and a hit also needs the stored write time to equal
            ' the current one, so editing the original forces a fresh copy.
            For i = 0 To UBound(n, 2)
                If UCase(n(0, i)) = UCase(Original) Then
                    If UCase(n(2, i)) = UCase(CStr(FI.LastWriteTime.ToOADate)) Then
                        NomSeguroDBF = n(1, i)
                        Exit Function
                    End If
                End If
            Next i

            ' When the search ends without a hit, i has run one past the last column, which
            ' selects this branch.
            If i > UBound(n, 2) Or Crear Then

                'No fue encontrado, Generar nuevo:
                '---------------------------------
                Destino = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & "CapraTmp"
                ' A failure to create the folder is swallowed here.
                If Not My.Computer.FileSystem.DirectoryExists(Destino) Then
                    Try
                        My.Computer.FileSystem.CreateDirectory(Destino)
                    Catch
                    End Try
                End If
                ' The copy is named from the current time as hours, minutes, seconds and
                ' hundredths, e.g. 14:05:09.37 gives "14050937.dbf".
                Destino = Destino & "\" & Format(Now, "HHmmssff") & ".dbf"

                My.Computer.FileSystem.CopyFile(Original, Destino)


                'Los guardamos en la matriz, con esto no se vuelve a cargar más de una vez
                'el mismo archivo:
                FI = My.Computer.FileSystem.GetFileInfo(Original)
                ' A new column is appended; a stale entry for the same original stays in place,
                ' and lookups pass over it because its stored write time no longer matches.
                i = UBound(n, 2) + 1
                ReDim Preserve n(2, i)
                n(0, i) = Original
                n(1, i) = Destino
                n(2, i) = CStr(FI.LastWriteTime.ToOADate)

                NomSeguroDBF = Destino
                Exit Function

            End If

        Else
            Return Original

        End If
    End Function

    ''' <summary>
    ''' Deletes every file in Directorio that matches the wildcard pattern Extensión (for example
    ''' "*.tmp"), walking the matches with Dir.
    ''' </summary>
    Public Sub EliminaArchivos(ByVal Directorio As String, ByVal Extensión As String)
        Dim Archivo As String

        ' Adds a trailing backslash so the pattern and each returned name can be appended
        ' directly.
        If Not Mid(Directorio, Len(Directorio), 1) = "\" Then _
                            Directorio = Directorio & "\"

        ' The first call passes the pattern; Dir() with no argument then continues that same
        ' search, so nothing else may call Dir in between.
        Archivo = DIR_SER(Directorio & Extensión, vbNormal)
        ' Any deletion error ends the loop silently and leaves the remaining matches in place.
        Try
            While Not Archivo = ""
                'Eliminamos el archivo al que apunta "Archivo":
                My.Computer.FileSystem.DeleteFile(Directorio & Archivo)

                'Buscamos el siguiente archivo:
                Archivo = Dir()
            End While
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Wraps Dir so that a failing search, such as one on a malformed path, returns an empty
    ''' string, the same value Dir returns when nothing matches.
    ''' </summary>
    Public Function DIR_SER(ByVal DirBUS As String, Optional ByVal Atributos As FileAttribute = vbNormal) As String

        Dim E As Exception

        Try
            DIR_SER = Dir(DirBUS, Atributos)
        Catch E
            DIR_SER = ""
        End Try

    End Function

    ''' <summary>
    ''' Shortens a path for display to about MaxCar characters, keeping its start plus as many
    ''' trailing folders and the file name as fit, with dots in between. With MaxCar 25,
    ''' "C:\Datos\Proyectos\Informe.txt" (30 characters) keeps "\Informe.txt" (12), rejects
    ''' "\Proyectos" because 22 is not below 17.5, and returns the first 10 characters, "..." and
    ''' the tail: "C:\Datos\P...\Informe.txt", 25 characters.
    ''' </summary>
    Public Function NomDirCorto(ByVal Nombre As String, Optional ByVal MaxCar As Integer = 25) As String
        Dim n() As String, i As Integer, k As Integer, j As Integer

        ReDim n(-1)

        If Len(Nombre) <= MaxCar Then
            NomDirCorto = Nombre
            Exit Function
        End If

        ' Once the name is too long all spaces are dropped, so the shortened text contains none.
        Nombre = BuscaReemplaza(Nombre, " ", "")

        NomDirCorto = Nombre

        ReDim n(-1)
        i = InStr(1, Nombre, "\")
        j = 0
        ' Collects each piece that comes before a backslash; the text after the last backslash is
        ' added separately below as the file name.
        While i > 0

            'Redimensionamos la tabla:
            ReDim Preserve n(n.Length)

            'Almacenamos un directorio en la tabla:
            n(n.Length - 1) = Mid(Nombre, j + 1, i - j - 1)

            'Buscamos el siguiente "\"
            j = i
            i = InStr(i + 1, Nombre, "\")

        End While

        'Analizamos según lo que devuelva el arreglo de nombres de directorios:

        If n.Length = 0 Then
            ' With no backslash the head takes (MaxCar - 3) / 2 characters and the tail fills the
            ' rest: for 25 that is 11 characters, "..", and the last 12.
            NomDirCorto = Mid(Nombre, 1, (MaxCar - 3) / 2) & ".."
            NomDirCorto = NomDirCorto & Mid(Nombre, Len(Nombre) - (MaxCar - Len(NomDirCorto)) + 1)
            NomDirCorto = NomDirCorto

            Exit Function
        End If

        NomDirCorto = ""

        ReDim Preserve n(n.Length)
        n(n.Length - 1) = NombreFILE(Nombre)

        NomDirCorto = ""
        i = n.Length - 1
        While i >= 0
            ' Pieces are prepended from the file name backwards while the result stays under 70%
            ' of MaxCar, which leaves room for the head of the path and "...".
            If Len(NomDirCorto & "\" & n(i)) < (MaxCar * 0.7) Then
                NomDirCorto = "\" & n(i) & NomDirCorto
            Else
                'El nombre del archivo se hace muy corto si despues del nombre de
                'del archivo queda menos de 3 caracteres, en este caso quitamos las
                'últimas 5 letras del directorio final
                If MaxCar - Len(NomDirCorto) - 3 < 3 Then
                    ' If fewer than three characters would be left for the head, the last five
                    ' characters of the collected tail are cut off.
                    NomDirCorto = Mid(NomDirCorto, 1, Len(NomDirCorto) - 5)
                End If

                If Not NomDirCorto = "" Then
                    ' The head comes from the start of the full name and is sized so that the
                    ' total reaches MaxCar.
                    NomDirCorto = Mid(Nombre, 1, MaxCar - Len(NomDirCorto) - 3) & "..." & NomDirCorto
                    Exit While

                Else
                    ' Even the file name alone was too long, so the result falls back to head,
                    ' "..." and tail of the whole name.
                    NomDirCorto = Mid(Nombre, 1, (MaxCar - 3) / 2) & "..."
                    NomDirCorto = NomDirCorto & Mid(Nombre, Len(Nombre) - (MaxCar - Len(NomDirCorto)) + 1)
                    Exit While

                End If
            End If

            i -= 1
        End While

        NomDirCorto = NomDirCorto
    End Function

    ''' <summary>
    ''' Returns the name without its extension. If the last backslash comes after the last dot, that
    ''' dot belongs to a folder and the whole string is returned: "C:\a.b\file" stays as it is,
    ''' "x.dbf" gives "x".
    ''' </summary>
    Public Function NombreRAIZ(ByVal Archivo As String) As String

        Dim Punto As Integer

        Punto = InStrRev(Archivo, ".")
        If Punto > 0 Then NombreRAIZ = Mid(Archivo, 1, Punto - 1) Else _
                           NombreRAIZ = Archivo
        If InStrRev(Archivo, "\") > Punto Then NombreRAIZ = Archivo

        NombreRAIZ = NombreRAIZ
    End Function

    ''' <summary>
    ''' Returns everything before the last backslash, without it; a string with no backslash comes
    ''' back whole.
    ''' </summary>
    Public Function NombreDIR(ByVal Archivo As String) As String

        Dim Barra As Integer

        Barra = InStrRev(Archivo, "\")
        If Barra > 0 Then NombreDIR = Mid(Archivo, 1, Barra - 1) Else _
                           NombreDIR = Archivo

        NombreDIR = NombreDIR
    End Function

    ''' <summary>
    ''' Returns the text after the last backslash, or the whole string when there is none.
    ''' </summary>
    Public Function NombreFILE(ByVal Archivo As String) As String

        Dim Barra As Integer

        Barra = InStrRev(Archivo, "\")
        If Barra > 0 Then NombreFILE = Mid(Archivo, Barra + 1) Else _
                           NombreFILE = Archivo

        NombreFILE = NombreFILE
    End Function

    ''' <summary>
    ''' Returns the text after the last dot, without the dot; with no dot at all it returns the
    ''' whole string, not an empty one.
    ''' </summary>
    Public Function NombreEXT(ByVal Archivo As String) As String

        Dim Punto As Integer

        Punto = InStrRev(Archivo, ".")
        If Punto > 0 Then NombreEXT = Mid(Archivo, Punto + 1) Else _
                           NombreEXT = Archivo

        NombreEXT = NombreEXT

    End Function

    ''' <summary>
    ''' Parses a code list such as "1, 3-5; 3" into the sorted, duplicate-free array Indices and
    ''' returns the list stripped to digits, ",", "-" and ";". For that example the return is
    ''' "1,3-5;3" and Indices becomes {1, 3, 4, 5}.
    ''' </summary>
    Public Function ArregloCodIndx(ByVal Lista As String, ByRef Indices() As Integer) As String
        Dim Validos() As String, i As Integer, J As Integer, Temp As String
        Dim Puntero As Integer
        Dim k As Integer
        Dim Actual As Integer

        ReDim Validos(2)
        Validos(0) = ","
        Validos(1) = "-"
        Validos(2) = ";"

        ArregloCodIndx = EliminaNovalidos(Lista, Validos, True)

        ' Both separators are treated alike, and the added ";" gives the last entry a closing
        ' separator like the others.
        Lista = BuscaReemplaza(ArregloCodIndx, ",", ";") & ";"

        ' Storage grows in blocks of 1000 and is trimmed to the real count once parsing ends.
        ReDim Indices(1000)

        J = InStr(Lista, ";")

        Puntero = -1
        ' Stops once only the final ";" remains. An empty entry, as in "1;;2", is read as Val("")
        ' and adds 0.
        While J > 0 And J <= Len(Lista) And Len(Lista) > 1
            Temp = Mid(Lista, 1, J - 1)
            If ContarApariciones(Temp, "-") = 0 Then
                Puntero += 1
                Indices(Puntero) = Val(Temp)
            Else
                ' Val reads the number before the dash and ignores the dash itself. A descending
                ' range such as "5-3" adds nothing because the For loop does not run.
                i = Val(Mid(Temp, 1, InStr(Temp, "-")))
                'El rango debe estar dado en orden creciente, es decir, primer valor menor al segundo
                k = Val(Mid(Temp, InStr(Temp, "-") + 1))
                For Actual = i To k
                    Puntero += 1
                    Indices(Puntero) = Actual
                    If Puntero = UBound(Indices) Then
                        ReDim Preserve Indices(Puntero + 1000)

                    End If
                Next Actual
            End If
            If Puntero = UBound(Indices) Then
                ReDim Preserve Indices(Puntero + 1000)
            End If
            Lista = Mid(Lista, J + 1)
            J = InStr(Lista, ";")
        End While
        ' With no entries Puntero is -1 and Indices becomes an empty array.
        ReDim Preserve Indices(Puntero)
        ' Sorting first puts equal values next to each other, which the duplicate check below
        ' needs because it compares only neighbours.
        Array.Sort(Indices)
        J = 0
        While J <= (Puntero - 1)
            ' A duplicate is removed by shifting the rest left, and J steps back so the same
            ' position is compared again, which catches three or more equal values.
            If Indices(J) = Indices(J + 1) Then
                For i = J + 1 To Puntero - 1
                    Indices(i) = Indices(i + 1)
                Next i
                Puntero -= 1
                J -= 1
            End If
            J += 1
        End While
        ReDim Preserve Indices(Puntero)

        ArregloCodIndx = ArregloCodIndx
    End Function

    ''' <summary>
    ''' Keeps only the characters of Cadena that appear in Validos, in their original order. Each
    ''' entry is compared with a single character, so only single-character entries can match; with
    ''' Numeros the digits 0-9 are allowed too.
    ''' </summary>
    Public Function EliminaNovalidos(ByVal Cadena As String, ByVal Validos() As String, Optional ByVal Numeros As Boolean = False) As String

        Dim i As Integer, J As Integer

        If IsNothing(Validos) Then
            ' A missing list is treated as empty, so only digits survive, and only when Numeros is
            ' set.
            ReDim Validos(-1)

        End If

        If Numeros Then
            J = Validos.Length
            ' Validos is received by value, so growing it here makes a new local array and leaves
            ' the caller's list unchanged.
            ReDim Preserve Validos(J + 9)
            For i = 0 To 9
                Validos(i + J) = i
            Next i
        End If

        EliminaNovalidos = "" 'Inicialiación de la cadena resultante
        For i = 1 To Len(Cadena)
            For J = 0 To Validos.Length - 1
                If Validos(J) = Mid(Cadena, i, 1) Then
                    'El caracter actual de la cadena si esta en la de validos:
                    EliminaNovalidos = EliminaNovalidos & Mid(Cadena, i, 1)
                    Exit For
                End If
            Next J
        Next

        'Devolver el resultado:
        EliminaNovalidos = EliminaNovalidos
    End Function

    ''' <summary>
    ''' Replaces every occurrence of Key with Sal. Each pass searches again from the start, so a
    ''' match formed by a replacement is replaced too: "aaa" with Key "aa" and Sal "a" becomes "aa"
    ''' and then "a".
    ''' </summary>
    Public Function BuscaReemplaza(ByVal Cadena As String, Optional ByVal Key As String = ",", Optional ByVal Sal As String = ".") As String
        Dim J As Integer

        ' Replacing a key with itself changes nothing, so the text is returned at once.
        If Key = Sal Then
            BuscaReemplaza = Cadena
            Exit Function
        End If

        'En este ciclo se encuentra Key y se le cambia Sal
        While InStr(1, Cadena, Key) > 0
            J = InStr(1, Cadena, Key)
            Cadena = Mid(Cadena, 1, J - 1) & Sal & Mid(Cadena, J + Len(Key))
        End While

        BuscaReemplaza = Cadena

    End Function

    ''' <summary>
    ''' Counts occurrences that do not overlap: after each match the search resumes past the whole
    ''' key, so "aaaa" holds "aa" twice, not three times. An empty key returns 0.
    ''' </summary>
    Public Function ContarApariciones(ByVal Cadena As String, ByVal Key As String) As Integer
        Dim J As Integer

        J = 0
        If Len(Key) = 0 Then Exit Function

        J = InStr(1, Cadena, Key)
        While J > 0 And J <= Len(Cadena)
            J += Len(Key)
            ContarApariciones += 1
            J = InStr(J, Cadena, Key)
        End While

    End Function

    ''' <summary>
    ''' Returns True when Str1 should come after Str2, judged by the character codes at the first
    ''' position where they differ. The order is case-sensitive: "a" (97) comes after "B" (66).
    ''' </summary>
    Public Function OrdenAlf(ByVal Str1 As String, ByVal Str2 As String) As Boolean
        Dim i As Integer

        ' Characters are compared at the same place, up to the shorter length. Returns False when
        ' no compared pair differs, including when either string is empty.
        For i = 1 To Math.Min(Len(Str1), Len(Str2))
            If Asc(Mid(Str1, i, 1)) < Asc(Mid(Str2, i, 1)) Then
                OrdenAlf = False
                Exit Function

            End If

            If Asc(Mid(Str1, i, 1)) > Asc(Mid(Str2, i, 1)) Then
                OrdenAlf = True
                Exit Function

            End If

        Next i

    End Function

    ''' <summary>
    ''' Sums the character codes of the upper-cased text and skips spaces: "Ab c" gives 65 + 66 + 67
    ''' = 198.
    ''' </summary>
    Private Function SumaLetras(ByVal Texto As String) As Integer
        Dim i As Integer

        Texto = UCase(Texto)
        SumaLetras = 0
        For i = 1 To Len(Texto)
            If Not Mid(Texto, i, 1) = " " Then SumaLetras += Asc(Mid(Texto, i, 1))
        Next i

    End Function

    ''' <summary>
    ''' Formats a number of seconds as "HH:MM:SS".
    ''' </summary>
    Public Function Timer2Str(ByVal Tiempo As Single) As String
        Dim Horas As Integer, Minutos As Integer, Segundos As Integer

        Try
            Horas = Fix(Tiempo / 3600)
            Tiempo -= Horas * 3600
            Minutos = Fix(Tiempo / 60)
            ' Assigning to an Integer rounds the remaining seconds, which can give 60; the carries
            ' below handle that. For 3599.6 the steps give 0 hours, 59 minutes and 60 seconds,
            ' which carries through to "01:00:00".
            Segundos = Tiempo - Minutos * 60

            If Segundos = 60 Then
                Segundos = 0
                Minutos += 1
            End If

            If Minutos = 60 Then
                Minutos = 0
                Horas += 1

            End If

            ' The "00" format pads to two digits but does not cap them, so 100 hours or more print
            ' with three or more digits.
            Timer2Str = Format(Horas, "00") & ":" & Format(Minutos, "00") & ":" & Format(Segundos, "00")
        Catch E As Exception
            Timer2Str = ""

        End Try

    End Function

    ''' <summary>
    ''' Word-wraps Texto into lines of about AnchoMax characters, breaking at the first space at or
    ''' after that column, and keeps line breaks already in the text when they come within AnchoMax
    ''' + 5 characters.
    ''' </summary>
    Public Function FormatStr(ByVal Texto As String, Optional ByVal AnchoMax As Integer = 50) As String

        Dim SaltonoEnc As Boolean
        Dim PosSalto As Integer

        'Inicializamos la salida
        FormatStr = ""

        While Len(Texto) > 0

            PosSalto = InStr(Texto, vbCrLf)
            ' With no space left there is nowhere to break, so the rest is appended unchanged.
            If InStr(Texto, " ") = 0 Then
                Exit While

            ElseIf PosSalto > 0 And PosSalto <= AnchoMax + 5 Then
                ' PosSalto + 1 copies both characters of vbCrLf along with the line.
                FormatStr &= Mid(Texto, 1, PosSalto + 1)
                Texto = Mid(Texto, PosSalto + 2)

            Else
                ' Searching from column AnchoMax makes each wrapped line at least AnchoMax - 1
                ' characters long, and the space found is replaced by vbCrLf.
                PosSalto = InStr(AnchoMax, Texto, " ")
                If PosSalto = 0 Then
                    Exit While
                Else
                    FormatStr = FormatStr & Mid(Texto, 1, PosSalto - 1) & vbCrLf
                    Texto = Mid(Texto, PosSalto + 1)
                End If

            End If

        End While

        FormatStr = FormatStr & Texto

        FormatStr = FormatStr

    End Function

    ''' <summary>
    ''' Parses text written in the current culture's number or currency format. Group separators and
    ''' the currency symbol are removed, and the decimal separator becomes ".", the only one Val
    ''' reads. Groups must be removed before the decimal mapping: with "." for groups and "," for
    ''' decimals, "1.234,5" becomes "1234,5" and then "1234.5", which Val reads as 1234.5.
    ''' </summary>
    Public Function ValNum(ByVal Texto As String) As Double
        Dim s As String

        s = Application.CurrentCulture.NumberFormat.CurrencyGroupSeparator
        Texto = BuscaReemplaza(Texto, s, "")
        s = Application.CurrentCulture.NumberFormat.CurrencySymbol
        Texto = BuscaReemplaza(Texto, s, "")
        s = Application.CurrentCulture.NumberFormat.NumberGroupSeparator
        Texto = BuscaReemplaza(Texto, s, "")
        s = Application.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Texto = BuscaReemplaza(Texto, s, ".")
        Try

            ValNum = Val(Texto)
        Catch

        End Try

    End Function

    ''' <summary>
    ''' Waits Tiempo seconds by polling Timer, which counts seconds since midnight. With Eventos
    ''' set, pending window messages are processed while waiting, so the UI keeps responding.
    ''' </summary>
    Public Sub Retardo(ByRef Tiempo As Single, Optional ByRef Eventos As Boolean = False)
        Dim t As Single
        t = DateAndTime.Timer
        Do While Math.Abs(DateAndTime.Timer - t) < Tiempo
            If Eventos Then Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Returns True at most once per Tiempo seconds. LastCall is Static, so one timestamp is shared
    ''' by every caller in the process and a True for one caller restarts the interval for all. It
    ''' starts at 0, so the first call is True once more than Tiempo seconds have passed since
    ''' midnight.
    ''' </summary>
    Public Function Intervalo(ByVal Tiempo As Single) As Boolean
        Static LastCall As Single
        If DateAndTime.Timer - LastCall > Tiempo Then
            LastCall = DateAndTime.Timer
            Intervalo = True
        Else
            Intervalo = False
        End If
    End Function

    ''' <summary>
    ''' Key handler for a ComboBox that completes the typed text with the first item that starts
    ''' with it, ignoring case, and selects the added part so further typing replaces it. Typing
    ''' "ma" with an item "Madrid" shows "Madrid" with its last four characters selected.
    ''' </summary>
    Public Sub AutoCompletar(ByRef sender As Object, ByRef e As System.Windows.Forms.KeyEventArgs)
        Dim p As String
        Dim OBJ As Object
        Dim STR As String
        Dim Combo As ComboBox

        ' Codes below 31, such as Backspace (8) and Enter (13), are ignored so that deleting text
        ' does not trigger completion again.
        If e.KeyValue < 31 Then Exit Sub

        Combo = CType(sender, ComboBox)

        p = Combo.Text
        For Each OBJ In Combo.Items
            ' String items are used directly; other items are read through a late-bound ItemString
            ' member, which they must provide.
            If VarType(OBJ) = VariantType.String Then
                STR = OBJ
            Else : STR = OBJ.ItemString
            End If
            If InStr(UCase(STR), UCase(p)) = 1 Then
                Combo.Text = STR
                Combo.SelectionStart = Len(p)
                Combo.SelectionLength = Len(STR) - Len(p)
                Exit Sub
            End If
        Next OBJ
    End Sub

    ''' <summary>
    ''' Converts a non-negative integer to text in Base by repeated division, building digits from
    ''' the right; digit values above 9 become Chr(value + 55), so 10 is "A". For 255 in base 16 the
    ''' steps leave 15 ("F") and then 15 ("F"), giving "FF". With NumCAR set, the result is
    ''' left-padded with zeros to that width, and longer results are not cut.
    ''' </summary>
    Public Function DEC2BAS(ByVal NUM As Integer, ByVal Base As Integer, Optional ByVal NumCAR As Integer = -1) As String

        Dim Temp As Integer
        DEC2BAS = ""
        While NUM >= Base
            Temp = NUM Mod Base
            If Temp > 9 Then
                DEC2BAS = Chr(Temp + 55) & DEC2BAS
            Else : DEC2BAS = Temp & DEC2BAS
            End If
            NUM = NUM \ Base
        End While
        If NUM > 9 Then
            DEC2BAS = Chr(NUM + 55) & DEC2BAS
        Else : DEC2BAS = NUM & DEC2BAS
        End If

        If NumCAR > 0 Then
            NumCAR -= Len(DEC2BAS)
            If NumCAR > 0 Then DEC2BAS = StrDup(NumCAR, "0") & DEC2BAS
        End If
    End Function

    Public Function BAS2DEC(ByVal NUM As String, ByVal Base As Integer) As Integer
        Dim Q As String, i As Long, Temp As Long, Res As Long

        BAS2DEC = 0
        i = Len(NUM)
        While i >= 1
            Q = Mid(NUM, i, 1)
            ' Up to base 36 letters are read as upper case, with "A" as 10; above it the digits
            ' DEC2BAS writes past "Z" are read as written. Each digit is weighted by Base to the
            ' power of its position from the right: "ff" in base 16 gives 15*16+15 = 255.
            If Base <= 36 Then Q = UCase(Q)
            ' A letter maps to its code minus 55, and any other character is read as a digit
            ' through ValNum.
            If Asc(Q) >= 65 Then Temp = Asc(Q) - 55 Else Temp = ValNum(Q)
            ' The power is computed as a Double and stored in a Long.
            Res = Base ^ (Len(NUM) - i)
            Temp *= Res
            BAS2DEC += Temp
            i -= 1
        End While

    End Function

    ''' <summary>
    ''' Converts between bases through an Integer, so values must fit that range: "FF" from base 16
    ''' becomes 255 and then "11111111" in base 2.
    ''' </summary>
    Public Function BAS2BAS(ByVal NUMORG As String, ByVal BASEORG As Integer, ByVal BASEDES As Integer, Optional ByVal NUMCARDES As Integer = -1) As String
        Dim temp As String

        temp = DEC2BAS(BAS2DEC(NUMORG, BASEORG), BASEDES, NUMCARDES)
        BAS2BAS = temp

    End Function

    ''' <summary>
    ''' Evaluates a text formula for the value X of the variable named VarInd, with E notation, + -
    ''' * / ^ MOD, unary minus, parentheses, PI(), RND() and one-argument functions such as SIN or
    ''' LOG. The text is split into tokens in Arreglo from index 1, then the innermost parenthesised
    ''' group is reduced again and again until one value is left. On failure ErrorInfo is set and
    ''' the result is 0, except for a number with two dots, which returns -1.
    ''' </summary>
    Public Function Evaluar(ByVal Code As String, ByVal X As Double, ByRef ErrorInfo As TipErrorEvaluar, Optional ByVal VarInd As String = "X") As Double

        'Variables específicas de la función: -----------------------------------
        Dim i As Short, k As Short, Temp As String, ElChar As String, ParenTex As Short
        Dim Arreglo(1000) As String, Puntero As Short, Parentesis As Short, NumPo As Short
        Dim Operador As Short, puntero1 As Short, Puntero2 As Short
        Dim Desde As Short
        '------------------------------------------------------------------------

        'Inicializamos el estado de la funcion como NORMAL
        Evaluar = 0

        ErrorInfo = TipErrorEvaluar.Ninguno

        'Ajustamos la cadena con su incio y final de parentesis
        Code = UCase("(" & Code & ")")

        'Cambiamos algunas constantes y algunas funciones:
        Code = BuscaReemplaza(Code, "PI()", Str(Math.PI))

        ' PI() and RND() are replaced by text before tokenizing. Every RND() gets the same random
        ' value from a single Rnd call, and Str puts a leading space before non-negative values,
        ' which the tokenizer skips.
        Code = BuscaReemplaza(Code, "RND()", Str(Rnd()))

        'Iniciamos el proceso de evaluacion de la cadena:
        i = InStr(Code, "E")
        ' Rewrites E notation as a multiplication: in "2E3" the E is followed by digits, so "E3"
        ' becomes "*(10^(3))". An E followed by anything other than a sign or a digit, as in EXP,
        ' is left as part of a name.
        While i > 0

            For k = i + 1 To Len(Code)

                Temp = Mid(Code, k, 1)
                If Not (Temp = "+" And k = i + 1 Or Temp = "-" And k = i + 1 Or Asc(Temp) >= 48 And Asc(Temp) <= 57) Then

                    'Una "E" sin exponente a continuación forma parte de un nombre:
                    If k > i + 1 Then
                        ' The exponent text, sign included, must fit in a Short.
                        ParenTex = CShort(Mid(Code, i + 1, k - 1 - i))

                        Code = BuscaReemplaza(Code, Mid(Code, i, (k - i)), "*(10^(" & CStr(ParenTex) & "))")
                    End If
                    Exit For

                End If

            Next

            ' The search resumes after this E, and the rewritten text contains no E, so it is not
            ' seen again.
            i = InStr(i + 1, Code, "E")

        End While

        ' Index 0 stays empty, so checking the token before the first one reads an empty string.
        Puntero = 1
        i = 1
        While i <= Len(Code)

            Temp = Mid(Code, i, 1)

            'Tenemos que determinar cual es el tipo de termino al que corresponde:

            Select Case Temp
                Case "A" To "Z"

                    'Es una variable o una funcion, puede ser que el caracter tenga
                    'una capacidad mayor de un caracter, pero por simplicidad de momento
                    'trabajaremos con el primer caracter unicamente:

                    'Aqui tenemos que buscar entre las variables. Las variables son una letra o
                    'una palabra alfabetica que comienzan por una letra.

                    'Llevamos el proceso de busqueda hasta que encontramos un caracter que no
                    'pertenezca a las letras alfabéticas.

                    ElChar = Mid(Code, i, 1)
                    ' A run of letters forms one token, which may be a function name, MOD or the
                    ' variable.
                    While ElChar Like "[A-Z]"
                        'Almacenamos la letra encontrada:
                        Arreglo(Puntero) = Arreglo(Puntero) & ElChar

                        i += 1
                        ElChar = Mid(Code, i, 1)

                    End While

                    ' Code is upper-cased, so VarInd must be given in upper case to be recognized;
                    ' its value is put in as text.
                    If Arreglo(Puntero) = VarInd Then Arreglo(Puntero) = CStr(X)

                    'Al Salir del while, el puntero apunta al primer caracter que no es letra
                    'Aumentamos el puntero del arreglo y seguimos
                    Puntero += 1

                Case "0" To "9", "."

                    'Lo Primero es determinar si se trata de una constante numerica:
                    'Las constantes pueden ser de likes los siguientes:
                    '        .000
                    '       0.000
                    '      00.000
                    '     000.000
                    '     000. ???
                    'O sea, son sucesiones que cumplen Numero+ {+.+numero+}
                    'Se puede tambien deducir que los numeros no son ni negativos ni positivos, son
                    'absolutos

                    k = 0
                    ElChar = Mid(Code, i, 1)
                    ' Digits and dots form one number, and a second dot ends the evaluation with
                    ' Numero_Invalido.
                    While ElChar Like "[0-9.]"

                        If ElChar = "." Then
                            k += 1

                            'Si hay más de un punto decimal, entonces se trata
                            'de un numero invalido:
                            If k > 1 Then

                                'Declaramos el error y salimos:
                                ErrorInfo = TipErrorEvaluar.Numero_Invalido
                                Evaluar = ErrorInfo
                                Exit Function

                            End If
                        End If

                        'Lo almacenamos:
                        Arreglo(Puntero) = Arreglo(Puntero) & ElChar

                        'Actualizamos la posición del puntero i
                        i += 1
                        ElChar = Mid(Code, i, 1)
                    End While

                    ' Val reads the number text and CStr writes it back in the current culture's
                    ' format, which CDbl reads in the reduction passes.
                    Arreglo(Puntero) = CStr(Val(Arreglo(Puntero)))

                    'El constructor de numeros sube de nivel entonces:
                    Puntero += 1

                ' Parentesis tracks nesting depth and must be back to zero once the whole text is
                ' read.
                Case "^", "*", "/", "(", ")"
                    Arreglo(Puntero) = Temp
                    If Arreglo(Puntero) = "(" Then Parentesis += 1
                    If Arreglo(Puntero) = ")" Then Parentesis -= 1
                    i += 1
                    Puntero += 1

                Case "-"
                    ' A minus right after an operator or "(" is unary and becomes the NEG token;
                    ' anywhere else it is subtraction.
                    If Arreglo(Puntero - 1) = "+" Or Arreglo(Puntero - 1) = "-" _
                    Or Arreglo(Puntero - 1) = "^" Or Arreglo(Puntero - 1) = "*" _
                    Or Arreglo(Puntero - 1) = "/" Or Arreglo(Puntero - 1) = "(" _
                    Or Arreglo(Puntero - 1) = "MOD" Then

                        Arreglo(Puntero) = "NEG"

                    Else

                        Arreglo(Puntero) = "-"

                    End If
                    i += 1
                    Puntero += 1

                Case "+"

                    ' A plus in those same positions is unary and is simply dropped, since it
                    ' changes nothing.
                    If Arreglo(Puntero - 1) <> "+" And _
                       Arreglo(Puntero - 1) <> "-" And _
                       Arreglo(Puntero - 1) <> "^" And _
                       Arreglo(Puntero - 1) <> "*" And _
                       Arreglo(Puntero - 1) <> "/" And _
                       Arreglo(Puntero - 1) <> "(" And _
                       Arreglo(Puntero - 1) <> "MOD" Then

                        Arreglo(Puntero) = "+"
                        Puntero += 1
                    End If
                    i += 1

                Case " "
                    i += 1

                ' Any other character, such as a comma, stops the evaluation with
                ' Termino_No_Identificado.
                Case Else
                    'Se ha encontrado algún error en el codigo de la cadena
                    ErrorInfo = TipErrorEvaluar.Termino_No_Identificado
                    Exit Function
            End Select

        End While

        'Comprobar que la cuenta de parentesis es cero
        If Not Parentesis = 0 Then
            ErrorInfo = TipErrorEvaluar.Parentesis_no_Cerrados
            Exit Function
        End If

        'Inicia el proceso de evaluación del arreglo y la lista de operadores.
        'Aquí buscamos paréntesis:

        NumPo = CShort(Puntero - 1)

        ' Each round reduces one innermost group: the last "(" before the first ")" bounds a group
        ' with no parentheses inside.
        Do

            For i = 1 To NumPo
                If Arreglo(i) = "(" Then puntero1 = i
                If Arreglo(i) = ")" Then Puntero2 = i : Exit For
            Next

            ' Six passes over the group apply precedence: functions, then ^, then unary minus,
            ' then * and /, then MOD, then + and -. Within each pass, operators are applied left
            ' to right.
            For Operador = 1 To 6
                i = puntero1
                Do

                    '' seccion de funciones comunes
                    k = 0

                    Select Case Operador

                        Case 1
                            ' A function token applies to the single value after it. Inner groups
                            ' are reduced first, so in SIN(X) the argument is already one value
                            ' when SIN is reached, and k = 1 removes that argument.
                            If Arreglo(i) = "SIN" Then
                                If Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i) = Math.Sin(CDbl(Arreglo(i + 1)))
                                k = 1
                            End If

                            If Arreglo(i) = "COS" Then
                                If Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i) = Math.Cos(CDbl(Arreglo(i + 1)))
                                k = 1
                            End If

                            If Arreglo(i) = "TAN" Then
                                If Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i) = Math.Tan(CDbl(Arreglo(i + 1)))
                                k = 1
                            End If

                            If Arreglo(i) = "ASIN" Then
                                If Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i) = Math.Asin(CDbl(Arreglo(i + 1)))
                                k = 1
                            End If

                            If Arreglo(i) = "ACOS" Then
                                If Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i) = Math.Acos(CDbl(Arreglo(i + 1)))
                                k = 1
                            End If

                            If Arreglo(i) = "ATAN" Then
                                If Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i) = Math.Atan(CDbl(Arreglo(i + 1)))
                                k = 1
                            End If

                            If Arreglo(i) = "EXP" Then
                                If Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i) = Math.Exp(CDbl(Arreglo(i + 1)))
                                k = 1
                            End If

                            If Arreglo(i) = "LN" Then
                                If Check(Arreglo(i + 1)) OrElse CDbl(Arreglo(i + 1)) < 0 Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i) = Math.Log(CDbl(Arreglo(i + 1)))
                                k = 1
                            End If

                            If Arreglo(i) = "LOG" Then
                                If Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                ' LOG rejects zero and negative arguments with Numero_Invalido.
                                If Not (CDbl(Arreglo(i + 1)) > 0) Then
                                    ErrorInfo = TipErrorEvaluar.Numero_Invalido
                                    Exit Function
                                End If
                                Arreglo(i) = Math.Log10(CDbl(Arreglo(i + 1)))
                                k = 1
                            End If

                            If Arreglo(i) = "RND" Then
                                If Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                ' Rnd follows its usual rules for the argument: negative repeats a
                                ' seeded value, zero repeats the last value and positive gives the
                                ' next one.
                                Arreglo(i) = Rnd(CSng(Arreglo(i + 1)))
                                k = 1
                            End If

                            If Arreglo(i) = "SGN" Then
                                If Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i) = Math.Sign(CDbl(Arreglo(i + 1)))
                                k = 1
                            End If

                            If Arreglo(i) = "SQR" Then
                                If Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i) = Math.Sqrt(CDbl(Arreglo(i + 1)))
                                k = 1
                            End If

                            If Arreglo(i) = "INT" Then
                                If Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i) = Int(CDbl(Arreglo(i + 1)))
                                k = 1
                            End If

                            If Arreglo(i) = "ABS" Then
                                If Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i) = Math.Abs(CDbl(Arreglo(i + 1)))
                                k = 1
                            End If


                        Case 2
                            If Arreglo(i) = "^" Then
                                ' A negative exponent arrives as ^ NEG value, so it is handled
                                ' here before unary minus, and k = 3 removes the three tokens
                                ' after the base: 2 ^ NEG 1 gives 0.5.
                                If Arreglo(i + 1) = "NEG" Then
                                    If Check(Arreglo(i - 1)) Or Check(Arreglo(i + 2)) Then
                                        ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                        Exit Function
                                    End If
                                    Arreglo(i - 1) = Math.Pow(CDbl(Arreglo(i - 1)), -CDbl(Arreglo(i + 2)))
                                    k = 3

                                Else

                                    If Check(Arreglo(i - 1)) Or Check(Arreglo(i + 1)) Then
                                        ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                        Exit Function
                                    End If

                                    Arreglo(i - 1) = Math.Pow(CDbl(Arreglo(i - 1)), CDbl(Arreglo(i + 1)))
                                    k = 2

                                End If

                            End If

                        Case 3
                            If Arreglo(i) = "NEG" Then
                                If Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i) = -CDbl(Arreglo(i + 1))
                                k = 1
                            End If

                        Case 4
                            If Arreglo(i) = "*" Then
                                If Check(Arreglo(i - 1)) Or Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                ' A binary result is written over the left operand, and k = 2
                                ' removes the operator and the right operand.
                                Arreglo(i - 1) = CDbl(Arreglo(i - 1)) * CDbl(Arreglo(i + 1))
                                k = 2
                            End If

                            If Arreglo(i) = "/" Then
                                If Check(Arreglo(i - 1)) Or Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i - 1) = CDbl(Arreglo(i - 1)) / CDbl(Arreglo(i + 1))
                                k = 2
                            End If

                        Case 5
                            If Arreglo(i) = "MOD" Then
                                If Check(Arreglo(i - 1)) Or Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i - 1) = CDbl(Arreglo(i - 1)) Mod CDbl(Arreglo(i + 1))
                                k = 2
                            End If

                        Case 6
                            If Arreglo(i) = "+" Then
                                If Check(Arreglo(i - 1)) Or Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                ' Addition parses its operands with ValNum instead of CDbl.
                                Arreglo(i - 1) = CStr(ValNum(Arreglo(i - 1)) + ValNum(Arreglo(i + 1)))
                                k = 2
                            End If

                            If Arreglo(i) = "-" Then
                                If Check(Arreglo(i - 1)) Or Check(Arreglo(i + 1)) Then
                                    ErrorInfo = TipErrorEvaluar.Tipo_Dato_No_Identificado
                                    Exit Function
                                End If
                                Arreglo(i - 1) = CDbl(Arreglo(i - 1)) - CDbl(Arreglo(i + 1))
                                k = 2
                            End If


                    End Select


                    'Contraccion del arreglo y los operadores sobrantes si hubo
                    'que reducir alguna operacion:
                    If k <> 0 Then
                        ' k = 1 keeps the function's slot and drops the next one; k = 2 or 3 drops
                        ' from the operator's own slot, because the result sits to its left.
                        If k = 1 Then Desde = CShort(i + 1)
                        If k = 2 Or k = 3 Then Desde = i


                        For Puntero = Desde To NumPo
                            Arreglo(Puntero) = Arreglo(Puntero + k)
                        Next
                        ' Both the token count and the group's closing index move left by the
                        ' number of removed tokens.
                        NumPo -= k
                        Puntero2 -= k
                        ' i steps back so that, after the increment below, the scan resumes at the
                        ' merged value and operations can chain, as in 2*3*4.
                        i -= k
                    End If

                    'Avanzamos al siguiente término:
                    i += CShort(1)

                    If Err.Number Then

                        'Si hubiese error en esta implementacion (i no se permite ese error):
                        If Check(Arreglo(i)) Then Arreglo(i) = CStr(0)

                        ErrorInfo = CType(Err.Number, TipErrorEvaluar)

                        Err.Clear()

                    End If

                    'Evaluar que i sea menor o igual que el indice final:
                Loop While i <= Puntero2

            Next Operador

            'Si Puntero1 < k <  Puntero2 entonces hubo problema
            If Puntero2 - puntero1 > 2 _
            Or Check(Arreglo(puntero1 + 1)) Then
                ' A reduced group must be exactly "(", one numeric value and ")"; anything else
                ' left over is reported as Numero_Invalido.
                ErrorInfo = TipErrorEvaluar.Numero_Invalido
                Exit Function

            End If

            'Reemplazo
            Arreglo(puntero1) = Arreglo(puntero1 + 1)

            ' The value replaces the "(" and everything after it shifts left by two, which removes
            ' the value's old slot and the ")".
            For k = puntero1 + 1 To NumPo
                Arreglo(k) = Arreglo(k + 2)
            Next

            NumPo -= CShort(2)

        Loop While NumPo > 1
        ' Once a single token remains it is the result, read with CDbl.
        Evaluar = CDbl(Arreglo(1))

    End Function

    ''' <summary>
    ''' Returns True when TestData cannot be converted to a Double in the current culture and False
    ''' when it can, so True means the token is not a number.
    ''' </summary>
    Public Function Check(ByVal TestData As String) As Boolean
        Dim temp As Double

        Try
            temp = CDbl(TestData)
            Check = False

        Catch E As Exception
            Return True

        End Try

    End Function

    'Tipos de errores que puede ocurrir en el momento de evaluar una formula:
    Public Enum TipErrorEvaluar As Short
        ''' <summary>
        ''' Zero means success, and every error code is negative.
        ''' </summary>
        Ninguno = 0
        Numero_Invalido = -1
        Termino_No_Identificado = -2
        Parentesis_no_Cerrados = -3
        Tipo_Dato_No_Identificado = -4
    End Enum

End Module
