' Shows a tree of strategies, strategy blocks, systems and filters beside a strip of trading
' signals, and turns clicks on the rows and the strip into events. Callers build the tree with
' AddStrategy, AddStrategyBlock, AddSystem and AddFilter. Each node's Tag holds a SIDItem value
' whose bounds, state and signal arrays drive owner drawing, hit testing and width sizing.
' Initialize and AddSIDToGraph hook the control to a picture and a graph manager. Drawing then
' runs from RefreshSID or IOTGraph_Draw through scale setup in matSIDScale slots 0, 1 and 2 to
' DrawVoteLine and the signal helpers, which share the visible window held in mlRightTBO,
' mfNumDays, mnStartTBO and mnEndTBO. Printing swaps in a printer-scaled font and device context
' and restores them afterwards, and most public entry points log exceptions rather than let them
' escape.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Imports OTGraphs2016
Imports OTPatternEngine2016
Imports OTUIControls2016
Imports DrasaDex
Imports OTUtility2016
Imports OTToolbars2016
Imports OTProcess2016

<ComClass("1E414FEA-FD26-430C-8649-32FC38F59DA2", "4815CEC0-DA2D-4658-85FE-E1B8C595809B", "016B902D-176B-4501-82F0-027784B2609A")> _
Partial Public Class ctlSID
    Implements DrasaDex.IOTGraph

    ' Class Description: View of the SID (Signals, Indicators and such)
    '
    ' Handles: 1. Calculating/Displaying SIDItem (strategy signals, system, filter and 
    '          indicators).
#Region " Declarations "
    ''' <summary>
    ''' InitializeComponent builds the designer-declared children such as TreeView; Initialize and
    ''' the other members use them, so they can run only after construction finishes.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Raised by HandleClick for a Filter item. sKey receives the item's sUniqueID rather than its
    ''' tree key, and sParentKey receives its raw sPKey without the RSID; prefix. Periodicity and
    ''' compression come from tFilterData, and nRec is whatever record HandleClick was given.
    ''' </summary>
    Public Event ClickFilter(ByVal sKey As String, ByVal sFilter As String, ByVal sSysCaption As String, ByVal lButton As System.Windows.Forms.MouseButtons, ByVal lShift As Keys, ByVal sParentKey As String, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short, ByVal nRec As Integer)
    ''' <summary>
    ''' Raised by HandleClick for a System item, with sSysKey set to sUniqueID and periodicity and
    ''' compression taken from tSystemData, the same source ClickStrategy and ClickStrategyBlock
    ''' use.
    ''' </summary>
    Public Event ClickSystem(ByVal sSysKey As String, ByVal sSysName As String, ByVal lButton As System.Windows.Forms.MouseButtons, ByVal lShift As Keys, ByVal sParentKey As String, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short, ByVal nRec As Integer)
    Public Event ClickStrategy(ByVal sKey As String, ByVal sStrategy As String, ByVal lButton As System.Windows.Forms.MouseButtons, ByVal lShift As Keys, ByVal sPKey As String, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short, ByVal nRec As Integer)
    Public Event ClickStrategyBlock(ByVal sStBlockKey As String, ByVal sStrategyBlock As String, ByVal lButton As System.Windows.Forms.MouseButtons, ByVal lShift As Keys, ByVal sPKey As String, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short, ByVal nRec As Integer)
    ''' <summary>
    ''' Raised from a click in the vote strip in CtlSID_MouseDown, with the record from
    ''' GetSignalRecord; the arguments are ByRef, but nothing is read back from them after the event
    ''' returns.
    ''' </summary>
    Public Event ClickVote(ByRef nRec As Integer, ByRef lButton As System.Windows.Forms.MouseButtons, ByRef lShift As Keys)
    ''' <summary>
    ''' Carries mnTreeWidth when raised from MaxLenOfTextInTree and mnMinTreeWidth when raised from
    ''' UpdateMaxSignCaptionWidth, so whether the value includes room for the scroll bar depends on
    ''' which method raised it.
    ''' </summary>
    Public Event TreeWidthChanged(ByVal lNewWidth As Integer)
    ''' <summary>
    ''' Raised by CtlSID_Resize and ResizeControl only when the visible state flips, not on every
    ''' resize.
    ''' </summary>
    Public Event TreeVisible(ByVal bVisible As Boolean)
    Public Event DblClickVote(ByVal nRec As Integer, ByRef lButton As System.Windows.Forms.MouseButtons, ByRef lShift As Keys)

    ''' <summary>
    ''' Created in Initialize and also cast to the graph manager in AddSIDToGraph; RefreshSID
    ''' renders through it without a check, while ctlSID_Paint skips rendering as long as it is
    ''' Nothing.
    ''' </summary>
    Private moGDI As OTUtility2016.CGDIPlus
    ''' <summary>
    ''' Refers to the same object as moGDI after Initialize and is replaced by the picture passed to
    ''' IOTGraph_Initialize; buffers, scales, text and shapes are all drawn through it.
    ''' </summary>
    Private moPicture As IOTPicture

#End Region

#Region "Control Properties"

    ''' <summary>
    ''' True puts the caption column at the left with the signals after it; False puts the signals
    ''' first and the captions at the right. Setting it moves mnSignalStartX, recomputes every
    ''' node's sign and caption rectangles and redraws.
    ''' </summary>
    Public Property LeftScale() As Boolean

        Get

            Dim sNativeInfo As String = String.Empty

            Try

                LeftScale = mbLeftScale

            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try

        End Get

        Set(ByVal Value As Boolean)

            mbLeftScale = Value
            If mbLeftScale = True Then
                ' With the tree on the left, signals begin after the widest caption plus the left
                ' margin: mnMinTreeWidth 100 and LeftMargin 3 give 103.
                mnSignalStartX = mnMinTreeWidth + LeftMargin
            Else
                ' With the tree on the right, signals end where the captions start: width 300,
                ' scroll bar 17, mnMinTreeWidth 100 and RightMargin 5 give 178.
                mnSignalStartX = TreeView.Width - mnScrollBarWidth - mnMinTreeWidth - RightMargin
            End If
            ' UpdateAllNodesRegions starts from the first root and walks its siblings, so it needs
            ' at least one root; an empty tree is not redrawn either.
            If TreeView.Nodes.Count > 0 Then

                UpdateAllNodesRegions(TreeView.Nodes(0))

                Call RefreshSID()

            End If

        End Set

    End Property

    ''' <summary>
    ''' Sets up drawing for the control. It must run before AddSIDToGraph and before any drawing,
    ''' because it creates moGDI, sizes matSIDScale and reads the metrics that the width and
    ''' vote-line code depend on.
    ''' </summary>
    Public Sub Initialize(ByVal lParent As IntPtr, ByVal oPicture As IOTPicture)

        Dim sNativeInfo As String = String.Empty

        Try

            ' moGDI is initialized against this control before it is exposed as moPicture, so
            ' every later buffer call goes to a picture that is already set up.
            moGDI = New CGDIPlus
            moGDI.Initialize(Me)

            moPicture = moGDI

            ' Three scale slots: slot 0 holds the whole device area from SetSIDSize, slot 1 the
            ' vote line and slot 2 the tree view; DrawIntoBuffer fills in slots 1 and 2.
            ReDim matSIDScale(2)
            SetParentAPI(Me.Handle.ToInt32, lParent.ToInt32)
            mbTreeVisible = True
            moPicture.BufferDrawing = True

            mlLeftMargin = TreeView.Margin.Left
            mnScrollBarWidth = GetSystemMetrics(2) ' SM_CXVSCROLL Scroll Bar width on VScroll

            mbLeftScale = False
            ' mlFont is the font handle that TextWidth, DrawSigInit and the print code read;
            ' TextWidth returns 0 until it is set.
            mlFont = FontHandle(Me.Font)
            ' Cached item height, which CalculateVoteRects raises to at least 20 pixels for the
            ' vote strip.
            mnItemHeight = CShort(TreeView.ItemHeight)

            Me.BackColor = System.Drawing.Color.White
            TreeView.BackColor = System.Drawing.Color.White

            ' Fills mtPalleteTable before any signal drawing, because DrawSigInit and
            ' DrawItemSignals read the current palette through SetPalette.
            InitializePallette()

            moPicture.EnableBuffer(mlVoteLineBuffer, True)

            ' DrawVoteLine returns at once while moDP is Nothing, so this first draw only has an
            ' effect when DP was assigned beforehand.
            DrawVoteLine(0, False)

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' Registers the control with moGDI in its role as graph manager; Initialize must have created
    ''' moGDI first.
    ''' </summary>
    Public Sub AddSIDToGraph()

        Dim sNativeInfo As String = String.Empty

        Try

            Dim oGraphManager As DrasaDex.IOTGraphManager = moGDI
            oGraphManager.AddGraph(CType(Me, DrasaDex.IOTGraph))

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' Every handle returned here is owned by this control: node buffers are destroyed by
    ''' DestroyTreeNodesBuffer and the vote-line buffer by IOTGraph_Terminate.
    ''' </summary>
    Private Function CreateBuffer(ByVal nOrder As enuZOrder, ByVal sDescription As String) As Integer
        Return moPicture.CreateBuffer(Nothing, nOrder, sDescription)
    End Function

    ''' <summary>
    ''' Records the full drawing area in scale slot 0 and lays the tree out beneath a 20-pixel strip
    ''' that the vote line uses. With nHeight 200, the tree sits at y 20 and is 180 pixels tall.
    ''' </summary>
    Public Sub SetSIDSize(ByVal nX As Integer, ByVal nY As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer)

        Dim sNativeInfo As String = String.Empty

        Try

            SetSIDScale(False, matSIDScale(0), CSng(nX), CSng(nY), CSng(nWidth), CSng(nHeight))

            mbScaleDirty = True

            TreeView.Location = New System.Drawing.Point(0, 20)
            TreeView.Width = nWidth
            TreeView.Height = nHeight - 20

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' Releases the vote-line buffer and every node buffer through IOTGraph_Terminate.
    ''' </summary>
    Public Overloads Sub Dispose()

        Dim sNativeInfo As String = String.Empty

        Try

            IOTGraph_Terminate()

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' Walks only the roots; DestroyTreeNodesBuffer recurses into each subtree.
    ''' </summary>
    Private Sub DestroyTreeNodesBuffers()

        Dim lRet As Integer

        For lRet = 0 To TreeView.GetNodeCount(False) - 1
            DestroyTreeNodesBuffer(TreeView.Nodes(lRet))
        Next

    End Sub

    ''' <summary>
    ''' Destroys children before their parent, depth first. Each Tag must hold a SIDItem, since its
    ''' nBuffer is read without a check.
    ''' </summary>
    Private Sub DestroyTreeNodesBuffer(ByVal oNode As TreeNode)

        Dim nIndex As Integer

        If oNode.Nodes.Count = 0 Then
            moPicture.DestroyBuffer(CType(oNode.Tag, SIDItem).nBuffer)

            Return

        End If

        For nIndex = 0 To oNode.Nodes.Count - 1
            DestroyTreeNodesBuffer(oNode.Nodes(nIndex))
        Next

        moPicture.DestroyBuffer(CType(oNode.Tag, SIDItem).nBuffer)

    End Sub

    ''' <summary>
    ''' Seeds the bounds of a new item. The top is the tree's own position and is replaced by the
    ''' node's real row at draw time through SetBoundTop. The width leaves out the scroll bar, and
    ''' the sign rectangle takes the size of the first sign image, which DrawSignAndCaption draws
    ''' into it.
    ''' </summary>
    Private Sub SetItemBounds(ByRef tSidItem As SIDItem)

        tSidItem.tBound.nLeft = TreeView.Bounds.X
        tSidItem.tBound.nTop = TreeView.Bounds.Y
        tSidItem.tBound.nWidth = TreeView.Width - mnScrollBarWidth
        tSidItem.tBound.nHeight = TreeView.ItemHeight
        ' The caption width is measured with the control's font while the caption height comes
        ' from TreeView.Font; CtlFont keeps the two fonts equal.
        tSidItem.tBound.nCaptionWidth = CInt(GetTextMetrics(tSidItem.sCaption, Me.Font).Width)
        tSidItem.tBound.nCaptionHeight = TreeView.Font.Height
        tSidItem.tBound.tSignRect.Width = ilsSigns.Images(0).Width
        tSidItem.tBound.tSignRect.Height = ilsSigns.Images(0).Height

    End Sub

    ''' <summary>
    ''' Owner-draw handler: it records the row's current top in the item, then draws the band, sign
    ''' and caption through DrawSignAndCaption.
    ''' </summary>
    Private Sub TreeView_DrawNode(ByVal sender As System.Object, ByVal e As DrawTreeNodeEventArgs) Handles TreeView.DrawNode

        Dim tRet As SIDItem
        Dim tCaptionRect As RECT
        Dim sNativeInfo As String = String.Empty

        Try

            ' During a highlighted print pass, every other drawn row gets a gray band. The counter
            ' keeps running across calls, so which rows are shaded depends on how many rows were
            ' drawn before.
            If mbHighLightPrint Then

                If ag Mod 2 = 0 Then
                    e.Graphics.FillRectangle(Brushes.Gray, e.Bounds)
                End If

                ag = ag + 1

            End If

            ' SIDItem is a Structure, so the cast unboxes a copy. SetBoundTop changes only that
            ' copy, which is why it is written back to Tag at once and passed ByRef to
            ' DrawSignAndCaption.
            tRet = CType(e.Node.Tag, SIDItem)

            tRet.SetBoundTop(e.Node.Bounds.Y)
            e.Node.Tag = tRet
            DrawSignAndCaption(e, tRet)

            If mbLeftScale = True Then

                tCaptionRect.Left = mnSignalStartX
                tCaptionRect.Right = TreeView.Right - mlRightMargin - mnScrollBarWidth

            Else

                tCaptionRect.Right = mnSignalStartX
                tCaptionRect.Left = TreeView.Left + mlLeftMargin

            End If

            tCaptionRect.Top = tRet.tBound.nTop
            tCaptionRect.Bottom = e.Node.Bounds.Bottom

            ' Makes this node's own buffer the current drawing target of moPicture.
            moPicture.EnableBuffer(tRet.nBuffer, True)

            moPicture.Text("TEST", 0, 0, 200, 15, Color.Red, Me.Font, enuTextFormat.enuTextFormatCenter)

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)

        End Try

    End Sub

    ''' <summary>
    ''' Positions and draws one row's sign and caption, then stores the updated bounds back into the
    ''' node's Tag, where NodeBounds later reads them for hit testing.
    ''' </summary>
    Private Sub DrawSignAndCaption(ByVal e As DrawTreeNodeEventArgs, ByRef tSidItem As SIDItem)

        Dim sNativeInfo As String = String.Empty

        Try

            If tSidItem.nType = enuSIDItemType.Strategy Then
                ' Strategy rows get a light green band across the row only when more than one
                ' strategy has been added with AddStrategy.
                If mnNumStrategies > 1 Then
                    e.Graphics.FillRectangle(Brushes.LightGreen, 0, tSidItem.tBound.nTop, e.Bounds.Width, tSidItem.tBound.nHeight)
                End If
            End If

            ' A collapsed sign needs at least one child; a collapsed item without children falls
            ' through to the last branch and gets no sign image.
            If tSidItem.nState = enuItemStates.enuCollapsed AndAlso e.Node.GetNodeCount(False) > 0 Then

                ' Centers the sign on the caption line: nTop 40, caption height 15 and sign height
                ' 9 give 40 + (15 - 9) \ 2 = 43.
                tSidItem.tBound.tSignRect.Y = tSidItem.tBound.nTop + (tSidItem.tBound.nCaptionHeight - tSidItem.tBound.tSignRect.Height) \ 2

                If mbLeftScale = True Then
                    ' Each tree level indents the sign by 2 pixels, so a level 2 node starts 4
                    ' pixels right of nLeft. With the tree on the right, a collapsed sign keeps
                    ' the X it already had.
                    tSidItem.tBound.tSignRect.X = tSidItem.tBound.nLeft + (e.Node.Level * 2)
                End If

                ' Image 1 marks a collapsed node and image 0 an expanded one.
                e.Graphics.DrawImage(ilsSigns.Images(1), tSidItem.tBound.tSignRect.X, tSidItem.tBound.tSignRect.Y)

            ElseIf tSidItem.nState = enuItemStates.enuExpanded Then

                tSidItem.tBound.tSignRect.Y = tSidItem.tBound.nTop + (tSidItem.tBound.nCaptionHeight - tSidItem.tBound.tSignRect.Height) \ 2

                If mbLeftScale = True Then
                    tSidItem.tBound.tSignRect.X = tSidItem.tBound.nLeft + (e.Node.Level * 2)
                Else
                    ' With the tree on the right, the expanded sign sits at the start of the
                    ' caption column, the same X that UpdateAllNodesRegions assigns.
                    tSidItem.tBound.tSignRect.X = TreeView.Width - mnScrollBarWidth - mnMinTreeWidth
                End If
                e.Graphics.DrawImage(ilsSigns.Images(0), tSidItem.tBound.tSignRect.X, tSidItem.tBound.tSignRect.Y)

            Else

                ' No sign is drawn here, but X is still set so the caption lands in the right
                ' column; with the tree on the right, the caption starts mnTreeWidth pixels from
                ' the tree's right edge.
                If mbLeftScale = True Then
                    tSidItem.tBound.tSignRect.X = tSidItem.tBound.nLeft + (e.Node.Level * 2)
                Else
                    tSidItem.tBound.tSignRect.X = TreeView.Width - mnTreeWidth
                End If

            End If

            ' The caption starts right after the sign rectangle, even when no sign image was
            ' drawn.
            tSidItem.tBound.nCaptionLeft = tSidItem.tBound.tSignRect.X + tSidItem.tBound.tSignRect.Width

            Dim cColor As System.Drawing.Brush = Brushes.Blue

            ' A highlighted caption is drawn as white text on a blue box as wide as the measured
            ' caption.
            If tSidItem.bCapHighLight Then
                e.Graphics.FillRectangle(Brushes.Blue, tSidItem.tBound.nCaptionLeft, tSidItem.tBound.nTop, tSidItem.tBound.nCaptionWidth, tSidItem.tBound.nCaptionHeight)
                cColor = Brushes.White
            End If

            e.Graphics.DrawString(tSidItem.sCaption, TreeView.Font, cColor, CType(tSidItem.tBound.nCaptionLeft, Single), CType(tSidItem.tBound.nTop, Single))

            ' Stores the positioned copy, so later clicks are hit-tested against what was actually
            ' drawn.
            e.Node.Tag = tSidItem

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)

        End Try

    End Sub

    ''' <summary>
    ''' Hit rectangle for a node. Nothing gives an empty rectangle, and a node without a SIDItem
    ''' gives its own Bounds. Otherwise the result is the stored sign rectangle, or the caption
    ''' rectangle built from the stored caption left, top and size.
    ''' </summary>
    Private Function NodeBounds(ByVal node As TreeNode, ByVal bSign As Boolean) As System.Drawing.Rectangle

        Dim tBound As SIDItemBound
        Dim tRet As SIDItem

        If node Is Nothing Then Return New System.Drawing.Rectangle(0, 0, 0, 0)

        If node.Tag Is Nothing Then
            Return node.Bounds
        End If

        ' Set up a Rectangle and add the properties of the Node.
        tRet = CType(node.Tag, SIDItem)

        tBound = tRet.tBound

        If bSign = True Then

            Return tBound.tSignRect

        Else

            Return New Rectangle(tBound.nCaptionLeft, tBound.nTop, tBound.nCaptionWidth, tBound.nCaptionHeight)

        End If

    End Function

    ''' <summary>
    ''' Routes a click on a tree row. A left click on the sign toggles expansion, and clicks
    ''' elsewhere on the row raise the item's event through HandleClick. The changed item is written
    ''' back before a full refresh.
    ''' </summary>
    Private Sub TreeView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView.MouseDown

        Dim nFilter As Integer
        Dim oNode As TreeNode
        Dim tBoundSign As Rectangle
        Dim tBoundSIDText As Rectangle
        Dim tRet As SIDItem
        Dim sNativeInfo As String = String.Empty

        'Should we call RefreshSID here to be sure that the dirty information has been updated?
        'When the form loads a strategy and we click on the tree view, this value is not correct.

        Try

            nFilter = -1

            oNode = TreeView.GetNodeAt(e.X, e.Y)

            If oNode Is Nothing Then
                'This means that the cursor was between two nodes and the MouseDown didn't occur in some TreeNode

                Exit Sub

            End If

            ' Works on an unboxed copy; every change below reaches the node only through the
            ' write-back at the end.
            tRet = CType(oNode.Tag, SIDItem)

            tBoundSign = NodeBounds(oNode, True)
            tBoundSIDText = NodeBounds(oNode, False)

            ' A record number is worked out from the click's X only when the click is on the sign
            ' and not on the caption.
            If (tBoundSIDText.Contains(e.X, e.Y) = False) Then
                If (tBoundSign.Contains(e.X, e.Y)) Then
                    nFilter = GetSignalRecord(e.X)
                End If
            End If

            ' Collapsing also marks every descendant that has a sign as collapsed, so a later
            ' expand shows them closed; expanding changes only this node's state.
            If (tBoundSign.Contains(e.X, e.Y)) Then

                If e.Button = Windows.Forms.MouseButtons.Left Then
                    If oNode.IsExpanded Then
                        oNode.Collapse(False)
                        tRet.nState = enuItemStates.enuCollapsed
                        Call UpdateAllChildrenNodesState(oNode, True)
                    Else
                        oNode.Expand()
                        tRet.nState = enuItemStates.enuExpanded
                    End If
                End If

            Else

                ' A right click on a Filter or System item flips its caption highlight and raises
                ' the item's event; right clicks on other item types do nothing here.
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    If tRet.nType = enuSIDItemType.Filter OrElse tRet.nType = enuSIDItemType.System Then
                        tRet.bCapHighLight = (tRet.bCapHighLight = False)
                        Call HandleClick(tRet, nFilter, e.Button)
                    End If
                End If

                If e.Button = Windows.Forms.MouseButtons.Left Then
                    Call HandleClick(tRet, nFilter, e.Button)
                End If

            End If

            ' Stores the changed copy before RefreshSID redraws from the tags.
            oNode.Tag = tRet

            RefreshSID()

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)

        End Try

    End Sub

    Private Sub CtlSID_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus

        Dim sNativeInfo As String = String.Empty

        Try

            If (TreeView.Visible = True) Then ' we just have something to show

            Else
                ' We dont show anyting but me may have the focus

            End If

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)

        End Try

    End Sub

    ' Description:  User clicks on the area where the vote will be displayed
    Private Sub CtlSID_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown

        Dim lRec As Integer
        Dim sNativeInfo As String = String.Empty

        Try

            ' Only clicks in the vote strip count: at or above the font height, and strictly
            ' between the left and right edges of the signal area that DrawVoteLine stored in
            ' mtRect.
            If e.Y <= FontHeight And (e.X > mtRect.Left) And (e.X < mtRect.Right) Then

                lRec = GetSignalRecord(e.X)
                RaiseEvent ClickVote(lRec, e.Button, Control.ModifierKeys)

            End If

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)

        End Try

    End Sub

