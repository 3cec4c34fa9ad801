' Supplies event-handler templates and For Each loop templates for a ctlFormulaBuildingBlocks
' control, using the same pattern as the OmniLanguage blocks. AddOmniPilotLanguage creates a fresh
' SortedList, fills it through an events helper and a loops helper, and passes the whole list to
' AddBuildingBlocks in one call. The blocks are created as CFormulaBuildingBlockOmniLanguage
' instances, so their text comes from that class's GetBlockText, which chooses between the long
' and short formula the same way as the override here. Exceptions that FilterNativeException
' accepts are logged and not rethrown.
Imports System.Runtime.InteropServices
Imports OTVBA2016
Imports DrasaDex.modOTError

Public Class CFormulaBuildingBlockOmniPilotLanguage
    Inherits CFormulaBuildingBlock

    ''' <summary>
    ''' Returns LongFormula when bAddDefaultParams is True and ShortFormula otherwise. This override
    ''' applies only to instances of this class, not to the blocks the helpers below create.
    ''' </summary>
    Public Overrides Function GetBlockText(ByVal bUseLongName As Boolean, ByVal bAddDefaultParams As Boolean, ByVal bCodeOnly As Boolean, ByVal bAddDataParams As Boolean) As String
        Const sPROCEDURE As String = "CFormulaBuildingBlockOmniPilotLanguage.GetBlockText"

        ' sFormula starts empty, and whatever the filter leaves in it is appended to the logged
        ' stack.
        Dim sFormula As String = String.Empty

        Try
            If bAddDefaultParams Then
                GetBlockText = Me.LongFormula
            Else
                GetBlockText = Me.ShortFormula
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFormula)
            ' Runs only when the filter returns True, which happens before unwinding so the
            ' exception pointers are still valid. On this path the function returns Nothing
            ' because its result was never assigned.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFormula, False)
        End Try
    End Function
    '''**************************************************************************************************
    '''
    '''**************************************************************************************************
    Public Shared Sub AddOmniPilotLanguage(ByVal oControl As ctlFormulaBuildingBlocks)
        Const sPROCEDURE As String = "CFormulaBuildingBlockOmniPilotLanguage.AddOmniPilotLanguage"

        Dim sFormula As String = String.Empty

        Try
            ' A fresh list per call. Entries end up ordered by ShortName, not by the order the
            ' helpers add them.
            Dim colBlocks As SortedList = New SortedList

            ' Both helpers share one list, so a ShortName reused across them makes the second Add
            ' throw ArgumentException.
            AddOmniPilotEvents(colBlocks)
            AddForEach(colBlocks)

            ' Reached only if every Add succeeded. Otherwise the control receives none of these
            ' blocks.
            oControl.AddBuildingBlocks(colBlocks)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFormula)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFormula, False)
        End Try
    End Sub
    '''**************************************************************************************************
    '''
    '''**************************************************************************************************
    Private Shared Sub AddOmniPilotEvents(ByVal colBlocks As SortedList)
        ' Every block here uses the literal category "Events". The annotated text puts a tabbed
        ' placeholder comment inside the Sub, while the bare text leaves that line empty.
        Dim oFatBlock As CFormulaBuildingBlockOmniLanguage

        'Sub OnStartup()
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Events", "OnStartup", "Sub OnStartup()" & vbCrLf & vbTab & "StartOT" & vbCrLf & vbTab & "' statements" & vbCrLf & "End Sub" & vbCrLf, "Sub OnStartup()" & vbCrLf & vbTab & "StartOT" & vbCrLf & vbCrLf & "End Sub" & vbCrLf)
        ' The OnStartup block is the only event Sub without the My prefix, and both of its texts
        ' already contain a tabbed StartOT line, so even the bare form keeps that call.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Sub MyOnTime()
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Events", "OnTime", "Sub MyOnTime()" & vbCrLf & vbTab & "' statements" & vbCrLf & "End Sub" & vbCrLf, "Sub MyOnTime()" & vbCrLf & vbCrLf & "End Sub" & vbCrLf)
        ' The time-based handlers OnTime and OnEvery take no parameters.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Sub MyOnEvery()
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Events", "OnEvery", "Sub MyOnEvery()" & vbCrLf & vbTab & "' statements" & vbCrLf & "End Sub" & vbCrLf, "Sub MyOnEvery()" & vbCrLf & vbCrLf & "End Sub" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Sub MyOnSignal(ByVal oSymbol As SymbolObject, ByVal oSignal As SignalObject)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Events", "OnSignal", "Sub MyOnSignal(ByVal oSymbol As SymbolObject, ByVal oSignal As SignalObject)" & vbCrLf & vbTab & "' statements" & vbCrLf & "End Sub" & vbCrLf, "Sub MyOnSignal(ByVal oSymbol As SymbolObject, ByVal oSignal As SignalObject)" & vbCrLf & vbCrLf & "End Sub" & vbCrLf)
        ' Signal and alert handlers receive the symbol first, then the signal or alert object.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Sub MyOnAlert(ByVal oSymbol As SymbolObject, ByVal oAlert As AlertObject)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Events", "OnAlert", "Sub MyOnAlert(ByVal oSymbol As SymbolObject, ByVal oAlert As AlertObject)" & vbCrLf & vbTab & "' statements" & vbCrLf & "End Sub" & vbCrLf, "Sub MyOnAlert(ByVal oSymbol As SymbolObject, ByVal oAlert As AlertObject)" & vbCrLf & vbCrLf & "End Sub" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Sub MyOnOrderSubmitted(ByVal oSymbol As SymbolObject, ByVal oOrder As OrderObject)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Events", "OnOrderSubmitted", "Sub MyOnOrderSubmitted(ByVal oSymbol As SymbolObject, ByVal oOrder As OrderObject)" & vbCrLf & vbTab & "' statements" & vbCrLf & "End Sub" & vbCrLf, "Sub MyOnOrderSubmitted(ByVal oSymbol As SymbolObject, ByVal oOrder As OrderObject)" & vbCrLf & vbCrLf & "End Sub" & vbCrLf)
        ' The submitted and executed order handlers share one parameter list, a symbol and an
        ' order. Only their Sub names and ShortNames differ.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Sub MyOnOrderExecuted(ByVal oSymbol As SymbolObject, ByVal oOrder As OrderObject)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Events", "OnOrderExecuted", "Sub MyOnOrderExecuted(ByVal oSymbol As SymbolObject, ByVal oOrder As OrderObject)" & vbCrLf & vbTab & "' statements" & vbCrLf & "End Sub" & vbCrLf, "Sub MyOnOrderExecuted(ByVal oSymbol As SymbolObject, ByVal oOrder As OrderObject)" & vbCrLf & vbCrLf & "End Sub" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Sub MyOnBrokerConnected(ByVal sBroker As String)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Events", "OnBrokerConnected", "Sub MyOnBrokerConnected(ByVal sBroker As String)" & vbCrLf & vbTab & "' statements" & vbCrLf & "End Sub" & vbCrLf, "Sub MyOnBrokerConnected(ByVal sBroker As String)" & vbCrLf & vbCrLf & "End Sub" & vbCrLf)
        ' The broker handlers receive just the broker as a String.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Sub MyOnBrokerDisconnected(ByVal sBroker As String)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Events", "OnBrokerDisConnected", "Sub MyOnBrokerDisconnected(ByVal sBroker As String)" & vbCrLf & vbTab & "' statements" & vbCrLf & "End Sub" & vbCrLf, "Sub MyOnBrokerDisconnected(ByVal sBroker As String)" & vbCrLf & vbCrLf & "End Sub" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Sub MyOnPositionOpened(ByVal oSymbol As SymbolObject, ByVal oPosition As PositionObject)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Events", "OnPositionOpened", "Sub MyOnPositionOpened(ByVal oSymbol As SymbolObject, ByVal oPosition As PositionObject)" & vbCrLf & vbTab & "' statements" & vbCrLf & "End Sub" & vbCrLf, "Sub MyOnPositionOpened(ByVal oSymbol As SymbolObject, ByVal oPosition As PositionObject)" & vbCrLf & vbCrLf & "End Sub" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Sub MyOnPositionClosed(ByVal oSymbol As SymbolObject, ByVal oPosition As PositionObject)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Events", "OnPositionClosed", "Sub MyOnPositionClosed(ByVal oSymbol As SymbolObject, ByVal oPosition As PositionObject)" & vbCrLf & vbTab & "' statements" & vbCrLf & "End Sub" & vbCrLf, "Sub MyOnPositionClosed(ByVal oSymbol As SymbolObject, ByVal oPosition As PositionObject)" & vbCrLf & vbCrLf & "End Sub" & vbCrLf)
        ' Closes the eleven event blocks. The position handlers take a symbol and a position
        ' object.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)
    End Sub
    '''**************************************************************************************************
    '''
    '''**************************************************************************************************
    Private Shared Sub AddForEach(ByVal colBlocks As SortedList)
        ' Loop blocks fall under three literal categories: "FocusList", "List Object" and
        ' "Broker".
        Dim oFatBlock As CFormulaBuildingBlockOmniLanguage

        'For Each Symbol In FL
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("FocusList", "For Each oSymbol In FL", vbTab & "For Each oSymbol As SymbolObject In FL" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "Next oSymbol" & vbCrLf, vbTab & "For Each oSymbol As SymbolObject In FL" & vbCrLf & vbTab & vbTab & vbCrLf & vbTab & "Next oSymbol" & vbCrLf)
        ' Each loop declares its variable with a type and repeats the variable after Next. The
        ' bare body line is two tabs and vbCrLf, so it keeps the body indentation, unlike the
        ' VB.Net blocks, which leave a bare vbCrLf.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'For Each List In FL.Lists
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("FocusList", "For Each oList In FL.Lists", vbTab & "For Each oList As ListObject In FL.Lists" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "Next oList" & vbCrLf, vbTab & "For Each oList As ListObject In FL.Lists" & vbCrLf & vbTab & vbTab & vbCrLf & vbTab & "Next oList" & vbCrLf)
        ' Loops over the lists in FL, giving an oList that the next block can iterate.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'For Each Symbol In oList
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("List Object", "For Each oSymbol In oList", vbTab & "For Each oSymbol As SymbolObject In oList" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "Next oSymbol" & vbCrLf, vbTab & "For Each oSymbol As SymbolObject In oList" & vbCrLf & vbTab & vbTab & vbCrLf & vbTab & "Next oSymbol" & vbCrLf)
        ' Iterates a single list object's symbols and is filed under "List Object" rather than
        ' "FocusList".
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'For Each Tradeplan In Broker.Tradeplans
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Broker", "For Each oTradeplan In Broker.Tradeplans", vbTab & "For Each oTradeplan As TradeplanObject In Broker.Tradeplans" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "Next oTradeplan" & vbCrLf, vbTab & "For Each oTradeplan As TradeplanObject In Broker.Tradeplans" & vbCrLf & vbTab & vbTab & vbCrLf & vbTab & "Next oTradeplan" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'For Each Position In Broker.Positions
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Broker", "For Each oPosition In Broker.Positions", vbTab & "For Each oPosition As PositionObject In Broker.Positions" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "Next oPosition" & vbCrLf, vbTab & "For Each oPosition As PositionObject In Broker.Positions" & vbCrLf & vbTab & vbTab & vbCrLf & vbTab & "Next oPosition" & vbCrLf)
        ' The three position loops share the variable oPosition and differ only in the collection
        ' they walk, which is what keeps their keys distinct.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'For Each Positions In Broker.LongPositions
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Broker", "For Each oPosition In Broker.LongPositions", vbTab & "For Each oPosition As PositionObject In Broker.LongPositions" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "Next oPosition" & vbCrLf, vbTab & "For Each oPosition As PositionObject In Broker.LongPositions" & vbCrLf & vbTab & vbTab & vbCrLf & vbTab & "Next oPosition" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'For Each Positions In Broker.ShortPositions
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Broker", "For Each oPosition In Broker.ShortPositions", vbTab & "For Each oPosition As PositionObject In Broker.ShortPositions" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "Next oPosition" & vbCrLf, vbTab & "For Each oPosition As PositionObject In Broker.ShortPositions" & vbCrLf & vbTab & vbTab & vbCrLf & vbTab & "Next oPosition" & vbCrLf)
        ' Short positions use the same loop shape as long positions, over Broker.ShortPositions.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'For Each oOrder In Broker.Orders
        oFatBlock = New CFormulaBuildingBlockOmniLanguage("Broker", "For Each oOrder In Broker.Orders", vbTab & "For Each oOrder As OrderObject In Broker.Orders" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "Next oOrder" & vbCrLf, vbTab & "For Each oOrder As OrderObject In Broker.Orders" & vbCrLf & vbTab & vbTab & vbCrLf & vbTab & "Next oOrder" & vbCrLf)
        ' The last loop block walks the broker's orders as OrderObject items.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)
    End Sub
End Class
