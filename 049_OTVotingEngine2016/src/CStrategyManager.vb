Option Explicit On

Imports System.IO
Imports DrasaDex
Imports OTUtility2016

' The strategies of the profile (the .ots files of the Strategies folder) and the periods they
' are analysed in; runs a strategy's vote on a bar series.
<System.Runtime.InteropServices.Guid(CStrategyManagerClassId)>
Public Class CStrategyManager
    Implements IStrategyManager

    Public Const STRATEGY_EXT As String = ".ots"
    Private Shared msStrategyFolder As String = ""

    Private mcolStrategies As New SortedList(Of String, CStrategyMain)(StringComparer.OrdinalIgnoreCase)
    Private mcolPeriods As New List(Of CPeriod)
    Private msBestStrategy As String = ""

    ' The folder of the strategy files: AppPath\Strategies unless set.
    Public Shared Property StrategyFolder As String
        Get
            Return If(msStrategyFolder <> "", msStrategyFolder, Path.Combine(modAppUtils.AppPath(), "Strategies"))
        End Get
        Set(ByVal value As String)
            msStrategyFolder = value
        End Set
    End Property

    ' A free path in the strategy folder for a new strategy named after sStrategy ("Name 2", "Name 3" ...).
    Public Shared Function GetNewPath(ByVal sStrategy As String, ByVal sGroup As String, ByRef sPath As String, ByRef sNewStrategy As String) As Boolean
        If String.IsNullOrEmpty(sStrategy) Then Return False
        Directory.CreateDirectory(StrategyFolder)
        For n As Integer = 2 To 10000
            sNewStrategy = sStrategy & " " & n
            sPath = Path.Combine(StrategyFolder, sNewStrategy & STRATEGY_EXT)
            If Not File.Exists(sPath) Then Return True
        Next
        Return False
    End Function

    ' Loads every strategy file of the strategy folder; returns their number.
    Public Function LoadStrategies() As Integer
        mcolStrategies.Clear()
        If Directory.Exists(StrategyFolder) Then
            For Each sFile As String In Directory.GetFiles(StrategyFolder, "*" & STRATEGY_EXT)
                AddStrategy(sFile)
            Next
        End If
        If Not mcolStrategies.ContainsKey(msBestStrategy) Then msBestStrategy = If(mcolStrategies.Count > 0, mcolStrategies.Keys(0), "")
        Return mcolStrategies.Count
    End Function

    ' Loads the strategy file sPath (replacing a loaded one of its name); returns its name.
    Public Function AddStrategy(ByVal sPath As String) As String
        Dim oStrategy As New CStrategyMain
        oStrategy.LoadSettings(sPath)
        mcolStrategies(oStrategy.Name) = oStrategy
        Return oStrategy.Name
    End Function

    ' Adds a strategy made in code and writes it to the strategy folder.
    Public Sub AddStrategy(ByVal oStrategy As CStrategyMain)
        Directory.CreateDirectory(StrategyFolder)
        oStrategy.SaveSettings(Path.Combine(StrategyFolder, oStrategy.Name & STRATEGY_EXT), False)
        mcolStrategies(oStrategy.Name) = oStrategy
    End Sub

    ' Unloads the strategy named sStrategy or loaded from the path sStrategy (its file stays).
    Public Sub RemoveStrategy(ByVal sStrategy As String)
        Dim oStrategy As CStrategyMain = GetStrategy(sStrategy)
        If oStrategy IsNot Nothing Then mcolStrategies.Remove(oStrategy.Name)
    End Sub

    ' The strategy named sStrategy, or loaded from the path sStrategy; Nothing when not loaded.
    Public Function GetStrategy(ByVal sStrategy As String) As CStrategyMain
        Dim oStrategy As CStrategyMain = Nothing
        If sStrategy Is Nothing Then Return Nothing
        If mcolStrategies.TryGetValue(sStrategy, oStrategy) Then Return oStrategy
        For Each oStrategy In mcolStrategies.Values
            If String.Equals(oStrategy.Path, sStrategy, StringComparison.OrdinalIgnoreCase) Then Return oStrategy
        Next
        Return Nothing
    End Function

    Public ReadOnly Property Strategy(ByVal sStrategy As String) As CStrategyMain
        Get
            Return GetStrategy(sStrategy)
        End Get
    End Property

    Public ReadOnly Property NumStrategies() As Integer
        Get
            Return mcolStrategies.Count
        End Get
    End Property

    Public Function StrategyLoaded(ByVal sStrategy As String) As Boolean
        Return GetStrategy(sStrategy) IsNot Nothing
    End Function

    Public Function GetStrategyNames(ByRef asNames() As String) As Integer
        asNames = mcolStrategies.Keys.ToArray()
        Return asNames.Length
    End Function

    Public Sub EnableStrategy(ByVal sStrategy As String, ByVal bEnable As Boolean)
        Dim oStrategy As CStrategyMain = GetStrategy(sStrategy)
        If oStrategy Is Nothing Then Exit Sub
        oStrategy.Enabled = bEnable
        If oStrategy.Path <> "" Then oStrategy.SaveSettings(oStrategy.Path, False)
    End Sub

    Public Property BestStrategy() As String
        Get
            Return msBestStrategy
        End Get
        Set(ByVal value As String)
            msBestStrategy = value
        End Set
    End Property

    ' The voted signals of sStrategy on oDP; Nothing when it is not loaded or switched off.
    Public Function GetSignals(ByVal sStrategy As String, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase) As CSignalsBase
        Dim oStrategy As CStrategyMain = GetStrategy(sStrategy)
        If oStrategy Is Nothing OrElse Not oStrategy.Enabled Then Return Nothing
        Return oStrategy.GetSignals(oDP, oIndicators)
    End Function

    Public Sub AddPeriod(ByVal oPeriod As CPeriod)
        mcolPeriods.Add(oPeriod)
    End Sub

    Public Sub ClearPeriods()
        mcolPeriods.Clear()
    End Sub

    Public ReadOnly Property NumPeriods() As Integer Implements IStrategyManager.NumPeriods
        Get
            Return mcolPeriods.Count
        End Get
    End Property

    Default Public ReadOnly Property Period(ByVal nIndex As Integer) As CPeriod Implements IStrategyManager.Period
        Get
            Return mcolPeriods(nIndex)
        End Get
    End Property

    Default Public ReadOnly Property Period(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CPeriod Implements IStrategyManager.Period
        Get
            Return mcolPeriods.Find(Function(p) p.Periodicity = nPeriodicity AndAlso p.Compression = nCompression)
        End Get
    End Property

End Class