#End Region

#Region "Friend Methods"
    'This has already updated the max width
    Private Sub UpdateMaxSignCaptionWidth(ByVal nWidth As Integer)

        ' Only ever widens the tree, and only when auto adjust is on. With mnMinTreeWidth 100, a
        ' width of 90 does nothing, while 130 is stored and raises TreeWidthChanged.
        If (mbAutoAdjustMargin = False) OrElse (nWidth <= mnMinTreeWidth) Then
            Exit Sub
        End If

        mnMinTreeWidth = nWidth

        RaiseEvent TreeWidthChanged(mnMinTreeWidth)

    End Sub

    ''' <summary>
    ''' Sets the sign state of every descendant that has a sign, depth first, and writes each
    ''' unboxed copy back into its Tag. Items without a sign keep enuNoSign.
    ''' </summary>
    Private Sub UpdateAllChildrenNodesState(ByVal oParentNode As TreeNode, ByVal bCollapse As Boolean)

        Dim nIndex As Integer
        Dim tRet As SIDItem

        For nIndex = 0 To oParentNode.GetNodeCount(False) - 1

            If oParentNode.Nodes(nIndex).GetNodeCount(False) > 0 Then
                UpdateAllChildrenNodesState(oParentNode.Nodes(nIndex), bCollapse)
            End If

            tRet = CType(oParentNode.Nodes(nIndex).Tag, SIDItem)

            If (tRet.nState <> enuItemStates.enuNoSign) Then

                If bCollapse = True Then
                    tRet.nState = enuItemStates.enuCollapsed
                Else
                    tRet.nState = enuItemStates.enuExpanded
                End If
                oParentNode.Nodes(nIndex).Tag = tRet

            End If
        Next

        ' Expanding calls Expand on each parent after its children's states are set. Collapsing
        ' only changes the stored states and leaves the TreeView's expansion of the descendants as
        ' it was.
        If bCollapse = False Then

            oParentNode.Expand()

        End If

    End Sub

    ''' <summary>
    ''' Recomputes the sign and caption X for oNode, its later siblings and all their descendants,
    ''' after the scale side or the tree width has changed.
    ''' </summary>
    Private Sub UpdateAllNodesRegions(ByVal oNode As TreeNode)

        Dim tRet As SIDItem
        Dim n As TreeNode

        If mbLeftScale Then

            n = oNode

            Do While Not n Is Nothing

                If n.GetNodeCount(False) > 0 Then
                    UpdateAllNodesRegions(n.FirstNode)
                End If

                tRet = CType(n.Tag, SIDItem)

                ' With the tree on the left, every sign starts at X 0, before the per-level indent
                ' that DrawSignAndCaption adds when drawing.
                tRet.tBound.tSignRect.X = 0
                tRet.tBound.nCaptionLeft = tRet.tBound.tSignRect.X + tRet.tBound.tSignRect.Width

                n.Tag = tRet

                n = n.NextNode
            Loop

        Else

            n = oNode

            Do While Not n Is Nothing

                If n.GetNodeCount(False) > 0 Then
                    UpdateAllNodesRegions(n.FirstNode)
                End If

                tRet = CType(n.Tag, SIDItem)

                ' With the tree on the right, every sign sits at the start of the caption column:
                ' width 300, scroll bar 17 and mnMinTreeWidth 100 give 183, and the caption begins
                ' after the sign's width.
                tRet.tBound.tSignRect.X = TreeView.Width - mnScrollBarWidth - mnMinTreeWidth
                tRet.tBound.nCaptionLeft = tRet.tBound.tSignRect.X + tRet.tBound.tSignRect.Width

                n.Tag = tRet

                n = n.NextNode
            Loop

        End If
    End Sub

    ''' <summary>
    ''' Width that DrawIntoBuffer subtracts from the vote-line width in place of the tree width when
    ''' the tree is not wider than it.
    ''' </summary>
    Public WriteOnly Property ChevronWidth() As Integer
        Set(ByVal Value As Integer)

            Dim sNativeInfo As String = String.Empty

            Try

                mnChevronWidth = Value

            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try

        End Set
    End Property

    Public WriteOnly Property ChartOptionPixelOffset() As Integer
        Set(ByVal Value As Integer)

            Dim sNativeInfo As String = String.Empty

            Try

                mnPixelOffset = Value

            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try

        End Set
    End Property

    Public ReadOnly Property hWnd() As Long

        Get

            Dim sNativeInfo As String = String.Empty

            Try

            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try

        End Get

    End Property

    ''' <summary>
    ''' The data object that the vote line, filters, signals and record lookups read. DrawVoteLine
    ''' draws nothing until it is set, and GetSignalRecord and DrawFilter call it without a check.
    ''' </summary>
    Public Property DP() As DrasaDex.IOTDP

        Get

            Dim sNativeInfo As String = String.Empty

            Try

                DP = moDP

            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try
        End Get

        Set(ByVal Value As DrasaDex.IOTDP)

            moDP = Value

        End Set

    End Property

    ''' <summary>
    ''' Number of TBOs in the visible window. The drawing code uses RightTBO - NumDays as the left
    ''' edge, and GetSignalRecord splits the signal area into NumDays + 1 slots.
    ''' </summary>
    Public Property NumDays() As Single

        Get

            Dim sNativeInfo As String = String.Empty

            Try
                NumDays = mfNumDays
            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try
        End Get

        Set(ByVal Value As Single)
            mfNumDays = Value

        End Set

    End Property

    ''' <summary>
    ''' TBO at the right edge of the visible window; it becomes mnEndTBO in DrawOrderSignals and is
    ''' the anchor for GetSignalRecord and DrawFilter.
    ''' </summary>
    Public Property RightTBO() As Integer

        Get

            Dim sNativeInfo As String = String.Empty

            Try
                RightTBO = mlRightTBO
            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try
        End Get

        Set(ByVal Value As Integer)
            mlRightTBO = Value
        End Set

    End Property

    ''' <summary>
    ''' Setting it keeps the TreeView's background equal to the control's.
    ''' </summary>
    Public Overrides Property BackColor() As Color

        Get

            Dim sNativeInfo As String = String.Empty

            Try

                BackColor = MyBase.BackColor

            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try

        End Get

        Set(ByVal oColor As Color)

            MyBase.BackColor = oColor
            TreeView.BackColor = oColor

        End Set

    End Property

    Public Property AutoRedraw As Boolean

        Get

            Dim sNativeInfo As String = String.Empty

            Try

            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try

        End Get

        Set(ByVal Value As Boolean)

        End Set

    End Property

    ''' <summary>
    ''' Reflects the last height check in CtlSID_Resize or ResizeControl, or the value that SIDPrint
    ''' forces for a printout.
    ''' </summary>
    Public ReadOnly Property IsTreeVisible() As Boolean
        Get

            Dim sNativeInfo As String = String.Empty

            Try

                IsTreeVisible = mbTreeVisible

            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Controls whether the tree width follows the widest caption; turning it on remeasures the
    ''' widths straight away.
    ''' </summary>
    Public Property AutoAdjustMargin() As Boolean
        Get

            Dim sNativeInfo As String = String.Empty

            Try

                AutoAdjustMargin = mbAutoAdjustMargin

            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try
        End Get
        Set(ByVal Value As Boolean)

            mbAutoAdjustMargin = Value

            If Value = True Then

                ' Resetting to 0 makes MaxLenOfTextInTree see a new width and raise
                ' TreeWidthChanged, unless the measured width is itself 0.
                mnMinTreeWidth = 0

                MaxLenOfTextInTree()
                Me.Refresh()

            End If

        End Set
    End Property

    ''' <summary>
    ''' Width of the caption column, used by CalculateVoteRects and DrawIntoBuffer; setting it does
    ''' not redraw, unlike SetTreeWidthOffset.
    ''' </summary>
    Public Property TreeWidth() As Integer
        Get

            Dim sNativeInfo As String = String.Empty

            Try
                TreeWidth = mnTreeWidth
            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try
        End Get
        Set(ByVal Value As Integer)
            mnTreeWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' With the tree hidden, only the Vote label needs room, so the minimum drops to its width.
    ''' </summary>
    Public ReadOnly Property MinTreeWidth() As Short
        Get

            Dim sNativeInfo As String = String.Empty

            Try

                MinTreeWidth = CShort(TIIf(mbTreeVisible, mnMinTreeWidth, mnMinVoteWidth)) ' Changed to fix when scrollbars are not visible

            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Applies a requested tree width, never below MinTreeWidth: with a minimum of 80, a request of
    ''' 50 stores 80 and a request of 120 stores 120. An unchanged width skips the refresh.
    ''' </summary>
    Public Sub SetTreeWidthOffset(ByVal nTreeWidth As Short)

        Dim sNativeInfo As String = String.Empty

        Try

            If (nTreeWidth <> mnTreeWidth) Then

                If nTreeWidth > MinTreeWidth Then
                    mnTreeWidth = nTreeWidth
                Else
                    mnTreeWidth = MinTreeWidth
                End If

                Me.Refresh()

            End If

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' Exit codes are drawn as characters only when this is on and DrawSigInit has decided the
    ''' signal size allows stop numbers; otherwise exits are drawn as shapes.
    ''' </summary>
    Public Property ShowExitCodes() As Boolean
        Get

            Dim sNativeInfo As String = String.Empty

            Try
                ShowExitCodes = mbShowExitCodes
            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbShowExitCodes = Value
        End Set
    End Property

    ''' <summary>
    ''' Switches the entry side of trading lines to the delayed entry index and bits, and turns on
    ''' the dashed entry order lines and the entry mark drawn by DrawSigOrder.
    ''' </summary>
    Public Property ShowEntryDelays() As Boolean
        Get

            Dim sNativeInfo As String = String.Empty

            Try
                ShowEntryDelays = mbShowEntryDelays
            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbShowEntryDelays = Value
        End Set
    End Property

    ''' <summary>
    ''' The same switch for the exit side: delayed exit index and bits, dashed exit lines, and the
    ''' exit mark drawn by DrawSigOrder.
    ''' </summary>
    Public Property ShowExitDelays() As Boolean
        Get

            Dim sNativeInfo As String = String.Empty

            Try
                ShowExitDelays = mbShowExitDelays
            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbShowExitDelays = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to the signal drawing as bDrawReinforcedSig; DrawSig uses it to decide whether
    ''' signals with the 1536 bits are drawn as arrows.
    ''' </summary>
    Public Property ShowReinforcedSignals() As Boolean
        Get

            Dim sNativeInfo As String = String.Empty

            Try
                ShowReinforcedSignals = mbShowReinforcedSig
            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbShowReinforcedSig = Value
        End Set
    End Property

    ''' <summary>
    ''' Changes the control and tree fonts together, because SetItemBounds measures captions with
    ''' one and takes their height from the other. It also refreshes the digit size used for stop
    ''' numbers.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Friend Property CtlFont() As System.Drawing.Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            MyBase.Font = Value
            TreeView.Font = Value
            Call GetDigitExtent(FontHandle(Value), mnDigitHeight, mnDigitWidth)

        End Set
    End Property

    Public Property TreeIndentation() As Short
        Get

            Dim sNativeInfo As String = String.Empty

            Try
                TreeIndentation = mnTreeIndentation
            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try
        End Get
        Set(ByVal Value As Short)
            mnTreeIndentation = Value
        End Set

    End Property

    ''' <summary>
    ''' Item height of the tree; the resize code treats the tree as visible only when the control is
    ''' taller than this.
    ''' </summary>
    Public ReadOnly Property itemHeight() As Short
        Get

            Dim sNativeInfo As String = String.Empty

            Try
                itemHeight = CShort(TreeView.ItemHeight)
            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try
        End Get

    End Property

    ''' <summary>
    ''' Counts every node at all depths; CShort throws OverflowException for counts above 32767.
    ''' </summary>
    Public ReadOnly Property ItemCount() As Short
        Get

            Dim sNativeInfo As String = String.Empty

            Try
                ItemCount = CShort(TreeView.GetNodeCount(True))
            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try
        End Get
    End Property

#End Region

#Region "Form Event Handlers"
    ' Don't do ResizeControl if we are autoresizing since that will cause
    ' double resize resulting in the screen flashing small.
    Private Sub CtlSID_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim bTreeVisible As Boolean
        Dim sNativeInfo As String = String.Empty

        Try

            ' The tree counts as visible once the control is taller than one row, for example 40
            ' pixels against an item height of 16.
            bTreeVisible = (Me.Height > itemHeight)

            If bTreeVisible <> mbTreeVisible Then

                mbTreeVisible = bTreeVisible

                If bTreeVisible = True Then
                    ' Widths are remeasured only when the tree becomes visible, since MinTreeWidth
                    ' depends on visibility.
                    MaxLenOfTextInTree()
                End If

                'raise only when change happens
                RaiseEvent TreeVisible(mbTreeVisible)

                Call Refresh()

            Else
                Call Refresh()
            End If

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)

        End Try

    End Sub

#End Region

#Region " Form Methods "
    ' Ok
    ' Inputs  : SID Item data and arrays holding signal data
    ' Outputs : None
    ' Function: Adds Signal data and properties to SID item data. Takes a single array
    '           holding the Signals as well as arrays for the order data
    Friend Sub AddSignals(ByRef tSidItem As SIDItem, _
                            ByVal lNumSig As Integer, _
                            ByRef anSig() As Integer, _
                            ByVal lNumOrders As Integer, _
                            ByRef atOrderRecs() As TypeOrderRec, _
                            ByVal nSystemPeriodicity As enuPeriodicity, _
                            ByVal nSystemCompression As Short, _
                            ByRef alTBO() As Integer)

        ' Arrays are reference types, so the item shares the caller's signal, TBO and order arrays
        ' instead of copying them, and changes the caller later makes to them show up in the
        ' drawing. bHaveOrders is derived once, here, from the signals.
        tSidItem.tSystemData.alTBO = alTBO
        tSidItem.tSystemData.anSignals = anSig
        tSidItem.tSystemData.lNumSignals = lNumSig
        tSidItem.tSystemData.bHaveOrders = HaveOrders(anSig, lNumSig)
        tSidItem.tSystemData.lNumOrders = lNumOrders
        tSidItem.tSystemData.atOrderRecs = atOrderRecs
        tSidItem.tSystemData.nSystemPeriodicity = nSystemPeriodicity
        tSidItem.tSystemData.nSystemCompression = nSystemCompression

    End Sub

    ' Ok
    'Description: Add a parent node
    ' Inputs: node index, node key, symbol
    Private Sub AddParent(ByRef oNode As TreeNode, ByVal sKey As String, ByVal sName As String, _
                            ByVal sCaption As String, ByVal sParentKey As String, ByVal sUniqueID As String, ByVal enuType As enuSIDItemType, ByVal lColor As Color)

        ' Builds the SIDItem for a node the caller has already added, gives it its own
        ' middle-layer buffer named after its key, and stores it in Tag. The item shows no sign
        ' until AddChild gives it a child.
        Dim oItem As SIDItem
        oItem = New SIDItem(enuType)
        oItem.sKey = sKey
        oItem.sPKey = sParentKey
        oItem.sName = sName
        oItem.sCaption = sCaption
        oItem.sUniqueID = sUniqueID
        oItem.BackColor = lColor
        oItem.bPermanentHide = False
        oItem.nState = enuItemStates.enuNoSign
        oItem.nBuffer = CreateBuffer(enuZOrder.enuZOrderMiddle, sKey & " Buffer")

        'oItem.bPlotted is already initialized to nothing (false) through the constructor
        'oItem.bCapHighLight is already initialized to nothing (false) through the constructor

        SetItemBounds(oItem)

        ' From here on the item lives boxed in Tag; callers unbox a copy, change it and assign it
        ' back.
        oNode.Tag = oItem

    End Sub

    ' Sets a child node that has not been added to the treenode object yet for the strategy block
    ' and system.
    Private Sub AddChild(ByVal sKey As String, ByVal sName As String, ByVal sCaption As String, ByVal sParentKey As String, ByVal sUniqueID As String, ByVal nType As enuSIDItemType, ByVal lColor As Color, ByRef oNode As TreeNode)

        ' Adds or finds the node for sKey under its parent. An existing node is returned as is,
        ' keeping its item and buffer. Otherwise the parent is looked up by its formed key. If it
        ' is missing, the node becomes a root when the parent key has no semicolon, and otherwise
        ' goes under the node for the part before the last semicolon.
        Dim oParent As TreeNode
        Dim oFind As TreeNode
        Dim tItem As SIDItem
        Dim tParentItem As SIDItem
        Dim bFoundGrandParent As Boolean
        Dim bHasParent As Boolean

        ' Both searches start at the first root, so the tree must not be empty here, and sKey must
        ' be at least ROOT_KEY.Length + 5 characters long for their prefix test.
        If NodeInTreeView(TreeView.Nodes(0), sKey) Then

            oFind = GetNode(TreeView.Nodes(0), sKey)

            oNode = oFind

            bHasParent = True

            Exit Sub

        End If

        'Remember the strategy block could be root node or children for a strategy.
        oParent = GetNode(TreeView.Nodes(0), FormKey(sParentKey))

        Dim sParentUpperKey As String = sParentKey

        If oParent Is Nothing Then

            'Check if it is a top level with a strategy parent
            sParentUpperKey = GetUpperLevelKey(sParentKey)

            If sParentUpperKey Is Nothing Then

                sParentUpperKey = ""
                'This will be the root node, high level parent
                oFind = TreeView.Nodes.Add(sKey, sCaption)

            Else

                ' For example, a parent key S1;B1 that is not found gives the upper key S1, and
                ' the child goes under the node keyed RSID;S1.
                oParent = GetNode(TreeView.Nodes(0), FormKey(sParentUpperKey))
                oFind = oParent.Nodes.Add(sKey, sCaption)

            End If

            bFoundGrandParent = True

        Else

            ' sParentUpperKey still equals sParentKey on this path, so this finds the same parent
            ' as the first lookup.
            oParent = GetNode(TreeView.Nodes(0), FormKey(sParentUpperKey))
            oFind = oParent.Nodes.Add(sKey, sCaption)

        End If

        tItem = New SIDItem(nType)

        tItem.sKey = sKey
        tItem.sPKey = sParentKey
        tItem.sName = sName
        tItem.sCaption = sCaption
        tItem.sUniqueID = sUniqueID
        tItem.BackColor = lColor
        tItem.bPermanentHide = False
        tItem.nState = enuItemStates.enuNoSign
        tItem.nBuffer = CreateBuffer(enuZOrder.enuZOrderMiddle, sKey & " Buffer")

        SetItemBounds(tItem)

        oFind.Tag = tItem

        oNode = oFind

        ' Root nodes have no parent whose sign needs updating.
        If oParent Is Nothing Then Exit Sub

        tParentItem = CType(oParent.Tag, SIDItem)

        ' A parent gets a collapsed sign with its first child; a parent that already shows a sign
        ' keeps its state.
        If tParentItem.nState = enuItemStates.enuNoSign Then
            tParentItem.nState = enuItemStates.enuCollapsed
        End If

        oParent.Tag = tParentItem

    End Sub

    ''' <summary>
    ''' Turns a raw parent key into a tree key: S1;B1 becomes RSID;S1;B1, and a blank or all-space
    ''' key maps to ROOT_KEY.
    ''' </summary>
    Private Function FormKey(ByVal sKey As String) As String

        If sKey.Trim.Length = 0 Then Return ROOT_KEY 'Root Key

        Return "RSID;" & sKey

    End Function

    ''' <summary>
    ''' Drops the last semicolon-separated part: S1;B1;F gives S1;B1, and a key without a semicolon
    ''' gives Nothing, which AddChild reads as a request to add a root.
    ''' </summary>
    Private Function GetUpperLevelKey(ByVal sKey As String) As String
        Dim sParentParent As String

        Dim lPos As Integer
        lPos = sKey.LastIndexOf(";")

        If lPos = -1 Then Return Nothing

        sParentParent = sKey.Substring(0, lPos)

        Return sParentParent

    End Function

    ' Ok
    ' Inputs:   Item name, item parent name, data for strategy, signal arrays
    ' Outputs:  None
    ' Function: Add a strategy node to the TreeView, set its properties, and then
    '           save the strategy signal data withing the strategy node.
    Public Sub AddStrategy(ByVal sStrategyName As String, ByVal sCaption As String, ByVal sParentKey As String, ByVal sUniqueID As String, _
                            ByVal lNumSig As Integer, ByRef alSig() As Integer, ByRef alTBO() As Integer, _
                            ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal lColor As Color, ByVal lNumOrders As Integer, ByRef atOrderRecs() As TypeOrderRec)

        ' Since the same name for the strategy could be in different folder, check the key not name

        Dim sNativeInfo As String = String.Empty

        Try

            Dim sKey As String
            Dim oNode As TreeNode

            sKey = ""
            oNode = Nothing

            ' Counted so that DrawSignAndCaption can band strategy rows once there is more than
            ' one strategy.
            Me.mnNumStrategies += 1

            ' The key is RSID; plus the parent key and the name: parent F1 and name Trend give
            ' RSID;F1;Trend, and an empty parent gives RSID;Trend. The strategy is added as a root
            ' whatever the parent key is.
            sKey = "RSID;" & sParentKey & TIIf(sParentKey = "", "", ";") & sStrategyName

            oNode = TreeView.Nodes.Add(sKey, sCaption)
            AddParent(oNode, sKey, sStrategyName, sCaption, sParentKey, sUniqueID, enuSIDItemType.Strategy, lColor)

            Dim tRet As SIDItem

            ' The string indexer finds the first root with this key; the unboxed copy receives the
            ' signal arrays and is written back.
            tRet = CType(TreeView.Nodes(sKey).Tag, SIDItem)
            AddSignals(tRet, lNumSig, alSig, lNumOrders, atOrderRecs, nPeriodicity, nCompression, alTBO)
            TreeView.Nodes(sKey).Tag = tRet

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

    ' Ok
    ' Inputs:   Item name, item parent name, data for strategy, signal arrays
    ' Outputs:  None
    ' Function: Add a strategy block node to the TreeView, set its properties, and then
    '           save the strategy signal data withing the strategy node.
    Public Sub AddStrategyBlock(ByVal sStrategyBlockName As String, ByVal sCaption As String, ByVal sParentKey As String, ByVal sUniqueID As String, _
                            ByVal lNumSig As Integer, ByRef alSig() As Integer, ByRef alTBO() As Integer, _
                            ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal lColor As Color, ByVal bPermanentHide As Boolean, _
                            ByVal lNumOrders As Integer, ByRef atOrderRecs() As TypeOrderRec)

        ' Since the same name for the strategy block and system could be in different folder, check the key not name

        Dim oNode As TreeNode = Nothing
        Dim sKey As String
        Dim sNativeInfo As String = String.Empty

        Try

            sKey = ""
            'Note: For the strategy block parent could be a strategy or other
            'No parent key implies the start of the SID tree

            If bPermanentHide = True Then
                ' A permanently hidden block gets no node and no buffer at all.
                Exit Sub
            End If

            sKey = "RSID;" & sParentKey & TIIf(sParentKey = "", "", ";") & sStrategyBlockName

            ' Add Caption or name here? user can specify to display caption or name
            If (Trim(sParentKey).Length = 0) Then
                ' A block without a parent key becomes a root; otherwise AddChild places it, or
                ' returns the existing node with that key.
                oNode = TreeView.Nodes.Add(sKey, sCaption)
                AddParent(oNode, sKey, sStrategyBlockName, sCaption, sParentKey, sUniqueID, enuSIDItemType.StrategyBlock, lColor)
            Else ' Must be in the tree
                AddChild(sKey, sStrategyBlockName, sCaption, sParentKey, sUniqueID, enuSIDItemType.StrategyBlock, lColor, oNode)
            End If

            Dim tRet As SIDItem

            tRet = CType(oNode.Tag, SIDItem)
            AddSignals(tRet, lNumSig, alSig, lNumOrders, atOrderRecs, nPeriodicity, nCompression, alTBO)
            oNode.Tag = tRet

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

    ' Inputs: item name, item caption, parentitem name, data for system, signal data arrays
    ' Outputs: None
    'Description: Add a systems node to the tree view, set its properties, and then
    '             save the system signal data within the system node.
    Public Sub AddSystem(ByVal sSysName As String, ByVal sCaption As String, ByVal sParentKey As String, ByVal sUniqueID As String, _
                            ByVal lNumSig As Integer, ByRef alSig() As Integer, ByRef alTBO() As Integer, _
                            ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal lColor As Color)

        Dim sKey As String
        Dim atOrderRecs() As TypeOrderRec
        Dim oNode As TreeNode = Nothing
        Dim sNativeInfo As String = String.Empty

        Try

            ' Systems carry no order records, so AddSignals gets Nothing and a count of 0, and
            ' DrawItemSignals draws them with DrawSystemSignals.
            atOrderRecs = Nothing
            sKey = ""

            sKey = "RSID;" & sParentKey & TIIf(sParentKey = "", "", ";") & sSysName

            ' Add Caption or name here? user can specify to display caption or name
            If (Trim(sParentKey).Length = 0) Then
                oNode = TreeView.Nodes.Add(sKey, sCaption)
                AddParent(oNode, sKey, sSysName, sCaption, sParentKey, sUniqueID, enuSIDItemType.System, lColor)
            Else
                ' This will add a Child to the tree node object but it has not been added yet
                AddChild(sKey, sSysName, sCaption, sParentKey, sUniqueID, enuSIDItemType.System, lColor, oNode)
            End If

            Dim tRet As SIDItem

            tRet = CType(oNode.Tag, SIDItem)
            AddSignals(tRet, lNumSig, alSig, 0, atOrderRecs, nPeriodicity, nCompression, alTBO)
            oNode.Tag = tRet

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

    ' Inputs:   Item name, caption name, item parent name, data for strategy, signal arrays
    ' Outputs:  None
    ' Function: Add a filter node to the TreeView, set its properties, narrow each signal
    '           from a long array to the filter array used by the FilterView. To conserve 
    '           memory and optimize FilterView's drawing process, set multiple properties
    '           in one value rather than use Enums.
    Public Sub AddFilter(ByVal sFilterName As String, ByVal sCaption As String, ByVal sParentKey As String, ByVal sUniqueID As String, _
                            ByVal nCount As Integer, ByRef abLong() As Boolean, ByRef abShort() As Boolean, _
                            ByRef alTBO() As Integer, _
                            ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal lColor As Color)

        Dim nIndex As Integer
        Dim sKey As String
        Dim oItem As SIDItem
        Dim enuType As enuSIDItemType
        Dim oNode As TreeNode = Nothing
        Dim sNativeInfo As String = String.Empty

        Try

            sKey = ""

            sKey = "RSID;" & sParentKey & TIIf(sParentKey = "", "", ";") & sFilterName

            enuType = enuSIDItemType.Filter

            'Required to set a filter value even when not showing it
            'so the value does not get mistaken for null throughout
            'the DP.  e.g. [olclose - pkclose] would fail
            If StrComp(sCaption, "Combined", CompareMethod.Text) = 0 Then
                ' A caption of Combined, in any letter case, still gets a node and filter data but
                ' type None, so HandleClick raises nothing for it and DrawItemSignals draws
                ' nothing.
                enuType = enuSIDItemType.None
            End If

            ' Since its our first node to be added, we can pass ROOT or Caption for the nodekey
            If Trim(sParentKey).Length = 0 Then
                oNode = TreeView.Nodes.Add(sKey, sCaption)
                AddParent(oNode, sKey, sFilterName, sCaption, sParentKey, sUniqueID, enuType, lColor)
            Else
                AddChild(sKey, sFilterName, sCaption, sParentKey, sUniqueID, enuType, lColor, oNode)
            End If

            oItem = CType(oNode.Tag, SIDItem)

            oItem.bPlotted = False
            oItem.tFilterData.nNumRecs = nCount
            oItem.tFilterData.alTBO = alTBO
            oItem.tFilterData.nSystemPeriodicity = nPeriodicity
            oItem.tFilterData.nSystemCompression = nCompression

            ' With nCount 0, anFilter stays unallocated; DrawFilter returns early for such items.
            If nCount > 0 Then

                ' Each record packs both flags into one integer: 1 for long and 2 for short. A
                ' record with both set stores 3, and one with neither stores 0, which DrawFilter
                ' skips. abLong and abShort must hold at least nCount entries.
                ReDim oItem.tFilterData.anFilter(nCount - 1)

                For nIndex = 0 To nCount - 1
                    oItem.tFilterData.anFilter(nIndex) = 0
                    If abShort(nIndex) Then oItem.tFilterData.anFilter(nIndex) = oItem.tFilterData.anFilter(nIndex) Or 2
                    If abLong(nIndex) Then oItem.tFilterData.anFilter(nIndex) = oItem.tFilterData.anFilter(nIndex) Or 1
                Next

            End If

            oNode.Tag = oItem

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

#End Region

#Region "Graph Click Event Methods"

    ''' <summary>
    ''' Raises the click event that matches the item's type, passing its sUniqueID, name and raw
    ''' parent key. Filter items take periodicity and compression from tFilterData and the other
    ''' types from tSystemData; type None and any other type raise nothing.
    ''' </summary>
    Private Sub HandleClick(ByVal tSidItem As SIDItem, ByVal nRec As Integer, ByVal button As System.Windows.Forms.MouseButtons)

        Select Case tSidItem.nType

            Case enuSIDItemType.Filter
                RaiseEvent ClickFilter(tSidItem.sUniqueID, tSidItem.sName, tSidItem.sCaption, button, Control.ModifierKeys, tSidItem.sPKey, tSidItem.tFilterData.nSystemPeriodicity, tSidItem.tFilterData.nSystemCompression, nRec)

            Case enuSIDItemType.System
                RaiseEvent ClickSystem(tSidItem.sUniqueID, tSidItem.sName, button, Control.ModifierKeys, tSidItem.sPKey, tSidItem.tSystemData.nSystemPeriodicity, tSidItem.tSystemData.nSystemCompression, nRec)

            Case enuSIDItemType.StrategyBlock
                RaiseEvent ClickStrategyBlock(tSidItem.sUniqueID, tSidItem.sName, button, Control.ModifierKeys, tSidItem.sPKey, tSidItem.tSystemData.nSystemPeriodicity, tSidItem.tSystemData.nSystemCompression, nRec)

            Case enuSIDItemType.Strategy
                RaiseEvent ClickStrategy(tSidItem.sUniqueID, tSidItem.sName, button, Control.ModifierKeys, tSidItem.sPKey, tSidItem.tSystemData.nSystemPeriodicity, tSidItem.tSystemData.nSystemCompression, nRec)

            Case Else
                'Do nothing

        End Select

    End Sub

    ''' <summary>
    ''' Maps a pixel X in the vote strip to a record by splitting the strip from mtRect into NumDays
    ''' + 1 equal slots counted back from RightTBO. With Left 100, Right 400 and NumDays 29 there
    ''' are 30 slots of 10 pixels. X 255 is slot 15, so the result is moDP.FindRecordByTBO(RightTBO
    ''' - 15) + 1. A zero-width strip makes the slot width 0, and CInt then throws on the quotient.
    ''' </summary>
    Private Function GetSignalRecord(ByVal nX As Integer) As Integer

        Dim fDevExtX As Single
        Dim nCount As Integer
        Dim nRec As Integer

        nCount = mtRect.Right - mtRect.Left
        nRec = CInt(mfNumDays) + 1
        fDevExtX = nCount / nRec

        GetSignalRecord = CInt(Fix((nX - mtRect.Left) / fDevExtX))

        GetSignalRecord = moDP.FindRecordByTBO(mlRightTBO - (nRec - GetSignalRecord)) + 1

    End Function

#End Region

#Region "TreeView Methods"

    ''' <summary>
    ''' Looks for sKey in oNode, its descendants and, for the first root, the later roots and
    ''' theirs, ignoring case. The search goes no deeper than the children of level 2 nodes.
    ''' </summary>
    Private Function NodeInTreeView(ByVal oNode As TreeNode, ByVal sKey As String) As Boolean

        Dim nIndex As Integer
        Dim oNodeFind As TreeNode

        ' Subtrees whose names do not contain the first ROOT_KEY.Length + 5 characters of sKey are
        ' skipped without descending; case is ignored.
        If InStr(oNode.Name, sKey.Substring(0, ROOT_KEY.Length + 5), CompareMethod.Text) > 0 Then

            If StrComp(oNode.Name, sKey, CompareMethod.Text) = 0 Then

                NodeInTreeView = True

                Exit Function

            End If

            If oNode.Nodes.Count > 0 Then

                ' A direct child with the key counts even below the depth that the recursion
                ' reaches.
                If oNode.Nodes.ContainsKey(sKey) Then
                    NodeInTreeView = True
                    Exit Function
                End If

                If oNode.Level < 2 Then
                    For nIndex = 0 To oNode.Nodes.Count - 1
                        If NodeInTreeView(oNode.Nodes(nIndex), sKey) Then
                            NodeInTreeView = True
                            Exit Function
                        End If
                    Next
                End If

            End If

        End If
        ' Only the first root scans the roots after it (the parent's loop covers nested siblings).
        If oNode.Level = 0 AndAlso oNode.PrevNode Is Nothing Then oNodeFind = oNode.NextNode
        Do While Not oNodeFind Is Nothing
            If NodeInTreeView(oNodeFind, sKey) Then
                NodeInTreeView = True
                Exit Function
            End If
            oNodeFind = oNodeFind.NextNode
        Loop

        NodeInTreeView = False

    End Function

    'Given a "key" return node "oNode" in the tree
    Private Function GetNode(ByVal oNode As TreeNode, ByVal sKey As String) As TreeNode

        Dim nIndex As Integer
        Dim oNodeFind As TreeNode, oNodeCompare As TreeNode

        ' The same search as NodeInTreeView, but it returns the node; callers get Nothing when no
        ' node has the key.
        If InStr(oNode.Name, sKey.Substring(0, ROOT_KEY.Length + 5), CompareMethod.Text) > 0 Then

            If StrComp(oNode.Name, sKey, CompareMethod.Text) = 0 Then

                Return oNode

            End If

            If oNode.Nodes.Count > 0 Then

                If oNode.Nodes.ContainsKey(sKey) Then
                    Return oNode.Nodes(sKey)
                End If

                If oNode.Level < 2 Then
                    For nIndex = 0 To oNode.Nodes.Count - 1

                        oNodeFind = GetNode(oNode.Nodes(nIndex), sKey)

                        If oNodeFind Is Nothing = False Then
                            Return oNodeFind
                        End If
                    Next
                End If

            End If

        End If

        If oNode.Level = 0 AndAlso oNode.PrevNode Is Nothing Then oNodeCompare = oNode.NextNode

        Do While oNodeCompare Is Nothing = False

            oNodeFind = GetNode(oNodeCompare, sKey)

            If oNodeFind Is Nothing = False Then
                Return oNodeFind
            End If

            oNodeCompare = oNodeCompare.NextNode

        Loop

        GetNode = Nothing

    End Function

