Option Explicit On

Imports DrasaDex

' The positions the program's self tests (041 CTesting) value: a stock position, then (when options are wanted)
' option positions around the bar's price - long call, long put, covered call, straddle, bull call spread - whose
' options expire 45 days after the bar.
<System.Runtime.InteropServices.Guid(CTestingClassId)>
Public Class CTesting

    Private Const mnOPTION_TESTS As Integer = 5

    Public Shared Function GetNumPositionTests(bOptions As Boolean) As Integer
        Return 1 + If(bOptions, mnOPTION_TESTS, 0)
    End Function

    ' Test nTest's positions, its options struck at whole prices around fPrice as of bar nRecord of oDP.
    Public Shared Function GetPositions(nTest As Integer, oDP As CNSDPBase, nRecord As Integer, fPrice As Single, bOptions As Boolean) As List(Of CPositionInfo)
        Dim dExpiration As Date = oDP.Date(nRecord).AddDays(45)
        Dim fAt As Single = CSng(Math.Round(fPrice)), fAbove As Single = CSng(Math.Round(fPrice * 1.1))
        Dim oStock As New CPositionInfo With {.SymbolType = enuSymbolType.enuSymbolTypeStock, .Quantity = 100}
        Dim fnOption = Function(bCall As Boolean, fStrike As Single, nQuantity As Integer) New CPositionInfo With {.SymbolType = enuSymbolType.enuSymbolTypeOption, .Call = bCall, .StrikePrice = fStrike, .ExpirationDate = dExpiration, .Quantity = nQuantity}
        Select Case If(bOptions, nTest, 0)
            Case 1 : Return New List(Of CPositionInfo) From {fnOption(True, fAt, 100)}
            Case 2 : Return New List(Of CPositionInfo) From {fnOption(False, fAt, 100)}
            Case 3 : Return New List(Of CPositionInfo) From {oStock, fnOption(True, fAbove, -100)}
            Case 4 : Return New List(Of CPositionInfo) From {fnOption(True, fAt, 100), fnOption(False, fAt, 100)}
            Case 5 : Return New List(Of CPositionInfo) From {fnOption(True, fAt, 100), fnOption(True, fAbove, -100)}
            Case Else : Return New List(Of CPositionInfo) From {oStock}
        End Select
    End Function

End Class
