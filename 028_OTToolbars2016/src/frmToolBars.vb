' Toolbar settings dialog: it becomes owned by the MDI window, loads the lock, icon-size and
' tooltip options from goToolBars, and adds one checkbox per selectable toolbar. Ticking a toolbar
' box activates or deactivates that toolbar by name, and each option box applies its setting to
' goToolBars before storing it there. ReInitialize and Uncheck let outside code resync the boxes
' after toolbars change, raising mbUser around each programmatic change. OK hides and disposes the
' shared gfrmToolbars instance and clears that reference.
Option Strict Off
Option Explicit On

Imports DrasaDex.modOTError
Imports DrasaDex.modEnums
Imports DrasaDex.modLocalize

Friend Class frmToolBars
    Inherits DrasaDex.frmBase
    '
    ' Form to handle toolbar administration
    '

    '-----------------
    ' GENERAL DECLARATIONS (Options)
    '

    Private mnParent As Integer 'Holds the parent window

    ''' <summary>
    ''' Raised just before each programmatic Checked assignment and cleared in a Finally block, so
    ''' it returns to False even when that assignment throws.
    ''' </summary>
    Private mbUser As Boolean    'Set while the program changes checkbox states

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Call before the form is shown. The values in colToolBars must be CToolBar instances, keyed
    ''' by toolbar name so that ReInitialize can find them. Reading Me.Handle creates the window
    ''' handle if needed. SetWindowLong then makes the form behind hWndMDI this form's owner, and
    ''' mnParent receives the previous owner's handle, or 0 when there was none.
    ''' </summary>
    Friend Sub Initialize(ByVal colToolBars As SortedList, ByVal hWndMDI As Integer)
        '-----------------------------------
        ' First thing to do is set this form as a child of MDI Form
        '
        mnParent = SetWindowLong(CInt(Me.Handle.ToInt32), GWW_HWNDPARENT, hWndMDI)

        Dim oToolbar As CToolBar
        Dim chkbox As System.Windows.Forms.CheckBox
        Dim sTemp As String
        Dim nTop As Integer

        mbUser = True

        Try
            ' Assigning Checked raises the option CheckedChanged handlers whenever the value
            ' changes, and those handlers push the same setting back into goToolBars.
            chkLockToolbars.Checked = goToolBars.Locked
            ' Only TB_ICON_ONLY checks the box; any other stored size shows it unchecked.
            chkIcons.Checked = goToolBars.SIZE = enuTB_Size.TB_ICON_ONLY
            chkTooltips.Checked = goToolBars.ToolTips
        Finally
            mbUser = False
        End Try

        '-----------------------------------
        ' Add Checkboxes for available toolbars
        '
        nTop = 4

        ' Boxes stack 16 pixels apart starting at top 4 (first at 4, second at 20, third at 36),
        ' each inset 8 pixels from both panel edges. Toolbars with ToolSelect False get no box and
        ' leave no gap.
        For Each oToolbar In colToolBars.Values
            If oToolbar.ToolSelect Then
                chkbox = New CheckBox
                ' Name and Text both hold the toolbar name: ReInitialize looks toolbars up by
                ' Name, while Uncheck and chkToolbarClicked use Text.
                chkbox.Name = oToolbar.Name
                chkbox.Text = oToolbar.Name
                chkbox.Enabled = oToolbar.Available()
                chkbox.Checked = oToolbar.Visible
                chkbox.Size = New Size(Me.pnlToolbars.Width - 16, 16)
                chkbox.Location = New Point(8, nTop)
                nTop = nTop + 16
                chkbox.Parent = Me.pnlToolbars
                Me.pnlToolbars.Controls.Add(chkbox)
                ' The handler is attached only after Checked is set, so the initial state does not
                ' activate or deactivate anything.
                AddHandler chkbox.CheckedChanged, AddressOf chkToolbarClicked
            End If
        Next
    End Sub
    '
    ' Redraw on response to QueryResizeToolBars
    '
    Friend Sub ReInitialize(ByVal colToolBars As SortedList)
        Dim chkbox As CheckBox
        Dim oCTL As Control
        Dim oToolbar As CToolBar

        ' Every checkbox in pnlToolbars must have a Name that is a key in colToolBars; a missing
        ' key yields Nothing, and the Available call then fails. BringToFront runs once per
        ' checkbox, and not at all when the panel holds none.
        For Each oCTL In Me.pnlToolbars.Controls
            If TypeOf oCTL Is CheckBox Then
                chkbox = CType(oCTL, CheckBox)
                oToolbar = CType(colToolBars.Item(chkbox.Name), CToolBar)
                chkbox.Enabled = oToolbar.Available()
                mbUser = True
                Try
                    chkbox.Checked = oToolbar.Visible
                Finally
                    mbUser = False
                End Try
                Me.BringToFront()
            End If
        Next
    End Sub

    Friend Sub Uncheck(ByVal oToolBar As CToolBar)
        Dim oCTL As Control
        Dim chkbox As CheckBox

        For Each oCTL In Me.pnlToolbars.Controls
            If TypeOf oCTL Is CheckBox Then
                chkbox = CType(oCTL, CheckBox)
                ' The match on the box text is case-insensitive and stops at the first hit; a
                ' toolbar with no box is ignored.
                If StrComp(chkbox.Text, oToolBar.Name, CompareMethod.Text) = 0 Then
                    mbUser = True
                    Try
                        chkbox.Checked = False
                    Finally
                        mbUser = False
                    End Try
                    Exit Sub
                End If
            End If
        Next
    End Sub
    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Toolbars")
        cmdOK.Text = TL("&OK")
        fraOptions.Text = ""
        chkIcons.Text = TL("&Icons Only")
        chkTooltips.Text = TL("&Tips")
        chkLockToolbars.Text = TL("&Lock toolbars in place")

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim sParams As String = String.Empty
        Try
            ' Disposes the shared gfrmToolbars reference and clears it, so no later caller reuses
            ' a disposed form.
            Me.Hide()
            gfrmToolbars.Dispose()
            gfrmToolbars = Nothing
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sParams)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sParams, True)
        End Try
    End Sub

    Private Sub chkToolbarClicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim sParams As String = String.Empty
        Try
            Dim chkbox As System.Windows.Forms.CheckBox

            chkbox = CType(sender, CheckBox)
            ' The toolbar is identified by the box text, which matches the CToolBar name set in
            ' Initialize.
            If chkbox.Checked Then
                '
                ' User wants to activate the toolbar
                '
                goToolBars.Activate(chkbox.Text, 200)
            Else
                '
                ' User wants to deactivate the toolbar
                '
                goToolBars.DeActivate(chkbox.Text)
            End If
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sParams)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sParams, True)
        End Try
    End Sub

    Private Sub chkLockToolbars_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLockToolbars.CheckedChanged
        Dim sParams As String = String.Empty
        Try
            ' Applies the lock to the toolbars first, then records it in Locked; size and tooltips
            ' follow the same apply-then-store order.
            goToolBars.SetToolLock(Me.chkLockToolbars.Checked)
            goToolBars.Locked = Me.chkLockToolbars.Checked
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sParams)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sParams, True)
        End Try
    End Sub

    Private Sub chkIcons_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIcons.CheckedChanged
        Dim sParams As String = String.Empty
        Try
            Dim nToolSize As enuTB_Size

            ' Checked maps to TB_ICON_ONLY and unchecked to TB_ICON_TEXT, so this box toggles only
            ' between these two sizes.
            If Me.chkIcons.Checked Then
                nToolSize = enuTB_Size.TB_ICON_ONLY
            Else
                nToolSize = enuTB_Size.TB_ICON_TEXT
            End If

            goToolBars.SetToolSize(nToolSize)
            goToolBars.SIZE = nToolSize
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sParams)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sParams, True)
        End Try
    End Sub

    Private Sub chkTooltips_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTooltips.CheckedChanged
        Dim sParams As String = String.Empty
        Try
            goToolBars.SetToolTips(Me.chkTooltips.Checked)
            goToolBars.ToolTips = Me.chkTooltips.Checked
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sParams)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sParams, True)
        End Try
    End Sub

End Class