#End Region

    ' Ok
    ' Inputs:   TBO (time)
    ' Outputs:  List of Strategy Blocks showing signal at the given TBO
    ' Function: Go through each strategy block in the SID and check if it has a signal at
    '           the TBO requested. If it has a signal at the TBO, add its name to the list
    '           of blocks to be returned with the pattern detector drop down list.
    Public Function BlocksSignal(ByVal lTBO As Integer, ByRef asBlock() As String, _
                                    ByRef anSignal() As enuSignals) As Integer

        Dim lNumSignal As Integer
        Dim lIndex As Integer
        Dim bFound As Boolean
        Dim lList As Integer
        Dim tItem As SIDItem
        Dim sNativeInfo As String = String.Empty

        Try

            ' With no roots, the function jumps past the Try, returns 0 and leaves both arrays as
            ' the caller passed them.
            If TreeView.Nodes.Count = 0 Then _
            GoTo BlocksSignal_exit

            ' Sized for the worst case of every root being a block, then trimmed to lList.
            ReDim asBlock(TreeView.Nodes.Count - 1)
            ReDim anSignal(TreeView.Nodes.Count - 1)

            lList = 0
            For lIndex = 0 To TreeView.Nodes.Count - 1
                bFound = False
                tItem = CType(TreeView.Nodes(lIndex).Tag, SIDItem)
                ' Is this a block
                If tItem.nType = enuSIDItemType.StrategyBlock Then
                    ' The scan stops at the first TBO past lTBO, so alTBO must be ascending or a
                    ' later match is missed.
                    For lNumSignal = 0 To tItem.tSystemData.lNumSignals - 1
                        If tItem.tSystemData.alTBO(lNumSignal) = lTBO Then
                            asBlock(lList) = tItem.sName
                            anSignal(lList) = SignalEnum(tItem.tSystemData.anSignals(lNumSignal))
                            bFound = True
                            lList = lList + 1
                            Exit For
                        ElseIf (tItem.tSystemData.alTBO(lNumSignal) > lTBO) Then
                            Exit For
                        End If
                    Next
                    ' If we did not find a signal for the block record the block name with no sig
                    If bFound = False Then
                        ' A block with no signal at lTBO still gets an entry with enuSignalsNone,
                        ' so the result lists every root block.
                        asBlock(lList) = tItem.sName
                        anSignal(lList) = enuSignals.enuSignalsNone
                        lList = lList + 1
                    End If
                End If

            Next

            ' Example: roots Strategy, block A with TBOs 10, 20 and 30, and block B with TBO 15,
            ' asked for TBO 20, give A with its signal at index 1 and B with none, and the
            ' function returns 2. With no block at all, the arrays end up with zero length.
            ReDim Preserve asBlock(lList - 1)
            ReDim Preserve anSignal(lList - 1)

            BlocksSignal = lList

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

BlocksSignal_exit:

    End Function

#Region " Form Methods "

    ''' <summary>
    ''' Clears bNodeHighLight on every node, root by root.
    ''' </summary>
    Friend Sub RefreshNodeList()

        Dim oNode As TreeNode

        If TreeView.Nodes.Count = 0 Then Exit Sub

        oNode = TreeView.Nodes(0)

        Do While Not oNode Is Nothing

            RefreshAllChildNodes(oNode)

            oNode = oNode.NextNode

        Loop

    End Sub

    ''' <summary>
    ''' Depth first; each node's unboxed copy is changed and stored back.
    ''' </summary>
    Private Sub RefreshAllChildNodes(ByRef oNode As TreeNode)

        Dim nIndex As Integer
        Dim tRet As SIDItem

        If oNode.Nodes.Count = 0 Then
            tRet = CType(oNode.Tag, SIDItem)
            tRet.bNodeHighLight = False
            oNode.Tag = tRet
            Return

        End If

        For nIndex = 0 To oNode.Nodes.Count - 1
            RefreshAllChildNodes(oNode.Nodes(nIndex))
        Next

        tRet = CType(oNode.Tag, SIDItem)
        tRet.bNodeHighLight = False
        oNode.Tag = tRet

    End Sub

    ''' <summary>
    ''' Clears the node highlights and then calls DrawList.
    ''' </summary>
    Public Sub RemoveDeletedRCGraph()

        Dim sNativeInfo As String = String.Empty

        Try

            RefreshNodeList()

            DrawList(False)

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

#End Region

#Region "Draw Crosshairs - Also used for vote line"
    'Used for the voteline and for the sid. Only implemented for the voteline
    'at this point
    Friend Sub DrawCrosshairs(ByVal bVoteLine As Boolean, ByVal bSID As Boolean)

        ' Reversible lines are drawn by inverting pixels, so drawing at the same X again erases
        ' the line. The previous crosshair is drawn over first, then the new one, and the current
        ' state becomes the previous state for the next call.
        If mbCrosshairsPrevVisible Then
            DrawVerticalLine(mlCrosshairsPrevX, bVoteLine, bSID)
        End If

        If mbCrosshairsVisible Then
            DrawVerticalLine(mlCrosshairsX, bVoteLine, bSID)
        End If

        mbCrosshairsPrevVisible = mbCrosshairsVisible
        mlCrosshairsPrevX = mlCrosshairsX

    End Sub

    ''' <summary>
    ''' Draws a reversible line at client X lX, converted to screen coordinates as
    ''' ControlPaint.DrawReversibleLine requires. bSID gives the full client height; otherwise only
    ''' the top 20-pixel vote strip is covered. Nothing is drawn when bVoteLine is False.
    ''' </summary>
    Public Sub DrawVerticalLine(ByVal lX As Integer, ByVal bVoteLine As Boolean, ByVal bSID As Boolean)

        Dim tPoint As Point
        Dim lColor As Color
        Dim sNativeInfo As String = String.Empty

        Try

            lColor = Color.White

            tPoint = New Point(lX, 0)

            If bVoteLine Then

                With Me

                    If bSID Then
                        ControlPaint.DrawReversibleLine(.PointToScreen(tPoint), .PointToScreen(New Point(lX, .ClientSize.Height)), lColor)
                    Else
                        ControlPaint.DrawReversibleLine(.PointToScreen(tPoint), .PointToScreen(New Point(lX, 20)), lColor)
                    End If

                End With

            End If

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' Stores the new crosshair state and redraws it; DrawCrosshairs erases the previous line
    ''' first.
    ''' </summary>
    Public Sub UpdateCrossHairs(ByVal bVisible As Boolean, ByVal lX As Integer)

        Dim sNativeInfo As String = String.Empty

        Try

            mbCrosshairsVisible = bVisible

            mlCrosshairsX = lX

            DrawCrosshairs(True, True)

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

#End Region

#Region "Calculate Tree Width"

    ' Ok
    'Description: Set minimum TreeView width based on system with longest text.

    Friend Sub MaxLenOfTextInTree()

        Dim nTextMaxWidth As Integer
        Dim sVoteText As String

        ' Get width of Vote string
        sVoteText = " Vote "
        ' The Vote label's width is the floor for the caption column; TextWidth gives 0 until
        ' mlFont is set.
        nTextMaxWidth = TextWidth(sVoteText)
        mnMinVoteWidth = nTextMaxWidth

        If TreeView.Nodes.Count > 0 Then

            If mbAutoAdjustMargin = True Then
                ' With auto adjust off, the width stays the label's width.
                nTextMaxWidth = MaxTreeItemWidth(TreeView.Nodes(0))
            End If

            If (nTextMaxWidth <> mnMinTreeWidth) Then

                mnMinTreeWidth = nTextMaxWidth

                ' The tree width adds the scroll bar to the text width, for example 140 + 17 =
                ' 157, and that value goes to TreeWidthChanged.
                mnTreeWidth = mnMinTreeWidth + mnScrollBarWidth

                ' raise an event if the tree width changes
                RaiseEvent TreeWidthChanged(mnTreeWidth)

            End If

        Else
            ' An empty tree only needs room for the Vote label.
            mnMinTreeWidth = mnMinVoteWidth
        End If

    End Sub

    ''' <summary>
    ''' Gives the widest item over oNode, all descendants and, for the first root, its later
    ''' siblings. A node with children counts its widest child plus its own sign width, not its own caption.
    ''' </summary>
    Private Function MaxTreeItemWidth(ByVal oNode As TreeNode) As Integer

        Dim lWidth As Integer
        Dim lMaxItemWidth As Integer
        Dim i As Integer
        Dim oSibling As TreeNode
        Dim tRet As SIDItem

        ' A leaf's width is its own item width from CalculateItemWidth.
        If oNode.GetNodeCount(True) = 0 Then

            lMaxItemWidth = CInt(CalculateItemWidth(oNode))

            ' A nested leaf returns at once because the parent's loop covers its siblings; a
            ' root leaf goes on to the sibling scan below.
            If oNode.Level > 0 Then

                MaxTreeItemWidth = lMaxItemWidth
                Exit Function

            End If

        Else

            ' A parent's width is its widest child plus its own sign width when it shows a sign;
            ' its own caption is not measured.
            For i = 0 To oNode.Nodes.Count - 1

                lWidth = MaxTreeItemWidth(oNode.Nodes(i))

                tRet = CType(oNode.Tag, SIDItem)

                If (tRet.nState <> enuItemStates.enuNoSign) Then

                    lWidth = lWidth + tRet.tBound.tSignRect.Width

                End If

                If lWidth > lMaxItemWidth Then lMaxItemWidth = lWidth

            Next

        End If

        ' Only the first root scans the roots after it; a later root scanning them again would
        ' make the work double with each root.
        If oNode.Level = 0 AndAlso oNode.PrevNode Is Nothing Then oSibling = oNode.NextNode

        Do While Not oSibling Is Nothing

            lWidth = MaxTreeItemWidth(oSibling)

            If lWidth > lMaxItemWidth Then lMaxItemWidth = lWidth

            oSibling = oSibling.NextNode

        Loop

        MaxTreeItemWidth = lMaxItemWidth

    End Function

