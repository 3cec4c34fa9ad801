' Declares the calls a broker component makes back to plot a security, to set one symbol's
' position in FL, or to reset all such positions.
Option Explicit On
<System.Runtime.InteropServices.Guid("CBA24D36-1A2D-47F2-8797-AAFAC2BA779D")>
Public Interface INSBrokerComm

    'UICOMPLETED
    Sub PlotSecurity(ByVal oSymbol As INSSymbol)


    'UICOMPLETED
    Sub SetPositionInFL(ByVal sSymbol As String, ByVal nPosition As enuOrderTransactions)

    'UICOMPLETED
    Sub ResetAllPositionsInFL()

End Interface
