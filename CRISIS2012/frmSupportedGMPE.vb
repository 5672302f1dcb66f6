' Shows every attenuation model registered in the factory's dictionary in a grid, one row per
' entry, with its class name, short name, tectonic region and the first two dotted parts of its
' key, and colors each row's text by region. On load the grid is sized to the dictionary count
' first. It is then filled row by row as the enumerator advances, with a counter giving the row
' index. The button only closes the form.
Imports Crisis2008.NewAttenuation.AttenuationInterfaces
Imports Crisis2008.Enumeraciones.Enumeraciones
Public Class frmSupportedGMPE

    Private Sub frmSupportedGMPE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer = 0
        ' The rows must exist before the loop, because cells are addressed by the row counter i
        ' rather than added.
        DataGridView1.RowCount = AttenuationModelFactory.clasesIncluidas.Count
        Label1.Text = "Number of models supported: " & DataGridView1.RowCount
        Dim enumeralClases As IDictionaryEnumerator = AttenuationModelFactory.clasesIncluidas.GetEnumerator
        Dim claseActual As DictionaryEntry = Nothing
        Dim nombre() As String
        Dim j As Integer
        Dim modelo As IAttenuationModel
        Dim colorFila As Color
        While enumeralClases.MoveNext
            claseActual = CType(enumeralClases.Current, DictionaryEntry)
            ' The key is split on dots, so "A.B.C" puts "C" in column 0 and "A.B" in column 3. A
            ' key with fewer than two segments would make nombre(1) fall out of range.
            nombre = claseActual.Key.ToString.Split("."c)
            j = UBound(nombre)
            ' A model instance is built for each key and cast to IInnerAttenuationModel to read
            ' its short name and region.
            modelo = AttenuationModelFactory.getAttenuationModel(claseActual.Key.ToString)
            DataGridView1.Item(0, i).Value = nombre(j)
            DataGridView1.Item(1, i).Value = (CType(modelo, IInnerAttenuationModel)).ShortName
            DataGridView1.Item(2, i).Value = (CType(modelo, IInnerAttenuationModel).TectonicRegion).ToString
            DataGridView1.Item(3, i).Value = nombre(0) & "." & nombre(1)
            ' Only the first matching Case runs, so Stable_Continental gives Firebrick, Subduction
            ' Navy, Volcanic Orange, Active_Shallow_Crustal Brown, and any other region Black.
            Select Case CType(modelo, IInnerAttenuationModel).TectonicRegion
                Case Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime.Stable_Continental
                    colorFila = Color.Firebrick
                Case Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime.Subduction
                    colorFila = Color.Navy
                Case Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime.Volcanic
                    colorFila = Color.Orange
                Case Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime.Active_Shallow_Crustal
                    colorFila = Color.Brown
                Case Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime.Stable_Continental
                    colorFila = Color.Blue
                Case Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime.Active_Shallow_Crustal
                    colorFila = Color.RoyalBlue
                Case Crisis2008.Enumeraciones.Enumeraciones.TectonicRegime.Stable_Continental
                    colorFila = Color.Red
                Case Else
                    colorFila = Color.Black
            End Select
            ' The color goes on the row's default style, so it applies to all four cells.
            DataGridView1.Rows.Item(i).DefaultCellStyle.ForeColor = colorFila
            i = i + 1
        End While
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