#End Region

#Region " Draw Methods"

    ''' <summary>
    ''' Redraws in a fixed order: the tree rows first, then the picture is rendered and painted, and
    ''' the crosshair goes last so it sits on top of the finished image.
    ''' </summary>
    Public Sub RefreshSID()

        Dim sNativeInfo As String = String.Empty

        Try

            Call CheckAndSetDCs(False)
            Call Me.ArrangeControls()

            TreeView.Refresh()

            moGDI.Render()
            ' Render draws into the strip's buffer only: its paint shows it, at once, before the crosshair goes over it.
            Invalidate() : Update()

            ' The repaint has already wiped out the old reversible line, so it is marked as gone;
            ' drawing over it again would bring it back.
            mbCrosshairsPrevVisible = False

            DrawCrosshairs(True, True)

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' Draws the top vote strip into the vote-line buffer. It clears the buffer, lays out the label
    ''' and signal rectangles, and records the signal area in mtRect for mouse hit testing. Then it
    ''' draws the signals for the data set by SetSignals, the Vote label and, on screen, a purple
    ''' baseline. Nothing happens while moDP is Nothing.
    ''' </summary>
    Friend Sub DrawVoteLine(ByVal lRect As Long, ByVal bPrint As Boolean)

        Dim tText As RECT
        Dim tSig As RECT
        Dim tRefRect As RECT
        Dim fX(3) As Single
        Dim fY(3) As Single
        Dim sSymbol As String
        Dim fX2 As Single
        Dim fY2 As Single
        Dim lSimpleViewStartRec As Long

        If moDP Is Nothing Then

            Exit Sub

        End If

        moPicture.ClearBuffer(mlVoteLineBuffer)

        If bPrint = True Then
            ' When printing, widths are remeasured first with the printer font.
            Call MaxLenOfTextInTree()
        End If

        lSimpleViewStartRec = CalculateVoteRects(tText, tSig, tRefRect, lRect, bPrint)

        If bPrint Then
            ' Don't draw RC in print
        Else
            ConvertCoordinates(enuSIDArea.SIDXLeft, False, tRefRect.Left, 0.0F, fX(0), 0.0F)
            ConvertCoordinates(enuSIDArea.SIDXLeft, False, tRefRect.Right, 0.0F, fX(1), 0.0F)
            fX(2) = fX(1)
            fX(3) = fX(0)

            fY(0) = tRefRect.Bottom
            fY(1) = fY(0)
            fY(2) = tRefRect.Top
            fY(3) = fY(2)
        End If

        ' These edges are what CtlSID_MouseDown and GetSignalRecord use to turn clicks into
        ' records.
        mtRect.Left = tSig.Left
        mtRect.Right = tSig.Right
        ' Draw signals
        DrawOrderSignals(tSig, mlNumSignals, malSignals, mlNumOrders, matOrderRecs, malTBO, mbHaveOrders, moDP.Periodicity, moDP.Compression, mbShowReinforcedSig, False, mlRightTBO, mfNumDays)
        ' Signals without order records are drawn as DrawItemSignals draws them, in the window just set.
        If mlNumOrders = 0 Then DrawSystemSignals(tSig, mlNumSignals, malSignals, malTBO, mbHaveOrders, moDP.Periodicity, moDP.Compression, mbShowReinforcedSig, False, mlRightTBO, mfNumDays)

        ' Draw voteline
        sSymbol = " Vote "
        ' The label's device position is converted to vote-line user coordinates before it is
        ' drawn into the scaled buffer.
        ConvertCoordinates(enuSIDArea.SIDVoteLine, False, tText.Left, tText.Top, fX2, fY2)

        moPicture.Text(sSymbol, fX2, fY2, tText.Right - tText.Left, tText.Bottom - tText.Top, Color.Blue, Me.Font, 0)

        If bPrint = False Then
            ' The baseline runs in user coordinates from 0 to NumDays - 1, at the label's bottom
            ' edge.
            moPicture.Line(0, 0, tText.Bottom, mfNumDays - 1, tText.Bottom, (Color.Purple).ToArgb)
        End If

    End Sub

    ''' <summary>
    ''' Splits the vote strip into a label area and a signal area, on the side set by LeftScale. On
    ''' screen the strip is the top of the control, at least 20 pixels tall; when printing it is the
    ''' RECT passed through lRect. Returns the control width on screen and 0 when printing.
    ''' </summary>
    Friend Function CalculateVoteRects(ByRef tText As RECT, ByRef tSig As RECT, ByRef tRefRect As RECT, ByVal lRect As Long, ByVal bPrint As Boolean) As Integer

        Dim lChartWidth As Integer
        Dim tRect As RECT
        Dim nTreeItemHeight As Integer
        Dim nTextAreaWidth As Integer

        ' 3 areas in the SID Vote display (if CRV labels are on the left): Vote Text Area, SignalArea, 
        ' Vote Value Area = Right Label area
        nTextAreaWidth = TIIf(mnTreeWidth > mnMinTreeWidth, mnTreeWidth, mnMinTreeWidth) + mlRightMargin
        nTreeItemHeight = TIIf(mnItemHeight > 20, CInt(mnItemHeight), 20)

        If bPrint Then
            ' In print mode, the RECT is copied from lRect through CopyMemory.
            CopyMemory(tRect, lRect, Len(tRect))
            tRefRect = tRect
        Else
            lChartWidth = Me.Width
            tRefRect.Bottom = nTreeItemHeight
            tRefRect.Top = 0
            tRefRect.Left = 0
            tRefRect.Right = lChartWidth
        End If

        ' Left scale example: tree width 120 and left margin 3 put the label at 0 to 120 and start
        ' the signals at 123, running to the right edge less the scroll bar and right margin;
        ' mnSignalStartX follows the signal start.
        If mbLeftScale Then

            tText.Bottom = tRefRect.Bottom
            tText.Left = tRefRect.Left
            tText.Right = tRefRect.Left + mnTreeWidth
            tText.Top = tRefRect.Top

            tSig.Bottom = tRefRect.Bottom
            tSig.Left = tText.Right + mlLeftMargin
            mnSignalStartX = tSig.Left
            tSig.Right = TIIf(bPrint, tRefRect.Right, Me.Width) - mnScrollBarWidth - mlRightMargin
            tSig.Top = tRefRect.Top

        Else

            ' Case of Right Scale
            tText.Bottom = tRefRect.Bottom
            ' Right scale example: width 500, tree width 120, scroll bar 17 and margins 3 and 5
            ' give the label 380 to 483 and the signals 3 to 375.
            tText.Left = tRefRect.Right - mnTreeWidth
            tText.Right = TIIf(bPrint, tRefRect.Right, Me.Width - mnScrollBarWidth)
            tText.Top = tRefRect.Top

            tSig.Bottom = tRefRect.Bottom
            tSig.Left = tRefRect.Left + mlLeftMargin
            tSig.Right = TIIf(bPrint, tRefRect.Right - mnTreeWidth, tText.Left - mlRightMargin)
            tSig.Top = tRefRect.Top

        End If

        CalculateVoteRects = lChartWidth

    End Function

#End Region

#Region "Printing"

    ''' <summary>
    ''' Switches between screen and print. Entering print stores the screen font handle and replaces
    ''' it with one scaled to the printer. Leaving print deletes that printer font, restores the
    ''' stored handle and remeasures. Calls must pair up, since the stored handle is kept only until
    ''' the next leave.
    ''' </summary>
    Public Sub SIDPrint(ByVal bPrint As Boolean, ByVal lHdc As Long, ByVal bTreeVisible As Boolean)
        'A separate DC is configured for print mode. When the tree view is printed the
        'print DC is handed to us and we change the size to match the print DC.

        'The original font is stored before it changes to the print font so it can be
        'restored when returning to normal mode.
        Dim sNativeInfo As String = String.Empty

        Try

            mbPrinting = bPrint

            If mbPrinting Then 'setup the DC

                'store the original font
                mlOldFont = mlFont

                'change the current font object into print font now
                mlFont = CInt(ScaleFont(mlFont, lHdc))

                ' Digit sizes for stop numbers follow the printer font.
                ResizeParts(mlFont)

                ' The caller decides tree visibility for the printout, overriding the height
                ' check.
                mbTreeVisible = bTreeVisible

                MaxLenOfTextInTree()

            Else 'restore the DC

                'if a print preview process was canceled or rolled back, make sure
                'the screen font is not changed to a wrong font.
                If (mlFont <> 0) And (mlOldFont <> 0) Then

                    ' Both handles must be non-zero: after a cancelled or repeated leave, the
                    ' stored handle is 0 and the current font is left alone.
                    DeleteObject(mlFont)

                    mlFont = mlOldFont

                    ResizeParts(mlFont)
                    Call ResizeControl()

                    Call MaxLenOfTextInTree()

                End If

                ' Clearing the stored handle makes a second leave do nothing.
                mlOldFont = 0

            End If 'end bPrint

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' The same visibility check as CtlSID_Resize, used when coming back from print.
    ''' </summary>
    Private Sub ResizeControl()

        Dim bTreeVisible As Boolean

        bTreeVisible = (Me.Height > itemHeight)

        If bTreeVisible <> mbTreeVisible Then

            mbTreeVisible = bTreeVisible

            If bTreeVisible = True Then
                MaxLenOfTextInTree()
            End If

            'raise only when change happens
            RaiseEvent TreeVisible(mbTreeVisible)

            Call Refresh()
        Else
            Call Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Draws the vote strip for printing into the RECT passed through lRect.
    ''' </summary>
    Public Sub SIDPrintVote(ByVal hdc As Integer, ByVal lRect As Integer)

        Dim sNativeInfo As String = String.Empty

        Try

            DrawVoteLine(lRect, True)

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' Redraws the tree rows through the owner-draw handler, with the printer font selected into
    ''' hdc and the picture's hDC temporarily set to it; both are put back afterwards in reverse
    ''' order.
    ''' </summary>
    Public Sub PrintSIDItems(ByVal hdc As Long, ByVal bHighLite As Boolean)

        Dim hOldFont As Long
        Dim lDC As Integer
        Dim sNativeInfo As String = String.Empty

        Try

            ' SelectObject returns the font that was selected before, which is restored at the
            ' end.
            hOldFont = SelectObject(hdc, mlFont)

            lDC = moPicture.hDC

            moPicture.hDC = CInt(hdc)

            If bHighLite Then

                mbHighLightPrint = bHighLite

            End If

            ' TreeView.Refresh runs the owner-draw handler before it returns, so the highlight
            ' flag is on only during this pass.
            TreeView.Refresh()
            mbHighLightPrint = False

            SelectObject(hdc, hOldFont)

            moPicture.hDC = lDC

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

#End Region

#Region " Convert Methods"

    ''' <summary>
    ''' Forgets the strategy's signals and orders, records the current strategy in msOldStrategy and
    ''' empties the tree.
    ''' </summary>
    Public Sub Clear()

        Dim sNativeInfo As String = String.Empty

        Try

            mlNumOrders = 0
            mlNumSignals = 0
            Erase matOrderRecs
            Erase malSignals
            Erase malTBO
            msOldStrategy = goToolBars.TB.StrategiesStrategy

            ' Buffers are reached through the nodes' Tags, so they must be destroyed before the
            ' nodes are cleared; otherwise their handles are lost.
            DestroyTreeNodesBuffers()
            TreeView.Nodes.Clear()

            ' The tree drawing is gone, so no previous crosshair is left to erase.
            mbCrosshairsPrevVisible = False

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' Converts an OLE color, including system colors, to an RGB value. OleTranslateColor returns 0
    ''' on success; any failure leaves the result at 0.
    ''' </summary>
    Public Function ConvertColorToLong(ByVal lSysColor As Long) As Long

        Dim lTranslatedColor As Long
        Dim lColor As Long
        Dim sNativeInfo As String = String.Empty

        Try

            lColor = OleTranslateColor(lSysColor, 0, lTranslatedColor)

            If lColor = 0 Then
                ConvertColorToLong = lTranslatedColor
            End If

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Function
#End Region

#Region "Called to Create graphic objects"

    Friend Sub InitDCs()

    End Sub

    Friend Sub DeleteDCs()

    End Sub

    Friend Sub CheckAndSetDCs(ByVal bFontChanged As Boolean)

    End Sub

    Friend Sub ArrangeControls()

    End Sub

    ' Ok
    Friend Sub OLEFontToLogFont(ByVal fntThis As System.Drawing.Font, ByVal lHdc As Long, ByRef tLF As LOGFONT)

    End Sub

#End Region

#Region "Called while drawing"

    Friend Sub DrawList(ByVal bModification As Boolean)

    End Sub

    Public Sub SelectItem(ByVal sKey As String, ByVal bSelect As Boolean)

        Dim sNativeInfo As String = String.Empty

        Try

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

        Exit Sub

    End Sub

    Friend Function CheckNodeSelection(ByVal sKey As String, ByVal oTree As TreeNode) As Boolean

    End Function

#End Region

#Region " Calculate Methods"

    ''' <summary>
    ''' Draws the graph into the area passed in, which IOTGraph_Draw takes from scale slot 0.
    ''' </summary>
    Private Sub DrawSID(ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single)

        ' Here we reserve spacing after the NRV symbol since we give that area to the 
        ' mtRect in IOTGraph_Move
        DrawIntoBuffer(fX, fY, fWidth, fHeight)

    End Sub

    ''' <summary>
    ''' Builds the vote-line and tree scales for the current window, recreates the picture scales,
    ''' then draws the vote line into its buffer and shows it.
    ''' </summary>
    Private Sub DrawIntoBuffer(ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single)
        Dim fTreeVisibleWidth As Single
        Dim lRight As Integer

        ' Get left most VISIBLE TBO (0 index arrays) based on DPRecs to show
        lRight = CInt(mlRightTBO - mfNumDays)

        ' For now size of voteLINE scale should not be visible when treeview is not full size
        If mbLeftScale = False Then

            ' With the tree on the right, the vote line gets the full width less both margins and
            ' less the tree width or, when the tree is not wider, the chevron width. Its device
            ' origin is shifted by VOTELINEHEIGHT and given a negative height.
            fTreeVisibleWidth = TIIf(mnTreeWidth > mnChevronWidth, matSIDScale(0).tDevScale.fWidth - mnTreeWidth - mlRightMargin - mlLeftMargin, matSIDScale(0).tDevScale.fWidth - mnChevronWidth - mlRightMargin - mlLeftMargin)
            Call SetSIDScale(False, matSIDScale(1), matSIDScale(0).tDevScale.fOriginX, matSIDScale(0).tDevScale.fOriginY + VOTELINEHEIGHT, fTreeVisibleWidth, -VOTELINEHEIGHT)

        Else

            ' With the tree on the left, the line starts after the tree. Its width also loses the
            ' chevron width beyond the scroll bar when the chevron is wider than the scroll bar,
            ' and the scroll bar width otherwise.
            fTreeVisibleWidth = TIIf(mnTreeWidth > 0, matSIDScale(0).tDevScale.fWidth - mnTreeWidth - mlRightMargin - mlLeftMargin, matSIDScale(0).tDevScale.fWidth)
            fTreeVisibleWidth = fTreeVisibleWidth - TIIf(mnChevronWidth > mnScrollBarWidth, mnChevronWidth - mnScrollBarWidth, mnScrollBarWidth)
            Call SetSIDScale(False, matSIDScale(1), matSIDScale(0).tDevScale.fOriginX + mnTreeWidth, matSIDScale(0).tDevScale.fOriginY + VOTELINEHEIGHT, fTreeVisibleWidth, -VOTELINEHEIGHT)
        End If

        ' User X covers NumDays + 1 slots centered on whole TBOs: RightTBO 100 and NumDays 29 give
        ' a left TBO of 71 and a user range of 70.5 to 100.5, so each TBO sits in the middle of
        ' its slot.
        Call SetSIDScale(True, matSIDScale(1), lRight - 0.5F, 0, mfNumDays + 1, VOTELINEHEIGHT)

        ' Scale slot 2 maps the tree view area over the same TBO range.
        Call SetSIDScale(False, matSIDScale(2), matSIDScale(0).tDevScale.fOriginX, matSIDScale(0).tDevScale.fOriginY + TreeView.Height, fTreeVisibleWidth, TreeView.Height)
        Call SetSIDScale(True, matSIDScale(2), lRight - 0.5F, 0, mfNumDays + 1, TreeView.Height)

        ' The picture scales are rebuilt from slots 1 and 2 before anything draws with them.
        Call CreatePictureScale()

        ' The vote-line buffer draws through the new vote-line scale.
        moPicture.EnableBuffer(mlVoteLineBuffer, True, mlSIDScale)

        DrawVoteLine(0, False)

        DrawTreeNodes()

        moPicture.DrawBuffer(mlVoteLineBuffer)

    End Sub

    Private Sub DrawTreeNodes()

    End Sub

    ' Ok
    ' Inputs: None
    ' Outputs: None
    ' Function: This sub creates two picture scales, one for the vote line and the
    ' other based on the size of the tree view.
    Private Sub CreatePictureScale()
        ' Old scale handles are released first; 0 marks a slot that has no scale yet.
        If mlSIDScale <> 0 Then
            moPicture.DestroyScale(mlSIDScale)
            mlSIDScale = 0
        End If

        If mlTreeViewScale <> 0 Then
            moPicture.DestroyScale(mlTreeViewScale)
            mlTreeViewScale = 0
        End If

        ' The device origin is moved to the other edge by adding the height, and the height is
        ' negated.
        mlSIDScale = moPicture.CreateUserDevScale(matSIDScale(1).tDevScale.fOriginX, _
            matSIDScale(1).tDevScale.fOriginY + matSIDScale(1).tDevScale.fHeight, _
            matSIDScale(1).tDevScale.fWidth, -matSIDScale(1).tDevScale.fHeight, _
            matSIDScale(1).tUserScale.fOriginX, matSIDScale(1).tUserScale.fOriginY, _
            matSIDScale(1).tUserScale.fWidth, matSIDScale(1).tUserScale.fHeight)

        mlTreeViewScale = moPicture.CreateUserDevScale(matSIDScale(2).tDevScale.fOriginX, _
            matSIDScale(2).tDevScale.fOriginY + matSIDScale(2).tDevScale.fHeight, _
            matSIDScale(2).tDevScale.fWidth, -matSIDScale(2).tDevScale.fHeight, _
            matSIDScale(2).tUserScale.fOriginX, matSIDScale(2).tUserScale.fOriginY, _
            matSIDScale(2).tUserScale.fWidth, matSIDScale(2).tUserScale.fHeight)
    End Sub

    ''' <summary>
    ''' Sets either the user rectangle or the device rectangle of one scale slot.
    ''' </summary>
    Private Sub SetSIDScale(ByVal bUserScale As Boolean, ByRef tscale As TypeUserScale, ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single)

        If bUserScale Then
            OTUtility2016.CUtility.SetScale(tscale.tUserScale, fX, fY, fWidth, fHeight)
        Else
            OTUtility2016.CUtility.SetScale(tscale.tDevScale, fX, fY, fWidth, fHeight)
        End If
    End Sub

    ' Ok
    ' Inputs : lHfont is new Hfont
    ' Outputs: None
    ' Function: Determine a digit's height and width based on the new font passed into it.
    Friend Sub ResizeParts(ByVal lhFont As Integer)
        ' Determine the height and width of a numeric (0-9) digit
        GetDigitExtent(lhFont, mnDigitHeight, mnDigitWidth)

    End Sub

    ' Ok
    ' Inputs : hdc of the printer and handle of the current font
    ' outputs: returns the font handle for the printer---the original DC is not
    '          affected
    ' Function: create a target font object based on the current font and the
    '           printer's dots per inch.
    Friend Function ScaleFont(ByVal lhFont As Integer, ByVal lHdc As Long) As Long
        ' Copies the screen font's description and rebuilds it for the printer's vertical
        ' resolution; it returns 0 when GetObject cannot read the font. The caller owns the
        ' returned handle, and SIDPrint deletes it on leaving print.
        Dim tLF As New LOGFONT(32)
        Dim lhPtrintFont As Long, lLogInchesY As Integer, lRet As Integer

        'get font information
        lRet = GetObject(lhFont, Len(tLF), tLF)
        If lRet = 0 Then
            ScaleFont = 0
        Else
            ' ask for the pixel per inch of printer
            lLogInchesY = GetDeviceCaps(lHdc, 90) 'LOGPIXELSY = 90
            ' Scales from points to printer pixels with MulDiv rounding: height 12 at 600 dots per
            ' inch gives 100, which is stored negated. A resolution of 0 leaves the height as it
            ' was.
            If lLogInchesY Then
                'scale the font to printer resolution
                tLF.lfHeight = -MulDiv(tLF.lfHeight, lLogInchesY, 72)
            End If

            'create the actual printer font object based on the scaled pixelsize
            lhPtrintFont = CreateFontIndirect(tLF)
            ScaleFont = lhPtrintFont
        End If
    End Function

    ''' <summary>
    ''' Draws one item's data into tItem. Strategies and blocks use their order records when they
    ''' have any and plain signals otherwise; systems use plain signals; filters draw bars with the
    ''' current palette.
    ''' </summary>
    Friend Sub DrawItemSignals(ByRef tItem As RECT, ByRef oItem As TreeNode, _
                                ByVal nTBORight As Integer, ByVal nNumDays As Integer)
        Dim tPal As PALLETTE

        With CType(oItem.Tag, SIDItem)

            Select Case .nType
                Case enuSIDItemType.Strategy, enuSIDItemType.StrategyBlock

                    If .tSystemData.lNumOrders > 0 Then
                        ' The reinforced flag is forced on for System items; for strategies and
                        ' blocks it is just mbShowReinforcedSig.
                        DrawOrderSignals(tItem, .tSystemData.lNumSignals, .tSystemData.anSignals, .tSystemData.lNumOrders, .tSystemData.atOrderRecs, .tSystemData.alTBO, .tSystemData.bHaveOrders, .tSystemData.nSystemPeriodicity, .tSystemData.nSystemCompression, mbShowReinforcedSig Or (.nType = enuSIDItemType.System), mbPrinting, nTBORight, nNumDays)
                    Else
                        If .tSystemData.lNumSignals > 0 Then
                            DrawSystemSignals(tItem, .tSystemData.lNumSignals, .tSystemData.anSignals, .tSystemData.alTBO, .tSystemData.bHaveOrders, .tSystemData.nSystemPeriodicity, .tSystemData.nSystemCompression, mbShowReinforcedSig Or (.nType = enuSIDItemType.System), mbPrinting, nTBORight, nNumDays)
                        End If
                    End If
                Case enuSIDItemType.System

                    DrawSystemSignals(tItem, .tSystemData.lNumSignals, .tSystemData.anSignals, .tSystemData.alTBO, .tSystemData.bHaveOrders, .tSystemData.nSystemPeriodicity, .tSystemData.nSystemCompression, mbShowReinforcedSig Or (.nType = enuSIDItemType.System), mbPrinting, nTBORight, nNumDays)

                Case enuSIDItemType.Filter

                    ' Index -1 keeps the palette that was last chosen.
                    Call SetPalette(-1, tPal)
                    DrawFilter(tItem, .tFilterData.anFilter, .tFilterData.alTBO, .tFilterData.nNumRecs, tPal)

            End Select

        End With

    End Sub

    ''' <summary>
    ''' Pixel width a row needs: caption, plus the sign when the item shows one, plus 2 pixels per
    ''' level. A level 2 item with a caption of 60 and a sign of 9 needs 73. Hidden items, and any
    ''' item in remote mode, give 0.
    ''' </summary>
    Friend Function CalculateItemWidth(ByVal oItem As TreeNode) As Single

        With CType(oItem.Tag, SIDItem)

            If (.bPermanentHide = False) And (goGlobals.Mode <> enuMode.REMOTE_MODE) Then

                If .nState = enuItemStates.enuNoSign Then
                    Return .tBound.nCaptionWidth + (oItem.Level * 2)
                Else
                    Return .tBound.nCaptionWidth + .tBound.tSignRect.Width + (oItem.Level * 2)
                End If

            End If

        End With

    End Function

    ' Ok
    ' Outputs: pixel width of a string
    ' Function: Get the width of an input string based on the current font
    Friend Function TextWidth(ByVal sText As String) As Integer

        ' Returns 0 until a font handle is set.
        If mlFont <> 0 Then 'make sure that we have an initialized font
            TextWidth = CInt(GetTextMetrics(sText, FontOf(mlFont)).Width)
        End If

    End Function

    ' Ok
    ' Inputs  : a System.Drawing.Font
    ' Outputs : Width of a character of the font
    Private Function GetFontWidth(ByVal oFont As System.Drawing.Font) As Short
        ' The width of a capital W stands in for the character width.
        Return CShort(GetTextMetrics("W", oFont).Width)
    End Function

    ' Ok
    ' Inputs  : string and font
    ' Outputs : size of the text
    ' Function: Return text size
    Private Function GetTextMetrics(ByVal sString As String, ByVal oFont As System.Drawing.Font) As SizeF
        ' Measures with a Graphics object created from the control on each call, so it works
        ' outside paint events.
        Dim oGraph As System.Drawing.Graphics = Nothing
        oGraph = Me.CreateGraphics
        Return oGraph.MeasureString(sString, oFont)
    End Function

