Public Class CSimulationMethodBase
End Class
