''' <summary>
''' Single-member wrapper around a SimulationResultMessage, which stays Nothing until assigned.
''' </summary>
Public NotInheritable Class SimulationResultWrapper
    Public simulationResultMessage As SimulationResultMessage
End Class
