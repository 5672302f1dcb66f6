Imports Crisis2008.GeneralClasses

Public Class frmRuptureParameters
    Private ruptureType As Crisis2008.Enumeraciones.Enumeraciones.TipoRuptura
    Public K1 As Double
    Public K2 As Double
    Public cancelo As Boolean = False
    ''' <summary>
    ''' Must be called before the form loads, because Load fills the list from ruptureType; it also
    ''' sets the cancel flag, which only Select clears.
    ''' </summary>
    Public Sub Initialize(ByVal rupType As Crisis2008.Enumeraciones.Enumeraciones.TipoRuptura)
        Me.ruptureType = rupType
        Me.cancelo = True
    End Sub

    Private Sub OK(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim icASRMdo As Integer
        ' SelectedIndex is -1 when nothing is selected, so adding 1 gives 0 and the next line
        ' falls back to the first relation; the coefficient tables are read from index 1.
        icASRMdo = comboOptions.SelectedIndex + 1
        If icASRMdo <= 0 Then icASRMdo = 1
        ' Any other rupture type leaves K1 and K2 at their previous values.
        Select Case ruptureType
            Case Crisis2008.Enumeraciones.Enumeraciones.TipoRuptura.Area
                K1 = RuptureParameters.K1(icASRMdo)
                K2 = RuptureParameters.K2(icASRMdo)
            Case Crisis2008.Enumeraciones.Enumeraciones.TipoRuptura.Line
                K1 = RuptureParameters.K3(icASRMdo)
                K2 = RuptureParameters.K4(icASRMdo)
        End Select
        cancelo = False
        Me.Close()
    End Sub

    Private Sub Cancelar(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        cancelo = True
        Me.Close()
    End Sub

    Private Sub Carga(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ====================================================================================================
        '           Acciones previas a la carga del formulario
        ' ====================================================================================================
        'Selección de los parámatros de ayuda
        Me.hlp.HelpNamespace = HelpConstants.HELPNAMESPACE
        Me.hlp.SetHelpKeyword(Me, CStr(13))
        Me.hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        Me.hlp.SetShowHelp(Me, True)

        ' ====================================================================================================
        '   Carga de las relaciones asociadas al tipo de ruptura que se haya elegido
        ' ====================================================================================================
        Dim optionsArray As ArrayList
        optionsArray = RuptureParameters.RuptureParameterOptions(ruptureType)
        ' Fill comboOptions:
        Me.comboOptions.Items.Clear()
        Dim k As Integer
        ' The ArrayList is zero-based, hence k - 1.
        For k = 1 To optionsArray.Count
            Me.comboOptions.Items.Add(optionsArray(k - 1))
        Next
        Me.comboOptions.SelectedIndex = 0
    End Sub
End Class
