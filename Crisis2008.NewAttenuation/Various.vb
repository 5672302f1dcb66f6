' Checks that the separator the runtime uses when turning numbers into text matches the current
' culture's setting.
Imports Crisis2008.Seismicity
Imports WELTEZO.RandomFunctions

Public Module Various

    Public Function OurDecimalSeparator() As String
        Dim DecimalSeparatorInSystemSettings As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ' CStr(1.1) yields "1.1" or "1,1", so the character at index 1 is the separator in use.
        Dim DecimalSeparatorInThisModule As String = CStr(1.1).Trim.Substring(1, 1)

        If Not DecimalSeparatorInSystemSettings = DecimalSeparatorInThisModule Then
            Throw New InvalidCastException("Something is wrong with the decimal separators")
        Else
            Return DecimalSeparatorInThisModule
        End If

    End Function

End Module
