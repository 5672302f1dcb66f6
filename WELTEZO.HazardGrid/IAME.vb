''' <summary>
''' A CAPRA hazard file as the program uses it: the data of IAMEGeneral with the opening and
''' closing of IAMEParticular. AMEFactory registers every public class that converts to IAME.
''' </summary>
<CLSCompliant(True)>
Public Interface IAME
    Inherits IAMEGeneral, IAMEParticular

    ''' <summary>
    ''' The scenario object loaded by the last ReadScenario (EscenarioLineal, EscenarioParametrico2012).
    ''' </summary>
    ReadOnly Property CurrentScenario() As Object
End Interface
