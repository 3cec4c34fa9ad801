Option Explicit On

Imports System.Xml
Imports DrasaDex

' A node of a strategy's voting tree: its block and the blocks that vote under it. A node's vote
' on a bar is its own block's position times its weight, or the sum of its checked children's votes.
Public Class CVotingTree

    ''' <summary>
    ''' Stays Nothing for a tree read from an element that has neither a ProgId nor a Name
    ''' attribute, such as a root saved without a block.
    ''' </summary>
    Public moBlock As CStrategyBlockBase
    ''' <summary>
    ''' Starts empty rather than Nothing, so loops over the children need no check.
    ''' </summary>
    Public maoTree() As CVotingTree = New CVotingTree() {}

    Public Sub New()
    End Sub

    Public Sub New(ByVal oBlock As CStrategyBlockBase)
        moBlock = oBlock
    End Sub

    Public Sub AddChild(ByVal oChild As CVotingTree)
        ' The array grows by one element on each call.
        ReDim Preserve maoTree(maoTree.Length)
        maoTree(maoTree.Length - 1) = oChild
    End Sub

    ' All nodes of the tree below and with this one, by their block's UniqueID.
    Public Function GetTreeCollection() As SortedList
        Dim col As New SortedList
        AddToCollection(col)
        Return col
    End Function

    Private Sub AddToCollection(ByVal col As SortedList)
        ' Nodes without a UniqueID are left out, and when IDs repeat the first node in depth-first
        ' order is kept.
        If moBlock IsNot Nothing AndAlso moBlock.UniqueID <> "" AndAlso Not col.ContainsKey(moBlock.UniqueID) Then col.Add(moBlock.UniqueID, Me)
        For Each oChild As CVotingTree In maoTree : oChild.AddToCollection(col) : Next
    End Sub

    ''' <summary>
    ''' For example, a system block with weight 2 that is short on a bar adds -2 there, plus its
    ''' checked children's votes. A group block adds 0 itself. The array is sized to oDP.NumRec,
    ''' which matches the arrays from Positions and from the children.
    ''' </summary>
    Public Function Vote(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase) As Single()
        Dim afVote(oDP.NumRec - 1) As Single
        Dim oSystemBlock As CSystemBlock = TryCast(moBlock, CSystemBlock)
        If oSystemBlock IsNot Nothing Then
            Dim anPos() As Integer = oSystemBlock.Positions(oDP, oIndicators)
            For i As Integer = 0 To afVote.Length - 1 : afVote(i) = anPos(i) * oSystemBlock.Weight : Next
        End If
        For Each oChild As CVotingTree In maoTree
            ' An unchecked child is skipped together with its whole subtree. Children without a
            ' block always vote, and this node's own check is not consulted here.
            If oChild.moBlock IsNot Nothing AndAlso Not oChild.moBlock.BlockChecked Then Continue For
            Dim afChild() As Single = oChild.Vote(oDP, oIndicators)
            For i As Integer = 0 To afVote.Length - 1 : afVote(i) += afChild(i) : Next
        Next
        Return afVote
    End Function

    Public Sub WriteXml(ByVal oWriter As XmlWriter)
        oWriter.WriteStartElement("Block")
        If moBlock IsNot Nothing Then
            oWriter.WriteAttributeString("Name", moBlock.Name)
            oWriter.WriteAttributeString("UniqueID", moBlock.UniqueID)
            ' ReadXml treats any value except "False", ignoring case, as checked, including a
            ' missing attribute.
            oWriter.WriteAttributeString("Checked", moBlock.BlockChecked.ToString())
            oWriter.WriteAttributeString("Setup", moBlock.Setup)
            Dim oSystemBlock As CSystemBlock = TryCast(moBlock, CSystemBlock)
            If oSystemBlock IsNot Nothing Then
                oWriter.WriteAttributeString("ProgId", oSystemBlock.ProgId)
                ' The invariant culture keeps the decimal separator the same as the one ReadXml
                ' parses, whatever the locale.
                oWriter.WriteAttributeString("Weight", oSystemBlock.Weight.ToString(Globalization.CultureInfo.InvariantCulture))
                For Each f As Single In oSystemBlock.Parameters
                    oWriter.WriteElementString("Param", f.ToString(Globalization.CultureInfo.InvariantCulture))
                Next
            End If
        End If
        For Each oChild As CVotingTree In maoTree : oChild.WriteXml(oWriter) : Next
        oWriter.WriteEndElement()
    End Sub

    Public Shared Function ReadXml(ByVal oNode As XmlElement) As CVotingTree
        Dim oTree As New CVotingTree
        ' A ProgId attribute makes the node a system block; a Name alone makes it a group block.
        If oNode.HasAttribute("ProgId") Then
            Dim oBlock As New CSystemBlock With {.ProgId = oNode.GetAttribute("ProgId")}
            If oNode.HasAttribute("Weight") Then oBlock.Weight = Single.Parse(oNode.GetAttribute("Weight"), Globalization.CultureInfo.InvariantCulture)
            For Each oParam As XmlElement In oNode.SelectNodes("Param")
                oBlock.Parameters.Add(Single.Parse(oParam.InnerText, Globalization.CultureInfo.InvariantCulture))
            Next
            oTree.moBlock = oBlock
        ElseIf oNode.HasAttribute("Name") Then
            oTree.moBlock = New CGroupBlock
        End If
        If oTree.moBlock IsNot Nothing Then
            ' GetAttribute gives "" for a missing attribute, so absent values become empty
            ' strings.
            oTree.moBlock.Name = oNode.GetAttribute("Name")
            oTree.moBlock.UniqueID = oNode.GetAttribute("UniqueID")
            oTree.moBlock.BlockChecked = Not String.Equals(oNode.GetAttribute("Checked"), "False", StringComparison.OrdinalIgnoreCase)
            oTree.moBlock.Setup = oNode.GetAttribute("Setup")
        End If
        ' "Block" selects only direct child elements, so each level reads its own children and
        ' recursion handles the rest.
        For Each oChild As XmlElement In oNode.SelectNodes("Block")
            oTree.AddChild(ReadXml(oChild))
        Next
        Return oTree
    End Function

    ' Writes this tree alone to sFile, its root element named after sSection.
    Public Sub Save(ByVal sFile As String, ByVal sSection As String)
        Using oWriter As XmlWriter = XmlWriter.Create(sFile, New XmlWriterSettings With {.Indent = True})
            ' Encoding turns a section name that is not a valid XML name (for example, one with
            ' spaces) into a legal element name.
            oWriter.WriteStartElement(XmlConvert.EncodeLocalName(sSection))
            WriteXml(oWriter)
            oWriter.WriteEndElement()
        End Using
    End Sub

End Class

' A block that only groups the blocks under it; its vote is theirs.
Public Class CGroupBlock
    Inherits CStrategyBlockBase

    Public Overrides Function EditSettings(ByVal sProfileName As String, ByVal sPath As String, ByVal oParent As Object) As Boolean
        ' A group has no settings of its own, so nothing is edited and the call reports False.
        Return False
    End Function

End Class
