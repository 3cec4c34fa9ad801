' Lets the user manage a set of dynamic trends through a two-column grid (a Default checkbox and a
' Name). Every edit goes to a temporary manager, and the original manager is used only for
' comparison when the form closes. Initialize must run before the form is shown: it stores both
' managers, wraps the grid and fills the backing table from the temporary manager. Selecting a row
' makes that trend the active one, which the properties and save-as handlers act on. Checking
' Default makes that name the manager's default trend, and the add, save-as and properties
' handlers append rows for trends the table does not yet hold.
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports DrasaDex.modLocalize
Imports DrasaDex.modOTError
Imports DrasaDex.CIndicatorLibBase
Imports OTUtility2016
Imports OTUtility2016.modUtility


Public Class frmDynamicTrend
    ''' <summary>
    ''' Working copy that receives every add, delete, default and property change made in this form.
    ''' </summary>
    Private moTempDynTrendMgr As CDynamicTrendManager = Nothing
    ''' <summary>
    ''' Read only in FormClosing, where it is compared against the working copy.
    ''' </summary>
    Private moOrigDynTrendMgr As CDynamicTrendManager = Nothing
    ''' <summary>
    ''' Declared WithEvents so moGridTrends_SelectionChanged receives its SelectionChanged event.
    ''' </summary>
    Private WithEvents moGridTrends As CGrid = Nothing
    ''' <summary>
    ''' Backing table for the grid. Column 0 is Default and column 1 is Name, and AddTrendRow writes
    ''' to them by index. Rows are tied to trends only by name.
    ''' </summary>
    Private mdtTrends As DataTable = Nothing
    ''' <summary>
    ''' Set on every selection change and read by the properties, default-column and save-as
    ''' handlers.
    ''' </summary>
    Private moActiveTrend As CDynamicTrend = Nothing
    ''' <summary>
    ''' Initialising a Boolean with Nothing gives it False.
    ''' </summary>
    Private mbUserAction As Boolean = Nothing

    ''' <summary>
    ''' The grid wrapper must exist before InitGrid runs, because each AddTrendRow call selects a
    ''' row through moGridTrends.
    ''' </summary>
    Public Sub Initialize(ByVal oTempMgr As CDynamicTrendManager, ByVal oOriginalMgr As CDynamicTrendManager)
        Dim sNativeInfo As String = String.Empty

        Try
            moTempDynTrendMgr = oTempMgr
            moOrigDynTrendMgr = oOriginalMgr
            moGridTrends = New CGrid(tdbDynamicTrends, CGrid.enuMultiSelect.None, False)
            InitGrid()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Sub Terminate()
        Dim sNativeInfo As String = String.Empty

        Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Private Sub frmDynamicTrendEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim sNativeInfo As String = String.Empty

        Try
            ' DialogResult changes only when the working copy differs from the original. In that
            ' case it stays OK if it was already OK, and any other value becomes Cancel.
            If moTempDynTrendMgr.CompareTo(moOrigDynTrendMgr) <> 0 Then
                If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Else
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim sNativeInfo As String = String.Empty

        Try
            mbUserAction = True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Dim sNativeInfo As String = String.Empty

        Try
            mbUserAction = True
            ' Closing raises FormClosing, where pending changes turn a non-OK result into Cancel.
            Me.Close()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProperties.Click
        Dim sNativeInfo As String = String.Empty

        Try
            Dim oIndGrid As frmDynamicTrendProperties = New frmDynamicTrendProperties
            Dim oTrend As CDynamicTrend
            Dim iDialogResult As DialogResult
            Dim bFound As Boolean
            Dim iCount As Integer
            Dim oDataRow As DataRow

            oIndGrid.Initialize(moActiveTrend, moTempDynTrendMgr)
            iDialogResult = oIndGrid.ShowDialog

            ' Only the active trend's changes depend on OK. The manager-level GetValues below runs
            ' whatever button closed the dialog.
            If (iDialogResult = System.Windows.Forms.DialogResult.OK) Then
                oIndGrid.GetValues(moActiveTrend)
            End If

            oIndGrid.GetValues(moTempDynTrendMgr)

            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            oIndGrid.Dispose()
            oIndGrid = Nothing

            'Update the rows in the datatable that are new, but make sure to preserve the default row
            For iCount = 0 To moTempDynTrendMgr.Trends.Count - 1
                oTrend = moTempDynTrendMgr.Trends.Item(iCount)
                bFound = False
                For Each oDataRow In mdtTrends.Rows
                    If (oDataRow.Item("Name").ToString = oTrend.Name) Then
                        bFound = True
                        Exit For
                    End If
                Next
                If (bFound = False) Then
                    AddTrendRow(oTrend)
                End If
            Next

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub InitGrid()

        ' Clear removes rows but keeps the two columns, so a repeat call refills the same table.
        If Not (mdtTrends Is Nothing) Then
            mdtTrends.Clear()
        Else
            mdtTrends = New DataTable
            ' The column order matters, because AddTrendRow fills these columns by index 0 and 1.
            mdtTrends.Columns.Add("Default", System.Type.GetType("System.Boolean"))
            mdtTrends.Columns.Add("Name", GetType(String))
        End If

        Call CGrid.InitGrid(tdbDynamicTrends)
        tdbDynamicTrends.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.NoMarquee
        tdbDynamicTrends.AllowColSelect = False

        ' Only the Default checkbox is editable. Names change only through the add and save-as
        ' handlers.
        tdbDynamicTrends.Splits(0).DisplayColumns("Default").Locked = False
        tdbDynamicTrends.Splits(0).DisplayColumns("Name").Locked = True

        Dim oTrend As CDynamicTrend
        'Fill the grid based on what is now in the list.
        'Note the list has already been filled
        For Each oTrend In moTempDynTrendMgr.Trends
            ' Each call also selects the row it adds, so after filling, the selection is reset to
            ' row 0 below.
            AddTrendRow(oTrend)
        Next

        ' Binding is done after the table is filled. The row-0 selection is skipped when there are
        ' no trends.
        tdbDynamicTrends.SetDataBinding(mdtTrends, "", True)
        If Not (mdtTrends.Rows.Count = 0) Then
            moGridTrends.SelectRow(0)
        End If
    End Sub

    Private Sub AddTrendRow(ByVal oTrend As CDynamicTrend)

        Dim oRow As DataRow = mdtTrends.NewRow

        ' Compares names ignoring case, so a trend "Swing" with DefaultTrend "swing" gets a
        ' checked Default box.
        oRow.Item(0) = (String.Compare(oTrend.Name, moTempDynTrendMgr.DefaultTrend, True) = 0)
        oRow.Item(1) = oTrend.Name

        mdtTrends.Rows.Add(oRow)
        ' Selects the row just added. With 3 rows the new one is at index 2.
        moGridTrends.SelectRow(mdtTrends.Rows.Count - 1)
    End Sub

    Private Sub moGridTrends_SelectionChanged() Handles moGridTrends.SelectionChanged
        Dim sNativeInfo As String = String.Empty

        Dim iSelectedRow As Integer
        Dim iListIndex As Integer
        Dim sName As String

        Dim oTrend As IDynamicTrend
        Dim sFormula As String
        Dim sDescription As String
        Dim iTimeframe As Integer
        Dim iBars As Integer
        Dim iLookback As Integer
        Dim iMethod As enuDynamicTrendMethod

        Try
            ' Maps the first selected display row to its list index through RowBookmark, then
            ' reads the name at that index.
            iSelectedRow = tdbDynamicTrends.SelectedRows(0)
            iListIndex = tdbDynamicTrends.RowBookmark(iSelectedRow)
            sName = tdbDynamicTrends.Columns("Name").CellText(iListIndex)

            ' Starts from a new trend built from the name and the unassigned locals, which hold
            ' Nothing or 0.
            oTrend = New CDynamicTrend(sName, sFormula, sDescription, iTimeframe, iBars, iLookback, iMethod)

            ' When the manager knows the name, its own instance is used instead, so edits made
            ' through moActiveTrend reach the stored trend.
            If (moTempDynTrendMgr.Contains(sName)) Then
                oTrend = moTempDynTrendMgr.Trend(sName)
            End If

            moActiveTrend = oTrend

            moTempDynTrendMgr.SetTrend(oTrend)

            If Not moActiveTrend Is Nothing Then
                cmdProperties.Enabled = True
                cmdDeleteTrend.Enabled = True

            Else
                cmdProperties.Enabled = False
                cmdDeleteTrend.Enabled = False
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub tdbDynamicTrends_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbDynamicTrends.AfterColUpdate
        Dim sNativeInfo As String = String.Empty
        Dim oRow As DataRow

        Try
            ' Compares the column's data field with "DEFAULT" ignoring case.
            If (StrComp("DEFAULT", e.Column.DataColumn.DataField, vbTextCompare) = 0) Then
                ' Clears Default on every row except the active trend's, so at most one row stays
                ' checked. The active trend's row keeps whatever value the user just set, whether
                ' checked or not.
                For Each oRow In mdtTrends.Rows
                    If (CStr(oRow.Item("Name")) = moActiveTrend.Name) Then
                        'Do nothing
                    Else
                        oRow.Item("Default") = False
                    End If
                Next
                tdbDynamicTrends.UpdateData()
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub tdbDynamicTrends_AfterUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles tdbDynamicTrends.AfterUpdate
        Dim sNativeInfo As String = String.Empty

        Try
            Dim dvList As DataView
            Dim drList As DataRowView

            ' The first row with Default checked becomes the manager's DefaultTrend. With none
            ' checked, the default becomes an empty string.
            dvList = New DataView(mdtTrends)
            dvList.RowFilter = "[Default] = True"

            If (dvList.Count > 0) Then
                drList = dvList.Item(0)
                moTempDynTrendMgr.DefaultTrend = CStr(drList.Item("Name"))
            Else
                moTempDynTrendMgr.DefaultTrend = ""
            End If

            dvList.Dispose()
            dvList = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdAddTrend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddTrend.Click
        Dim sNativeInfo As String = String.Empty

        Try
            Dim sName As String
            Dim oTrend As CDynamicTrend

            ' An empty reply, which is also what cancelling the input box returns, ends the
            ' handler without changes.
            sName = InputBox(TL("Enter the ProfitView name:"), "Add ProfitView", "")
            If (sName = "") Then
                Exit Sub
            Else
                ' A name the manager rejects also ends the handler silently, with no message.
                If (moTempDynTrendMgr.IsValidTrendName(sName) = False) Then
                    Exit Sub
                End If
            End If

            ' The trend goes into the manager first and then into the grid, so both hold the same
            ' names.
            oTrend = New CDynamicTrend(sName)
            moTempDynTrendMgr.Add(oTrend)
            AddTrendRow(oTrend)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdDeleteSetup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDeleteTrend.Click
        Dim sNativeInfo As String = String.Empty

        Try
            Dim iListRow As Integer
            Dim sTrend As String

            ' Reads the selected row's list index and name before deleting, because both are
            ' needed after the row is gone.
            iListRow = tdbDynamicTrends.RowBookmark(tdbDynamicTrends.SelectedRows(0))
            sTrend = tdbDynamicTrends.Columns("Name").CellText(iListRow)

            If MsgBox(TL("Are you sure you want to delete the ProfitView '%1'?", sTrend), CType(MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, MsgBoxStyle), TL("Delete ProfitView")) <> vbYes Then
                Exit Sub
            End If

            ' The grid row is removed first, then the trend with that name is removed from the
            ' working manager.
            tdbDynamicTrends.Delete(iListRow)
            moTempDynTrendMgr.Remove(sTrend)

            ' Reselects the same index, or the previous one when the last row was deleted. With 3
            ' rows, deleting index 2 leaves 2 rows and selects index 1.
            If (iListRow < mdtTrends.Rows.Count) Then
                moGridTrends.SelectRow(iListRow)
            Else
                moGridTrends.SelectRow(iListRow - 1)
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub


    Private Sub cmdRenameSetup_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sNativeInfo As String = String.Empty

        Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sNativeInfo As String = String.Empty

        Try
            Dim oTrend As CDynamicTrend
            Dim sTrend As String

            ' Uses the same empty-name and valid-name checks as adding a trend.
            sTrend = InputBox(TL("Enter the ProfitView name:"), "Save ProfitView As", "")
            If (sTrend = "") Then
                Exit Sub
            Else
                If (moTempDynTrendMgr.IsValidTrendName(sTrend) = False) Then
                    Exit Sub
                End If
            End If

            oTrend = New CDynamicTrend(sTrend)

            ' The new trend takes the active trend's settings before it is added to the manager
            ' and the grid.
            moActiveTrend.CopyTo(oTrend)
            moTempDynTrendMgr.Add(oTrend)
            AddTrendRow(oTrend)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

End Class
