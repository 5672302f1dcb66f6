' Lets the user pick a seismicity class for a region. Inicializar first checks that every
' attenuation model index of the region is assigned and in range, and returns False if one is not.
' Otherwise it builds one radio button per class in the seismicity factory, and disables classes
' that the attenuation models report as incoherent with the region's geometry. Call Inicializar
' before showing the form; OK then stores the checked class in selectedClass.
Imports Crisis2008, Crisis2008.GeneralClasses, Crisis2008.NewAttenuation.AttenuationInterfaces
Public Class frmClaseSismicidad
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Stays empty after Cancel, or after OK with no button checked.
  ''' </summary>
  Public selectedClass As String = ""

  Public Function Inicializar(ByVal presentClassName As String, ByVal Reg As RegionSismo, ByVal Atmods() As IAttenuationModel) As Boolean
    Dim offset As New Point(66, 37)
    Dim oldRadio As New List(Of String)
    ' Names are gathered first and removed afterwards because Controls cannot change while it is
    ' being enumerated; this lets Inicializar be called again on the same form.
    For Each ctrl As Control In Me.Controls
      If TypeOf ctrl Is RadioButton Then oldRadio.Add(ctrl.Name)
    Next
    For Each rad As String In oldRadio
      Me.Controls.RemoveByKey(rad)
    Next
    'Make a list of archatiotypes allowed in this region
    Dim sourceTyp As NewSourceGeometry.IGeometry
    Dim modeloAtt As Integer
    Dim AllowedGeomChoices As New ArrayList
    ' Imo holds one model index per entry 0 to Npolate; values of 0 or less are unassigned and
    ' values above UBound(Atmods) have no model, so any such entry stops the dialog.
    For ir As Integer = 0 To Reg.Npolate
      modeloAtt = Reg.Imo(ir)
      Select Case modeloAtt
        Case Is <= 0
          AllowedGeomChoices.Add("Impossible to check geom/seism/att because an attenuation model has not been assigned to region " & Reg.NombreReg & " or to one of its special attenuation regions")
        Case Is > UBound(Atmods)
          AllowedGeomChoices.Add("Region " & Reg.NombreReg & " or one of its special attenuation regions has been assigned an attenuation model index that does not exist (" & modeloAtt & ")")
      End Select
    Next
    If AllowedGeomChoices.Count > 0 Then
      MsgBox("Please assign attenuation models to the region and all its special attenuation regions")
      Return False
    End If
    sourceTyp = NewSourceGeometry.GeometryFactory.getGeometry(Reg.GeometryShortName)
    For Each aSeismicClass As DictionaryEntry In Seismicity.SeismicityFactory.ClasesIncluidas
      Dim seism As Seismicity.Iseismicity = Seismicity.SeismicityFactory.getSeismicity(aSeismicClass.Key.ToString())
      ' The list is reused here to gather incoherency messages for this class; any message at all
      ' disables its button.
      AllowedGeomChoices.Clear()
      For ir As Integer = 0 To Reg.Npolate
        modeloAtt = Reg.Imo(ir)
        ' The check above guarantees every positive index is valid, so Atmods can be indexed
        ' directly.
        If modeloAtt > 0 Then AllowedGeomChoices.AddRange(DirectCast(Atmods(modeloAtt), IOuterAttenuationModel).CheckCoherencyGeometrySeismicityAttenuation(sourceTyp, seism, True))
      Next
      Dim rad As New RadioButton
      rad.Name = aSeismicClass.Key.ToString
      rad.Text = aSeismicClass.Key.ToString()
      rad.AutoSize = True
      If aSeismicClass.Key.ToString = presentClassName Then rad.Checked = True
      If AllowedGeomChoices.Count > 0 Then
        rad.Enabled = False
        rad.Text = rad.Text & " (Not allowed for geometry " & Reg.GeometryShortName & ")"
      End If
      Me.Controls.Add(rad)
      rad.Location = offset
      ' Buttons stack 5 px apart from (66,37); for example, with 17 px buttons the tops fall at
      ' 37, 59, 81.
      offset.Y += rad.Height + 5
    Next
    Me.Height = offset.Y + 70
    Return True
  End Function

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    selectedClass = ""
    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

  Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
    selectedClass = ""
    For Each ctrl As Control In Me.Controls
      If TypeOf ctrl Is RadioButton Then
        Dim myrad As RadioButton = DirectCast(ctrl, RadioButton)
        ' Name holds the bare class key, unlike Text, which may carry the "Not allowed" suffix.
        If myrad.Checked Then selectedClass = myrad.Name
      End If
    Next
    Me.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub
End Class
