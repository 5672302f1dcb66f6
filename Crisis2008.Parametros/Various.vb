Imports System.Globalization

Public Module Various

    ''' <summary>
    ''' Determines what is the decimal separator in the current culture information
    ''' </summary>
    ''' <returns>The value of the decimal separator</returns>
    ''' <remarks>In some case the decimal separator is not connected to the culture Information, so is safer to launch an
    ''' exception instead of giving a wrong result
    ''' </remarks>
    Public Function OurDecimalSeparator() As String

        'First Make sure that the current genuine decimal separator is the same that current culture Info Decimal Separator
        Dim curSeparator As String = CultureInfo.CurrentCulture.NumberFormat().NumberDecimalSeparator
        ' CStr formats with the current culture, giving "1.1" or "1,1", so character 1 is the
        ' separator. A separator longer than one character never matches and throws.
        Dim newSeparator As String = CStr(1.1).Trim.Substring(1, 1)

        If curSeparator <> newSeparator Then
            Throw New InvalidCastException("Something is wrong with the decimal separators")
        End If

        Return newSeparator
    End Function

End Module
