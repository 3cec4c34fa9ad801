Option Explicit On
Option Strict On

' The program's licence object (goSecurity of 015, 017, 028, 030, 041, 044): its class ids stand in
' 041's modGUIDs, its callers sit in every part, so it lives here where all of them can reach it.
' No licence store, key or server exists here: nothing is licensed, every Authorized* answers not
' authorized and the program runs as the reduced edition.
Public Class CSecurity

    ' Reads the licence store; there is none, so the refusals below stay.
    Public Sub Initialize()
    End Sub

    Public ReadOnly Property CustomerNumber() As Integer
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            Return ""
        End Get
    End Property

    ' The reduced edition: without a licence the program is the reduced one.
    Public ReadOnly Property OTXpress() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Function AuthorizedSystem(ByVal nLibraryID As Integer) As Boolean
        Return False
    End Function

    Public Function AuthorizedARM2(ByVal nSymbolType As enuSymbolType) As Boolean
        Return False
    End Function

    Public Function AuthorizedARM3(ByVal nSymbolType As enuSymbolType) As Boolean
        Return False
    End Function

    Public ReadOnly Property AuthorizedPRO() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedRT() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedBrokerage() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedTradeScope() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedTradeScope2() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedAdvancedCycleTrader() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedFulcrum() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedFulcrumBlock() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedPairTrader() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedProfitView() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedStrategyWizard3() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedPatterns() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedCPRM3() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedHotStrategyFinder() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedGroupTrader3() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedSeasonality() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedSeasonality2() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedMoneyZone() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedOptionsModule() As Boolean
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AuthorizedDynamicTarget() As Boolean
        Get
            Return False
        End Get
    End Property

End Class
