Option Explicit On

<System.Runtime.InteropServices.Guid(INSPlottableGUID)>
Public Interface INSPlottable
    ReadOnly Property Name() As String
    ''' <summary>
    ''' This is indexed by nIndex, and INSStopInfo.AddStop takes plottables as stops.
    ''' </summary>
    Property ParameterValue(ByVal nIndex As Integer) As Single
    Sub Dispose()
End Interface
