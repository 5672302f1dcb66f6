Imports System.IO
Imports WELTEZO.MetadatosCAPRA
Imports Xunit

Public Class MetadatosCAPRATests
    ''' <summary>
    ''' Every property here is set and read by name through CallByName, each holding its own name
    ''' plus "ñ" and CRLF, so non-ASCII text and line breaks must survive.
    ''' </summary>
    Private Shared ReadOnly Nombres() As String = {"Title", "Abstract", "IndividualName", "Organization", "PositionName", _
        "Phone", "Fax", "Address", "City", "AdministrativeArea", "ZipCode", "Country", "Email", "KeyWord", _
        "AccessConstrains", "UseConstrains", "Language", "CharacterSet", "Url"}

    ''' <summary>Metadata written inside an AME head is read back whole, at the same stream position.</summary>
    <Fact>
    Public Sub BinarioIdaYVuelta()
        Dim md As New MetaDatosCAPRA
        For Each n As String In Nombres
            CallByName(md, n, CallType.Let, n & " ñ" & vbCrLf)
        Next
        ' -10^20 and 0.1 + 0.2, which is not exactly 0.3, check that bounds round-trip as exact
        ' doubles.
        md.NorthBound = 21.5 : md.SouthBound = -10 ^ 20 : md.WestBound = -99.25 : md.EastBound = 0.1 + 0.2
        md.NumInt = 3
        ' As frmCAPRA does: one variable, changed and assigned to each intensity.
        Dim mdi As New MDIntensidades
        For k = 1 To 3
            mdi.Descripcion = "T=" & k
            mdi.Unidades = "cm/s2 " & k
            md.Intensidades(k) = mdi
        Next

        Dim ms As New MemoryStream
        Dim bw As New BinaryWriter(ms)
        ' The leading string and the trailing Int32 bracket the metadata, so reading 12345 next
        ' proves leerBinario consumed exactly its own bytes.
        bw.Write("AMEParametrico2012")
        md.escribirBinario(bw)
        bw.Write(12345)
        ms.Position = 0
        Dim br As New BinaryReader(ms)
        Assert.Equal("AMEParametrico2012", br.ReadString)
        Dim leido As New MetaDatosCAPRA
        Assert.True(leido.leerBinario(br))
        Assert.Equal(12345, br.ReadInt32)

        For Each n As String In Nombres
            Assert.Equal(n & " ñ" & vbCrLf, CStr(CallByName(leido, n, CallType.Get)))
        Next
        Assert.Equal({21.5, -10 ^ 20, -99.25, 0.1 + 0.2}, {leido.NorthBound, leido.SouthBound, leido.WestBound, leido.EastBound})
        Assert.Equal(3, leido.NumInt)
        For k = 1 To 3
            Assert.Equal("T=" & k, leido.Intensidades(k).Descripcion)
            Assert.Equal("cm/s2 " & k, leido.Intensidades(k).Unidades)
        Next

        ' A stream cut short does not hold the metadata.
        Dim corto As New MemoryStream(ms.ToArray, 0, CInt(ms.Length) - 10)
        corto.Position = 0
        Dim rc As New BinaryReader(corto)
        rc.ReadString()
        Assert.False(New MetaDatosCAPRA().leerBinario(rc))
    End Sub
End Class
