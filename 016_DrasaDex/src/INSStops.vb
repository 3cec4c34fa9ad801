' Holds the stops interface's shared types: how an entry price is taken and the state of a stop
' exit.
Option Explicit On

<System.Runtime.InteropServices.Guid(INSStopsGUID)>
Public Interface INSStops
    <System.Runtime.InteropServices.Guid(enuEntryCalcOptions_GUID)>
    Enum enuEntryCalcOptions
        UseClosePrice
        UseOpenPrice
        UseClosePriceAfterEntryBar
        UseFilledTargetPrice
    End Enum

    <System.Runtime.InteropServices.Guid(TypeExitInfo_GUID)>
    Structure TypeExitInfo
        Dim bActive As Boolean
        Dim nExitBar As Integer
        Dim nSigExit As enuStops
        Dim fCurrentLossLevel As Single
        Dim fNextLossLevel As Single
    End Structure
End Interface
