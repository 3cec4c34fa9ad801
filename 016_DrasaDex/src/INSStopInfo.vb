Option Explicit On

<System.Runtime.InteropServices.Guid(INSStopInfoGUID)>
Public Interface INSStopInfo
    ''' <summary>
    ''' Each stop is registered from a plottable, and the returned Integer comes back to the caller.
    ''' </summary>
    Function AddStop(ByVal oStop As INSPlottable) As Integer
    ReadOnly Property NumStops() As Integer
    ''' <summary>
    ''' Every per-stop property below takes a stop number nStop.
    ''' </summary>
    ReadOnly Property Unit(ByVal nStop As Integer) As enuPriceUnit
    ReadOnly Property UsesClose(ByVal nStop As Integer) As Boolean
    ReadOnly Property EntryCalcOption(ByVal nStop As Integer) As INSStops.enuEntryCalcOptions
    ReadOnly Property NumParams(ByVal nStop As Integer) As Integer
    ''' <summary>
    ''' This is indexed by stop and by parameter number, so nParam is read alongside
    ''' NumParams(nStop).
    ''' </summary>
    ReadOnly Property ParamValue(ByVal nStop As Integer, ByVal nParam As Integer) As Single
    Sub Dispose()
End Interface
