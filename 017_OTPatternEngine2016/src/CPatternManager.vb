Option Strict Off
Option Explicit On

Imports System.Reflection

' Loads the pattern libraries by their namespaces, keeps their patterns (classes derived from
' DrasaDex.CPatternBase) in gcolPatterns by name, runs them over a symbol's bars and shows the finds
' on a chart.
Public Class CPatternManager

    Private mcolResults As New Hashtable

    Public Sub New()
        gcolPatterns = New SortedList
        For Each sNamespace As String In New String() {PATTERNS_NAMESPACE, PATTERNS3_NAMESPACE, PATTERNS4_NAMESPACE, CUSTOM_PATTERNS}
            LoadLibrary(sNamespace)
        Next
    End Sub

    ' A library missing from the program's folder has no patterns to give.
    Private Sub LoadLibrary(ByVal sNamespace As String)
        Try
            Assembly.Load(sNamespace)
        Catch ex As IO.IOException
        End Try
        For Each oAssembly As Assembly In AppDomain.CurrentDomain.GetAssemblies()
            If oAssembly.IsDynamic OrElse oAssembly.GlobalAssemblyCache Then Continue For
            Dim atTypes() As Type
            Try
                atTypes = oAssembly.GetTypes()
            Catch ex As ReflectionTypeLoadException
                atTypes = ex.Types
            End Try
            For Each t As Type In atTypes
                If t IsNot Nothing AndAlso t.Namespace = sNamespace AndAlso t.IsSubclassOf(GetType(CPatternBase)) AndAlso Not t.IsAbstract Then
                    Dim oPattern As CPatternBase = CType(Activator.CreateInstance(t), CPatternBase)
                    If Not gcolPatterns.ContainsKey(oPattern.Name) Then gcolPatterns.Add(oPattern.Name, oPattern)
                End If
            Next
        Next
    End Sub

    ' Pattern name -> class name of every loaded pattern.
    Public Sub GetSDKCollections(ByRef colPatterns As SortedList)
        colPatterns = New SortedList
        For Each oEntry As DictionaryEntry In gcolPatterns
            colPatterns.Add(oEntry.Key, oEntry.Value.GetType().FullName)
        Next
    End Sub

    ' The chart keeps a column for the Fibonacci levels of a term when a Fibonacci pattern is loaded (and
    ' the patterns are shown: behind the licence gate of PlotPatterns).
    Public Function FibonacciEnabled(ByVal nTerm As enuTerm) As Boolean
        If Not (goSecurity.AuthorizedPatterns Or goSecurity.AuthorizedCPRM3) Then Return False
        For Each sName As String In gcolPatterns.Keys
            If sName.IndexOf("Fibonacci", StringComparison.OrdinalIgnoreCase) >= 0 Then Return True
        Next
        Return False
    End Function

    ' Runs every loaded pattern over oDP's bars and keeps the finds, in bar order, with when each
    ' pattern was run for the symbol.
    Public Function FindPatterns(ByVal oDP As COTDPBase) As CPatternInfo
        Dim colFound As New List(Of TypePatternInfo)
        Dim colResults As New List(Of CPatternBase.TypePatternResult)
        Dim oResult As CPatternResult = SymbolResult(oDP)
        For Each oPattern As CPatternBase In gcolPatterns.Values
            For Each tResult As CPatternBase.TypePatternResult In oPattern.FindPatterns(oDP)
                If String.IsNullOrEmpty(tResult.sPattern) Then tResult.sPattern = oPattern.Name
                colResults.Add(tResult)
                colFound.Add(New TypePatternInfo With {.sPattern = tResult.sPattern, .sShortName = oPattern.ShortName, .sDescription = oPattern.Description, _
                    .nDirection = tResult.nDirection, .nStrength = tResult.nStrength, .dDate = oDP.Date(tResult.nRecord), .nBarsAgo = oDP.NumRec - 1 - tResult.nRecord})
            Next
            If oDP.NumRec > 0 Then oResult.SaveAnalysisStats(oPattern.Name, oDP.Date(oDP.NumRec - 1), Now)
        Next
        colResults.Sort(Function(a, b) a.nRecord.CompareTo(b.nRecord))
        colFound.Sort(Function(a, b) b.nBarsAgo.CompareTo(a.nBarsAgo))
        oResult.Results = colResults.ToArray()
        Return New CPatternInfo(colFound.ToArray())
    End Function

    Private Function SymbolResult(ByVal oDP As COTDPBase) As CPatternResult
        Dim sKey As String = String.Join("|", oDP.Symbol, oDP.Country, oDP.Exchange, CStr(oDP.SymbolType), CStr(oDP.Periodicity), CStr(oDP.Compression))
        If Not mcolResults.ContainsKey(sKey) Then
            mcolResults.Add(sKey, New CPatternResult(mcolResults.Count, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression, Nothing, gcolPatterns.Count))
        End If
        Return CType(mcolResults(sKey), CPatternResult)
    End Function

    ' Marks, on the chart's price pane, each find from dStartDate to dEndDate that passes nPower (of
    ' pattern sPatternName alone when one is named): a line over the bar, green long, red short. A
    ' template that leaves the power to the toolbar takes the pattern power toolbar's.
    Public Sub PlotPatterns(ByVal sProfile As String, ByVal oDP As COTDPBase, ByVal oIndicatorLib As OTIndi2016.CIndicatorLib, ByVal oSystemPlot As IOTSystemPlotEx, ByVal nPower As enuPatternPower, ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal sPatternName As String, ByVal sPatternKey As String)
        If Not (goSecurity.AuthorizedPatterns Or goSecurity.AuthorizedCPRM3) Then Exit Sub
        If nPower = enuPatternPower.enuPatternPowerToolbarDefined Then nPower = OTToolbars2016.modMain.goToolBars.TB.PatternPower
        Dim oPlot As CSystemPlotBase = TryCast(oSystemPlot, CSystemPlotBase)
        If oPlot Is Nothing OrElse oDP Is Nothing OrElse oDP.NumRec = 0 Then Exit Sub
        For Each tPattern As TypePatternInfo In FindPatterns(oDP).GetPatternCollection()
            If Not CPatternInfo.PassesPower(tPattern.nStrength, nPower) Then Continue For
            If tPattern.dDate < dStartDate OrElse tPattern.dDate > dEndDate Then Continue For
            If Len(sPatternName) > 0 AndAlso tPattern.sPattern <> sPatternName Then Continue For
            Dim nRec As Integer = oDP.NumRec - 1 - tPattern.nBarsAgo
            oPlot.PlotPriceLine(nRec, oDP.Low(nRec), nRec, oDP.High(nRec), PatternColor(tPattern.nDirection), enuLineStyle.enuLineStyleSolid, 3)
        Next
    End Sub

    Private Shared Function PatternColor(ByVal nDirection As enuPatternDirection) As Integer
        Select Case nDirection
            Case enuPatternDirection.enuLongCurrent, enuPatternDirection.enuLongRecent, enuPatternDirection.enuLongDistant
                Return &HC000
            Case enuPatternDirection.enuShortCurrent, enuPatternDirection.enuShortRecent, enuPatternDirection.enuShortDistant
                Return &HFF
            Case Else
                Return &HFF0000
        End Select
    End Function

End Class