#End Region

#Region " Signal methods"

    ' Ok
    ' Inputs: number of signals, signals array, time series, number of orders
    ' Outputs: None
    ' Function: Save number of signals and orders, determine if order signals,
    '           and save signal data and order data.
    Public Sub SetSignals(ByVal lNumSig As Integer, ByRef alSignals() As Integer, ByRef alTBO() As Integer, _
                            ByVal lNumOrders As Integer, ByRef atOrderRecs() As TypeOrderRec)

        Dim sNativeInfo As String = String.Empty

        Try

            ' The counts are stored on every call, but the arrays only when there is at least one
            ' signal, so with 0 signals the previous arrays stay.
            mlNumSignals = lNumSig
            mlNumOrders = lNumOrders

            If mlNumSignals > 0 Then

                matOrderRecs = atOrderRecs
                malSignals = alSignals
                ' bHaveOrders is derived here in the same way as in AddSignals.
                mbHaveOrders = HaveOrders(alSignals, lNumSig)
                malTBO = alTBO

            End If

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

#Region " Draw Filters"

    ''' <summary>
    ''' Draws filter bars into tRect, long flags in the top half and short flags in the bottom half,
    ''' for records up to the right edge of the window.
    ''' </summary>
    Friend Sub DrawFilter(ByRef tRect As RECT, ByRef anFilter() As Integer, ByRef alTBO() As Integer, ByVal nCount As Integer, ByRef tPal As PALLETTE)

        Dim fX(3) As Single
        Dim fY(3) As Single
        Dim fX2 As Single
        Dim nStartTBO As Integer, nEndTBO As Integer
        Dim lIndex As Integer
        Dim nStartRec As Integer
        Dim nEndRec As Integer
        Dim nHeight As Integer
        Dim lBarRect As RECT
        Dim tdss As DSS

        'Don't do anything if there are no filter values
        If nCount <= 0 Then Exit Sub

        ' We could have more DATA than filter recs, since backfilling of data on
        'a filter array is optimized by deferring it until you try to view it.
        If moDP.NumRec = 0 Then Exit Sub
        ' Nothing is drawn unless the filter has exactly one entry per DP record.
        If nCount <> moDP.NumRec Then Exit Sub

        ' The window runs from RightTBO - NumDays to RightTBO.
        nEndTBO = mlRightTBO
        nEndRec = moDP.FindRecordByTBO(nEndTBO)

        nStartTBO = CInt(nEndTBO - mfNumDays)
        nStartRec = moDP.FindRecordByTBO(nStartTBO)

        Call DrawSigInit(1, 0, tdss)

        ' Half the row height: top 0 and bottom 20 give 10, so long bars span 1 to 9 and short
        ' bars 10 to 19.
        nHeight = (tRect.Bottom - tRect.Top) \ 2

        ' Records are visited from 0 up to the window's right record.
        Do While lIndex <= nEndRec And lIndex < nCount

            'Don't paint blanks
            If anFilter(lIndex) <> 0 Then

                ConvertCoordinates(enuSIDArea.SIDTreeView, False, CSng(lBarRect.Left), 0.0F, fX2, 0.0F)
                fX(0) = fX2

                ConvertCoordinates(enuSIDArea.SIDTreeView, False, CSng(lBarRect.Right), 0.0F, fX2, 0.0F)
                fX(1) = fX2

                fX(2) = fX(1)
                fX(3) = fX(0)

                'Fill the top half for long
                If (anFilter(lIndex) And 1) <> 0 Then

                    lBarRect.Top = tRect.Top + 1
                    lBarRect.Bottom = tRect.Top + nHeight - 1
                    fY(0) = lBarRect.Bottom
                    fY(1) = fY(0)
                    fY(2) = lBarRect.Top
                    fY(3) = fY(2)
                    moPicture.Polygon(fX, fY, 4, tPal.crSigLong, tPal.crSigLong)

                End If

                'Fill the bottom half for short
                If (anFilter(lIndex) And 2) <> 0 Then

                    lBarRect.Top = tRect.Top + nHeight
                    lBarRect.Bottom = tRect.Bottom - 1
                    fY(0) = lBarRect.Bottom
                    fY(1) = fY(0)
                    fY(2) = lBarRect.Top
                    fY(3) = fY(2)
                    moPicture.Polygon(fX, fY, 4, tPal.crSigShort, tPal.crSigShort)

                End If

            End If

            lIndex = lIndex + 1

        Loop

    End Sub

    ''' <summary>
    ''' Pixels per user unit of the vote-line scale: 300 device pixels over 30 user units give 10. A
    ''' zero user width gives 1 instead of dividing by zero.
    ''' </summary>
    Private Function GetFDPUX() As Single
        Return TIIf(matSIDScale(1).tUserScale.fWidth <> 0, matSIDScale(1).tDevScale.fWidth / matSIDScale(1).tUserScale.fWidth, 1.0F)
    End Function

    ''' <summary>
    ''' Draws a strategy's order records. For each order it draws the entry and exit signals, their
    ''' delayed positions when they differ, the trading line and, when enabled, the dashed delay
    ''' lines. It sets mnStartTBO and mnEndTBO, which DrawOrderSignal, CheckTBOBoundary and
    ''' DrawSystemSignals read.
    ''' </summary>
    Friend Sub DrawOrderSignals(ByRef tRect As RECT, ByVal lNumSignals As Integer, ByRef anSig() As Integer, ByVal lNumOrders As Integer, ByRef atOrderRecs() As TypeOrderRec, ByRef alTBO() As Integer, ByVal bHaveOrders As Boolean, ByVal nPeriodicity As Integer, ByVal nCompression As Short, ByVal bDrawReinforcedSig As Boolean, ByVal bPrinting As Boolean, ByVal nTBORight As Integer, ByVal nNumDays As Integer)

        Dim bLong As Boolean
        Dim bDropDown As Boolean
        Dim fY As Single
        Dim lTBO1 As Integer
        Dim lTBO2 As Integer
        Dim lConfirmTBOs As Integer
        Dim lIndex As Integer
        Dim lLast As Integer
        Dim tOrderRec As TypeOrderRec
        Dim tdss As DSS

        ' Early exit tests
        If lNumSignals <= 0 Then Exit Sub

        ' Confirm bars are drawn only when GetConfirmTBOs finds the system's bar coarser than the
        ' chart's.
        lConfirmTBOs = GetConfirmTBOs(moDP, nPeriodicity, nCompression)
        ' The window shared with the other drawing helpers; it is set only after the signal count
        ' check, so with no signals the previous window stays.
        mnEndTBO = mlRightTBO
        mnStartTBO = mnEndTBO - nNumDays

        Call DrawSigInit(1, lConfirmTBOs, tdss)

        Dim device As Graphics = Me.CreateGraphics

        Dim Rectangle1 As New System.Drawing.Rectangle(tRect.Left, tRect.Top, tRect.Right - tRect.Left, tRect.Bottom - tRect.Top)
        device.SetClip(Rectangle1)

        ' Find the Ypixel of the center of the left scale window
        fY = (tRect.Top + tRect.Bottom) / 2

        ' Draw signals in time series order, aligned at the middle of the rectangle area
        If goGlobals.Mode = enuMode.LAB_MODE Then
            ' In lab mode, the last bar is the one at the lab market date, or the last record when
            ' that date is not found.
            lLast = moDP.FindRecordByDate(goGlobals.LabMarketDate)

            If lLast < 0 Then
                lLast = moDP.NumRec - 1
            End If
        Else
            lLast = moDP.NumRec - 1
        End If

        For lIndex = 0 To lNumOrders - 1
            tOrderRec = atOrderRecs(lIndex)

            ' Draw the entry signal in a position aligned with the trading line, if
            ' delayed entry, draw the signal in the temporary position with no dropdown
            DrawOrderSignal(tOrderRec.lSigEntryTBO, tOrderRec.lSigEntrySigIndex, bDrawReinforcedSig, bPrinting, bHaveOrders, lConfirmTBOs, lLast, fY, tdss, anSig)

            ' If we are displaying delay, draw the signal in its delayed entry-position with drop down.
            If tOrderRec.lSigEntryTBO <> tOrderRec.lEntryTBO Then
                DrawOrderSignal(tOrderRec.lEntryTBO, tOrderRec.lEntrySigIndex, bDrawReinforcedSig, bPrinting, bHaveOrders, lConfirmTBOs, lLast, fY, tdss, anSig)
            End If

            ' Draw the Exit signal in a position aligned with the trading line, if
            ' delayed exit, draw the delay in its temporary exit position with no dropdown.
            DrawOrderSignal(tOrderRec.lSigExitTBO, tOrderRec.lSigExitSigIndex, bDrawReinforcedSig, bPrinting, bHaveOrders, lConfirmTBOs, lLast, fY, tdss, anSig)

            ' If we are displaying delay, draw the exit signal at its delay position with drop down
            If tOrderRec.lSigExitTBO <> tOrderRec.lExitTBO Then
                DrawOrderSignal(tOrderRec.lExitTBO, tOrderRec.lExitSigIndex, bDrawReinforcedSig, bPrinting, bHaveOrders, lConfirmTBOs, lLast, fY, tdss, anSig)
            End If

            ' Draw the order line
            If GetOrderTradingLine(tOrderRec, anSig, lTBO1, lTBO2, bLong, bDropDown) Then
                DrawTradingLine(bLong, lTBO1, lTBO2, fY, bDropDown, tdss)
            End If

            ' If we are displaying entry delay, draw the entry order line
            If mbShowEntryDelays Then
                If GetOrderEntryLine(tOrderRec, anSig, lTBO1, lTBO2, bLong) Then
                    DrawOrderLine(bLong, False, lTBO1, lTBO2, fY, tdss)
                End If
            End If

            ' If we are displaying exit delay, draw the exit order line
            If mbShowExitDelays Then
                If GetOrderExitLine(tOrderRec, anSig, lTBO1, lTBO2, bLong) Then
                    DrawOrderLine(bLong, True, lTBO1, lTBO2, fY, tdss)
                End If
            End If
        Next 'loop through order list

    End Sub

    ' Inputs  : Signal, item rectangle, item ypos, record of TBO of right window boundary,
    '           and plot variables
    ' Outputs : None
    ' Function: Draw the signal image if the signal is visible
    Friend Sub DrawOrderSignal(ByVal lTBO As Integer, ByVal lSigIndex As Integer, ByVal bDrawReinforcedSig As Boolean, ByVal bPrinting As Boolean, ByVal bHaveOrders As Boolean, ByVal nConfirmTBOs As Integer, ByVal lLastBarRec As Integer, ByVal fY As Single, ByRef tdss As DSS, ByRef anSig() As Integer)

        Dim bPendingSignals As Boolean
        Dim lConfirmTBO As Integer

        ' Early exit tests
        If lSigIndex < 0 Then Exit Sub

        ' Only signals inside the window are drawn; a negative index means the order has no such
        ' signal.
        If lTBO >= mnStartTBO And lTBO <= mnEndTBO Then

            ' A signal counts as pending when the item has orders and the signal sits on the last
            ' bar.
            bPendingSignals = bHaveOrders And (lTBO = moDP.TBO(lLastBarRec))
            DrawSig(anSig(lSigIndex), bPendingSignals, lTBO, fY, tdss, bDrawReinforcedSig, bPrinting)

            If nConfirmTBOs > 0 Then
                ' The confirm bar runs from the signal to nConfirmTBOs later, capped at the window
                ' end: TBO 95 with 4 confirm TBOs and an end of 97 gives 97.
                lConfirmTBO = TIIf((lTBO + nConfirmTBOs) < mnEndTBO, lTBO + nConfirmTBOs, mnEndTBO)
                DrawConfirmBar(anSig(lSigIndex), lConfirmTBO, lTBO, fY, tdss)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Draws plain signals, newest first, with confirm bars, trading lines and optional delay
    ''' lines. It reads mnStartTBO and mnEndTBO without setting them, so DrawOrderSignals must have
    ''' set them first.
    ''' </summary>
    Friend Sub DrawSystemSignals(ByRef tRect As RECT, ByVal lNumSignals As Integer, ByRef anSig() As Integer, ByRef alTBO() As Integer, ByVal bHaveOrders As Boolean, ByVal nPeriodicity As Integer, ByVal nCompression As Short, ByVal bDrawReinforcedSig As Boolean, ByVal bPrinting As Boolean, ByVal nRightTBO As Integer, ByVal nNumDays As Integer)

        Dim bPendingSignals As Boolean
        Dim fY As Single
        Dim lIndex As Integer
        Dim lTBO1 As Integer
        Dim lTBO2 As Integer
        Dim lConfirmTBOs As Integer
        Dim lLastBarRec As Integer
        Dim lEndTBO As Integer
        Dim lLastExitDelay As Integer
        Dim lLastEntryDelay As Integer
        Dim lLastTBO As Integer
        Dim bLong As Boolean
        Dim bDropDown As Boolean
        Dim lConfirmTBO As Integer
        Dim tdss As DSS

        ' Early exit tests
        If lNumSignals <= 0 Then Exit Sub

        lConfirmTBOs = GetConfirmTBOs(moDP, nPeriodicity, nCompression)

        Call DrawSigInit(1, lConfirmTBOs, tdss)

        fY = (tRect.Top + tRect.Bottom) / 2

        ' Draw signals in time series order, aligned at the middle of the rectangle area
        If goGlobals.Mode = enuMode.LAB_MODE Then

            lLastBarRec = moDP.FindRecordByDate(goGlobals.LabMarketDate)

            If lLastBarRec < 0 Then
                lLastBarRec = moDP.NumRec - 1
            End If

        Else

            lLastBarRec = moDP.NumRec - 1

        End If

        ' Walks backwards from the newest signal, so each trading line is found from its exit end.
        For lIndex = lNumSignals - 1 To 0 Step -1

            lEndTBO = alTBO(lIndex)
            bPendingSignals = bHaveOrders And (lEndTBO = moDP.TBO(lLastBarRec))

            ' A zero signal, or one outside the window, draws no mark, but the line checks below
            ' still run for it.
            If anSig(lIndex) <> 0 And lEndTBO >= mnStartTBO And lEndTBO <= mnEndTBO Then

                DrawSig(anSig(lIndex), bPendingSignals, lEndTBO, fY, tdss, bDrawReinforcedSig, bPrinting)

                If lConfirmTBOs > 0 Then
                    lConfirmTBO = TIIf((lEndTBO + lConfirmTBOs) < mnEndTBO, lEndTBO + lConfirmTBOs, mnEndTBO)
                    DrawConfirmBar(anSig(lIndex), lConfirmTBO, lEndTBO, fY, tdss)
                End If

            End If

            ' Draw the order line
            If GetSystemTradingLine(lIndex, anSig, alTBO, lNumSignals, lTBO1, lTBO2, bPendingSignals, bLong, bDropDown) Then
                DrawTradingLine(bLong, lTBO1, lTBO2, fY, bDropDown, tdss)
                lLastTBO = 0
            End If

            ' If we are displaying entry delay, draw the entry order line
            If mbShowEntryDelays Then
                If GetSystemEntryLine(lIndex, anSig, alTBO, lNumSignals, lTBO1, lTBO2, bLong) Then
                    DrawOrderLine(bLong, False, lTBO1, lTBO2, fY, tdss)
                    lLastEntryDelay = 0
                End If
            End If

            ' If we are displaying exit delay, draw the exit order line
            If mbShowExitDelays Then
                If GetSystemExitLine(lIndex, anSig, alTBO, lNumSignals, lTBO1, lTBO2, bLong) Then
                    DrawOrderLine(bLong, True, lTBO1, lTBO2, fY, tdss)
                    lLastExitDelay = 0
                End If
            End If

            ' If moving below the start of the visible section of the chart stop
            If lEndTBO < mnStartTBO Then
                ' lLastTBO, lLastExitDelay and lLastEntryDelay hold the index of a signal seen
                ' with the matching bits and go back to 0 when a line of that kind is drawn; below
                ' the window start, the loop stops only when all three are 0.
                If lLastTBO = 0 And lLastExitDelay = 0 And lLastEntryDelay = 0 Then
                    Exit For
                End If
            End If

            ' Records the index of a signal with any of the 496 bits, and of signals with delay
            ' bits when delays are shown.
            If (anSig(lIndex) And 496) > 0 Then
                lLastTBO = lIndex
            End If
            If mbShowExitDelays And (anSig(lIndex) And 786432) <> 0 Then
                lLastExitDelay = lIndex
            End If
            If mbShowEntryDelays And (anSig(lIndex) And 196608) <> 0 Then
                lLastEntryDelay = lIndex
            End If

        Next 'loop through signal list

    End Sub

    ''' <summary>
    ''' Gives the trading line of one order, clipped to the window. The entry comes from the delayed
    ''' entry or the signal entry, and the exit from the delayed exit or the signal exit, depending
    ''' on the delay switches. It returns False, leaving the outputs alone, when the order has no
    ''' entry index.
    ''' </summary>
    Friend Function GetOrderTradingLine(ByRef tOrderRec As TypeOrderRec, ByRef anSig() As Integer, _
                                        ByRef lTBO1 As Integer, ByRef lTBO2 As Integer, _
                                        ByRef bLong As Boolean, ByRef bDropDown As Boolean) As Boolean

        Dim bLine As Boolean
        Dim lExitTBO As Integer
        Dim lEntryTBO As Integer
        Dim lExitSig As Integer
        Dim lExitType As Integer

        If tOrderRec.lEntrySigIndex >= 0 Then

            ' Draw a trading line only for this order and not the system
            If mbShowEntryDelays Then
                ' The long flag comes from bit 65536 of the delayed entry, or from bit 1 of the
                ' signal entry.
                bLong = (anSig(tOrderRec.lEntrySigIndex) And 65536) <> 0
                lTBO1 = tOrderRec.lEntryTBO
            Else
                bLong = (anSig(tOrderRec.lSigEntrySigIndex) And 1) <> 0
                lTBO1 = tOrderRec.lSigEntryTBO
            End If

            If mbShowExitDelays Then
                lExitSig = anSig(tOrderRec.lExitSigIndex) And 496
                lExitType = anSig(tOrderRec.lExitSigIndex) And 251658240
                ' A drop-down line is drawn unless all of the exit's 251658240 bits or all of its
                ' 496 bits are set.
                bDropDown = (lExitType <> 251658240) And (lExitSig <> 496)
                lTBO2 = tOrderRec.lExitTBO
            Else
                lExitSig = anSig(tOrderRec.lSigExitSigIndex) And 496
                lExitType = anSig(tOrderRec.lSigExitSigIndex) And 251658240
                bDropDown = (lExitType <> 251658240) And (lExitSig <> 496)
                lTBO2 = tOrderRec.lSigExitTBO
            End If

            lExitTBO = lTBO1
            lEntryTBO = lTBO2
            bLine = CheckTBOBoundary(lTBO1, lTBO2)

            If lEntryTBO > lTBO2 Then
                bDropDown = False
            End If

            Return bLine

        End If

    End Function

    ''' <summary>
    ''' Clips a TBO span to the window and says whether any of it is visible. With a window of 100
    ''' to 150, a span of 90 to 120 becomes 100 to 120 and returns True, while 160 to 170 returns
    ''' False.
    ''' </summary>
    Private Function CheckTBOBoundary(ByRef lLeftTBO As Integer, ByRef lRightTBO As Integer) As Boolean

        If lRightTBO < mnStartTBO Then

            Return False

        ElseIf lLeftTBO > mnEndTBO Then

            Return False

        Else

            If lRightTBO > mnEndTBO Then
                lRightTBO = mnEndTBO
            End If

            If lLeftTBO < mnStartTBO Then
                lLeftTBO = mnStartTBO
            End If

            Return True

        End If

    End Function

    ''' <summary>
    ''' Gives the dashed line from the signal entry to the delayed entry, only when the two differ
    ''' and part of the line is in the window; an order without an entry index returns False.
    ''' </summary>
    Friend Function GetOrderEntryLine(ByRef tOrderRec As TypeOrderRec, ByRef anSig() As Integer, ByRef lTBO1 As Integer, ByRef lTBO2 As Integer, ByRef bLong As Boolean) As Boolean

        ' Don't show order line if primary and trading line in the same place

        If tOrderRec.lEntrySigIndex >= 0 Then

            If tOrderRec.lSigEntryTBO <> tOrderRec.lEntryTBO Then
                lTBO1 = tOrderRec.lSigEntryTBO
                lTBO2 = tOrderRec.lEntryTBO
                bLong = (anSig(tOrderRec.lSigEntrySigIndex) And 1) <> 0
            Else

                Return False

            End If

            Return CheckTBOBoundary(lTBO1, lTBO2)

        End If

    End Function

    ''' <summary>
    ''' The same for the exit side, from the signal exit to the delayed exit, with the long flag
    ''' taken from bit 262144.
    ''' </summary>
    Friend Function GetOrderExitLine(ByRef tOrderRec As TypeOrderRec, ByRef anSig() As Integer, ByRef lTBO1 As Integer, ByRef lTBO2 As Integer, ByRef bLong As Boolean) As Boolean

        ' Don't show order line if primary and trading line in the same place
        If tOrderRec.lExitSigIndex >= 0 Then
            If tOrderRec.lSigExitTBO <> tOrderRec.lExitTBO Then
                lTBO1 = tOrderRec.lSigExitTBO
                lTBO2 = tOrderRec.lExitTBO
                bLong = (anSig(tOrderRec.lExitSigIndex) And 262144) <> 0
            Else
                Return False
            End If

            Return CheckTBOBoundary(lTBO1, lTBO2)

        End If

    End Function

    ''' <summary>
    ''' Finds the system trading line that ends at signal n by walking back to the matching entry
    ''' signal, and reports its direction and drop-down. Signal 0 has nothing before it and returns
    ''' False, as does a signal without the exit bits that apply.
    ''' </summary>
    Friend Function GetSystemTradingLine(ByVal n As Integer, ByRef anSig() As Integer, _
                                    ByRef alTBO() As Integer, ByVal lNumSignals As Integer, _
                                    ByRef lTBO1 As Integer, ByRef lTBO2 As Integer, _
                                    ByVal bPendingSignals As Boolean, ByRef bLong As Boolean, _
                                    ByRef bDropDown As Boolean) As Boolean

        Dim lSigType As Integer
        Dim lExitType As Integer
        Dim lIndex As Integer

        If n > 0 Then

            ' if the signal has any of these bits set
            If (anSig(n) And TIIf(mbShowExitDelays, 786448, 496)) = 0 Then Exit Function

            ' Draw a system trading line
            ' if showing unconfirmed signals, skip over as long as there is confirmation
            ' information in this record
            If mbShowEntryDelays Then
                ' With entry delays shown, a signal with both the 251658240 and the 1048576 bits
                ' set is skipped unless it is pending and GetPendingSignalType gives it a non-zero
                ' type.
                If ((anSig(n) And 251658240) <> 0 _
                    And (anSig(n) And 1048576) <> 0) _
                    AndAlso (Not bPendingSignals Or GetPendingSignalType(anSig(n)) = 0) Then

                    Exit Function

                End If
            End If

            ' Initialize the entry index to the exit index if looking for either
            If (anSig(n) And 496) = 16 Then
                ' When the masked 496 value is exactly 16, the search starts one signal earlier,
                ' so signal n is not taken as its own entry.
                lIndex = n - 1
            Else
                lIndex = n
            End If

            ' Loop backwards until we find a signal which matches both the sign of the current
            ' primary signal and its type if using signal exit times.  Otherwise, just match
            ' the sign
            Do Until lIndex < 0

                ' With entry delays, the entry is the first earlier signal that has delay entry
                ' bits and none of the 14336 bits; otherwise it is the first with any of the 7
                ' bits.
                If mbShowEntryDelays Then

                    If ((anSig(lIndex) And 196608) <> 0 _
                        And (anSig(lIndex) And 14336) = 0) Then

                        Exit Do

                    End If

                Else

                    ' If looking only at primary signals then this signal becomes the
                    'last exit
                    If ((anSig(lIndex) And 7) <> 0) Then

                        Exit Do

                    End If

                End If

                lIndex = lIndex - 1

            Loop

            ' Draw the line
            If lIndex >= 0 Then

                If mbShowEntryDelays Then
                    bLong = (anSig(lIndex) And 65536) <> 0
                Else
                    bLong = (anSig(lIndex) And 1) <> 0
                End If

                ' And draw a line
                lSigType = anSig(n) And 496
                lExitType = anSig(n) And 251658240
                bDropDown = (lExitType <> 251658240) And (lSigType <> 496)

                ' plot with start tbo = entrytbo and end TBO = exittbo
                lTBO1 = alTBO(lIndex)
                ' The line runs from the entry's TBO to the exit's TBO, clipped to the window.
                lTBO2 = alTBO(n)

                CheckTBOBoundary(lTBO1, lTBO2)

                Return True

            End If

        End If

    End Function

    ''' <summary>
    ''' Gives the dashed entry line ending at signal n when n carries delay entry bits without a
    ''' primary direction and the signal just before it has one.
    ''' </summary>
    Friend Function GetSystemEntryLine(ByVal n As Integer, ByRef anSig() As Integer, _
                                    ByRef alTBO() As Integer, ByVal lNumSignals As Integer, _
                                    ByRef lTBO1 As Integer, ByRef lTBO2 As Integer, _
                                    ByRef bLong As Boolean) As Boolean

        ' This draws the entry portion of the trading line when the entry
        ' and exit are in different positions
        If n > 0 Then

            If ((anSig(n) And 196608) <> 0 _
                And (anSig(n) And 7) = 0) Then

                ' There has to be something previous to trade between
                If ((anSig(n - 1) And 7) <> 0) Then

                    ' plot from exit the tbo = entrytbo to the entry = current tbo
                    lTBO1 = alTBO(n - 1)
                    lTBO2 = alTBO(n)

                    bLong = (anSig(n - 1) And 1) <> 0

                    CheckTBOBoundary(lTBO1, lTBO2)

                    Return True

                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' Gives the dashed exit line ending at signal n when n carries delay exit bits without any 496
    ''' bits and the previous signal has some; otherwise it returns False.
    ''' </summary>
    Friend Function GetSystemExitLine(ByVal n As Integer, ByRef anSig() As Integer, ByRef alTBO() As Integer, ByVal lNumSignals As Integer, ByRef lTBO1 As Integer, ByRef lTBO2 As Integer, ByRef bLong As Boolean) As Boolean

        ' This draws the exit portion of the trading line when the exit
        ' and entry are in different positions
        If n > 0 Then
            ' Draw a trading line for drop down
            If ((anSig(n) And 786432) <> 0 _
                And (anSig(n) And 496) = 0) Then

                ' There has to be something previous to trade between
                If ((anSig(n - 1) And 496) <> 0) Then

                    ' plot from entry TBO = exit tbo to the entry = current tbo
                    lTBO1 = alTBO(n - 1)
                    lTBO2 = alTBO(n)

                    CheckTBOBoundary(lTBO1, lTBO2)

                    bLong = (anSig(n) And 262144) <> 0

                    Return True

                Else
                    ' don't draw an Order Exit line unless there is a previous exit
                    Return False
                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' Draws the filled bar from a signal to its confirm TBO in the long or short brush, half as
    ''' tall as the arrow and just above the signal's middle.
    ''' </summary>
    Friend Sub DrawConfirmBar(ByVal lSig As Integer, ByVal lTBOExit As Integer, ByVal lTBOEntry As Integer, ByVal lY As Integer, ByRef tdss As DSS)

        Dim fX(3) As Single
        Dim fY(3) As Single
        Dim bar As Single
        Dim lHeight As Integer

        ' Treat pending and outside modes the same
        lSig = lSig And 1543

        ' Test if we should not draw anything at all
        If (lSig = 0 _
                Or lSig = 4) Then Exit Sub

        ' Adjust width down by bar_width +/- 1/2 a pixel
        bar = ((tdss.nSigW / 2) / GetFDPUX())

        ' Adjust variables for pending and no pending modes
        lTBOExit = lTBOExit - bar
        ' The bar end pulls back by half an arrow width in user units: width 10 at 5 pixels per
        ' unit gives 1, so the end moves one TBO left. The top starts a quarter of the arrow
        ' height above the middle, one pixel lower for long signals.
        lY = lY - (tdss.nSigH \ 4)

        ' Masked values 0 and 4 were already excluded; 1 and 512 count as long, and any other
        ' value as short.
        If (lSig = 1 _
            Or lSig = 512) Then
            lY = lY + 1
        End If

        lHeight = lY

        lHeight = lHeight + (tdss.nSigH \ 2)

        fX(0) = lTBOEntry
        fX(1) = lTBOExit
        fX(2) = fX(1)
        fX(3) = fX(0)

        fY(0) = lY
        fY(1) = fY(0)
        fY(2) = lHeight
        fY(3) = fY(2)

        Dim b As Integer = TIIf(lSig = 1 Or (lSig = 512), tdss.lhbrLong, tdss.lhbrShort)

        moPicture.Polygon(fX, fY, 4, b, b)

    End Sub

    ''' <summary>
    ''' Draws the solid trading line half an arrow height off the middle, on opposite sides for long
    ''' and short, plus a vertical drop at the exit when asked. Negative TBOs and zero-length spans
    ''' draw nothing.
    ''' </summary>
    Friend Sub DrawTradingLine(ByVal bLong As Boolean, ByVal fTBOEntry As Single, ByVal fTBOExit As Single, ByVal fYmid As Single, ByVal bDropDown As Boolean, ByRef tdss As DSS)

        ' line on the bottom of the arrow for longs, top of the arrow for short
        Dim fY As Single
        Dim lPen As Integer

        If fTBOEntry < 0 Or fTBOExit < 0 Then Exit Sub
        If fTBOEntry = fTBOExit Then Exit Sub

        lPen = TIIf(bLong, tdss.lhpnLong, tdss.lhpnShort)

        fY = fYmid - TIIf(bLong, -tdss.nSigH / 2.0F, tdss.nSigH / 2.0F)
        moPicture.Line(0, fTBOEntry, fY, fTBOExit, fY, lPen)

        'drop line at current time
        If bDropDown Then
            moPicture.Line(0, fTBOExit, fY, fTBOExit, fYmid, lPen)
        End If

    End Sub

    ' Remarks: Draw the order entry line and drop down line
    ' Parameters: Long or short? What tbo do we start with and end with?
    '             What Y Mid point should we use? 
    Friend Sub DrawOrderLine(ByVal bLong As Boolean, ByVal bExit As Boolean, ByVal lTBOEntry As Integer, ByVal lTBOExit As Integer, ByVal fY As Single, ByRef tdss As DSS)

        Dim lOldPenStyle As enuLineStyle
        Dim lPen As Integer

        ' Negative TBOs and zero-length spans draw nothing.
        If lTBOEntry < 0 Or lTBOExit < 0 Then Exit Sub
        If lTBOEntry = lTBOExit Then Exit Sub

        'Pick the color
        If bExit Then
            ' Exit lines use the exit pen and stay on the middle line; entry lines are offset in
            ' the same way as trading lines.
            lPen = tdss.lPenOrderExit
        Else
            lPen = TIIf(bLong, tdss.lPenOrderLong, tdss.lPenOrderShort)
            ' line on the bottom of the arrow for longs, top of the arrow for short
            fY = fY - TIIf(bLong, -tdss.nSigH / 2.0F, tdss.nSigH / 2.0F)
        End If

        'Draw the simple line
        lOldPenStyle = moPicture.LineStyle
        ' The dash style is set only for this line, and the previous style is restored afterwards.
        moPicture.LineStyle = enuLineStyle.enuLineStyleDash
        moPicture.Line(0, lTBOEntry, fY, lTBOExit, fY, lPen)
        moPicture.LineStyle = lOldPenStyle

    End Sub

    ''' <summary>
    ''' Draws an exit code character at the signal's position, offset by the alignment; with
    ''' alignment 3, a signal that is neither long nor short draws nothing.
    ''' </summary>
    Friend Sub DrawSigTextOut(ByVal lSig As Integer, ByVal lX As Integer, ByVal lY As Integer, ByRef tdss As DSS, ByVal crSig As Integer, ByVal szSig As String)

        Dim lDif As Integer
        Dim oFont As System.Drawing.Font
        Dim lDrawSigType As Integer
        Dim fCenterX As Single

        ' draws a text numbers instead of a signal image
        lDrawSigType = DrawSigType(lSig)
        If (lSig = 0) Then Exit Sub

        Select Case tdss.nSigAlign
            Case 0  ' the center of the text is on the base line

                lDif = tdss.nChrH
            Case 1  ' the top of the text is on the base line

                lDif = tdss.nChrH / 2
            Case 2  ' the bottom of the text is on the base line

                lDif = 0
            Case 3  ' the text is moved half out of place and choice of direction

                If (lDrawSigType = 1) Then
                    lDif = tdss.nChrH + (tdss.nChrH / 2)
                Else
                    If (lDrawSigType = -1) Then
                        lDif = -tdss.nChrH / 2
                    Else
                        lSig = 0
                    End If
                End If

        End Select

        Dim lCenterX As Integer
        oFont = FontOf(mlFont)

        If lSig Then

            lCenterX = GetTextMetrics(szSig, Me.Font).Width / 2

            ' The print path offsets by pixels; the screen path first converts the half text width
            ' to user units with GetFDPUX.
            If mbPrinting = True Then

                moPicture.Text(szSig, lX - lCenterX, lY + CLng(lDif / 2 + 1), oFont.Size, CType(oFont.Height, Single), Color.Blue, oFont, enuTextFormat.enuTextFormatCenter)

            Else

                fCenterX = lCenterX / GetFDPUX()
                moPicture.Text(szSig, lX - fCenterX, lY + lDif, oFont.Size, CType(oFont.Height, Single), Color.Blue, oFont, enuTextFormat.enuTextFormatCenter)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Draws one signal value: a pending marker first when asked, then order marks, the arrow, and
    ''' finally the exit as a code character or a shape. A zero signal draws nothing, and a signal
    ''' with the 1048576 bit stops after the pending marker.
    ''' </summary>
    Friend Sub DrawSig(ByVal lSig As Integer, ByVal bPendingSignals As Boolean, ByRef fX As Single, ByRef fY As Single, ByRef tdss As DSS, ByVal bDrawReinforceSig As Boolean, ByRef bPrinting As Boolean)

        Dim bShowExitCodes As Boolean
        Dim lSigDir As Integer
        Dim lSigExitOrient As Integer
        Dim lDrawSigType As Integer

        ' Early exit tests
        If lSig = 0 Then Exit Sub

        ' Codes need both the switch and enough room for stop numbers, as decided by DrawSigInit.
        bShowExitCodes = mbShowExitCodes And tdss.bUseStopNumbers

        ' Draw pending signals if necessary
        lDrawSigType = GetPendingSignalType(lSig)
        If bPendingSignals And lDrawSigType <> 0 Then
            DrawPendingSignal(lSig, fX, fY, tdss)
            ' The pending marker has already drawn the arrow, so its long or short bit is cleared:
            ' a long pending value of 513 becomes 512.
            lSig = lSig And Not TIIf(lDrawSigType > 0, 1, 2)
        End If

        'Exit early if we don't want to draw system lines
        If (lSig And 1048576) <> 0 Then
            Exit Sub
        End If

        ' Pick up the direction and the orders type
        lSigDir = lSig And 1543
        ' The direction comes from the 1543 bits and the exit kind from the 496 bits.
        lSigExitOrient = lSig And 496

        ' Is this an order type signal with an Order Exit?
        If ((lSigExitOrient = 0 And (lSig And 786432) <> 0) _
            Or (lSigDir = 0 And (lSig And 196608) <> 0)) Then

            ' Draw the Order entry or Order exit type
            DrawSigOrder(lSig, fX, fY, tdss)
        End If

        ' If a signal with a direction draw the primary as appropriate
        If lSigDir <> 0 Then

            ' Draw the signal if appropriate
            If (bDrawReinforceSig _
                Or (lSigExitOrient = 496) _
                Or ((lSigDir And 1536) = 0)) Then

                ' An arrow is drawn when reinforced signals are allowed, when the exit mask is
                ' full, or when none of the 1536 bits is set.
                DrawSigArrow(lSig, fX, fY, tdss)

                ' Once an arrow is drawn, codes are kept only for partial exit masks.
                bShowExitCodes = bShowExitCodes And lSigExitOrient <> 0 And lSigExitOrient <> 496
            End If

        End If

        ' if text draw and we dont want to draw stops then return
        If lSigExitOrient = 0 Or lSigExitOrient = 496 Or (lSigExitOrient = 16 And (lSigDir <> 0)) Then Exit Sub

        'Is this a signal Exit with a numeric exit code
        If bShowExitCodes Then

            Dim szSig As String

            ' Maps each masked exit value to the single character drawn; values not listed give a
            ' question mark.
            Select Case lSigExitOrient

                Case 32
                    szSig = "2"

                Case 48
                    szSig = "3"

                Case 64
                    szSig = "4"

                Case 80
                    szSig = "5"

                Case 96
                    szSig = "6"

                Case 112
                    szSig = "7"

                Case 128
                    szSig = "8"

                Case 144
                    szSig = "9"

                Case 224
                    szSig = "B"

                Case 240
                    szSig = "D"

                Case 256
                    szSig = "E"

                Case 272
                    szSig = "F"

                Case 304
                    szSig = "H"

                Case 336 'TrailingStop
                    szSig = "N"

                Case 16
                    szSig = "R"

                Case 352
                    szSig = "T"

                Case 320
                    szSig = "x"

                Case 432
                    szSig = "z"

                Case 448
                    szSig = "z"

                Case Else
                    szSig = "?"

            End Select

            DrawSigTextOut(lSig, fX, fY, tdss, tdss.crExit, szSig)

        Else 'draw an arrow to represent the exit signal
            ' Without codes, the exit is drawn as a shape from its masked value, which DrawSigType
            ' reads as an exit.
            DrawSigArrow(lSigExitOrient, fX, fY, tdss)
        End If

    End Sub

    ' Remarks: Figure out the digit extent for a font
    ' Parameters: Font handle, digit height and width (by Ref)
    Friend Sub GetDigitExtent(ByVal lhFont As Integer, ByRef nDigitH As Short, ByRef nDigitW As Short)

        Dim ofont As System.Drawing.Font

        ofont = FontOf(lhFont)

        ' The digit height is the font's Size in points converted to Short, and the width is that
        ' of a capital W.
        nDigitH = CShort(ofont.Size)
        nDigitW = GetFontWidth(ofont)

    End Sub

    ' Remarks: Get the Index to the Pallette to use for a particular color group
    '          and return that palette
    ' Parameters: Palette Group ID(0->3), Palette Group to be filled in
    Friend Sub SetPalette(ByRef nIdx As Integer, ByRef tPal As PALLETTE)

        ' Indices 0 to 3 choose and remember a palette. Any other value reuses the last one and,
        ' being ByRef, is rewritten with it: passing -1 while palette 2 is current returns palette
        ' 2 and sets the argument to 2.
        If nIdx < 0 Or nIdx >= 4 Then
            nIdx = mnCurIdx
        Else
            mnCurIdx = CShort(nIdx)
        End If

        tPal = mtPalleteTable(nIdx)

    End Sub

    ''' <summary>
    ''' Fills the four palettes: 0 and 1 are colored, while 2 and 3 draw most fields in black.
    ''' </summary>
    Friend Sub InitializePallette()

        mtPalleteTable(0).price = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, 0)
        mtPalleteTable(0).Volume = RGB(0, SHORTSIGCOLOR, 0)
        mtPalleteTable(0).scalePal = RGB(0, 128, SHORTSIGCOLOR)
        mtPalleteTable(0).background = RGB(0, 0, 0)
        mtPalleteTable(0).gridlines = RGB(0, 0, 128)
        mtPalleteTable(0).asstlines = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, SHORTSIGCOLOR)
        mtPalleteTable(0).asstbuytag = RGB(0, SHORTSIGCOLOR, 0)
        mtPalleteTable(0).asstselltag = RGB(SHORTSIGCOLOR, 0, 0)
        mtPalleteTable(0).overlayplot = RGB(200, 200, SHORTSIGCOLOR)
        mtPalleteTable(0).sysplot1 = RGB(100, SHORTSIGCOLOR, 100)
        mtPalleteTable(0).sysplot2 = RGB(SHORTSIGCOLOR, 100, 230)
        mtPalleteTable(0).sysplot3 = RGB(127, 50, 115)
        mtPalleteTable(0).sysplot4 = RGB(127, 127, 127)
        mtPalleteTable(0).sysplot5 = RGB(127, 127, 0)
        mtPalleteTable(0).BORDER = RGB(192, 0, 0)
        mtPalleteTable(0).crSigLong = RGB(0, 127, 0)
        mtPalleteTable(0).crSigShort = RGB(SHORTSIGCOLOR, 0, 0)
        mtPalleteTable(0).crSigExit = RGB(0, 0, SHORTSIGCOLOR)
        mtPalleteTable(0).crSidTxt = RGB(0, 0, SHORTSIGCOLOR)
        mtPalleteTable(0).crSidTxtSel = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, SHORTSIGCOLOR)
        mtPalleteTable(0).crPcdMarkBT = RGB(100, 100, 100)
        mtPalleteTable(0).crGraphText = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, 0)
        mtPalleteTable(0).crGraphLine = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, 0)
        mtPalleteTable(0).crGraphAlert = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, 0)
        mtPalleteTable(0).crGraphEights = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, 0)
        mtPalleteTable(0).crSysGenEntry = RGB(128, SHORTSIGCOLOR, 128)
        mtPalleteTable(0).crSysGenExit = RGB(192, 192, SHORTSIGCOLOR)
        mtPalleteTable(0).crSysConfirmEntry = RGB(192, SHORTSIGCOLOR, 192)
        mtPalleteTable(0).crSysConfirmExit = RGB(0, SHORTSIGCOLOR, SHORTSIGCOLOR)
        mtPalleteTable(0).crFilterText = RGB(SHORTSIGCOLOR, 0, 0)
        mtPalleteTable(0).crFilterBackground = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, 0)
        mtPalleteTable(0).crSysBlue = RGB(0, 0, SHORTSIGCOLOR)

        ' Second palette
        ' ===============
        mtPalleteTable(1).price = RGB(0, 0, 0)
        mtPalleteTable(1).Volume = RGB(0, 100, 0)
        mtPalleteTable(1).scalePal = RGB(0, 0, 128)
        mtPalleteTable(1).background = RGB(0, 0, 0)
        mtPalleteTable(1).gridlines = RGB(100, 100, 100)
        mtPalleteTable(1).asstlines = RGB(50, 50, 50)
        mtPalleteTable(1).asstbuytag = RGB(0, 100, 0)
        mtPalleteTable(1).asstselltag = RGB(100, 0, 0)
        mtPalleteTable(1).overlayplot = RGB(100, 100, 155)
        mtPalleteTable(1).sysplot1 = RGB(100, 100, 100)
        mtPalleteTable(1).sysplot2 = RGB(SHORTSIGCOLOR, 100, 230)
        mtPalleteTable(1).sysplot3 = RGB(127, 50, 115)
        mtPalleteTable(1).sysplot4 = RGB(127, 127, 127)
        mtPalleteTable(1).sysplot5 = RGB(127, 127, 0)
        mtPalleteTable(1).BORDER = RGB(192, 0, 0)
        mtPalleteTable(1).crSigLong = RGB(0, 127, 0)
        mtPalleteTable(1).crSigShort = RGB(SHORTSIGCOLOR, 0, 0)
        mtPalleteTable(1).crSigExit = RGB(0, 0, SHORTSIGCOLOR)
        mtPalleteTable(1).crSidTxt = RGB(0, 0, SHORTSIGCOLOR)
        mtPalleteTable(1).crSidTxtSel = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, SHORTSIGCOLOR)
        mtPalleteTable(1).crPcdMarkBT = RGB(100, 100, 100)
        mtPalleteTable(1).crGraphText = RGB(0, 0, SHORTSIGCOLOR)
        mtPalleteTable(1).crGraphLine = RGB(0, 0, SHORTSIGCOLOR)
        mtPalleteTable(1).crGraphAlert = RGB(0, 0, SHORTSIGCOLOR)
        mtPalleteTable(1).crGraphEights = RGB(0, 0, SHORTSIGCOLOR)
        mtPalleteTable(1).crSysGenEntry = RGB(128, SHORTSIGCOLOR, 128)
        mtPalleteTable(1).crSysGenExit = RGB(192, 192, SHORTSIGCOLOR)
        mtPalleteTable(1).crSysConfirmEntry = RGB(192, SHORTSIGCOLOR, 192)
        mtPalleteTable(1).crSysConfirmExit = RGB(0, SHORTSIGCOLOR, SHORTSIGCOLOR)
        mtPalleteTable(1).crFilterText = RGB(SHORTSIGCOLOR, 0, 0)
        mtPalleteTable(1).crFilterBackground = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, SHORTSIGCOLOR)
        mtPalleteTable(1).crSysBlue = RGB(0, 0, SHORTSIGCOLOR)

        ' Third Pallette
        mtPalleteTable(2).price = RGB(0, 0, 0)
        mtPalleteTable(2).Volume = RGB(0, 0, 0)
        mtPalleteTable(2).scalePal = RGB(0, 0, 0)
        mtPalleteTable(2).background = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, SHORTSIGCOLOR)
        mtPalleteTable(2).gridlines = RGB(0, 0, 0)
        mtPalleteTable(2).asstlines = RGB(0, 0, 0)
        mtPalleteTable(2).asstbuytag = RGB(0, 0, 0)
        mtPalleteTable(2).asstselltag = RGB(0, 0, 0)
        mtPalleteTable(2).overlayplot = RGB(0, 0, 0)
        mtPalleteTable(2).sysplot1 = RGB(0, 0, 0)
        mtPalleteTable(2).sysplot2 = RGB(0, 0, 0)
        mtPalleteTable(2).sysplot3 = RGB(0, 0, 0)
        mtPalleteTable(2).sysplot4 = RGB(0, 0, 0)
        mtPalleteTable(2).sysplot5 = RGB(0, 0, 0)
        mtPalleteTable(2).BORDER = RGB(0, 0, 0)
        mtPalleteTable(2).crSigLong = RGB(0, 127, 0)
        mtPalleteTable(2).crSigShort = RGB(SHORTSIGCOLOR, 0, 0)
        mtPalleteTable(2).crSigExit = RGB(0, 0, SHORTSIGCOLOR)
        mtPalleteTable(2).crSidTxt = RGB(0, 0, SHORTSIGCOLOR)
        mtPalleteTable(2).crSidTxtSel = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, SHORTSIGCOLOR)
        mtPalleteTable(2).crPcdMarkBT = RGB(100, 100, 100)
        mtPalleteTable(2).crGraphText = RGB(0, 0, 0)
        mtPalleteTable(2).crGraphLine = RGB(0, 0, 0)
        mtPalleteTable(2).crGraphAlert = RGB(0, 0, 0)
        mtPalleteTable(2).crGraphEights = RGB(0, 0, 0)
        mtPalleteTable(2).crSysGenEntry = RGB(128, SHORTSIGCOLOR, 128)
        mtPalleteTable(2).crSysGenExit = RGB(192, 192, SHORTSIGCOLOR)
        mtPalleteTable(2).crSysConfirmEntry = RGB(192, SHORTSIGCOLOR, 192)
        mtPalleteTable(2).crSysConfirmExit = RGB(0, SHORTSIGCOLOR, SHORTSIGCOLOR)
        mtPalleteTable(2).crFilterText = RGB(0, 0, SHORTSIGCOLOR)
        mtPalleteTable(2).crFilterBackground = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, SHORTSIGCOLOR)
        mtPalleteTable(2).crSysBlue = RGB(0, 0, 0)

        ' Fourth Palette
        mtPalleteTable(3).price = RGB(0, 0, 0)
        mtPalleteTable(3).Volume = RGB(0, 0, 0)
        mtPalleteTable(3).scalePal = RGB(0, 0, 0)
        mtPalleteTable(3).background = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, SHORTSIGCOLOR)
        mtPalleteTable(3).gridlines = RGB(0, 0, 0)
        mtPalleteTable(3).asstlines = RGB(0, 0, 0)
        mtPalleteTable(3).asstbuytag = RGB(0, 0, 0)
        mtPalleteTable(3).asstselltag = RGB(0, 0, 0)
        mtPalleteTable(3).overlayplot = RGB(0, 0, 0)
        mtPalleteTable(3).sysplot1 = RGB(0, 0, 0)
        mtPalleteTable(3).sysplot2 = RGB(0, 0, 0)
        mtPalleteTable(3).sysplot3 = RGB(0, 0, 0)
        mtPalleteTable(3).sysplot4 = RGB(0, 0, 0)
        mtPalleteTable(3).sysplot5 = RGB(0, 0, 0)
        mtPalleteTable(3).BORDER = RGB(0, 0, 0)
        mtPalleteTable(3).crSigLong = RGB(0, 0, 0)
        mtPalleteTable(3).crSigShort = RGB(0, 0, 0)
        mtPalleteTable(3).crSigExit = RGB(0, 0, 0)
        mtPalleteTable(3).crSidTxt = RGB(0, 0, 0)
        mtPalleteTable(3).crSidTxtSel = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, SHORTSIGCOLOR)
        mtPalleteTable(3).crPcdMarkBT = RGB(0, 0, 0)
        mtPalleteTable(3).crGraphText = RGB(0, 0, 0)
        mtPalleteTable(3).crGraphLine = RGB(0, 0, 0)
        mtPalleteTable(3).crGraphAlert = RGB(0, 0, 0)
        mtPalleteTable(3).crGraphEights = RGB(0, 0, 0)
        mtPalleteTable(3).crSysGenEntry = RGB(128, SHORTSIGCOLOR, 128)
        mtPalleteTable(3).crSysGenExit = RGB(192, 192, SHORTSIGCOLOR)
        mtPalleteTable(3).crSysConfirmEntry = RGB(192, SHORTSIGCOLOR, 192)
        mtPalleteTable(3).crSysConfirmExit = RGB(0, SHORTSIGCOLOR, SHORTSIGCOLOR)
        mtPalleteTable(3).crFilterText = RGB(0, 0, 0)
        mtPalleteTable(3).crFilterBackground = RGB(SHORTSIGCOLOR, SHORTSIGCOLOR, SHORTSIGCOLOR)
        mtPalleteTable(2).crSysBlue = RGB(0, 0, 0)

    End Sub

    ''' <summary>
    ''' Sizes signals for the current zoom and loads the current palette's colors into tdss, which
    ''' the drawing helpers then read.
    ''' </summary>
    Friend Function DrawSigInit(ByVal nSignAlign As Integer, ByVal nConfirmTDOs As Integer, ByRef tdss As DSS) As Boolean

        Dim lPixPerUsrUnitX As Single
        Dim lTempH As Single
        Dim nChrH As Short
        Dim nChrW As Short
        Dim nBaseH As Short
        Dim nSigInc As Short
        Dim StoredBrushX As Short

        'get pixels per User unit X
        lPixPerUsrUnitX = GetFDPUX()

        ' Signal width step in pixels, rounded to a whole number.
        nSigInc = lPixPerUsrUnitX * SIG_WIDTH_INC + 0.5

        ' Decide if we should draw stop numbers between bars widths
        ' of 5 and up, draw with stop numbers otherwise don't 
        tdss.bUseStopNumbers = TIIf(nSigInc > 5, True, False)

        tdss.nConfirmTDOs = nConfirmTDOs

        tdss.nSigAlign = TIIf(nSignAlign <= 3, nSignAlign, 3)

        ' get the height and width of a character (for stops) for both print and screen
        Call GetDigitExtent(mlFont, nChrH, nChrW)

        ' The brush is never narrower than 5 pixels.
        StoredBrushX = TIIf(nSigInc < 5, 5, CInt(nSigInc))

        'base digit
        nBaseH = nChrH
        lTempH = nBaseH / StoredBrushX

        tdss.nChrW = nChrW
        tdss.nChrH = nChrH

        ' set the size of the arrows and stop numbers
        If (lTempH > SIG_ASPECT_RATIO) Then
            ' When the digit height is large relative to the brush, the brush sets the width and
            ' SIG_ASPECT_RATIO the height; otherwise the digit height sets the height and the
            ' width follows from the ratio.
            tdss.nSigW = StoredBrushX
            tdss.nSigH = SIG_ASPECT_RATIO * StoredBrushX
        Else
            ' Use the width limiting factor
            tdss.nSigH = nBaseH
            tdss.nSigW = nBaseH / SIG_ASPECT_RATIO
        End If

        'Decide if we should draw stop numbers
        tdss.bUseStopNumbers = TIIf((tdss.nSigW = tdss.nChrW Or tdss.nSigH = tdss.nChrH), True, False)

        'Set the palette index
        Dim pal As PALLETTE
        ' Colors come from the palette last chosen with SetPalette, and the same color value
        ' serves as both pen and brush.
        SetPalette(-1, pal)
        tdss.crExit = pal.crSigExit

        tdss.lhpnLong = pal.crSigLong
        tdss.lhpnShort = pal.crSigShort
        tdss.lhpnExit = pal.crSigExit

        tdss.lPenLong2 = pal.crSigLong
        tdss.lPenShort2 = pal.crSigShort
        tdss.lPenOrderLong = pal.crSigLong
        tdss.lPenOrderShort = pal.crSigShort
        tdss.lPenOrderExit = pal.crSigExit

        tdss.lhbrLong = pal.crSigLong
        tdss.lhbrShort = pal.crSigShort
        tdss.lhbrExit = pal.crSigExit

        DrawSigInit = True

    End Function

    ' Description:  Determine the number of TBOs it takes to confirm a signal
    '               given instantaneous measurements at the time of the signal.
    ' Returns: The number of TBOs it takes for a system to confirm. So, 0,1,2...
    Friend Function GetConfirmTBOs(ByVal oDP As DrasaDex.IOTDP, ByVal nSystemPeriodicity As Integer, ByVal nSystemCompression As Integer) As Integer

        ' No confirm TBOs are needed when the system's bar is finer than, or equal to, the
        ' chart's.
        If (nSystemPeriodicity < oDP.Periodicity) Or _
            (nSystemPeriodicity = oDP.Periodicity And nSystemCompression <= oDP.Compression) Then

            GetConfirmTBOs = 0
            Exit Function

        Else

            Select Case oDP.Periodicity

                Case enuPeriodicity.enuPeriodTicks
                    GetConfirmTBOs = 0

                    Exit Function

                Case enuPeriodicity.enuPeriodMinutes

                    ' On minute charts, systems with periodicity 2 or 3 need no confirm TBOs.
                    If nSystemPeriodicity = 2 Then
                        GetConfirmTBOs = 0
                        Exit Function

                    ElseIf nSystemPeriodicity = 3 Then
                        GetConfirmTBOs = 0
                        Exit Function

                    End If

                    'the confirm duration is longer than the period comp
                    Dim n As Integer = nSystemCompression \ oDP.Compression

                    If (nSystemCompression Mod oDP.Compression) Then 'need the extra one to cover the remainder
                        n = n + 1
                    End If

                    ' For example, system compression 10 on chart compression 3: 10 \ 3
                    ' gives 3, and the remainder adds 1, giving 4. oDP.Compression must
                    ' not be 0 here, since it is the divisor for both \ and Mod.
                    GetConfirmTBOs = n

                    Exit Function

                Case enuPeriodicity.enuPeriodDaily

                    ' On daily charts, a periodicity 3 system needs NumSessions times the
                    ' compression ratio, rounded to an Integer: 2 sessions with compressions 3 and
                    ' 2 give 3.
                    If nSystemPeriodicity = 3 Then
                        'Get the number of TBOs that match
                        GetConfirmTBOs = oDP.TradePeriodPC.NumSessions * (nSystemCompression / oDP.Compression)
                        Exit Function
                    End If
            End Select

            'Handles the remaining cases
            GetConfirmTBOs = 0
            Exit Function
        End If

    End Function

    ' Parameters: lSig - signal value, number types and exit type
    ' Returns: 1 for long, -1 for short, 2 for exit, 0 otherwise
    Friend Function DrawSigType(ByVal lSig As Integer) As Integer

        Dim lSigType As Integer

        lSigType = 0

        ' Zero is neither long, short nor exit.
        If lSig = 0 Then Exit Function

        ' Pick up a Direction first before checking for an exit signal
        If ((lSig And 1) <> 0 _
            Or (lSig And 512) <> 0) Then

            ' Long wins over short when both bits are set, and a full 496 mask does not count as
            ' an exit.
            lSigType = 1

        ElseIf ((lSig And 2) <> 0 _
            Or (lSig And 1024) <> 0) Then

            lSigType = -1

        ElseIf ((lSig And 496) <> 0 _
                  And (lSig And 496) <> 496) Then

            lSigType = 2

        End If

        Return lSigType

    End Function

    ''' <summary>
    ''' Draws a pending signal as its arrow with a small white dot on it.
    ''' </summary>
    Friend Sub DrawPendingSignal(ByVal lSig As Integer, ByVal lX As Integer, ByVal lY As Integer, ByRef tdss As DSS)

        Dim lSaveX As Integer
        Dim lSaveY As Integer
        Dim lColor As Integer
        Dim lPendingType As Integer
        Dim lR As Integer
        Dim lEllipse As Integer

        ' Don't calculate anything unless we actually have a pending signal
        lPendingType = GetPendingSignalType(lSig)
        If (lPendingType = 0) Then
            Exit Sub
        End If

        ' The arrow is drawn from a plain 1 or 2, so its type is clear.
        lSig = TIIf(lPendingType > 0, 1, 2)

        ' draw the image of the signal itself
        DrawSigArrow(lSig, lX, lY, tdss)

        lSaveX = lX
        If lSig = 1 Then
            lSaveY = lY + 1
        Else
            lSaveY = lY
        End If

        lColor = Color.White.ToArgb

        ' The dot's radius is a fifth of the arrow width, at least 1: width 10 gives 2, and width
        ' 2 gives 0.4, which becomes 0 and is raised to 1.
        lR = 0.2 * tdss.nSigW
        If lR = 0 Then
            lR = 1
        End If

        moPicture.Ellipse(lSaveX - lR, lSaveY + lR, lSaveX + lR, lSaveY - lR, lColor, lColor, 0, 0, lEllipse)

    End Sub

    ' Remarks: Draws the arrow image at the scaled coordinates on a picture
    Friend Sub DrawSigArrow(ByVal lSig As Integer, ByVal lX As Integer, ByVal lY As Integer, ByRef tdss As DSS)

        Dim fX(3) As Single
        Dim fY(3) As Single
        Dim nAlign As Integer
        Dim lCenterX As Single
        Dim lSigType As Integer
        Dim lColor As Integer

        ' Draw the signal at the appropriate aligned position
        lSigType = DrawSigType(lSig)

        ' Find the draw yoffset relative to the center of the RECT() area depending on the
        ' arrow alignment position
        Select Case tdss.nSigAlign

            Case 0  ' the center of the arrow is on the line

                nAlign = (tdss.nSigH \ 2)

            Case 1  ' the top of the arrow is on the line

                nAlign = 0

            Case 2  ' the bottom of the arrow is on the line

                nAlign = -tdss.nSigH \ 2

            Case 3  ' the arrow is moved half out of place and choice of direction

                If (lSigType = 1) Then 'Buy below the line

                    nAlign = tdss.nSigH

                Else

                    If (lSigType = -1) Then 'Sell above the line

                        nAlign = -tdss.nSigH

                    Else 'flag an error

                        lSig = 0

                    End If

                End If

        End Select

        ' Draw an exit as a diamond
        If (lSigType = 2) Then
            ' Exits are drawn as a filled box half the arrow height tall, with its half width
            ' converted to user units.
            Dim lHHeight As Integer

            lHHeight = (tdss.nSigH \ 4)
            lCenterX = lHHeight / GetFDPUX()
            fX(0) = lX - lCenterX
            fX(1) = lX + lCenterX
            fX(2) = fX(1)
            fX(3) = fX(0)
            fY(0) = lY - lHHeight
            fY(1) = fY(0)
            fY(2) = lY + lHHeight
            fY(3) = fY(2)

            moPicture.Polygon(fX, fY, 4, tdss.lhbrExit, tdss.lhbrExit)

            Exit Sub

        End If

        'draw the Arrows for all others
        'if there is no type dont draw anything
        If lSig = 0 Or lSigType = 0 Then Exit Sub

        ReDim fX(2)
        ReDim fY(2)

        ' Arrows are triangles with their base across the arrow width; shorts point one way and
        ' longs the other, around the aligned middle.
        lCenterX = (tdss.nSigW / 2) / GetFDPUX()
        fX(0) = lX - lCenterX
        fX(1) = lX + lCenterX
        fX(2) = lX

        Select Case lSigType

            Case -1

                'Short
                fY(0) = CLng(lY + nAlign + tdss.nSigH / 2)
                fY(1) = fY(0)
                fY(2) = CLng(lY + nAlign - tdss.nSigH / 2)

            Case 1

                'Long
                fY(0) = CLng(lY + nAlign - tdss.nSigH / 2)
                fY(1) = fY(0)
                fY(2) = CLng(lY + nAlign + tdss.nSigH / 2)

        End Select

        ' Signals with either of the 3 bits are filled in their direction's color; others are
        ' filled white.
        If (lSig And 3) <> 0 Then
            lColor = TIIf(lSigType > 0, tdss.lhbrLong, tdss.lhbrShort)
        Else
            lColor = Color.White.ToArgb
        End If
        moPicture.Polygon(fX, fY, 3, lColor, lColor)

    End Sub

    ' Remarks: Draws the order entry and order exit marks at the scaled coordinates on a picture
    Friend Sub DrawSigOrder(ByVal nSig As Integer, ByVal lX As Integer, ByVal lY As Integer, ByRef tdss As DSS)

        Dim fX(3) As Single
        Dim fY(3) As Single
        Dim lOrderExitType As Integer
        Dim nType As Integer
        Dim lPen As Integer
        Dim lTempY As Integer
        Dim lCenterX As Single

        'find the drawing style for a secondary order (pattern Order)
        lOrderExitType = nSig And 251658240
        ' Draw the entry part of the order
        If mbShowEntryDelays Then
            ' Delayed entries get a vertical line in the long or short pen.
            nType = (nSig And 196608)
            If (nType = 65536) Or (nType = 131072) Then

                lPen = TIIf((nType = 65536), tdss.lPenLong2, tdss.lPenShort2)

                ' Draw a vertical line in the center of the bar
                moPicture.Line(0, lX, lY + (tdss.nSigH \ 2), lX, lY - (tdss.nSigH \ 2), lPen)

            End If
        End If

        ' Draw the exit part of the order
        If mbShowExitDelays Then
            nType = (nSig And 786432)
            If (nType = 262144) Or (nType = 524288) Then

                ' Delayed exits get a box only when the value has none of the 496 bits.
                If (nSig And 496) = 0 Then

                    lPen = tdss.lhbrExit
                    lTempY = (tdss.nSigH \ 4)

                    lCenterX = lTempY / GetFDPUX()
                    fX(0) = lX - lCenterX
                    fX(1) = lX + lCenterX
                    fX(2) = fX(1)
                    fX(3) = fX(0)
                    fY(0) = lY - lTempY
                    fY(1) = fY(0)
                    fY(2) = lY + lTempY
                    fY(3) = fY(2)

                    moPicture.Polygon(fX, fY, 4, lPen, lPen)

                End If

            End If
        End If

    End Sub

#End Region

#End Region

#Region "Render RCM"

    ''' <summary>
    ''' Normalizes a device rectangle to positive extents, flipping the user range with it, and
    ''' fills tRcm with both rectangles and the pixels per user unit. Returns False for an empty
    ''' user range or a zero ratio.
    ''' </summary>
    Friend Function RCMCalculate( _
                                ByRef tRcm As RCM, _
                                ByRef nDevOrgX As Integer, ByRef nDevOrgY As Integer, _
                                ByRef nDevExtX As Integer, ByRef nDevExtY As Integer, _
                                ByRef fUsrOrgX As Single, ByRef fUsrOrgY As Single, _
                                ByRef fUsrExtX As Single, ByRef fUsrExtY As Single) As Boolean

        Dim bSuccess As Boolean

        'translate screen rect to a standard clip rect, but make the dc devext positive
        If (nDevExtX < 0) Then
            ' Example: device origin 100 with extent -50 becomes origin 50 with extent 50, while
            ' user origin 0 with extent 10 becomes origin 10 with extent -10.
            nDevExtX = -nDevExtX
            nDevOrgX = nDevOrgX - nDevExtX
            fUsrExtX = -fUsrExtX
            fUsrOrgX = fUsrOrgX - fUsrExtX
        End If

        If (nDevExtY < 0) Then
            nDevExtY = -nDevExtY
            nDevOrgY = nDevOrgY - nDevExtY
            fUsrExtY = -fUsrExtY
            fUsrOrgY = fUsrOrgY - fUsrExtY
        End If

        ' check to make sure we have something to draw
        If (fUsrExtX = 0 Or fUsrExtY = 0) Then

            RCMCalculate = False
            Exit Function

        Else 'we have an extent to draw in so set up rcm

            tRcm.fUsrOrgX = fUsrOrgX
            tRcm.fUsrOrgY = fUsrOrgY

            tRcm.fUsrExtX = fUsrExtX
            tRcm.fUsrExtY = fUsrExtY

            tRcm.nDevOrgX = nDevOrgX
            tRcm.nDevOrgY = nDevOrgY
            tRcm.nDevExtX = nDevExtX
            tRcm.nDevExtY = nDevExtY

            tRcm.fDPUX = TIIf(fUsrExtX <> 0, nDevExtX / fUsrExtX, 1.0F)
            tRcm.fDPUY = TIIf(fUsrExtY <> 0, nDevExtY / fUsrExtY, 1.0F)

            'check the values for a greater than zero dots per unit
            If (tRcm.fDPUX = 0 Or tRcm.fDPUY = 0) Then
                bSuccess = False
            Else
                bSuccess = True
            End If

        End If

        RCMCalculate = bSuccess

    End Function

    ''' <summary>
    ''' Thin wrapper that returns RCMCalculate's result.
    ''' </summary>
    Friend Function RCMSetup( _
                                ByRef tRcm As RCM, _
                                ByRef nDevOrgX As Integer, ByRef nDevOrgY As Integer, _
                                ByRef nDevExtX As Integer, ByRef nDevExtY As Integer, _
                                ByRef fUsrOrgX As Single, ByRef fUsrOrgY As Single, _
                                ByRef fUsrExtX As Single, ByRef fUsrExtY As Single) As Boolean

        'reset the device org so it is 0,0
        Dim tPoint As Point

        tPoint.X = 0 : tPoint.Y = 0

        If RCMCalculate _
                                (tRcm, _
                                nDevOrgX, nDevOrgY, _
                                nDevExtX, nDevExtY, _
                                fUsrOrgX, fUsrOrgY, _
                                fUsrExtX, fUsrExtY) Then

            RCMSetup = True

        Else

            RCMSetup = False

        End If

    End Function

    ' set the origin at user (0,0) and put the dpu on the extents
    Friend Function RCMcvUsrToDevX(ByVal n As Single, ByRef tRcm As RCM) As Integer

        ' Example: user origin 0, 5 pixels per unit and device origin 50 put user 2.3 at 12 + 50 =
        ' 62; the added 0.5 rounds before CInt.
        RCMcvUsrToDevX = CInt((n - tRcm.fUsrOrgX) * tRcm.fDPUX + 0.5) + tRcm.nDevOrgX

    End Function

    ' set the origin at user (0,0) and put the dpu on the extents
    Friend Function RCMcvUsrToDevY(ByVal n As Single, ByRef tRcm As RCM) As Integer

        ' The same mapping for Y.
        RCMcvUsrToDevY = CInt((n - tRcm.fUsrOrgY) * tRcm.fDPUY + 0.5) + tRcm.nDevOrgY

    End Function
#End Region

#Region "TO REMOVE"
    ''' <summary>
    ''' Sums up the strategy's last signal as a code for callers. The result is -11 with no signals,
    ''' and -3 to -8 when the last signal carries a full 496 mask after an earlier signal. Otherwise
    ''' it is MaskSignal's result, turned into -10 in the cases tested at the end.
    ''' </summary>
    Public Function CurrentMaskSignal() As Integer

        Dim nSignal As Long
        Dim nSignalType As enuSignals
        Dim sNativeInfo As String = String.Empty

        Try

            If mlNumSignals < 1 Then Return -11

            nSignal = malSignals(mlNumSignals - 1) And 496

            ' A full 496 mask that is not reinforcing takes its direction from the signal before
            ' it, and the code is picked from the delay bits or the 512 and 1024 bits of the last
            ' signal.
            If (nSignal = 496) And (mlNumSignals > 1) Then

                nSignalType = SignalEnum(malSignals(mlNumSignals - 1))

                If Not nSignalType = enuSignals.enuSignalsReinforcingLong And Not nSignalType = enuSignals.enuSignalsReinforcingShort Then

                    'we've got a contradiction at end of bar. If so - trip the signal to the opposite type
                    nSignalType = SignalEnum(malSignals(mlNumSignals - 2))

                    If nSignalType = enuSignals.enuSignalsLong Or nSignalType = enuSignals.enuSignalsReinforcingLong Then

                        If (malSignals(mlNumSignals - 1) And 196608) <> 0 Then
                            CurrentMaskSignal = -3
                        ElseIf (malSignals(mlNumSignals - 1) And 512) <> 0 Then
                            CurrentMaskSignal = -5
                        Else
                            CurrentMaskSignal = -7
                        End If

                    ElseIf nSignalType = enuSignals.enuSignalsShort Or nSignalType = enuSignals.enuSignalsReinforcingShort Then

                        If (malSignals(mlNumSignals - 1) And 196608) <> 0 Then
                            CurrentMaskSignal = -4
                        ElseIf (malSignals(mlNumSignals - 1) And 1024) <> 0 Then
                            CurrentMaskSignal = -6
                        Else
                            CurrentMaskSignal = -8
                        End If

                    End If

                ElseIf nSignalType = enuSignals.enuSignalsReinforcingLong Then

                    CurrentMaskSignal = -5

                ElseIf nSignalType = enuSignals.enuSignalsReinforcingShort Then

                    CurrentMaskSignal = -6

                End If

                Exit Function

            End If

            'no contradiction, process normally
            CurrentMaskSignal = MaskSignal(malSignals(mlNumSignals - 1), 0)

            ' And binds tighter than Or, so the result becomes -10 when MaskSignal gave -9. It
            ' also becomes -10 when MaskSignal gave -1 or -2, the last signal has the 1048576 bit,
            ' and that signal's date is not the last bar's date.
            If CurrentMaskSignal = -9 Or _
                (CurrentMaskSignal = -1 Or CurrentMaskSignal = -2) And (malSignals(mlNumSignals - 1) And 1048576) <> 0 _
                AndAlso moDP.ConvertTBOToDate(malTBO(mlNumSignals - 1), moDP.Periodicity, moDP.Compression) <> moDP.Date(moDP.NumRec - 1) Then
                CurrentMaskSignal = -10
            End If

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Function
#End Region

