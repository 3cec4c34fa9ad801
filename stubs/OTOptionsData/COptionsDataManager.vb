Option Explicit On

Imports DrasaDex

' Stand-in for the options-data module behind goGlobals.goOptionsDataManager: its option chains come from the
' data vendor's servers, which can't be had here, so no symbol has option data and no update reaches a vendor.
' The bar series of the process engine (015 CRTData) ask it for a symbol's optionable when they load.
Public Class COptionsDataManager
    Implements IOptionsDataManager

    Public ReadOnly Property Busy() As Boolean Implements IOptionsDataManager.Busy
        Get
            Return False
        End Get
    End Property

    Public Function UpdateOptionsData(ByVal hWnd As Integer, ByVal bShowProgress As Boolean, ByVal bForce As Boolean) As Boolean Implements IOptionsDataManager.UpdateOptionsData
        Return False
    End Function

    Public Function LoadOptionable(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IOptionable Implements IOptionsDataManager.LoadOptionable
        Return Nothing
    End Function

    Public Function UnloadOptionable(ByVal oOptionable As IOptionable) As Integer Implements IOptionsDataManager.UnloadOptionable
        Return 0
    End Function

    Public Function UpdateOptionable(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bChain As Boolean, ByVal bModeledData As Boolean, ByVal bForce As Boolean) As Boolean Implements IOptionsDataManager.UpdateOptionable
        Return False
    End Function

    Public Function UpdateOptionablePartial(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oRefContracts As List(Of IOption), ByVal nMinusStrikes As Integer, ByVal nPlusStrikes As Integer, ByVal nMinusMonths As Integer, ByVal nPlusMonths As Integer, ByVal bIncludeWeekly As Boolean, ByVal bForce As Boolean) As Boolean Implements IOptionsDataManager.UpdateOptionablePartial
        Return False
    End Function

    Public Function OptionableLastUpdated(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Date Implements IOptionsDataManager.OptionableLastUpdated
        Return Date.MinValue
    End Function

    ' No vendor answers: the update ends at once, and the callback hears of it.
    Public Function BeginUpdateOptionable(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bChain As Boolean, ByVal bModeledData As Boolean, ByVal oState As Object, ByVal oCallback As IOptionsDataManager.UpdateOptionableAsyncCallback) As CUpdateOptionableAsyncResult Implements IOptionsDataManager.BeginUpdateOptionable
        Dim oResult As New CUpdateOptionableAsyncResult
        If oCallback IsNot Nothing Then oCallback(oResult)
        Return oResult
    End Function

    Public Sub EndUpdateOptionable(ByVal oResult As IAsyncResult) Implements IOptionsDataManager.EndUpdateOptionable
    End Sub

    Public Sub Sort(ByVal sSymbol As String, ByVal fStock As Single, ByVal oComparer As IComparer, ByVal bForceSort As Boolean) Implements IOptionsDataManager.Sort
    End Sub

End Class
