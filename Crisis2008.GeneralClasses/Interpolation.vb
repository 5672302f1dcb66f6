Public Class Interpolation


    ''' <summary>
    ''' Returns the intensity whose exceedance equals Te, reading X as the natural log of intensity
    ''' and Y as exceedance values, using indices 1 to Na only. Nbin is 0 when interpolated, 1 when
    ''' extrapolated or capped, and 2 when the table is unusable, with 0 returned.
    ''' </summary>
    Public Shared Function AInterpola(ByVal X() As Double, _
                      ByVal Y() As Double, _
                      ByVal Na As Integer, _
                      ByVal Te As Double, _
                      ByRef Nbin As Integer) As Double

        Dim X1 As Double
        Dim X2 As Double
        Dim Y1 As Double
        Dim Y2 As Double
        Dim M As Double
        Dim A As Double
        Dim I As Integer
        Dim J As Integer
        Dim K1 As Integer
        Dim I1 As Integer
        Dim I2 As Integer
        'las variables con estas letras se usan para loops así que
        'no se pueden llamar con "Equals"
        Nbin = 0
        ' A first value at or below zero leaves no segment to work with, so the call reports
        ' invalid.
        If Y(1) <= 0 Then
            Nbin = 2
            A = 0.0
            Exit Function
        End If

        ' K1 is the last index before the first Y at or below zero. It stays Na when every Y is
        ' positive.
        K1 = Na
        For J = 1 To Na
            If Y(J) <= 0 Then
                K1 = J - 1
                Exit For
            End If
        Next

        ' At least two positive points are needed to form a segment.
        If K1 <= 1 Then
            Nbin = 2
            A = 0
            Exit Function
        End If

        ' The curve is taken to fall as X rises. A target at or above Y(1) is extrapolated from
        ' the first segment, and one below Y(K1) from the last.
        If Y(1) <= Te Then
            Nbin = 1
            I1 = 1
            I2 = 2
        Else
            If Y(K1) > Te Then
                Nbin = 1
                I1 = K1 - 1
                I2 = K1
            Else
                Nbin = 0
                ' The first point at or below Te closes the segment, so Te lies between Y(J-1) and
                ' Y(J).
                For J = 2 To K1
                    If Y(J) <= Te Then
                        I1 = J - 1
                        I2 = J
                        Exit For
                    End If
                Next
            End If
        End If
        
        Y1 = Y(I1)
        Y2 = Y(I2)
        X1 = X(I1)
        X2 = X(I2)

        If Y2 <= 0 Then
            A = Math.Exp(X2)
            Nbin = 1
        Else
            If Y1 <= 0 Then
                A = Math.Exp(X1)
                Nbin = 1
            Else
                Y1 = Math.Log(Y1)
                Y2 = Math.Log(Y2)

                ' The interpolation is straight in log Y against X. A flat segment gives M = 0,
                ' which the next test keeps out of the division.
                M = (Y2 - Y1) / (X2 - X1)

                If Y1 = Y2 Then
                    A = X1
                Else
                    A = X1 + (Math.Log(Te) - Y1) / M
                End If

                ' Results past X2 are held at X2, so extrapolation below the last exceedance never
                ' goes beyond the last intensity. Extrapolation above Y(1) is not held. For
                ' example, X = ln 0.1 and ln 0.2, Y = 0.01 and 0.001, Te = 0.005 gives M = -3.32,
                ' A = -2.094 and an intensity of 0.123.
                If A > X2 Then
                    A = Math.Exp(X2)
                Else
                    A = Math.Exp(A)
                End If
            End If
        End If

        AInterpola = A

    End Function

    'XDADO
    'Dado un array y de pares X,y y un valor de Y se pide
    'que devuelva un valor de X por interpolacion ,eso se 
    'consigue recorriendo el array Y hasta que se encuentre la
    'que nos sitúe el valor y, entre 2 valores de Y(i), Y(i-1).

    'No se ahce una interpolación a idénticos valores de Y.    


    Public Shared Function InterpolaSacaX(ByVal x() As Double, _
                                     ByVal Y() As Double, _
                                     ByVal N As Integer, _
                                     ByVal YDado As Double, _
                                     ByVal BanLogX As Boolean, _
                                     ByVal BanLogY As Boolean, _
                                     ByRef Resultado As Short) As Double

        Dim X1 As Double
        Dim X2 As Double
        Dim Y1 As Double
        Dim Y2 As Double
        Dim m As Double
        Dim B As Double
        Dim I As Integer
        InterpolaSacaX = 0
        Resultado = 1 'puesto aquí se pueden poner dentro de Exit Function
        '0.-resultado normal
        '1.-error se sale con resultado=0.0
        '2.-error no existe valor dentro de ese rango.

        'Si hay un decremento brusco habría una irregularidad.

        For I = 2 To N
            ' The product is zero or negative only when YDado lies between Y(I-1) and Y(I), ends
            ' included. Either direction of the curve works, and the first such pair wins.
            If (YDado - Y(I)) * (YDado - Y(I - 1)) <= 0 Then
                'con esto nos aseguramos que (X3-X1)*(X3-X2)<0
                Try
                    If BanLogX = True Then
                        X1 = Math.Log(x(I - 1))
                        X2 = Math.Log(x(I))
                    Else
                        X1 = x(I - 1)
                        X2 = x(I)
                    End If
                    If BanLogY = True Then
                        If Y(I - 1) <= 0 Or Y(I) <= 0 Then
                            Resultado = 1
                            InterpolaSacaX = 0.0
                            Exit Function
                        Else
                            Y1 = Math.Log(Y(I - 1))
                            Y2 = Math.Log(Y(I))
                            B = Math.Log(YDado)
                        End If
                    Else
                        Y1 = Y(I - 1)
                        Y2 = Y(I)
                        B = YDado
                    End If
                    m = (Y2 - Y1) / (X2 - X1)
                Catch ex As Exception
                    Resultado = 1
                    InterpolaSacaX = 0.0
                    Exit Function
                End Try               
                ' For example, linear x = 1 and 2, Y = 10 and 20, YDado = 15 gives 1.5. A YDado
                ' equal to Y(I-1) returns x(I-1).
                If Y1 = Y2 Then
                    InterpolaSacaX = X1
                Else
                    InterpolaSacaX = X1 + (B - Y1) / m
                End If
                If BanLogX = True Then
                    InterpolaSacaX = Math.Exp(InterpolaSacaX)
                End If
                Resultado = 0
                Exit Function
            End If
        Next I

        ' No pair brackets YDado, so the call returns 0 with Resultado left at 1.
        InterpolaSacaX = 0


    End Function
    'YDADA
    'Dado un array x de pares x,Y y un valor de X se pide
    'que devuelva un valor de Y por interpolacion ,eso se 
    'consigue recorriendo el array X hasta que se encuentre la
    'que nos sitúe el valor x, entre 2 valores de X(i), X(i-1).

    'No se ahce una interpolación si hay huecos.     

    'Las variables son las mismas que antes ,evidentemente habria
    'que meter primero la variable x, y la y
    'Resultado puede ser
    '0.-resultado normal
    '1.-error se sale con resultado=0.0
    '2.-error no existe valor dentro de ese rango.
    'Si hay un decremento brusco habría una irregularidad.


    Public Shared Function InterpolaSacaY(ByVal x() As Double, _
                                 ByVal Y() As Double, _
                                 ByVal N As Integer, _
                                 ByVal XDada As Double, _
                                 ByVal BanLogX As Boolean, _
                                 ByVal BanLogY As Boolean, _
                                 ByRef Resultado As Short) As Double
        Dim X1 As Double
        Dim X2 As Double
        Dim Y1 As Double
        Dim Y2 As Double
        Dim m As Double
        Dim B As Double
        Dim A As Double
        Dim I As Integer
        InterpolaSacaY = 0
        Resultado = 1

        For I = 2 To N
            ' Same bracketing test as InterpolaSacaX, applied to X.
            If (XDada - x(I)) * (XDada - x(I - 1)) <= 0 Then
                'con esto nos aseguramos que (X3-X1)*(X3-X2)<0
                Try
                    If BanLogX = True Then
                        X1 = Math.Log(x(I - 1))
                        X2 = Math.Log(x(I))
                        B = Math.Log(XDada)
                    Else
                        X1 = x(I - 1)
                        X2 = x(I)
                        B = XDada
                    End If
                    If BanLogY = True Then
                        If Y(I - 1) = 0 Or Y(I) = 0 Then
                            Resultado = 1
                            InterpolaSacaY = 0.0
                            Exit Function
                        Else
                            Y1 = Math.Log(Y(I - 1))
                            Y2 = Math.Log(Y(I))
                        End If
                    Else
                        Y1 = Y(I - 1)
                        Y2 = Y(I)
                    End If
                    m = (Y2 - Y1) / (X2 - X1)

                Catch ex As Exception
                    Resultado = 1
                    InterpolaSacaY = 0.0
                    Exit Function
                End Try
                ' For example, with both log flags set, x = 0.1 and 0.2, Y = 0.01 and 0.001, and
                ' XDada = 0.1414 sits midway in log x. The result is about 0.00316.
                InterpolaSacaY = Y1 + (B - X1) * m
                If BanLogY = True Then InterpolaSacaY = Math.Exp(InterpolaSacaY)

                Resultado = 0
                Exit Function
            End If
        Next I
        'no hubiera habido interpolacion posible
        InterpolaSacaY = 0.0
        Resultado = 1
    End Function

    ''' <summary>
    ''' Returns the exceedance value at intensity Acel from a table whose X holds natural logs of
    ''' intensity. Nbin has the same meaning as in AInterpola.
    ''' </summary>
    Public Shared Function Acte(ByVal X() As Double, _
                    ByVal Y() As Double, _
                    ByVal Na As Integer, _
                    ByVal Acel As Double, _
                    ByRef Nbin As Integer) As Double

        Dim X1 As Double
        Dim X2 As Double
        Dim Y1 As Double
        Dim Y2 As Double
        Dim m As Double
        Dim B As Double
        Dim I As Integer
        Dim J As Integer
        Dim K1 As Integer
        Dim I1 As Integer
        Dim I2 As Integer
        Dim XX As Double

        Nbin = 0

        ' The log of Acel is needed, so zero or negative accelerations are invalid.
        If (Y(1) <= 0) Or (Acel <= 0) Then
            Acte = 0.0
            Nbin = 2
            Exit Function
        Else
            XX = Math.Log(Acel)
        End If

        K1 = Na
        For J = 1 To Na
            If Y(J) <= 0 Then
                K1 = J - 1
                Exit For
            End If
        Next

        If K1 <= 1 Then
            Acte = 0.0
            Nbin = 2
            Exit Function
        End If

        ' Values outside X(1) to X(K1) are extrapolated from the end segments. The scan assumes X
        ' rises.
        If XX < X(1) Then
            Nbin = 1
            I1 = 1
            I2 = 2
        Else
            If XX > X(K1) Then
                Nbin = 1
                I1 = K1 - 1
                I2 = K1
            Else
                Nbin = 0
                For J = 2 To K1
                    If XX <= X(J) Then
                        I1 = J - 1
                        I2 = J
                        Exit For
                    End If
                Next
            End If
        End If
        Y1 = Y(I1)
        Y2 = Y(I2)
        X1 = X(I1)
        X2 = X(I2)


        If Y2 <= 0 Then
            Acte = Y(I2) : Nbin = 1
        ElseIf Y1 <= 0 Then
            Acte = Y(I1) : Nbin = 1
        Else
            Y1 = Math.Log(Y1)
            Y2 = Math.Log(Y2)
            m = (Y2 - Y1) / (X2 - X1)
            If Y1 = Y2 Then
                Acte = Math.Exp(Y1)
            Else
                Acte = Math.Exp((XX - X1) * m + Y1)
            End If
        End If
        ' The result is capped at 1, since it is read as an exceedance value.
        If Acte > 1 Then Acte = 1


    End Function

End Class

Structure DissHazardResults
    Public A As Double

End Structure

Public Enum SourcesToDraw
    None = 0
    Active = 1
    Range = 2
    Selection = 3
    All = 4
End Enum
