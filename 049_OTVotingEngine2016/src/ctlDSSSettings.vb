' Hosts the settings panel for a decision support feature: two grids list the signal ranks and
' market balances held by CDSSSignalRankManager and CDSSMarketFilterManager, and the check boxes
' mirror goProfile.DSSSettings. Initialize loads both managers, builds the CGrid wrappers and then
' fills the grids, in that order, because the row helpers call the wrappers. Add, edit, remove and
' save-as handlers write the item file, update the manager and recompile it, then refresh the
' bound DataTable. SaveSettings copies grid and check box state back into the profile and raises
' the shared mbIsDirty flag on any difference. UpdateUI sets button states after each change and
' enables the panel's controls only while chkActivateDSS is checked.
Imports OTUtility2016

''' <summary>
''' ComClass exposes the public members and events to COM clients under fixed class, interface and
''' event identifiers, so changing those values breaks clients that are already registered.
''' </summary>
<System.Security.SecuritySafeCritical()> _
<Microsoft.VisualBasic.ComClass("01B33AA8-5255-4240-AE7C-0278BE7ED3B7", "2B13D9F3-0745-4CDF-BC65-1F7F8830A459", "93748FF1-B145-4E59-8533-221B81DAFC76")> _
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class ctlDSSSettings

    ''' <summary>
    ''' Raised by the Run Now button, and only after SaveSettings has written the current panel
    ''' state to the profile.
    ''' </summary>
    Public Event RunAnalysisNow()
    ''' <summary>
    ''' Carries the new check box state. It is also raised when Initialize assigns a stored value
    ''' that differs from the check box's current state, because that assignment fires
    ''' CheckedChanged.
    ''' </summary>
    Public Event ActivateDSSChanged(ByVal bActivate As Boolean)

    ''' <summary>
    ''' Shadows the base Dispose so that a failure while tearing down passes through the same
    ''' native-exception filter and logger used by every member here.
    ''' </summary>
    Public Overloads Sub Dispose()
        Dim sProcName As String = String.Empty

        Try
            Call MyBase.Dispose()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, False)
        End Try

    End Sub

    ''' <summary>
    ''' Exposes mbIsDirty. SaveSettings and the market balance edit handler only ever set the flag
    ''' to True, so the setter is the only way it is cleared.
    ''' </summary>
    Public Property IsDirty() As Boolean
        Get
            Dim sProcName As String = String.Empty

            Try
                IsDirty = mbIsDirty
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
                Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, False)
            End Try
        End Get

        Set(ByVal value As Boolean)
            mbIsDirty = value
        End Set
    End Property

    Public Sub Initialize(ByVal hWndParent As IntPtr)
        Dim sProcName As String = String.Empty

        Try
            ' The base class must be set up first, because the grid and check box code below works
            ' on its child controls.
            Call MyBase.Initialize(hWndParent)

            ' Both managers are loaded before any grid is built, since LoadSignalRanksGrid and
            ' LoadMarketFiltersGrid enumerate the managers' collections to create their rows.
            Call CDSSSignalRankManager.Instance.Load(OTUtility2016.modAppUtils.AppPath & "\DSS\SignalRanks")
            Call CDSSMarketFilterManager.Instance.Load(OTUtility2016.modAppUtils.AppPath & "\DSS\MarketBalance")

            chkCountInTradeSignals.Checked = goProfile.DSSSettings.CountInTradeSignals
            chkActivateDSS.Checked = goProfile.DSSSettings.DSSActivated

            ' Each wrapper has to exist before its Load call, because AddSignalRankRow and
            ' AddMarketFilterRow call SelectRow on it for every row they add.
            moGridSignalRanks = New OTUtility2016.CGrid(tdbSignalRanks, OTUtility2016.CGrid.enuMultiSelect.None, False)
            Call LoadSignalRanksGrid()

            moGridMarketFilters = New OTUtility2016.CGrid(tdbMarketFilters, OTUtility2016.CGrid.enuMultiSelect.None, False)
            ' Selects row 0 and forces no entry to be checked, so the checked state comes from the
            ' profile alone.
            Call LoadMarketFiltersGrid(0, String.Empty)

            ' Runs last, once both grids hold rows, so the buttons reflect the real selection.
            Call UpdateUI()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, False)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the two check boxes, the chosen signal rank and the market balance list into
    ''' goProfile.DSSSettings. Each value is assigned only when it differs from the stored one, and
    ''' mbIsDirty is raised in that case. The profile is then saved whether or not anything changed.
    ''' </summary>
    Public Sub SaveSettings()
        Dim sProcName As String = String.Empty

        Try
            'Profile settings
            If goProfile.DSSSettings.DSSActivated <> chkActivateDSS.Checked Then
                mbIsDirty = True
                goProfile.DSSSettings.DSSActivated = chkActivateDSS.Checked
            End If
            If goProfile.DSSSettings.CountInTradeSignals <> chkCountInTradeSignals.Checked Then
                mbIsDirty = True
                goProfile.DSSSettings.CountInTradeSignals = chkCountInTradeSignals.Checked
            End If

            ' The BeforeColUpdate handler keeps at most one row checked, so the first row of this
            ' filtered view is the chosen rank. When no row is checked, the stored rank is set to
            ' an empty string.
            Using oDataView As New DataView(mdtSignalRanks)
                oDataView.RowFilter = "[USE] = True"
                If oDataView.Count > 0 Then
                    If goProfile.DSSSettings.SignalRank <> CStr(oDataView.Item(0)("Name")) Then
                        mbIsDirty = True
                        goProfile.DSSSettings.SignalRank = CStr(oDataView.Item(0)("Name"))
                    End If
                Else
                    If goProfile.DSSSettings.SignalRank <> String.Empty Then
                        mbIsDirty = True
                        goProfile.DSSSettings.SignalRank = String.Empty
                    End If
                End If
            End Using

            ' The call comes after the Or, so SaveMarketFilters still runs and stores priorities
            ' when the flag is already True.
            mbIsDirty = mbIsDirty Or SaveMarketFilters()

            goProfile.SaveDSSSettings()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, False)
        End Try
    End Sub

    ''' <summary>
    ''' Walks mdvMarketFilters, which is sorted by Priority, and assigns priorities 1, 2, 3 and so
    ''' on in display order. It collects the names of checked rows in that same order and returns
    ''' True only when that ordered list differs from the profile's MarketFilters. Example: the
    ''' profile holds A then B, and the grid now shows B then A, both checked. The counts match, but
    ''' index 0 compares B with A, so the result is True. Priorities are written to the profile
    ''' either way, and the checked list always replaces the stored one.
    ''' </summary>
    Private Function SaveMarketFilters() As Boolean
        Dim bIsDirty As Boolean
        Dim liPriority As Integer = 1
        Dim oUseList As New List(Of String)

        For Each oRow As DataRowView In mdvMarketFilters
            If CBool(oRow("Use")) Then
                oUseList.Add(CStr(oRow("Name")))
            End If
            goProfile.DSSSettings.SetMarketFilterPriority(CStr(oRow("Name")), liPriority)
            liPriority += 1
        Next oRow

        If oUseList.Count <> goProfile.DSSSettings.MarketFilters.Count Then
            bIsDirty = True
        Else
            For iIndex As Integer = 0 To oUseList.Count - 1
                If oUseList(iIndex) <> goProfile.DSSSettings.MarketFilters(iIndex) Then
                    bIsDirty = True
                    Exit For
                End If
            Next
        End If

        goProfile.DSSSettings.SetMarketFilters(oUseList)

        Return bIsDirty
    End Function

    ''' <summary>
    ''' Returns True when at least one signal rank row is checked. Otherwise it sets sInputErrors to
    ''' a localized message, and Exit Try falls through to End Function, which returns the default
    ''' False. A caught exception also ends with False. On success sInputErrors is left untouched.
    ''' </summary>
    Public Function ValidateInput(ByRef sInputErrors As String) As Boolean
        Dim sProcName As String = String.Empty

        Try
            Using oDataView As New DataView(mdtSignalRanks)
                oDataView.RowFilter = "[USE] = True"
                If oDataView.Count = 0 Then
                    sInputErrors = DrasaDex.modLocalize.TL("You must select a default Signal Rank before running DSS.")
                    Exit Try
                End If
            End Using

            Return True
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, False)
        End Try

    End Function

    ''' <summary>
    ''' Forwards to the base class inside the common error wrapper.
    ''' </summary>
    Public Sub SetPosition(ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer)
        Dim sProcName As String = String.Empty

        Try
            Call MyBase.SetPosition(nLeft, nTop, nWidth, nHeight)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, False)
        End Try

    End Sub

    ''' <summary>
    ''' Overloads the base Visible so that reading it goes through the error wrapper. Assigning it
    ''' passes straight to the base class.
    ''' </summary>
    Public Overloads Property Visible() As Boolean
        Get
            Dim sProcName As String = String.Empty

            Try
                Visible = MyBase.Visible
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
                Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, False)
            End Try

        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

