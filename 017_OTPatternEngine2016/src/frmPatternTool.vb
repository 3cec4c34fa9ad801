Option Strict Off
Option Explicit On

' The pattern manager tool: the loaded patterns, and the patterns found on a symbol of the open profile.
Friend Class frmPatternTool
    Inherits Form

    ''' <summary>
    ''' Set once by the constructor; cmdFind_Click asks it for the bars of the typed symbol.
    ''' </summary>
    Private moWalk As IOTWalkForward
    Private WithEvents txtSymbol As New TextBox With {.Dock = DockStyle.Fill}
    Private WithEvents cmdFind As New Button With {.Text = "Find", .Dock = DockStyle.Right}
    Private lvwPatterns As New ListView With {.View = View.Details, .Dock = DockStyle.Top, .Height = 150, .FullRowSelect = True}
    Private lvwFound As New ListView With {.View = View.Details, .Dock = DockStyle.Fill, .FullRowSelect = True}

    Public Sub New(ByVal oWalk As IOTWalkForward)
        moWalk = oWalk
        Text = "Pattern Manager Tool"
        Size = New Size(600, 450)
        Dim pnlFind As New Panel With {.Dock = DockStyle.Top, .Height = 24}
        ' cmdFind is added last, so it docks to the right first and the text box fills the rest of
        ' the strip.
        pnlFind.Controls.AddRange(New Control() {txtSymbol, cmdFind})
        ' Docking runs from the last control added to the first, so lvwPatterns takes the top,
        ' pnlFind sits under it and lvwFound fills what is left.
        Controls.AddRange(New Control() {lvwFound, pnlFind, lvwPatterns})
        lvwPatterns.Columns.Add("Pattern", 200) : lvwPatterns.Columns.Add("Class", 350)
        lvwFound.Columns.Add("Pattern", 160) : lvwFound.Columns.Add("Date", 100) : lvwFound.Columns.Add("Strength", 120) : lvwFound.Columns.Add("Direction", 120)
        ' The list is read once, when the form opens; it shows the patterns that CPatternManager's
        ' constructor put in gcolPatterns, in name order, with the full class name of each.
        For Each oEntry As DictionaryEntry In gcolPatterns
            lvwPatterns.Items.Add(New ListViewItem(New String() {CStr(oEntry.Key), oEntry.Value.GetType().FullName}))
        Next
    End Sub

    Private Sub cmdFind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFind.Click
        ' Declared outside the Try so that both the exception filter and the handler can use it.
        Dim sNFE As String = String.Empty
        Try
            lvwFound.Items.Clear()
            ' The symbol is looked up as a stock with empty country and exchange. If no COTDPBase
            ' comes back, the list stays empty because it was cleared above.
            Dim oDP As COTDPBase = TryCast(moWalk.GetDP(txtSymbol.Text, "", "", enuSymbolType.enuSymbolTypeStock), COTDPBase)
            If oDP Is Nothing Then Exit Sub
            ' FindPatterns also stores this symbol's analysis stats in the manager; the finds come
            ' oldest first, since they are sorted by bars ago, descending.
            For Each tPattern As TypePatternInfo In goPatternMgr.FindPatterns(oDP).GetPatternCollection()
                lvwFound.Items.Add(New ListViewItem(New String() {tPattern.sPattern, tPattern.dDate.ToShortDateString(), tPattern.nStrength.ToString(), tPattern.nDirection.ToString()}))
            Next
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNFE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNFE, True)
        End Try
    End Sub

End Class