#Region "Helper functions"

    ''' <summary>
    ''' And binds tighter than Or: the result is 1 for bit 4096, or bit 1 without bit 65536, and -1
    ''' for bit 8192, or bit 2 without bit 131072. For 1 + 65536 the first test fails, and the
    ''' result is 0 unless the short tests match.
    ''' </summary>
    Friend Function GetPendingSignalType(ByVal lSig As Long) As Integer

        ' Handle only long or short signals.  This routine should not be
        ' called if the signal is an exit signal or ambiguous (both long and
        ' short)
        If (lSig And 4096) <> 0 Or (lSig And 1) <> 0 And (lSig And 65536) = 0 Then

            GetPendingSignalType = 1

        ElseIf (lSig And 8192) <> 0 Or (lSig And 2) <> 0 And (lSig And 131072) = 0 Then

            GetPendingSignalType = -1

        Else

            GetPendingSignalType = 0

        End If
    End Function

    ''' <summary>
    ''' True when any signal has one of the 983040 bits; False for a count of 0.
    ''' </summary>
    Friend Function HaveOrders(ByRef anSig() As Integer, ByVal lNumSig As Integer) As Boolean

        Dim lIndex As Integer

        If lNumSig = 0 Then Exit Function

        For lIndex = lNumSig - 1 To 0 Step -1

            If ((anSig(lIndex) And 983040) <> 0) Then

                Return True

            End If
        Next

    End Function