#Region "Signal Rank"
    ''' <summary>
    ''' On OK, the new rank is written to its file, registered with the manager and compiled before
    ''' any grid row exists for it. It is checked only when the grid was empty, so the first rank
    ''' added becomes the default and ValidateInput passes.
    ''' </summary>
    Private Sub btnAddSignalRank_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSignalRank.Click
        Dim sProcName As String = String.Empty

        Try
            Dim oFrmSignalRank As New frmDSSSignalRank
            oFrmSignalRank.Text = DrasaDex.modLocalize.TL("Add Signal Rank")
            oFrmSignalRank.SignalRankEdit = Nothing
            If oFrmSignalRank.ShowDialog() <> DialogResult.OK Then
                Exit Try
            End If

            Dim oSignalRank As CDSSSignalRank = oFrmSignalRank.GetSignalRankFromUI
            oSignalRank.Save(CDSSSignalRankManager.Instance.GetSignalRankFileName(oSignalRank.Name))
            CDSSSignalRankManager.Instance.AddSignalRank(oSignalRank)
            CDSSSignalRankManager.Instance.Compile()

            ' The row count is read before the new row is added.
            AddSignalRankRow(oSignalRank, mdtSignalRanks.Rows.Count = 0)

            Call UpdateUI()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the selected rank by the name shown in the grid. If the manager no longer holds that
    ''' name, the handler stops before any dialog opens.
    ''' </summary>
    Private Sub btnEditSignlRank_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditSignalRank.Click
        Dim sProcName As String = String.Empty

        Try
            Dim oFrmSignalRank As New frmDSSSignalRank
            Dim iBookmark As Integer = tdbSignalRanks.RowBookmark(tdbSignalRanks.SelectedRows(0))
            Dim sSignalRankName As String = tdbSignalRanks.Columns("Name").CellText(iBookmark)
            Dim oEditRank As CDSSSignalRank
            If Not CDSSSignalRankManager.Instance.TryGetSignalRank(sSignalRankName, oEditRank) Then
                MsgBox(DrasaDex.modLocalize.TL("Signal Rank Not Found"))
                Exit Try
            End If
            oFrmSignalRank.SignalRankEdit = oEditRank
            ' While the dialog is open, a Save As inside it goes to SignalRankSaveAs, which copies
            ' the rank in the manager and reloads the grid.
            AddHandler oFrmSignalRank.SignalRankSaveAs, AddressOf SignalRankSaveAs

            Try
                If oFrmSignalRank.ShowDialog() <> DialogResult.OK Then
                    Exit Sub
                End If
            Finally
                ' The Finally still runs when Exit Sub leaves on Cancel, so the handler is always
                ' detached and the dialog keeps no reference back to this control.
                RemoveHandler oFrmSignalRank.SignalRankSaveAs, AddressOf SignalRankSaveAs
            End Try

            ' Copies the dialog fields into the rank object, then saves it under the file name
            ' derived from that object's current name and recompiles the manager.
            oFrmSignalRank.FillSignalRankFromUI(oFrmSignalRank.SignalRankEdit)
            oEditRank.Save(CDSSSignalRankManager.Instance.GetSignalRankFileName(oFrmSignalRank.SignalRankEdit.Name))
            CDSSSignalRankManager.Instance.Compile()

            Call UpdateUI()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the grid row, which removes it from the bound mdtSignalRanks, and then drops the
    ''' rank from the manager by name. The selection stays at the same index when a row now sits
    ''' there, and otherwise moves up one. Example: with three rows, removing index 2 leaves two
    ''' rows, so 2 is not less than 2 and row 1 is selected.
    ''' </summary>
    Private Sub btnRemoveSignalRank_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveSignalRank.Click
        Dim sProcName As String = String.Empty

        Try
            Dim iBookmark As Integer = tdbSignalRanks.RowBookmark(tdbSignalRanks.SelectedRows(0))
            Dim sName As String = tdbSignalRanks.Columns("Name").CellText(iBookmark)
            tdbSignalRanks.Delete(iBookmark)
            CDSSSignalRankManager.Instance.RemoveSignalRank(sName)

            If iBookmark < mdtSignalRanks.Rows.Count Then
                moGridSignalRanks.SelectRow(iBookmark)
            Else
                moGridSignalRanks.SelectRow(iBookmark - 1)
            End If

            Call UpdateUI()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub
#End Region

#Region "Market Filter"
    ''' <summary>
    ''' The new balance is saved, registered and compiled before its row is added. The row is
    ''' checked and given a priority one past the highest checked priority, so it sorts after the
    ''' balances already checked.
    ''' </summary>
    Private Sub btnAddMarketFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddMarketFilter.Click
        Dim sProcName As String = String.Empty

        Try
            Dim oFrmMarketFilter As New frmDSSMarketFilter
            oFrmMarketFilter.Text = DrasaDex.modLocalize.TL("Add Market Balance")
            oFrmMarketFilter.MarketFilterEdit = Nothing
            If oFrmMarketFilter.ShowDialog() <> DialogResult.OK Then
                Exit Try
            End If

            Dim oMarketFilter As CDSSMarketFilter = oFrmMarketFilter.GetMarketFilterFromUI

            oMarketFilter.Save(CDSSMarketFilterManager.Instance.GetMarketFilterFileName(oMarketFilter.Name))
            CDSSMarketFilterManager.Instance.AddMarketFilter(oMarketFilter)
            CDSSMarketFilterManager.Instance.Compile()

            AddMarketFilterRow(oMarketFilter, GetNextMarketFilterPriority(), True)

            Call UpdateUI()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub

    ''' <summary>
    ''' The edit runs against a grid that LoadMarketFiltersGrid rebuilds from the profile once the
    ''' dialog returns.
    ''' </summary>
    Private Sub btnEditMarketFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditMarketFilter.Click
        Dim sProcName As String = String.Empty

        Try
            Dim oFrmMarketFilter As New frmDSSMarketFilter
            Dim iBookmark As Integer = tdbMarketFilters.RowBookmark(tdbMarketFilters.SelectedRows(0))
            Dim sMarketFilterName As String = tdbMarketFilters.Columns("Name").CellText(iBookmark)
            Dim oEditFilter As CDSSMarketFilter
            If Not CDSSMarketFilterManager.Instance.TryGetMarketFilter(sMarketFilterName, oEditFilter) Then
                MsgBox(DrasaDex.modLocalize.TL("Market Balance Not Found"))
                Exit Try
            End If
            ' Pushes the current grid order and check marks into the profile first. The rebuild
            ' after the dialog, and any Save As inside it, reads priorities and enabled flags from
            ' the profile, so unsaved grid changes would otherwise be lost.
            mbIsDirty = mbIsDirty Or SaveMarketFilters()

            oFrmMarketFilter.MarketFilterEdit = oEditFilter
            ' The check state is read before the dialog opens, so the rebuild can force the edited
            ' balance to stay checked even if the profile does not list it as enabled.
            Dim bCheckedState As Boolean = CBool(tdbMarketFilters.Columns("Use").CellValue(iBookmark))
            AddHandler oFrmMarketFilter.MarketBalanceSaveAs, AddressOf MarketBalanceSaveAs

            Try
                If oFrmMarketFilter.ShowDialog() <> DialogResult.OK Then
                    Exit Sub
                End If
            Finally
                RemoveHandler oFrmMarketFilter.MarketBalanceSaveAs, AddressOf MarketBalanceSaveAs
            End Try

            oFrmMarketFilter.FillMarketFilterFromUI(oFrmMarketFilter.MarketFilterEdit)
            ' Rebuilds the grid and reselects the same bookmark when it is still in range. The
            ' balance file is written and the manager recompiled only after this reload.
            Call LoadMarketFiltersGrid(iBookmark, OTUtility2016.modUtility.TIIf(bCheckedState, sMarketFilterName, String.Empty))

            oFrmMarketFilter.MarketFilterEdit.Save(CDSSMarketFilterManager.Instance.GetMarketFilterFileName(oFrmMarketFilter.MarketFilterEdit.Name))
            CDSSMarketFilterManager.Instance.Compile()

            Call UpdateUI()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles Save As from the balance dialog. The manager does the copy, and a missing new name
    ''' is treated as failure and raised through the method's own error handling before any reload.
    ''' The grid is then rebuilt with row 0 selected and the manager recompiled.
    ''' </summary>
    Public Sub MarketBalanceSaveAs(ByVal sOldName As String, ByVal sNewName As String)
        Dim sProcName As String = String.Empty

        Try
            Call CDSSMarketFilterManager.Instance.MarketBalanceSaveAs(sOldName, sNewName)

            If Not CDSSMarketFilterManager.Instance.ContainsMarketFilter(sNewName) Then
                Throw New ApplicationException(DrasaDex.modLocalize.TL("Failed to save market balance %1 as %2", sOldName, sNewName))
            End If

            Call LoadMarketFiltersGrid(0, String.Empty)

            Call CDSSMarketFilterManager.Instance.Compile()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as MarketBalanceSaveAs, but for signal ranks. The reload marks as checked the rank
    ''' whose name matches the profile's SignalRank.
    ''' </summary>
    Public Sub SignalRankSaveAs(ByVal sOldName As String, ByVal sNewName As String)
        Dim sProcName As String = String.Empty

        Try
            Call CDSSSignalRankManager.Instance.SignalRankSaveAs(sOldName, sNewName)

            If Not CDSSSignalRankManager.Instance.ContainsSignalRank(sNewName) Then
                Throw New ApplicationException(DrasaDex.modLocalize.TL("Failed to save signal rank %1 as %2", sOldName, sNewName))
            End If

            Call LoadSignalRanksGrid()

            Call CDSSSignalRankManager.Instance.Compile()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same delete-then-reselect steps as btnRemoveSignalRank_Click, applied to the market balance
    ''' grid, its table and its manager.
    ''' </summary>
    Private Sub btnRemoveMarketFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveMarketFilter.Click
        Dim sProcName As String = String.Empty

        Try
            Dim iBookmark As Integer = tdbMarketFilters.RowBookmark(tdbMarketFilters.SelectedRows(0))
            Dim sName As String = tdbMarketFilters.Columns("Name").CellText(iBookmark)
            tdbMarketFilters.Delete(iBookmark)
            CDSSMarketFilterManager.Instance.RemoveMarketFilter(sName)
            If iBookmark < mdtMarketFilters.Rows.Count Then
                moGridMarketFilters.SelectRow(iBookmark)
            Else
                moGridMarketFilters.SelectRow(iBookmark - 1)
            End If

            Call UpdateUI()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub

    ''' <summary>
    ''' An empty reply to the prompt, including Cancel, ends the handler with no change. Names
    ''' rejected by frmDSSMarketFilter.IsValidMarketFilterName are dropped silently.
    ''' </summary>
    Private Sub btnRenameFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sProcName As String = String.Empty

        Try
            Dim sNewName As String = InputBox(DrasaDex.modLocalize.TL("Enter the new market balance name:"), "Rename Market Balance", "")
            If sNewName = "" Then
                Exit Try
            End If

            If Not frmDSSMarketFilter.IsValidMarketFilterName(sNewName) Then
                Exit Try
            End If

            Dim iBookmark As Integer = tdbMarketFilters.RowBookmark(tdbMarketFilters.SelectedRows(0))
            ' Column 1 is Name. The manager is renamed first, and the table cell is updated
            ' afterwards so it matches.
            CDSSMarketFilterManager.Instance.RenameMarketFilter(CStr(mdtMarketFilters.Rows(iBookmark)(1)), sNewName)
            mdtMarketFilters.Rows(iBookmark)(1) = sNewName
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' One handler serves both buttons, and the sender tells them apart. Moving a row swaps its
    ''' Priority value with the neighbour shown above or below it. Because the bound view sorts by
    ''' Priority ascending, the swap changes the display order. Example: A has priority 1 and B has
    ''' 2. Moving B up gives B 1 and A 2, so B now shows first. UpdateUI disables the buttons at the
    ''' ends of the list, which keeps a neighbour present.
    ''' </summary>
    Private Sub btnMoveUpDownFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUpFilter.Click, btnMoveDownFilter.Click
        Dim sProcName As String = String.Empty

        Try
            Dim iSelRow As Integer = tdbMarketFilters.SelectedRows(0)
            Dim iBookmark As Integer = tdbMarketFilters.RowBookmark(iSelRow)
            Dim iPriority As Integer = CInt(tdbMarketFilters.Columns("Priority").CellText(iBookmark))

            Dim bMoveUp As Boolean = (sender Is btnMoveUpFilter)

            ' Rows are found by name through a filter expression, with each single quote doubled
            ' so it is read as a literal. For example, O'Neil is looked up as 'O''Neil'.
            Dim oRows As DataRow() = mdtMarketFilters.Select("Name='" & Replace(tdbMarketFilters.Columns("Name").CellText(iBookmark), "'", "''") & "'")
            If bMoveUp Then
                Dim oOtherRows As DataRow() = mdtMarketFilters.Select("Name='" & Replace(tdbMarketFilters.Columns("Name").CellText(iBookmark - 1), "'", "''") & "'")
                Dim iPri As Integer = CInt(oRows(0)("Priority"))
                oRows(0)("Priority") = oOtherRows(0)("Priority")
                oOtherRows(0)("Priority") = iPri
            Else
                Dim oOtherRows As DataRow() = mdtMarketFilters.Select("Name='" & Replace(tdbMarketFilters.Columns("Name").CellText(iBookmark + 1), "'", "''") & "'")
                Dim iPri As Integer = CInt(oRows(0)("Priority"))
                oRows(0)("Priority") = oOtherRows(0)("Priority")
                oOtherRows(0)("Priority") = iPri
            End If

            ' AcceptChanges commits the swapped values, and Refresh redraws the grid in the new
            ' sort order. The selection then moves with the row that was shifted.
            mdtMarketFilters.AcceptChanges()
            tdbMarketFilters.Refresh()

            If iSelRow > 0 And bMoveUp Then moGridMarketFilters.SelectRow(iSelRow - 1)
            If iSelRow < tdbMarketFilters.Splits(0).Rows.Count And Not bMoveUp Then moGridMarketFilters.SelectRow(iSelRow + 1)

            Call UpdateUI()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub

    ''' <summary>
    ''' Settings are saved first so that anything handling RunAnalysisNow reads the profile as it
    ''' now appears on screen.
    ''' </summary>
    Private Sub btnRunNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRunNow.Click
        Dim sProcName As String = String.Empty

        Try
            Call SaveSettings()
            RaiseEvent RunAnalysisNow()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub

    ''' <summary>
    ''' UpdateUI runs before the event is raised, so the panel's controls are already enabled or
    ''' disabled when handlers see the new state.
    ''' </summary>
    Private Sub chkActivateDSS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkActivateDSS.CheckedChanged
        Dim sProcName As String = String.Empty

        Try
            Call UpdateUI()
            RaiseEvent ActivateDSSChanged(chkActivateDSS.Checked)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub

#Region "Grids Code"

    ''' <summary>
    ''' Backs the signal rank grid. Column 0 is Use and column 1 is Name, and both row helpers and
    ''' the rename handler index it by those positions.
    ''' </summary>
    Private mdtSignalRanks As DataTable
    ''' <summary>
    ''' WithEvents is needed for moGridSignalRanks_SelectionChanged to be wired through its Handles
    ''' clause.
    ''' </summary>
    Private WithEvents moGridSignalRanks As OTUtility2016.CGrid
    ''' <summary>
    ''' Reuses the existing table on reload, since Clear keeps its columns. Otherwise it creates the
    ''' table. Each rank from the manager gets a row, checked when its name equals the profile's
    ''' SignalRank ignoring case. The table is bound only after the rows are added, and the first
    ''' row is then selected.
    ''' </summary>
    Private Sub LoadSignalRanksGrid()
        If mdtSignalRanks IsNot Nothing Then
            mdtSignalRanks.Clear()
        Else
            mdtSignalRanks = New DataTable
            mdtSignalRanks.Columns.Add("Use", System.Type.GetType("System.Boolean"))
            mdtSignalRanks.Columns.Add("Name", GetType(System.String))
        End If

        OTUtility2016.CGrid.InitGrid(tdbSignalRanks)
        tdbSignalRanks.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.NoMarquee
        tdbSignalRanks.AllowColSelect = False
        tdbSignalRanks.Splits(0).DisplayColumns("Use").Locked = False

        For Each oSignalRank As CDSSSignalRank In CDSSSignalRankManager.Instance.SignalRanks
            AddSignalRankRow(oSignalRank, (String.Compare(goProfile.DSSSettings.SignalRank, oSignalRank.Name, True) = 0))
        Next

        tdbSignalRanks.SetDataBinding(mdtSignalRanks, "", True)

        ' A nonzero Integer converts to True, so this reads as "the table has rows".
        If mdtSignalRanks.Rows.Count Then
            moGridSignalRanks.SelectRow(0)
        End If
    End Sub

    ''' <summary>
    ''' Besides adding the row, the helper moves the selection to it, so each caller leaves the
    ''' newest row selected unless it reselects afterwards.
    ''' </summary>
    Private Sub AddSignalRankRow(ByVal oSignalRank As CDSSSignalRank, ByVal bChecked As Boolean)
        Dim oRow As DataRow = mdtSignalRanks.NewRow
        oRow(0) = bChecked
        oRow(1) = oSignalRank.Name
        mdtSignalRanks.Rows.Add(oRow)

        moGridSignalRanks.SelectRow(mdtSignalRanks.Rows.Count - 1)

    End Sub

    ''' <summary>
    ''' The Remove button is enabled only when the selected index is below the split's row count,
    ''' which guards against an index left over from a deleted row.
    ''' </summary>
    Private Sub moGridSignalRanks_SelectionChanged() Handles moGridSignalRanks.SelectionChanged
        Dim sProcName As String = String.Empty

        Try
            Dim iSelRow As Integer
            ' Confirm current row is selected
            If tdbSignalRanks.SelectedRows.Count > 0 AndAlso tdbSignalRanks.SelectedRows(0) < tdbSignalRanks.Splits(0).Rows.Count Then
                iSelRow = tdbSignalRanks.SelectedRows(0)
                btnRemoveSignalRank.Enabled = True
            Else
                btnRemoveSignalRank.Enabled = False
            End If
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try

    End Sub

    ''' <summary>
    ''' Gives the Use column radio-button behaviour: every checked row is cleared before the edited
    ''' cell takes its new value. Unchecking the only checked row therefore leaves none checked,
    ''' which ValidateInput then rejects.
    ''' </summary>
    Private Sub tdbSignalRanks_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles tdbSignalRanks.BeforeColUpdate
        Dim sProcName As String = String.Empty

        Try
            If StrComp("USE", e.Column.DataColumn.DataField, CompareMethod.Text) = 0 Then
                ' only one can be true
                Dim oDataView As New DataView(mdtSignalRanks)
                oDataView.RowFilter = "[USE] = True"
                If oDataView.Count > 0 Then
                    For Each oRow As DataRowView In oDataView
                        oRow("USE") = False
                    Next
                End If
            End If
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try

    End Sub

    ''' <summary>
    ''' UpdateData commits the check box edit to mdtSignalRanks right away, so SaveSettings and
    ''' ValidateInput see it without the user leaving the row.
    ''' </summary>
    Private Sub tdbSignalRanks_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbSignalRanks.AfterColUpdate
        Dim sProcName As String = String.Empty

        Try
            If StrComp("USE", e.Column.DataColumn.DataField, CompareMethod.Text) = 0 Then
                tdbSignalRanks.UpdateData()
            End If
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try

    End Sub
    ''' <summary>
    ''' Same prompt, validation and rename order as btnRenameFilter_Click, applied to the signal
    ''' rank manager and table.
    ''' </summary>
    Private Sub btnRenameRank_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sProcName As String = String.Empty

        Try
            Dim sNewName As String = InputBox(DrasaDex.modLocalize.TL("Enter the new signal rank name:"), "Rename Signal Rank", "")
            If sNewName = "" Then
                Exit Try
            End If

            If Not frmDSSSignalRank.IsValidSignalRankName(sNewName) Then
                Exit Try
            End If

            Dim iBookmark As Integer = tdbSignalRanks.RowBookmark(tdbSignalRanks.SelectedRows(0))
            CDSSSignalRankManager.Instance.RenameSignalRank(CStr(mdtSignalRanks.Rows(iBookmark)(1)), sNewName)
            mdtSignalRanks.Rows(iBookmark)(1) = sNewName
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub

    ''' <summary>
    ''' Holds the market balance rows. Columns 0 to 6 are Use, Name, Longs, Shorts, MinL%, MaxL% and
    ''' Priority, and AddMarketFilterRow writes them by position.
    ''' </summary>
    Private mdtMarketFilters As DataTable
    ''' <summary>
    ''' The sorted view the grid is bound to. SaveMarketFilters walks it, so its order becomes the
    ''' stored priority order.
    ''' </summary>
    Private mdvMarketFilters As DataView
    Private WithEvents moGridMarketFilters As OTUtility2016.CGrid
    ''' <summary>
    ''' Rebuilds the market balance rows from the manager. Priorities come from the profile, and a
    ''' balance with no stored priority, reported as Int32.MaxValue, gets the next value from
    ''' liCounter in enumeration order. Example: A has 1, C has 2 and B has none, so B gets
    ''' 1073741823 and the order is A, C, B. A row is checked when its name matches sForceChecked
    ''' ignoring case or when the profile marks it enabled. nSelectRow is used only when it is
    ''' within range, and row 0 is selected otherwise.
    ''' </summary>
    Private Sub LoadMarketFiltersGrid(ByVal nSelectRow As Integer, ByVal sForceChecked As String)
        Dim iPriority As Integer
        Dim liCounter As Integer = 1073741823
        If mdtMarketFilters IsNot Nothing Then
            mdtMarketFilters.Clear()
        Else
            mdtMarketFilters = New DataTable
            mdtMarketFilters.Columns.Add("Use", System.Type.GetType("System.Boolean"))
            mdtMarketFilters.Columns.Add("Name", GetType(System.String))
            mdtMarketFilters.Columns.Add("Longs", GetType(System.Int32))
            mdtMarketFilters.Columns.Add("Shorts", GetType(System.Int32))
            mdtMarketFilters.Columns.Add("MinL%", GetType(System.Single))
            mdtMarketFilters.Columns.Add("MaxL%", GetType(System.Single))
            mdtMarketFilters.Columns.Add("Priority", GetType(System.Int32))
        End If

        OTUtility2016.CGrid.InitGrid(tdbMarketFilters)
        tdbMarketFilters.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.NoMarquee
        tdbMarketFilters.AllowColSelect = False
        tdbMarketFilters.Splits(0).DisplayColumns("Use").Locked = False
        ' Priority stays in the data for sorting but is hidden from view.
        tdbMarketFilters.Splits(0).DisplayColumns("Priority").Visible = False

        tdbMarketFilters.Columns("Priority").SortDirection = C1.Win.C1TrueDBGrid.SortDirEnum.Ascending

        For Each oMarketFilter As CDSSMarketFilter In CDSSMarketFilterManager.Instance.MarketFilters
            iPriority = goProfile.DSSSettings.GetMarketFilterPriority(oMarketFilter.Name)
            If iPriority = Int32.MaxValue Then
                iPriority = liCounter
                liCounter += 1
            End If
            AddMarketFilterRow(oMarketFilter, iPriority, ((String.Compare(oMarketFilter.Name, sForceChecked, True) = 0) OrElse goProfile.DSSSettings.MarketFilterEnabled(oMarketFilter.Name)))
        Next

        ' A new view is made on every reload, and it is the one rebound to the grid. That keeps
        ' mdvMarketFilters in step with what the grid shows.
        mdvMarketFilters = New DataView(mdtMarketFilters)
        mdvMarketFilters.Sort = "PRIORITY ASC"
        tdbMarketFilters.SetDataBinding(mdvMarketFilters, "", True)

        If mdtMarketFilters.Rows.Count Then
            If nSelectRow < mdtMarketFilters.Rows.Count Then
                moGridMarketFilters.SelectRow(nSelectRow)
            Else
                moGridMarketFilters.SelectRow(0)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Longs and Shorts take the balance's MaxLongs and MaxShorts. The row is selected as soon as
    ''' it is added.
    ''' </summary>
    Private Sub AddMarketFilterRow(ByVal oMarketFilter As CDSSMarketFilter, ByVal nPriority As Integer, ByVal bChecked As Boolean)
        Dim oRow As DataRow = mdtMarketFilters.NewRow
        oRow(0) = bChecked
        oRow(1) = oMarketFilter.Name
        oRow(2) = oMarketFilter.MaxLongs
        oRow(3) = oMarketFilter.MaxShorts
        oRow(4) = oMarketFilter.MinLongsPerc
        oRow(5) = oMarketFilter.MaxLongsPerc
        oRow(6) = nPriority
        mdtMarketFilters.Rows.Add(oRow)

        moGridMarketFilters.SelectRow(mdtMarketFilters.Rows.Count - 1)
    End Sub

    ''' <summary>
    ''' Keeps the edit, remove and move buttons in step with the selected row.
    ''' </summary>
    Private Sub moGridMarketFilters_SelectionChanged() Handles moGridMarketFilters.SelectionChanged
        Dim sProcName As String = String.Empty

        Try
            Call UpdateUI()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try

    End Sub
    ''' <summary>
    ''' Commits the Use check at once, so mdvMarketFilters and GetNextMarketFilterPriority read the
    ''' edited value.
    ''' </summary>
    Private Sub tdbMarketFilters_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbMarketFilters.AfterColUpdate
        Dim sProcName As String = String.Empty

        Try
            If StrComp("USE", e.Column.DataColumn.DataField, CompareMethod.Text) = 0 Then
                tdbMarketFilters.UpdateData()
            End If
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the highest priority among checked rows plus one, or 0 when no checked row
    ''' qualifies. Rows at or above the same constant that LoadMarketFiltersGrid uses for its
    ''' counter are excluded. Example: checked rows with priorities 1 and 3 and an unchecked row
    ''' with 5 give 4. The number is formatted by NumericToUS because DataView filter expressions
    ''' parse numbers in US format.
    ''' </summary>
    Private Function GetNextMarketFilterPriority() As Integer
        Using oDataView As New DataView(mdtMarketFilters)
            oDataView.RowFilter = "[USE] = True AND Priority < " & OTUtility2016.modDBUtils.NumericToUS(1073741823)
            oDataView.Sort = "PRIORITY DESC"
            If oDataView.Count > 0 Then
                Return CInt(oDataView(0)("Priority")) + 1
            Else
                Return 0
            End If
        End Using
    End Function

    ''' <summary>
    ''' Edit and Remove need a valid selection. Move Up is off on the first row and Move Down on the
    ''' last: with 4 rows, row 3 cannot move down. The loop at the end runs last, so when DSS is off
    ''' it disables those buttons again regardless of the selection.
    ''' </summary>
    Private Sub UpdateUI()
        Dim iSelRow As Integer
        If tdbMarketFilters.SelectedRows.Count > 0 AndAlso tdbMarketFilters.SelectedRows(0) < tdbMarketFilters.Splits(0).Rows.Count Then
            iSelRow = tdbMarketFilters.SelectedRows(0)
            btnEditMarketFilter.Enabled = True
            btnRemoveMarketFilter.Enabled = True
            btnMoveUpFilter.Enabled = (iSelRow > 0)
            btnMoveDownFilter.Enabled = (iSelRow < tdbMarketFilters.Splits(0).Rows.Count - 1)
        Else
            btnEditMarketFilter.Enabled = False
            btnRemoveMarketFilter.Enabled = False
            btnMoveUpFilter.Enabled = False
            btnMoveDownFilter.Enabled = False
        End If
        btnAddMarketFilter.Enabled = True

        ' Only direct children are visited. Controls inside a container follow that container's
        ' Enabled state. The check box itself and the title stay enabled so the panel can be
        ' turned back on.
        For Each oControl As Control In Me.Controls
            If oControl IsNot chkActivateDSS AndAlso oControl IsNot lblDSSTitle Then
                oControl.Enabled = chkActivateDSS.Checked
            End If
        Next oControl
    End Sub
#End Region


#Region "Form Methods"
    ''' <summary>
    ''' Shared dirty flag. SaveSettings and btnEditMarketFilter_Click set it when profile values
    ''' change, and the IsDirty property reads it.
    ''' </summary>
    Private mbIsDirty As Boolean
#End Region

End Class
