Option Strict Off
Option Explicit On

Imports OTToolbars2016
Imports OTUtility2016

' The Focus List window: the profile's symbols, docked and placed by the toolbars as their "Focus List" (INSfrmToolbar);
' its bar adds the symbols typed, removes the selected ones or deletes their stored data, through the command processor.
Public Class frmFocusList
    Inherits Form
    Implements INSfrmToolbar

    ''' <summary>
    ''' MultiExtended lets the user pick several rows with Shift or Ctrl, and SelectedSymbols
    ''' returns every picked row. Each item is the display symbol, sometimes followed by a tab and a
    ''' signal name, so any code that needs the symbol keeps only the part before the tab.
    ''' </summary>
    Friend WithEvents lstSymbols As New ListBox With {.SelectionMode = SelectionMode.MultiExtended}
    Friend WithEvents txtSymbols As New TextBox With {.Name = "txtSymbols", .Dock = DockStyle.Top}
    Friend WithEvents cmdAdd As New ToolStripButton(TL("Add")) With {.Name = "cmdAdd", .ToolTipText = TL("Adds the symbols typed above (apart by spaces)")}
    Friend WithEvents cmdRemove As New ToolStripButton(TL("Remove")) With {.Name = "cmdRemove"}
    Friend WithEvents cmdDeleteData As New ToolStripButton(TL("Delete Data")) With {.Name = "cmdDeleteData"}
    ''' <summary>
    ''' Backs INSfrmToolbar.Hidden and is touched only by that property, so it is kept apart from
    ''' the form's Visible state.
    ''' </summary>
    Private mbHidden As Boolean

    Public Sub New()
        Text = "Focus List"
        Name = "frmFocusList"
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        ShowInTaskbar = False
        ' Manual placement keeps the Left and Top that the toolbars set through the interface
        ' properties, rather than letting Windows choose a position.
        StartPosition = FormStartPosition.Manual
        lstSymbols.Dock = DockStyle.Fill
        lstSymbols.IntegralHeight = False
        ' The list is added first so that WinForms docks it last, from the last control added to
        ' the first. It then fills whatever space the text box and the bar leave, with the text
        ' box on the top edge and the bar below it.
        Controls.Add(lstSymbols)
        Dim tbSymbols As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden}
        tbSymbols.Items.AddRange(New ToolStripItem() {cmdAdd, cmdRemove, cmdDeleteData})
        Controls.Add(tbSymbols)
        Controls.Add(txtSymbols)
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdd.Click
        ' The whole text of the box is sent as one string, unsplit. The box is cleared whether or
        ' not anything was added, and this handler does not rebuild the list itself.
        goOTProcessCallback.CmdRequest(enuCommandId.enuFL_EditSymbols, txtSymbols.Text, enuProcessRequire.None)
        txtSymbols.Text = ""
    End Sub

    Private Sub txtSymbols_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtSymbols.KeyDown
        ' SuppressKeyPress stops the single-line box from beeping on Enter. PerformClick then runs
        ' the same path as the Add button.
        If e.KeyCode = Keys.Enter Then e.SuppressKeyPress = True : cmdAdd.PerformClick()
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRemove.Click
        ' With nothing selected, an empty array is sent.
        goOTProcessCallback.CmdRequest(enuCommandId.enuFL_RemoveSymbols, SelectedSymbols(), enuProcessRequire.None)
    End Sub

    ' The selected symbols' stored bars deleted, once confirmed
    Private Sub cmdDeleteData_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDeleteData.Click
        ' OrElse short-circuits, so with no selection the handler returns without asking. Only a
        ' Yes answer goes on.
        If lstSymbols.SelectedItems.Count = 0 OrElse MsgBox(TL("Delete the stored data of the selected symbols?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
        goOTProcessCallback.CmdRequest(enuCommandId.enuFL_DeleteData, SelectedSymbols(), enuProcessRequire.None)
    End Sub

    Private Function SelectedSymbols() As String()
        ' Each selected item is cut at its first tab: an item "ABC" followed by a tab and a signal
        ' name gives "ABC", and an item with no tab is returned whole.
        Return lstSymbols.SelectedItems.Cast(Of String).Select(Function(s) Split(s, vbTab)(0)).ToArray()
    End Function

    ' A symbol double-clicked is charted (the quick chart command)
    Private Sub lstSymbols_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstSymbols.DoubleClick
        ' With several rows selected, SelectedItem is the first selected row.
        If lstSymbols.SelectedItem IsNot Nothing Then goOTProcessCallback.CmdRequest(enuCommandId.enuFL_SetQuickChart, Split(CStr(lstSymbols.SelectedItem), vbTab)(0), enuProcessRequire.None)
    End Sub

    ' Closed by the user it is hidden, to be shown again by View > Focus List
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' Only a close by the user is cancelled and turned into Hide. Other reasons, such as the
        ' application or Windows shutting down, let the form really close.
        If e.CloseReason = CloseReason.UserClosing Then e.Cancel = True : Hide()
        MyBase.OnFormClosing(e)
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        ' Each time the form becomes visible, the list is rebuilt from the profile, so changes
        ' made while it was hidden appear.
        If Visible Then RefreshList()
        MyBase.OnVisibleChanged(e)
    End Sub

    ' Shows the symbols of the profile's focus list, each with the signal the analysis left in its row (the Sig field)
    Public Sub RefreshList()
        ' The list is cleared before the profile check, so with no profile the list is left empty.
        lstSymbols.Items.Clear()
        Dim atSymbols() As tSymbol = Nothing
        If goProfile Is Nothing Then Exit Sub
        goProfile.GetProfileListSymbols("", atSymbols)
        ' The lookup ignores case, so the Symbol read from the table matches tSym.sSymbol even
        ' when the casing differs.
        Dim colSig As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        ' Sig is read only when the FocusList table has that column; otherwise every symbol is
        ' shown without a signal.
        If goGlobals.gdbProfile IsNot Nothing AndAlso DAOFieldExists(goGlobals.gdbProfile.TableDefs("FocusList"), "Sig") Then
            Dim rs As dao.Recordset = goGlobals.gdbProfile.OpenRecordset("SELECT [Symbol], [Sig] FROM [FocusList] WHERE [Sig] IS NOT NULL")
            Do While Not rs.EOF
                ' Writing through the indexer means a symbol appearing in two rows does not throw,
                ' and the later row wins.
                colSig(CStr(rs.Fields("Symbol").Value)) = CInt(rs.Fields("Sig").Value) : rs.MoveNext()
            Loop
            rs.Close()
        End If
        For Each tSym As tSymbol In atSymbols
            ' The lookup uses sSymbol, but the row shows sDisplaySymbol. The signal's integer is
            ' cast to enuSignal and its name is shown from the third character onward.
            lstSymbols.Items.Add(tSym.sDisplaySymbol & If(colSig.ContainsKey(tSym.sSymbol), vbTab & CType(colSig(tSym.sSymbol), enuSignal).ToString().Substring(2), ""))
        Next
    End Sub

    ''' <summary>
    ''' The interface works in Single while the form works in Integer. CInt rounds to the nearest
    ''' value, with halves going to the even number, so 10.5 becomes 10 and 11.5 becomes 12.
    ''' </summary>
    Public Property Left1 As Single Implements INSfrmToolbar.Left
        Get
            Return Left
        End Get
        Set(ByVal fValue As Single)
            Left = CInt(fValue)
        End Set
    End Property
    Public Property Top1 As Single Implements INSfrmToolbar.Top
        Get
            Return Top
        End Get
        Set(ByVal fValue As Single)
            Top = CInt(fValue)
        End Set
    End Property
    Public Property Width1 As Single Implements INSfrmToolbar.Width
        Get
            Return Width
        End Get
        Set(ByVal fValue As Single)
            Width = CInt(fValue)
        End Set
    End Property
    Public Property Height1 As Single Implements INSfrmToolbar.Height
        Get
            Return Height
        End Get
        Set(ByVal fValue As Single)
            Height = CInt(fValue)
        End Set
    End Property
    Public Property Visible1 As Boolean Implements INSfrmToolbar.Visible
        Get
            Return Visible
        End Get
        Set(ByVal bValue As Boolean)
            Visible = bValue
        End Set
    End Property
    Public Property Hidden As Boolean Implements INSfrmToolbar.Hidden
        Get
            Return mbHidden
        End Get
        Set(ByVal bValue As Boolean)
            mbHidden = bValue
        End Set
    End Property
    ''' <summary>
    ''' The mode is not looked at; any mode change rebuilds the list.
    ''' </summary>
    Public Sub ModeChange(ByVal nMode As enuMode) Implements INSfrmToolbar.ModeChange
        RefreshList()
    End Sub
    ''' <summary>
    ''' This only repaints the form (Control.Refresh); it does not reload the symbols the way
    ''' RefreshList does.
    ''' </summary>
    Public Sub Refresh1() Implements INSfrmToolbar.Refresh
        Refresh()
    End Sub
    Public ReadOnly Property Handle1 As IntPtr Implements INSfrmToolbar.Handle
        Get
            Return Handle
        End Get
    End Property
    ''' <summary>
    ''' The FormWindowState value is passed out as its integer.
    ''' </summary>
    Public ReadOnly Property WindowState1 As Integer Implements INSfrmToolbar.WindowState
        Get
            Return WindowState
        End Get
    End Property

End Class
