' Declares the callbacks a listener implements to hear that positions were added, removed or
' updated, that their profit and loss changed, and that history entries were added, removed or
' updated. Each callback receives the affected position.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("0AF23F92-754F-4508-AA10-94EF0CD1BAE3")>
Public Interface IPositionEventsNotify

    Sub PositionAdded(ByVal oPosition As IPosition)
    Sub PositionRemoved(ByVal oPosition As IPosition)
    Sub PositionUpdated(ByVal oPosition As IPosition)
    ''' <summary>
    ''' Separate from PositionUpdated, so a listener can tell a profit-and-loss change from other
    ''' updates.
    ''' </summary>
    Sub PositionUpdatedPL(ByVal oPosition As IPosition)
    Sub PositionHistoryAdded(ByVal oPosition As IPosition)
    Sub PositionHistoryRemoved(ByVal oPosition As IPosition)
    Sub PositionHistoryUpdated(ByVal oPosition As IPosition) 'added 11/2/15
    ReadOnly Property Name() As String

End Interface
