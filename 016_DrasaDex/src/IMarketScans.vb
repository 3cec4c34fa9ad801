' Declares access to market scan lists: whether the scanner is installed and running, the lists it
' has, and the symbols in each list.
Option Explicit On

Public Interface IMarketScans

    Function IsInstalled() As Boolean
    Function IsRunning() As Boolean

    ''' <summary>
    ''' GetLists fills parallel name and id arrays through ByRef and returns an Integer;
    ''' GetListSymbols takes one of those ids.
    ''' </summary>
    Function GetLists(ByRef asListsNames() As String, ByRef asListsIds() As String) As Integer
    Function GetListSymbols(ByVal sListId As String, ByRef aoSymbols() As tSymbol) As Integer

End Interface
