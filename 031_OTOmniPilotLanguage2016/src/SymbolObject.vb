Imports Editor

' The symbol a script event is about (OnSignal, OnOrder, OnAlert, OnPosition) and the symbol scripts pass to Broker.
Public Class SymbolObject
    <CLSCompliant(False)> Public Const _CATEGORY As String = "Symbol Object"
    Private Const _NAMESPACE As String = "oSymbol"

    Private msSymbol As String
    Private msCountry As String

    Public Sub New(ByVal sSymbol As String, ByVal sCountry As String)
        msSymbol = sSymbol : msCountry = sCountry
    End Sub

    <COTLanguageFunctions()> <CProperty("Symbol", "", _CATEGORY, sNamespace:=_NAMESPACE)>
    Public ReadOnly Property Symbol() As String
        Get
            Return msSymbol
        End Get
    End Property

    <COTLanguageFunctions()> <CProperty("Country", "", _CATEGORY, sNamespace:=_NAMESPACE)>
    Public ReadOnly Property Country() As String
        Get
            Return msCountry
        End Get
    End Property
End Class