#End Region

#Region " Custom IOTDP Methods for the Control"

    ''' <summary>
    ''' Converts between the device and user coordinates of one scale slot, with the area value
    ''' serving as the index into matSIDScale; bFromUserCoordinates picks the direction.
    ''' </summary>
    Public Sub ConvertCoordinates(ByVal nArea As enuSIDArea, ByVal bFromUserCoordinates As Boolean, ByVal fFromX As Single, ByVal fFromY As Single, ByRef fToX As Single, ByRef fToY As Single)

        Dim sNativeInfo As String = String.Empty

        Try

            If bFromUserCoordinates Then

                OTUtility2016.CUtility.ScaleCoordinates(matSIDScale(nArea).tUserScale, matSIDScale(nArea).bLogScale, matSIDScale(nArea).tDevScale, False, fFromX, fFromY, fToX, fToY)

            Else

                OTUtility2016.CUtility.ScaleCoordinates(matSIDScale(nArea).tDevScale, False, matSIDScale(nArea).tUserScale, matSIDScale(nArea).bLogScale, fFromX, fFromY, fToX, fToY)

            End If

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

#End Region

#Region "To be removed"
    ''' <summary>
    ''' Begin and end updates pair up: False suspends tree painting and True resumes it.
    ''' </summary>
    Public Sub SetRedraw(ByVal bReDraw As Boolean)

        Dim sNativeInfo As String = String.Empty

        Try

            If bReDraw Then
                Me.TreeView.EndUpdate()
            Else
                Me.TreeView.BeginUpdate()
            End If

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' Left margin used by the layout code, seeded from the TreeView's margin in Initialize.
    ''' </summary>
    Public Property LeftMargin() As Integer

        Get

            Dim sNativeInfo As String = String.Empty

            Try
                LeftMargin = mlLeftMargin
            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try
        End Get

        Set(ByVal nLeftMargin As Integer)
            mlLeftMargin = nLeftMargin
        End Set

    End Property

    ''' <summary>
    ''' Right margin subtracted in the vote-line and layout widths.
    ''' </summary>
    Public Property RightMargin() As Integer

        Get

            Dim sNativeInfo As String = String.Empty

            Try

                RightMargin = mlRightMargin

            Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

                modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

            End Try
        End Get

        Set(ByVal nRightMargin As Integer)

            mlRightMargin = nRightMargin

        End Set

    End Property

#End Region

#Region "Tree Manipulation"

    ''' <summary>
    ''' Expands every root that shows a sign, together with all its descendants that have signs,
    ''' after remeasuring the tree width and moving the signal start.
    ''' </summary>
    Public Sub ElapseAllNodes()

        Dim tItemRet As SIDItem
        Dim node As TreeNode
        Dim sNativeInfo As String = String.Empty

        Try
            ' Check for no system
            If TreeView.Nodes.Count = 0 Then _
            Exit Sub

            ' Get the new width
            MaxLenOfTextInTree()

            ' Set the left margin according to scale
            If mbLeftScale = True Then
                mnSignalStartX = mlLeftMargin
            Else
                ' With the tree on the right, signals end where the captions start: width 300,
                ' tree width 120 and right margin 5 give 175.
                mnSignalStartX = TreeView.Width - mnTreeWidth - mlRightMargin
            End If

            node = Me.TreeView.Nodes(0)

            Do While Not node Is Nothing

                tItemRet = CType(node.Tag, SIDItem)

                If (tItemRet.nState <> enuItemStates.enuNoSign) Then
                    tItemRet.nState = enuItemStates.enuExpanded
                    node.Tag = tItemRet
                    UpdateAllChildrenNodesState(node, False)

                End If

                node = node.NextNode

            Loop
        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

        End Try

    End Sub
#End Region

#Region "Moved from Module"

    ''' <summary>
    ''' Paints by lending the paint event's Graphics to moGDI for one render, then taking it back so
    ''' that no stale Graphics is kept.
    ''' </summary>
    Private Sub ctlSID_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        Dim sNativeInfo As String = String.Empty

        Try

            If moGDI Is Nothing Then
                Exit Sub
            End If

            moGDI.GraphicsObject = e.Graphics

            moGDI.Render()

            moGDI.GraphicsObject = Nothing

        Catch Exp As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(Exp, Err.Number, Err.Description, Exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)

        End Try

    End Sub

#Region "IOTGraph"
    ''' <summary>
    ''' Name shown for the graph: ctlSID: followed by the DP's symbol when a DP is set.
    ''' </summary>
    Private ReadOnly Property IGraph_Name() As String Implements DrasaDex.IOTGraph.Name
        Get

            Dim sName As String = "ctlSID: "

            If moDP Is Nothing = False Then
                sName = sName & moDP.Symbol
            End If

            Return sName

        End Get

    End Property

    Private ReadOnly Property IGraph_Type() As enuGraphType Implements DrasaDex.IOTGraph.Type
        Get
            Return enuGraphType.enuGraphTypeOther
        End Get
    End Property

    Private Sub IOTGraph_Move(ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single) Implements DrasaDex.IOTGraph.Move
        Err.Raise(-2147467263, "CtlSID.IOTGraph_Move ", "Automation error: not implemented.")
    End Sub

    Private ReadOnly Property IOTGraph_PictureObject() As DrasaDex.IOTPicture Implements DrasaDex.IOTGraph.PictureObject
        Get
            Return moPicture
        End Get
    End Property

    ''' <summary>
    ''' Draws into the area stored in scale slot 0 by SetSIDSize, ignoring the arguments.
    ''' </summary>
    Private Sub IOTGraph_Draw(ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal lStartRec As Integer, ByVal lEndRec As Integer) Implements DrasaDex.IOTGraph.Draw

        DrawSID(matSIDScale(0).tDevScale.fOriginX, matSIDScale(0).tDevScale.fOriginY, matSIDScale(0).tDevScale.fWidth, matSIDScale(0).tDevScale.fHeight)

    End Sub

    Private Sub IOTGraph_Refresh() Implements DrasaDex.IOTGraph.Refresh
        Err.Raise(-2147467263, "CtlSID.IOTGraph_Refresh ", "Automation error: not implemented.")
    End Sub

    ''' <summary>
    ''' Takes the picture handed over by the graph manager and creates the vote-line buffer in it;
    ''' DrawVoteLine, DrawIntoBuffer and IOTGraph_Terminate use that buffer.
    ''' </summary>
    Private Sub IOTGraph_Initialize(ByVal oPicture As DrasaDex.IOTPicture, ByVal oGraphManager As DrasaDex.IOTGraphManager, ByVal oDP As DrasaDex.IOTDP) Implements DrasaDex.IOTGraph.Initialize

        moPicture = oPicture

        mlVoteLineBuffer = CreateBuffer(enuZOrder.enuZOrderMiddle, "VoteLine Buffer")

    End Sub

    ''' <summary>
    ''' Reports mbRender as the dirty flag.
    ''' </summary>
    Private ReadOnly Property IOTGraph_Dirty() As Boolean Implements DrasaDex.IOTGraph.Dirty
        Get
            Return mbRender
        End Get
    End Property

    ''' <summary>
    ''' Frees the vote-line buffer and every node buffer.
    ''' </summary>
    Private Sub IOTGraph_Terminate() Implements DrasaDex.IOTGraph.Terminate

        moPicture.DestroyBuffer(mlVoteLineBuffer)
        DestroyTreeNodesBuffers()

    End Sub

    Private Function IOTGraph_MouseDown(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements DrasaDex.IOTGraph.MouseDown

    End Function

    Private Function IOTGraph_MouseMove(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements DrasaDex.IOTGraph.MouseMove

    End Function

    Private Function IOTGraph_MouseScroll(ByVal bScrollUp As Boolean, ByVal nKey As Short, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single) As Boolean Implements DrasaDex.IOTGraph.MouseScroll

    End Function

    Private Function IOTGraph_MouseUp(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements DrasaDex.IOTGraph.MouseUp

    End Function

    Private Function IOTGraph_DblClick(ByVal fX As Single, ByVal fY As Single, ByVal fOriX As Single, ByVal fOriY As Single, ByVal Width As Single, ByVal Height As Single) As Boolean Implements DrasaDex.IOTGraph.DblClick
        Return False
    End Function

    Private Function IOTGraph_KeyDown(ByVal nKeyCode As Short, ByVal nShift As DrasaDex.enuKeyMasks) As Boolean Implements DrasaDex.IOTGraph.KeyDown
        Return False
    End Function

    Private Function IOTGraph_Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements DrasaDex.IOTGraph.Delete
        Return False
    End Function

    Private Property IOTGraph_DataObject() As DrasaDex.IOTDP Implements DrasaDex.IOTGraph.DataObject
        Get
            Err.Raise(-2147467263, "CtlSID.IOTGraph_DataObject (Get)", "Automation error: not implemented.")
        End Get
        Set(ByVal Value As DrasaDex.IOTDP)
            Err.Raise(-2147467263, "CtlSID.IOTGraph_DataObject (Set)", "Automation error: not implemented.")
        End Set
    End Property

    Private Function IOTGraph_DoSettings(ByVal oParent As Object) As Boolean Implements DrasaDex.IOTGraph.DoSettings
        Err.Raise(-2147467263, "CtlSID.IOTGraph_DoSettings", "Automation error: not implemented.")
    End Function

    Private ReadOnly Property IOTGraph_IsEmpty() As Boolean Implements DrasaDex.IOTGraph.IsEmpty
        Get
            Err.Raise(-2147467263, "CtlSID.IOTGraph_IsEmpty", "Automation error: not implemented.")
        End Get
    End Property

    Private Sub IOTGraph_SetProperties(ByVal PropId As Short, ByVal vProp As Object) Implements DrasaDex.IOTGraph.SetProperties
        Err.Raise(-2147467263, "CtlSID.IOTGraph_Properties (Let)", "Automation error: not implemented.")
    End Sub

    Private Function IOTGraph_GetProperties(ByVal PropId As Short) As Object Implements DrasaDex.IOTGraph.GetProperties
        Err.Raise(-2147467263, "CtlSID.IOTGraph_Properties (Get)", "Automation error: not implemented.")
    End Function

    Private Property IOTGraph_GraphScale() As Integer Implements DrasaDex.IOTGraph.GraphScale
        Get
            Err.Raise(-2147467263, "CtlSID.IOTGraph_GraphScale (Get)", "Automation error: not implemented.")
        End Get
        Set(ByVal Value As Integer)
            Err.Raise(-2147467263, "CtlSID.IOTGraph_GraphScale (Set)", "Automation error: not implemented.")
        End Set
    End Property

    Private Property IOTGraph_Selected() As Boolean Implements DrasaDex.IOTGraph.Selected
        Get
            Err.Raise(-2147467263, "CtlSID.IOTGraph_Selected (Get)", "Automation error: not implemented.")
        End Get
        Set(ByVal Value As Boolean)
            Err.Raise(-2147467263, "CtlSID.IOTGraph_Selected (Set)", "Automation error: not implemented.")
        End Set
    End Property

    Private Sub IOTGraph_SetSettings(ByVal vSettings As Object) Implements DrasaDex.IOTGraph.SetSettings
        Err.Raise(-2147467263, "CtlSID.IOTGraph_Settings (Set)", "Automation error: not implemented.")
    End Sub

    Private Function IOTGraph_GetSettings() As Object Implements DrasaDex.IOTGraph.GetSettings
        Err.Raise(-2147467263, "CtlSID.IOTGraph_Settings (Get)", "Automation error: not implemented.")
    End Function

    Private Sub IOTGraph_SetTag(ByVal VTag As Object) Implements DrasaDex.IOTGraph.SetTag
        Err.Raise(-2147467263, "CtlSID.IOTGraph_Tag (Set)", "Automation error: not implemented.")
    End Sub

    Private Function IOTGraph_GetTag() As Object Implements DrasaDex.IOTGraph.GetTag
        Err.Raise(-2147467263, "CtlSID.IOTGraph_Tag (Get)", "Automation error: not implemented.")
    End Function

    Private Function IOTGraph_IsOutdated(ByVal oDP As DrasaDex.IOTDP, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fY1 As Single, ByVal fX1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean Implements DrasaDex.IOTGraph.IsOutdated
        Err.Raise(-2147467263, "CtlSID.IOTGraph_IsOutdated (Get)", "Automation error: not implemented.")
    End Function

#End Region

#End Region

#Region " Structures "

    Partial Friend Structure SIDItem

        ''' <summary>
        ''' Fields not set here keep their zero defaults; the Add methods set keys, state, buffer
        ''' and bounds afterwards.
        ''' </summary>
        Public Sub New(ByVal nType As enuSIDItemType)
            nState = nState
            Me.nType = nType
            bPlotted = False
            sCaption = ""
        End Sub

        ''' <summary>
        ''' Changes only the instance it is called on; when that instance is a copy unboxed from a
        ''' Tag, the copy must be stored back.
        ''' </summary>
        Public Sub SetBoundTop(ByVal nTop As Integer)
            tBound.nTop = nTop
        End Sub

        Public Sub SetBoundHeight(ByVal nHeight As Integer)
            tBound.nHeight = nHeight
        End Sub

    End Structure

    Partial Friend Structure LOGFONT

        ''' <summary>
        ''' ReDim with nArraySize gives nArraySize + 1 elements, which is 33 for the 32 passed by
        ''' ScaleFont.
        ''' </summary>
        Public Sub New(ByVal nArraySize As Integer)
            ReDim lfFaceName(nArraySize)
        End Sub

    End Structure

#End Region

End Class
