' Declares one setup column with an ordinal and a timeframe; GetColor takes a data object and a
' record number and returns the triggered rule and a colour index through ByRef.
Option Explicit On

<System.Runtime.InteropServices.Guid("6060B3A1-E147-4535-A717-822573C8B668")>
Public Interface IEasySetupColumn

    'UICOMPLETED
    Property Ordinal() As Integer

    'UICOMPLETED
    Property Timeframe() As Integer

    'UICOMPLETED
    Function GetColor(ByVal oDP As COTDPBase, ByVal nRec As Integer, ByRef nRuleTriggered As Integer, ByRef nColorIndex As Integer) As Boolean

End Interface
