Option Explicit On

Imports System.Windows.Forms
Imports DrasaDex
Imports OTVotingEngine2016

' A strategy's voting tree as a tree of check boxes, one per block (its name, the block type, and UniqueID).
' Edit mode shows the base (template) strategy: ticking a block marks it as a place to fill, Delete removes it.
' Vote-probe mode shows another strategy: only blocks of the types ticked in the template can be ticked.
' Each tick is handed to the form's toggle delegate.
Public Class ctlStrategyFlowChart
    Inherits DrasaDex.ctlBase

    ''' <summary>
    ''' The delegate receives the block's UniqueID, its Name (used as the block type), the new
    ''' checked state, and whether the tick came from the edit-mode (template) chart.
    ''' </summary>
    Public Delegate Sub DelegateToggleBlock(ByVal sUniqueID As String, ByVal sType As String, ByVal bChecked As Boolean, ByVal bFromTemplateFlowChart As Boolean)

    ''' <summary>
    ''' Raised only by the Delete key in edit mode, and then always with bAdded False.
    ''' </summary>
    Public Event NumBlockChanged(ByVal sType As String, ByVal bAdded As Boolean)

    Private WithEvents tvwBlocks As New TreeView With {.Dock = DockStyle.Fill, .CheckBoxes = True, .HideSelection = False}
    Private moVotingTree As CVotingTree
    Private mbEditMode As Boolean
    ''' <summary>
    ''' Set while the control changes checks itself. BeforeCheck then does not cancel the change,
    ''' and AfterCheck neither writes it back nor calls the delegate.
    ''' </summary>
    Private mbUpdating As Boolean
    Private mdelToggle As DelegateToggleBlock
    Private mlstTemplateBlockTypes As List(Of String)
    Private mlstDisableBlocks As List(Of String)

    ''' <summary>
    ''' Read only by ShowStates, so changing it takes effect on the next Init or assignment of
    ''' TemplateBlockTypes or DisableBlocks.
    ''' </summary>
    Public Property AutoSelectChecked As Boolean
    Public Property StrategyEnabled As Boolean = True

    Public Sub New()
        Controls.Add(tvwBlocks)
    End Sub

    ' The block types ticked in the template; with AutoSelectChecked the blocks of these types are ticked here.
    Public Property TemplateBlockTypes() As List(Of String)
        Get
            Return mlstTemplateBlockTypes
        End Get
        Set(ByVal value As List(Of String))
            ' The list is kept by reference, and ShowStates reruns at once, so greying and
            ' auto-ticks follow the new list immediately.
            mlstTemplateBlockTypes = value
            ShowStates()
        End Set
    End Property

    ' The block types that cannot be ticked here.
    Public Property DisableBlocks() As List(Of String)
        Get
            Return mlstDisableBlocks
        End Get
        Set(ByVal value As List(Of String))
            mlstDisableBlocks = value
            ShowStates()
        End Set
    End Property

    Public Sub ResetFlowChart()
        tvwBlocks.Nodes.Clear()
        ' After a reset, GetValues returns Nothing until the next Init.
        moVotingTree = Nothing
    End Sub

    ''' <summary>
    ''' Of these parameters only oVotingTree, sCaption and delToggle are used; the root node shows
    ''' sCaption.
    ''' </summary>
    Public Sub InitEditMode(ByVal sFile As String, ByVal sProfileDatabase As String, ByRef sLog As String, ByVal oVotingTree As CVotingTree, ByVal sProfileName As String, ByVal sStrategy As String,
                            ByVal oReserved1 As Object, ByVal oReserved2 As Object, ByVal bShowChecks As Boolean, ByVal sReserved1 As String, ByVal sReserved2 As String, ByVal bReserved As Boolean,
                            ByVal sCaption As String, ByVal oReserved3 As Object, ByVal delToggle As DelegateToggleBlock)
        mbEditMode = True
        Init(oVotingTree, sCaption, delToggle)
    End Sub

    ''' <summary>
    ''' Of these parameters only oVotingTree, sStrategy and delToggle are used; the root node shows
    ''' the strategy name.
    ''' </summary>
    Public Sub InitVoteProbeMode(ByVal sFile As String, ByVal sProfileDatabase As String, ByRef sLog As String, ByVal oVotingTree As CVotingTree, ByVal sProfileName As String, ByVal sStrategy As String,
                                 ByVal oReserved1 As Object, ByVal oReserved2 As Object, ByVal bShowChecks As Boolean, ByVal bReserved As Boolean, ByVal oReserved3 As Object, ByVal oReserved4 As Object,
                                 ByVal oReserved5 As Object, ByVal oReserved6 As Object, ByVal nReserved As Integer, ByVal tSettings As TypeAnalyzeSettings, ByVal delToggle As DelegateToggleBlock)
        mbEditMode = False
        Init(oVotingTree, sStrategy, delToggle)
    End Sub

    ''' <summary>
    ''' The caller must set mbEditMode first, because ShowStates reads it. Because mbUpdating is set
    ''' while nodes are added, restoring each node's checked state raises no callbacks.
    ''' </summary>
    Private Sub Init(ByVal oVotingTree As CVotingTree, ByVal sCaption As String, ByVal delToggle As DelegateToggleBlock)
        moVotingTree = oVotingTree
        mdelToggle = delToggle
        mbUpdating = True
        tvwBlocks.BeginUpdate()
        tvwBlocks.Nodes.Clear()
        ' The root node has no Tag. BlockNodes skips it, and IsDisabled treats it as disabled, so
        ' its check box cannot be ticked by the user.
        Dim oRoot As TreeNode = tvwBlocks.Nodes.Add(sCaption)
        AddNodes(oRoot.Nodes, oVotingTree)
        tvwBlocks.ExpandAll()
        tvwBlocks.EndUpdate()
        mbUpdating = False
        ShowStates()
    End Sub

    ''' <summary>
    ''' A tree level without a block adds no node, and its children attach to the same collection.
    ''' Each block node's Tag holds its CVotingTree, and its check starts from BlockChecked.
    ''' </summary>
    Private Shared Sub AddNodes(ByVal colNodes As TreeNodeCollection, ByVal oTree As CVotingTree)
        If oTree.moBlock Is Nothing Then
            For Each oChild As CVotingTree In oTree.maoTree : AddNodes(colNodes, oChild) : Next
            Exit Sub
        End If
        Dim oNode As TreeNode = colNodes.Add(oTree.moBlock.Name & " [" & oTree.moBlock.UniqueID & "]")
        oNode.Tag = oTree
        oNode.Checked = oTree.moBlock.BlockChecked
        For Each oChild As CVotingTree In oTree.maoTree : AddNodes(oNode.Nodes, oChild) : Next
    End Sub

    ''' <summary>
    ''' Walks the nodes depth-first in pre-order, still descending through untagged nodes. For
    ''' example, root, then A, A1, and B yields A, A1, B.
    ''' </summary>
    Private Iterator Function BlockNodes(ByVal colNodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        For Each oNode As TreeNode In colNodes
            If oNode.Tag IsNot Nothing Then Yield oNode
            For Each oChild As TreeNode In BlockNodes(oNode.Nodes) : Yield oChild : Next
        Next
    End Function

    Private Function IsDisabled(ByVal oNode As TreeNode) As Boolean
        If oNode.Tag Is Nothing Then Return True
        ' In edit mode no block is disabled. Otherwise a block is disabled when the strategy is
        ' off or when its Name is in DisableBlocks; that lookup is case-sensitive.
        If mbEditMode Then Return False
        Dim sType As String = CType(oNode.Tag, CVotingTree).moBlock.Name
        Return Not StrategyEnabled OrElse (mlstDisableBlocks IsNot Nothing AndAlso mlstDisableBlocks.Contains(sType))
    End Function

    ' Greys the blocks that cannot be ticked; in automatic mode ticks the view's blocks of the template's types.
    Private Sub ShowStates()
        mbUpdating = True
        For Each oNode As TreeNode In BlockNodes(tvwBlocks.Nodes)
            oNode.ForeColor = If(IsDisabled(oNode), Drawing.SystemColors.GrayText, tvwBlocks.ForeColor)
            Dim oBlock As CStrategyBlockBase = CType(oNode.Tag, CVotingTree).moBlock
            ' This only ever ticks blocks and never clears them, so a block ticked earlier stays
            ' ticked after its type leaves the template list.
            If Not mbEditMode AndAlso AutoSelectChecked AndAlso StrategyEnabled AndAlso mlstTemplateBlockTypes IsNot Nothing AndAlso mlstTemplateBlockTypes.Contains(oBlock.Name) Then
                oBlock.BlockChecked = True
                oNode.Checked = True
            End If
        Next
        mbUpdating = False
    End Sub

    ' Ticks or clears the blocks of type sType without calling back.
    Public Sub CheckBlock(ByVal sType As String, ByVal bChecked As Boolean)
        mbUpdating = True
        For Each oNode As TreeNode In BlockNodes(tvwBlocks.Nodes)
            Dim oBlock As CStrategyBlockBase = CType(oNode.Tag, CVotingTree).moBlock
            ' Matching here ignores case, unlike the List.Contains lookups. Because mbUpdating is
            ' set, BeforeCheck also lets disabled blocks be ticked.
            If StrComp(oBlock.Name, sType, CompareMethod.Text) = 0 Then
                oBlock.BlockChecked = bChecked
                oNode.Checked = bChecked
            End If
        Next
        mbUpdating = False
    End Sub

    Public Sub GetValues(ByRef oVotingTree As CVotingTree, ByRef sLog As String)
        ' Returns the same tree that Init received. Its BlockChecked flags have been updated by
        ' ticks and its maoTree arrays pruned by Delete. sLog is always empty.
        oVotingTree = moVotingTree
        sLog = ""
    End Sub

    ' What keeps the strategy from running: no block ticked, or a ticked block that names no system. Empty when none.
    Public Function ValidateStrategy() As String
        Dim asProblems As New List(Of String)
        Dim bAnyChecked As Boolean
        For Each oNode As TreeNode In BlockNodes(tvwBlocks.Nodes)
            Dim oBlock As CStrategyBlockBase = CType(oNode.Tag, CVotingTree).moBlock
            If Not oBlock.BlockChecked Then Continue For
            bAnyChecked = True
            ' Only ticked system blocks with an empty ProgId are reported; unticked blocks are
            ' never checked.
            If TypeOf oBlock Is CSystemBlock AndAlso CType(oBlock, CSystemBlock).ProgId = "" Then asProblems.Add(TL("Block '%1' has no system.", oBlock.Name))
        Next
        ' With nothing ticked, that message comes first, ahead of any per-block problems; all
        ' messages are joined with CRLF.
        If Not bAnyChecked Then asProblems.Insert(0, TL("No block is checked."))
        Return String.Join(vbCrLf, asProblems)
    End Function

    Private Sub tvwBlocks_BeforeCheck(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles tvwBlocks.BeforeCheck
        ' Cancelling leaves the box as it was, so user clicks on greyed blocks and on the root are
        ' refused.
        If Not mbUpdating AndAlso IsDisabled(e.Node) Then e.Cancel = True
    End Sub

    Private Sub tvwBlocks_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvwBlocks.AfterCheck
        If mbUpdating OrElse e.Node.Tag Is Nothing Then Exit Sub
        Dim oBlock As CStrategyBlockBase = CType(e.Node.Tag, CVotingTree).moBlock
        oBlock.BlockChecked = e.Node.Checked
        If mdelToggle IsNot Nothing Then mdelToggle(oBlock.UniqueID, oBlock.Name, e.Node.Checked, mbEditMode)
    End Sub

    ' In edit mode Delete takes the selected block (with its blocks) out of the strategy.
    Private Sub tvwBlocks_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tvwBlocks.KeyDown
        If Not mbEditMode OrElse e.KeyCode <> Keys.Delete OrElse tvwBlocks.SelectedNode Is Nothing OrElse tvwBlocks.SelectedNode.Tag Is Nothing Then Exit Sub
        Dim oNode As TreeNode = tvwBlocks.SelectedNode
        Dim oTree As CVotingTree = CType(oNode.Tag, CVotingTree)
        ' The parent is the tree of the node's tagged parent node, or the control's whole tree for
        ' a top-level block.
        Dim oParent As CVotingTree = If(oNode.Parent IsNot Nothing AndAlso oNode.Parent.Tag IsNot Nothing, CType(oNode.Parent.Tag, CVotingTree), moVotingTree)
        ' Filters by reference into a new array without the subtree. The block's own children go
        ' with it, because they hang off oTree.
        oParent.maoTree = Array.FindAll(oParent.maoTree, Function(t) t IsNot oTree)
        oNode.Remove()
        ' The removed block's Name is reported as the type.
        RaiseEvent NumBlockChanged(oTree.moBlock.Name, False)
    End Sub

End Class
