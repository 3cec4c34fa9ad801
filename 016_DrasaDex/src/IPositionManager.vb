' Declares a group of positions under one account and instrument, held under an ID and a grouping
' label and keyed inside by symbol and symbol type. It stores, removes, filters and counts its
' positions, and prices long, short or all of them when given a utility object and a data manager.
' The group can be written to and read from a binary stream, cloned, or copied from another group,
' and it must be comparable so it can be sorted.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("4663D205-C8AA-452D-8312-8EA4D5F3A45E")> _
Public Interface IPositionManager
    Inherits System.IComparable

    ''' <summary>
    ''' Reads must mirror writes field for field, because BinaryReader cannot find fields by name.
    ''' </summary>
    Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
    Sub FromBinary(ByVal oReader As System.IO.BinaryReader)
    Function Clone() As IPositionManager
    Sub CopyProperties(ByVal oSource As IPositionManager)

    Sub ClearPositions()
    Sub RemovePosition(ByVal oPosition As IPosition)
    ''' <summary>
    ''' Inside one manager, symbol and symbol type alone identify a position, since the account is
    ''' already fixed by the manager.
    ''' </summary>
    Function ContainsPosition(ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType) As Boolean
    Function PositionsByType(ByVal nSymbolType As enuSymbolType) As List(Of IPosition)
    Sub AddPosition(ByVal oPosition As IPosition)
    Function NumActive() As Integer
    Function NumPending() As Integer
    ''' <summary>
    ''' The utility and data manager are passed in on each call, not held by the manager, so every
    ''' valuation call must supply them.
    ''' </summary>
    Function AllPositionsValue(oOTUtility As IOTUtility, oDataManager As IDataManager) As Double
    Function LongPositionsValue(oOTUtility As IOTUtility, oDataManager As IDataManager) As Double
    Function ShortPositionsValue(oOTUtility As IOTUtility, oDataManager As IDataManager) As Double
    ''' <summary>
    ''' Fills two parallel ByRef arrays, one of symbols and one of symbol types.
    ''' </summary>
    Function GetSymbols(ByRef asSymbols() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer 'added 4/16/18

    Property ID() As String
    Property AccountName() As String
    Property Symbol() As String
    Property Country() As String
    Property Exchange() As String
    Property SymbolType() As enuSymbolType
    Property Grouping() As String
    ''' <summary>
    ''' Default indexer, so oManager(sym, typ) reads the position held under that pair.
    ''' </summary>
    Default Property [Position](ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType) As IPosition
    ReadOnly Property Positions() As List(Of IPosition)
    ''' <summary>
    ''' Gives the same positions as Positions but ordered with short positions first.
    ''' </summary>
    ReadOnly Property PositionsShortFirst() As List(Of IPosition)
    ReadOnly Property NumPositions() As Integer
    ReadOnly Property NumPositionsByType(ByVal nSymbolType As enuSymbolType) As Integer

End Interface
