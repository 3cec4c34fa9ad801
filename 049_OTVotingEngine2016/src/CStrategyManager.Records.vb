Option Explicit On

Imports System.IO
Imports System.Xml
Imports DrasaDex
Imports OTUtility2016

' The strategy manager's members the strategy selector and the Strategy Maker call: strategy records, time
' frames, the analysis switch, and blocks of one strategy replaced by blocks of others.
Partial Public Class CStrategyManager

    Private mdStrategyManagerSettingsDate As Date = Date.MinValue
    Private mbAnalysisEnabled As Boolean = True

    ' Stamped when the strategy set or its time frames change, so the signals are made anew (SettingsDate reads it).
    Public Property StrategyManagerSettingsDate() As Date
        Get
            Return mdStrategyManagerSettingsDate
        End Get
        Set(ByVal value As Date)
            mdStrategyManagerSettingsDate = value
        End Set
    End Property

    Public ReadOnly Property IsAnalysisEnabled() As Boolean
        Get
            Return mbAnalysisEnabled
        End Get
    End Property

    Public Sub EnableAnalysis(ByVal bEnable As Boolean)
        mbAnalysisEnabled = bEnable
    End Sub

    ' A record per strategy file of the strategy folder (bLoadedOnly: per loaded strategy); returns their number.
    Public Function GetStrategiesInfo(ByRef atStrategies() As TypeStrategyRecord, ByVal bLoadedOnly As Boolean) As Integer Implements IStrategyManager.GetStrategiesInfo
        Dim colRecords As New List(Of TypeStrategyRecord)
        Dim asPaths As New List(Of String)
        If bLoadedOnly Then
            For Each oStrategy As CStrategyMain In mcolStrategies.Values : asPaths.Add(oStrategy.Path) : Next
        ElseIf Directory.Exists(StrategyFolder) Then
            asPaths.AddRange(Directory.GetFiles(StrategyFolder, "*" & STRATEGY_EXT))
            asPaths.Sort(StringComparer.OrdinalIgnoreCase)
        End If
        For Each sPath As String In asPaths
            Dim oStrategy As CStrategyMain = ReadStrategy(sPath)
            If oStrategy Is Nothing Then Continue For
            Dim t As New TypeStrategyRecord
            t.sName = oStrategy.Name
            t.sShortName = oStrategy.Name
            t.sType = "Voting"
            t.bRunOnServer = oStrategy.Server
            t.sTimeframe = TimeFrameDescription(oStrategy)
            colRecords.Add(t)
        Next
        atStrategies = colRecords.ToArray()
        Return atStrategies.Length
    End Function

    ' The strategy named sStrategy (or at the path sStrategy), loaded or read from its file (with bFile as stored,
    ' whether loaded or not); Nothing when neither.
    Private Function ReadStrategy(ByVal sStrategy As String, Optional ByVal bFile As Boolean = False) As CStrategyMain
        Dim oStrategy As CStrategyMain = GetStrategy(sStrategy)
        If oStrategy IsNot Nothing AndAlso Not bFile Then Return oStrategy
        Dim sPath As String = If(File.Exists(sStrategy), sStrategy, Path.Combine(StrategyFolder, sStrategy & STRATEGY_EXT))
        If Not File.Exists(sPath) Then Return oStrategy
        oStrategy = New CStrategyMain
        oStrategy.LoadSettings(sPath)
        Return oStrategy
    End Function

    ' Mechanical: every checked block of the strategy file sPath trades a plug-in system (no other kind of vote).
    Public Function IsMechanicalStrategy(ByVal sPath As String) As Boolean
        Dim oStrategy As CStrategyMain = ReadStrategy(sPath)
        If oStrategy Is Nothing Then Return False
        Dim bSystem As Boolean
        For Each oNode As CVotingTree In oStrategy.GetVotingTree.GetTreeCollection.Values
            If Not oNode.moBlock.BlockChecked OrElse TypeOf oNode.moBlock Is CGroupBlock Then Continue For
            If Not TypeOf oNode.moBlock Is CSystemBlock OrElse CType(oNode.moBlock, CSystemBlock).ProgId = "" Then Return False
            bSystem = True
        Next
        Return bSystem
    End Function

    ' The time frames sStrategy is analysed in, as the profile names them ("All" when not limited).
    Public Function GetTimeFrameDescription(ByVal sStrategy As String) As String
        Return TimeFrameDescription(ReadStrategy(sStrategy))
    End Function

    Private Shared Function TimeFrameDescription(ByVal oStrategy As CStrategyMain) As String
        If oStrategy Is Nothing Then Return ""
        If oStrategy.TimeFrames = "" Then Return "All"
        Dim asNames As New List(Of String)
        For Each sPair As String In oStrategy.TimeFrames.Split(";"c)
            Dim asPart() As String = sPair.Split(":"c)
            If asPart.Length = 2 Then asNames.Add(CProfile.GetPeriodDescription(CType(CInt(asPart(0)), enuPeriodicity), CShort(asPart(1))))
        Next
        Return String.Join(", ", asNames)
    End Function

    ' Writes the strategy's time frames (with its settings) back to its file.
    Public Sub SaveStrategyTimeFrames(ByVal oStrategy As CStrategyBlockBase)
        Dim oMain As CStrategyMain = TryCast(oStrategy, CStrategyMain)
        If oMain IsNot Nothing AndAlso oMain.Path <> "" Then oMain.SaveSettings(oMain.Path, False)
    End Sub

    ' This engine queues no signal queries: a strategy's signals are made when asked for (GetSignals).
    Public Sub KillSignalQueries()
    End Sub

    ' This engine makes no scripts for a strategy (its blocks run plug-in systems), so none is left to remove.
    Public Sub CleanStrategyScripts(ByVal sStrategy As String)
    End Sub

    ' The voting settings: each loaded strategy's blocks in turn; True when one changed.
    Public Function EditSettings(ByVal sProfileName As String, ByVal sPath As String, ByVal oParent As Object) As Boolean
        Dim bChanged As Boolean
        For Each oStrategy As CStrategyMain In New List(Of CStrategyMain)(mcolStrategies.Values)
            If oStrategy.EditSettings(sProfileName, oStrategy.Path, oParent) Then bChanged = True
        Next
        Return bChanged
    End Function

    ' The periodicities and compressions of the profile's periods, index by index.
    Public Sub PCArrays(ByRef anPeriodicities() As enuPeriodicity, ByRef anCompressions() As Short)
        anPeriodicities = mcolPeriods.ConvertAll(Function(p) p.Periodicity).ToArray()
        anCompressions = mcolPeriods.ConvertAll(Function(p) p.Compression).ToArray()
    End Sub

    ' In strategy sStrategy, from index nStart on, the block whose UniqueID is asType(i) is replaced by a copy
    ' of the block asUniqueID(i) of strategy asStrategy(i) as its file holds it (with its blocks); the copy keeps the
    ' UniqueID asType(i) so the same place is found again. With bSaveSettings the strategy is written to its file, else
    ' only the loaded strategy changes (and its file still holds its own blocks to put back).
    Public Sub SetBlocks(ByVal sStrategy As String, ByVal asType() As String, ByVal asStrategy() As String, ByVal asUniqueID() As String, ByVal nStart As Integer, ByVal bSaveSettings As Boolean)
        Dim oStrategy As CStrategyMain = GetStrategy(sStrategy)
        If oStrategy Is Nothing Then Exit Sub
        For i As Integer = nStart To asType.Length - 1
            Dim oTarget As CVotingTree = CType(oStrategy.GetVotingTree.GetTreeCollection()(asType(i)), CVotingTree)
            Dim oSourceStrategy As CStrategyMain = ReadStrategy(asStrategy(i), True)
            If oTarget Is Nothing OrElse oSourceStrategy Is Nothing Then Continue For
            Dim oSource As CVotingTree = CType(oSourceStrategy.GetVotingTree.GetTreeCollection()(asUniqueID(i)), CVotingTree)
            If oSource Is Nothing Then Continue For
            Dim oCopy As CVotingTree = CopyTree(oSource)
            oTarget.moBlock = oCopy.moBlock
            oTarget.moBlock.UniqueID = asType(i)
            oTarget.maoTree = oCopy.maoTree
        Next
        If bSaveSettings AndAlso oStrategy.Path <> "" Then oStrategy.SaveSettings(oStrategy.Path, False)
    End Sub

    Private Shared Function CopyTree(ByVal oTree As CVotingTree) As CVotingTree
        Dim oBuffer As New StringWriter
        Using oWriter As XmlWriter = XmlWriter.Create(oBuffer)
            oTree.WriteXml(oWriter)
        End Using
        Dim oDoc As New XmlDocument
        oDoc.LoadXml(oBuffer.ToString())
        Return CVotingTree.ReadXml(oDoc.DocumentElement)
    End Function

End Class
