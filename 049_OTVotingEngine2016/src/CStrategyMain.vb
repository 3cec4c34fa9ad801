Option Explicit On

Imports System.IO
Imports System.Xml
Imports DrasaDex

' A strategy (.ots file): its voting tree of blocks and the number of votes a signal needs. The
' voted signal is long from the bar the vote reaches +Threshold, short from the bar it reaches
' -Threshold, and exits when the vote falls back inside.
Public Class CStrategyMain
    Inherits CStrategyBlockBase

    Public Property Path As String = ""
    Public Property Threshold As Single = 1
    Public Property Enabled As Boolean = True
    ' Run by the strategy server (its signals come from there), and the time frames it is analysed in
    ' ("periodicity:compression;..."; empty for all).
    Public Property Server As Boolean
    Public Property TimeFrames As String = ""

    Public Overrides Property Name As String
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
            UniqueID = value
        End Set
    End Property

    Public ReadOnly Property SettingsDate() As Date
        Get
            Return If(File.Exists(Path), File.GetLastWriteTime(Path), Date.MinValue)
        End Get
    End Property

    Public Function IsTimeFrameEnabled(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean
        Return TimeFrames = "" OrElse Array.IndexOf(TimeFrames.Split(";"c), CInt(nPeriodicity) & ":" & nCompression) >= 0
    End Function

    ' Edits the settings of the strategy's blocks and saves the strategy to sPath when one changed.
    Public Overrides Function EditSettings(ByVal sProfileName As String, ByVal sPath As String, ByVal oParent As Object) As Boolean
        Dim bChanged As Boolean
        For Each oNode As CVotingTree In moTree.GetTreeCollection().Values
            If oNode.moBlock IsNot Nothing AndAlso oNode.moBlock.EditSettings(sProfileName, sPath, oParent) Then bChanged = True
        Next
        If bChanged Then SaveSettings(If(sPath <> "", sPath, Path), True)
        Return bChanged
    End Function
    Private moTree As New CVotingTree

    Public Function GetVotingTree() As CVotingTree
        Return moTree
    End Function

    ' The profile, results and other paths callers hand in play no part in reading the strategy file.
    Public Function LoadSettings(ByVal sPath As String, Optional ByVal sProfilePath As String = "", Optional ByVal sResultsPath As String = "", Optional ByVal sOther As String = "") As Boolean
        Dim oDoc As New XmlDocument
        oDoc.Load(sPath)
        Dim oRoot As XmlElement = oDoc.DocumentElement
        Path = sPath
        ' A strategy goes by its file's name, so a copied file (GetNewPath) is a strategy of its own.
        Name = IO.Path.GetFileNameWithoutExtension(sPath)
        If oRoot.HasAttribute("Threshold") Then Threshold = Single.Parse(oRoot.GetAttribute("Threshold"), Globalization.CultureInfo.InvariantCulture)
        Enabled = Not String.Equals(oRoot.GetAttribute("Enabled"), "False", StringComparison.OrdinalIgnoreCase)
        Setup = oRoot.GetAttribute("Setup")
        Server = String.Equals(oRoot.GetAttribute("Server"), "True", StringComparison.OrdinalIgnoreCase)
        TimeFrames = oRoot.GetAttribute("TimeFrames")
        Dim oTreeNode As XmlElement = CType(oRoot.SelectSingleNode("Block"), XmlElement)
        moTree = If(oTreeNode Is Nothing, New CVotingTree, CVotingTree.ReadXml(oTreeNode))
        Return True
    End Function

    ' Writes the strategy to sPath; with bBackup an existing file is kept as <name>.bak first.
    Public Sub SaveSettings(ByVal sPath As String, ByVal bBackup As Boolean)
        If bBackup AndAlso File.Exists(sPath) Then File.Copy(sPath, IO.Path.ChangeExtension(sPath, ".bak"), True)
        Using oWriter As XmlWriter = XmlWriter.Create(sPath, New XmlWriterSettings With {.Indent = True})
            oWriter.WriteStartElement("Strategy")
            oWriter.WriteAttributeString("Name", Name)
            oWriter.WriteAttributeString("Threshold", Threshold.ToString(Globalization.CultureInfo.InvariantCulture))
            oWriter.WriteAttributeString("Enabled", Enabled.ToString())
            oWriter.WriteAttributeString("Setup", Setup)
            If Server Then oWriter.WriteAttributeString("Server", "True")
            If TimeFrames <> "" Then oWriter.WriteAttributeString("TimeFrames", TimeFrames)
            moTree.WriteXml(oWriter)
            oWriter.WriteEndElement()
        End Using
        Path = sPath
    End Sub

    ' The strategy's vote on each bar of oDP.
    Public Function Vote(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase) As Single()
        Return moTree.Vote(oDP, oIndicators)
    End Function

    ' The voted signals on the bars of oDP.
    Public Function GetSignals(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase) As CSignalsBase
        Dim oSignals As New CSignalsBase With {.DP = oDP}
        Dim afVote() As Single = Vote(oDP, oIndicators)
        Dim nState As Integer
        For i As Integer = 0 To afVote.Length - 1
            Dim nNew As Integer = If(afVote(i) >= Threshold, 1, If(afVote(i) <= -Threshold, -1, 0))
            If nNew = nState Then Continue For
            If nNew = 1 Then
                oSignals.AddSignal(enuSignals.enuSignalsLong, i)
            ElseIf nNew = -1 Then
                oSignals.AddSignal(enuSignals.enuSignalsShort, i)
            Else
                oSignals.AddSignal(enuSignals.enuSignalsExit, i)
            End If
            nState = nNew
        Next
        Return oSignals
    End Function

    Public Sub Dispose()
        moTree = New CVotingTree
    End Sub

End Class
