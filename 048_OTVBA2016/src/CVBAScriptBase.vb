Imports DrasaDex
Imports OTLanguage2016

' The base class of a compiled script of the language (CVBAIndicator.Compile): the script runs once a bar, Bar,
' with that bar's Open, High, Low, Close and Volume, and may hand a value a bar to Plot (a pane of its own) or
' PlotPrice (over the prices) under a name, as 041 frmAddQuickIndicator's scripts do.
Public MustInherit Class CVBAScriptBase

    Public Bar As Integer
    ' The values handed to Plot / PlotPrice, by name, one a bar; the names plotted over the prices.
    Public ReadOnly Plots As New Dictionary(Of String, Single())
    Public ReadOnly PricePlots As New HashSet(Of String)

    ' The script's body: one value for the bar, or the whole series (Single()) of a formula of the language's functions.
    Public MustOverride Function Evaluate() As Object

    Public ReadOnly Property Open As Single
        Get
            Return _modMain.SymbolData.Open(Bar)
        End Get
    End Property

    Public ReadOnly Property High As Single
        Get
            Return _modMain.SymbolData.High(Bar)
        End Get
    End Property

    Public ReadOnly Property Low As Single
        Get
            Return _modMain.SymbolData.Low(Bar)
        End Get
    End Property

    Public ReadOnly Property Close As Single
        Get
            Return _modMain.SymbolData.Close(Bar)
        End Get
    End Property

    Public ReadOnly Property Volume As Single
        Get
            Return _modMain.SymbolData.Volume(Bar)
        End Get
    End Property

    Public Sub Plot(ByVal sName As String, ByVal fValue As Single)
        If Not Plots.ContainsKey(sName) Then Plots.Add(sName, New Single(_modMain.SymbolData.NumRec - 1) {})
        Plots(sName)(Bar) = fValue
    End Sub

    Public Sub PlotPrice(ByVal sName As String, ByVal fValue As Single)
        Plot(sName, fValue)
        PricePlots.Add(sName)
    End Sub

End Class
