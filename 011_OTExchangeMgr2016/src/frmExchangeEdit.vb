Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' Lists the exchanges stored in gdbExchanges and lets the user add, edit and delete them, choose
''' the default exchange and change the symbols database country, all through moTPMgr. Initialize
''' must run before the form is shown, because every handler relies on moTPMgr, mdtExchanges,
''' mdvExchanges and the grid binding that it sets up.
''' </summary>
Friend Class frmExchangeEdit
	Inherits Form
	
	' Trade Period Manager object
	Private moTPMgr As CTradePeriodMgr
	
	' Data objects
    Private mdtExchanges As DataTable
    ''' <summary>
    ''' Sorted view of mdtExchanges that the grid is bound to, so grid row numbers (Bookmark,
    ''' SelectedRows, CellValue indexes) count rows in this view's order, not in the table's order.
    ''' </summary>
    Private mdvExchanges As DataView
    ''' <summary>
    ''' Set by every handler that changes something; cmdClose_Click only reads it to decide whether
    ''' to show the restart notice.
    ''' </summary>
    Private mbDirty As Boolean
	
	' *************************************************************************
	' * CONTROL: grid to display the exchanges
	' *************************************************************************
    Private WithEvents moGridExchanges As CGrid
	
	' *************************************************************************
	' * FUNCTION:	Initialize the exchanges.
	' *
	' * PARAMETERS:	oTPMgr : object pointer to the global trade period manager object
	' *************************************************************************
	Public Sub Initialize(ByVal oTPMgr As CTradePeriodMgr, ByVal bEditCountryDB As Boolean)
	
		' Setup the trade period manager object
		moTPMgr = oTPMgr
		
		' initialize data objects
		InitializeDataObjects()
		
		' fill data objects
		LoadData()
		
		' initialize the data grid
		InitializeGrid(goIni)
		
		' select the first row in the grid
        tdbExchanges.SelectedRows.Add(0)
		
		' get the assigned exchange
        mdvExchanges.RowFilter = String.Format("Exchange='{0}'", Replace(moTPMgr.DefaultExchange, "'", "''"))
        ' The filter matches on the exchange name alone, so it looks for exactly one match; a name
        ' that is listed under two countries gives a count of 2 and falls into the N/A branch.
        If mdvExchanges.Count = 1 Then
            lblCountry.Text = CStr(mdvExchanges(0).Item("Country"))
            lblExchangeName.Text = moTPMgr.DefaultExchange
        Else
            lblCountry.Text = "N/A"
            lblExchangeName.Text = "No valid exchange found!"
        End If
        ' Clearing the filter gives the grid back all of its rows; without it the bound grid would
        ' show only the default exchange.
        mdvExchanges.RowFilter = ""

        ' When the symbols database country cannot be edited, its label, value and button are
        ' hidden and the space they used is handed to the grid.
        If bEditCountryDB Then
            lblCountryDB.Text = moTPMgr.SymbolsDBCountry
        Else
            'hide the country database
            lblSymbolsDBCountry.Visible = False
            lblCountryDB.Visible = False
            cmdEditSymbolsDBCountry.Visible = False

            ' The frame shrinks by one button height, and the grid moves up by the same amount and
            ' grows by it, so the gap is closed; with a 23-pixel button the frame loses 23, the
            ' grid's Top drops 23 and its Height gains 23.
            frmCountryExchange.Height = frmCountryExchange.Height - cmdEditSymbolsDBCountry.Height
            tdbExchanges.Top = tdbExchanges.Top - cmdEditSymbolsDBCountry.Height
            tdbExchanges.Height = tdbExchanges.Height + cmdEditSymbolsDBCountry.Height
        End If
    End Sub

    Private Sub frmExchangeEdit_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        Dim sExceptionInfo As String = String.Empty

        Try
            ' The view wraps the table, so it is disposed first.
            mdvExchanges.Dispose()
            mdtExchanges.Dispose()

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sExceptionInfo)
            ' The When filter calls FilterNativeException with the current exception pointers, and
            ' that call fills sExceptionInfo; the exception is caught and logged only when the
            ' filter returns True, otherwise it passes on to the caller. Every handler in this
            ' form uses the same pattern.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub

    Private Sub cmdEditSymbolsDBCountry_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEditSymbolsDBCountry.Click
        Dim sExceptionInfo As String = String.Empty
        Dim sCountry As String

        Try
            Dim frmSelectCountry As New frmSelectCountryDB

            ' The current country is passed in, and the comparison below sees a change only if
            ' SelectCountry writes the user's choice back through this variable.
            sCountry = moTPMgr.SymbolsDBCountry

            frmSelectCountry.SelectCountry(sCountry)

            ' The manager and the label are updated only when the country actually changed, so
            ' reselecting the same country does not mark the form dirty.
            If sCountry <> moTPMgr.SymbolsDBCountry Then
                moTPMgr.SymbolsDBCountry = sCountry
                lblCountryDB.Text = sCountry
                mbDirty = True
            End If

            frmSelectCountry.Dispose()

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub

    Private Sub cmdSetExchange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSetExchange.Click
        Dim sExceptionInfo As String = String.Empty
        Dim sCountry As String
        Dim sExchange As String
        Dim oTP As INSTradePeriodPC

        Try
            ' The default must be exactly one exchange, so both an empty selection and a multiple
            ' selection are refused.
            If tdbExchanges.SelectedRows.Count <> 1 Then
                MsgBox("Please select one exchange before setting the default exchange.", MsgBoxStyle.Exclamation, "Select 1 exchange")
            Else
                'get the selected item
                sCountry = CStr(mdvExchanges(tdbExchanges.Bookmark).Item("Country"))
                ' Bookmark is the current row index in the view, so the values come from the row
                ' the grid shows at that position.
                sExchange = CStr(mdvExchanges(tdbExchanges.Bookmark).Item("Exchange"))

                'validate
                oTP = moTPMgr.GetReference(Nothing, sCountry, sExchange, enuPeriodicity.enuPeriodDaily, 1, enuNSTimeZone.enuTZInvalid, Nothing)

                ' GetReference is asked for a daily trade period of the selected exchange as a
                ' check; the default is only changed when it returns an object, because without
                ' one no session information is available.
                If Not oTP Is Nothing Then
                    lblCountry.Text = sCountry
                    lblExchangeName.Text = sExchange

                    moTPMgr.DefaultCountry = sCountry
                    moTPMgr.DefaultExchange = sExchange

                    mbDirty = True
                Else
                    MsgBox("An invalid exchange has been selected. No session information is available!", MsgBoxStyle.OkOnly, "Invalid exchange")
                End If
            End If

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Dim sExceptionInfo As String = String.Empty

        Try
            'if dirty, alert the user that this only becomes effective after restart
            If mbDirty Then
                ' The form closes whether or not the notice is shown; changes are saved to the
                ' database as they happen, and the notice only says they apply after a restart.
                MsgBox("Changes in the exchange sessions become effective after restarting!", MsgBoxStyle.Information, "Exchange Manager")
            End If

            Me.Close()

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub

    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim sExceptionInfo As String = String.Empty
        Dim iLast As Integer
        Dim lRow As Integer
        Dim sSQL As String
        Dim sCountry As String
        Dim sExchange As String
        Dim vCrntCountry As String
        Dim vCrntExchange As String

        Try
            'if no rows selected... we will check again just before deleting
            If tdbExchanges.SelectedRows.Count > 0 Then
                ' Only Yes deletes anything; No and Cancel leave the data unchanged.
                Select Case MsgBox("Are you sure you want to delete the selected exchange(s)?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Delete Exchanges")
                    Case MsgBoxResult.Yes

                        'determine which row to select after deleting the current ones
                        iLast = CInt(tdbExchanges.SelectedRows.Item(tdbExchanges.SelectedRows.Count - 1)) + 1
                        ' The row to select afterwards is the one after the last entry in
                        ' SelectedRows, or else the one before the first entry. With 5 rows and
                        ' SelectedRows holding 3 then 4, 4+1=5 is past the end, so 3-1=2 is used.
                        ' With a single row 0 in the table, the result is -1.
                        If iLast > mdtExchanges.Rows.Count - 1 Then iLast = CInt(tdbExchanges.SelectedRows.Item(0)) - 1

                        'delete each row selected
                        If iLast >= 0 Then
                            ' The row to select is remembered by its Country and Exchange values
                            ' instead of its index, because deleting rows shifts the indexes.
                            vCrntCountry = CStr(tdbExchanges.Columns("Country").CellValue(iLast))
                            vCrntExchange = CStr(tdbExchanges.Columns("Exchange").CellValue(iLast))
                        Else
                            ' Empty strings mean there is no neighbouring row, and later the code
                            ' falls back to selecting row 0.
                            vCrntCountry = ""
                            vCrntExchange = ""
                        End If
                        ' Walking SelectedRows from its end keeps the earlier entries valid when
                        ' they hold lower indexes, because deleting a view row shifts only the
                        ' rows after it.
                        For lRow = tdbExchanges.SelectedRows.Count - 1 To 0 Step -1
                            'Map selected record to Data table
                            sCountry = CStr(tdbExchanges.Columns("Country").CellValue(tdbExchanges.SelectedRows.Item(lRow)))
                            sExchange = CStr(tdbExchanges.Columns("Exchange").CellValue(tdbExchanges.SelectedRows.Item(lRow)))

                            'Delete the row from the database
                            If String.Compare(sCountry, moTPMgr.DefaultCountry, True) = 0 And String.Compare(sExchange, moTPMgr.DefaultExchange, True) = 0 Then
                                ' The default exchange (matched without regard to case) is never
                                ' deleted, and it becomes the row selected afterwards, so the user
                                ' sees why it is still there.
                                vCrntCountry = sCountry
                                vCrntExchange = sExchange
                                MsgBox("The default exchange cannot be deleted." & vbCrLf & "Please change the default exchange and try again.", MsgBoxStyle.Exclamation, "Exchange Manager")
                            Else
                                ' An exchange is removed from three tables; each value goes
                                ' through SQLFixup before it is put into the statement.
                                ' ExchangeInfo and Exchanges key on Name, while Holidays keys on
                                ' Exchange.
                                sSQL = String.Format("DELETE FROM [ExchangeInfo] WHERE [Country]='{0}' AND [Name]='{1}'", modTradePeriodUtils.SQLFixup(sCountry), modTradePeriodUtils.SQLFixup(sExchange))
                                modTradePeriodUtils.gdbExchanges.ExecuteNonQuery(sSQL)

                                sSQL = String.Format("DELETE FROM [Exchanges] WHERE [Country]='{0}' AND [Name]='{1}'", modTradePeriodUtils.SQLFixup(sCountry), modTradePeriodUtils.SQLFixup(sExchange))
                                modTradePeriodUtils.gdbExchanges.ExecuteNonQuery(sSQL)

                                sSQL = String.Format("DELETE FROM [Holidays] WHERE [Country]='{0}' AND [Exchange]='{1}'", modTradePeriodUtils.SQLFixup(sCountry), modTradePeriodUtils.SQLFixup(sExchange))
                                ' After the three database deletes, the matching row is deleted
                                ' from the view, which also removes it from mdtExchanges and from
                                ' the grid, so the database does not need to be reloaded.
                                modTradePeriodUtils.gdbExchanges.ExecuteNonQuery(sSQL)

                                'delete from our data table, which controls what is displayed on the grid
                                'use the dataview, it must be updated afterwards also
                                mdvExchanges.Delete(tdbExchanges.SelectedRows.Item(lRow))
                            End If
                        Next

                        'select the new row and change what is displayed
                        If vCrntCountry.Length > 0 Then
                            ' The row is selected in place, without scrolling it to the top.
                            SelectRow(vCrntCountry, vCrntExchange, False)
                        Else
                            tdbExchanges.SelectedRows.Add(0)
                        End If

                        'the change has taken place
                        mbDirty = True
                End Select
            End If

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub

    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        Dim sExceptionInfo As String = String.Empty
        Dim frmEE As frmEditExchange

        Try
            frmEE = New frmEditExchange
            ' An empty country and exchange tell the edit dialog to create a new exchange.
            frmEE.Initialize(moTPMgr, "", "")

            'show the dialog
            If frmEE.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                'refresh the grid
                LoadData()
                ' The whole table is reloaded from the database, then the new exchange is looked
                ' up by value, selected and scrolled to the top of the grid.
                SelectRow(frmEE.Exchange.Country, frmEE.Exchange.Name, True)
                mbDirty = True
            End If

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub

    Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
        Dim sExceptionInfo As String = String.Empty
        Dim lTopRow As Integer
        Dim sCountry As String
        Dim sExchange As String

        Try
            Dim frmEE As New frmEditExchange

            If tdbExchanges.SelectedRows.Count > 0 Then
                frmEE = New frmEditExchange

                'get a reference to the selected exchange
                sCountry = CStr(tdbExchanges.Columns("Country").CellValue(tdbExchanges.SelectedRows.Item(0)))
                sExchange = CStr(tdbExchanges.Columns("Exchange").CellValue(tdbExchanges.SelectedRows.Item(0)))
                ' The top visible row is saved so that, after the reload, the grid keeps the same
                ' scroll position instead of jumping back to the start.
                lTopRow = tdbExchanges.FirstRow
                ' The dialog receives the country and exchange of the first entry in SelectedRows;
                ' any other selected rows are ignored.
                frmEE.Initialize(moTPMgr, CStr(tdbExchanges.Columns("Country").CellValue(tdbExchanges.SelectedRows.Item(0))), CStr(tdbExchanges.Columns("Exchange").CellValue(tdbExchanges.SelectedRows.Item(0))))

                'show the dialog
                If frmEE.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    'refresh the grid
                    LoadData()
                    tdbExchanges.FirstRow = lTopRow
                    ' The edited exchange is looked up again by the country and exchange it had
                    ' before editing.
                    SelectRow(sCountry, sExchange, False)
                    mbDirty = True
                End If
            End If

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' This event from the CGrid wrapper and the two grid events below all apply the same rule, so
    ''' Edit and Delete stay in step with the selection however it changes.
    ''' </summary>
    Private Sub moGridExchanges_SelectionChanged() Handles moGridExchanges.SelectionChanged
        Dim sExceptionInfo As String = String.Empty

        Try
            'can only change information when at least one item is selected
            cmdEdit.Enabled = (tdbExchanges.SelectedRows.Count <> 0)
            cmdDelete.Enabled = (tdbExchanges.SelectedRows.Count <> 0)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub

    Private Sub tdbExchanges_SelChange(sender As Object, e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles tdbExchanges.SelChange
        Dim sExceptionInfo As String = String.Empty

        Try
            'can only change information when at least one item is selected
            cmdEdit.Enabled = (tdbExchanges.SelectedRows.Count <> 0)
            cmdDelete.Enabled = (tdbExchanges.SelectedRows.Count <> 0)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub

    Private Sub tdbExchanges_RowColChange(sender As Object, e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles tdbExchanges.RowColChange
        Dim sExceptionInfo As String = String.Empty

        Try
            cmdEdit.Enabled = (tdbExchanges.SelectedRows.Count <> 0)
            cmdDelete.Enabled = (tdbExchanges.SelectedRows.Count <> 0)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub

    ' *************************************************************************
    ' * FUNCTION:	Setup the data objects for storing, sorting and obtaining
    ' *             data that is displayed in the grid.
    ' *************************************************************************
    Private Sub InitializeDataObjects()
        ' A VB array bound of 1 gives two elements, one for each key column.
        Dim uKey(1) As DataColumn

        'Define the structure of the exchanges data object
        mdtExchanges = New DataTable("Exchanges")
        mdtExchanges.Columns.Add("IndexOfTradeSession", Type.GetType("System.Int16"))
        mdtExchanges.Columns.Add("Country", Type.GetType("System.String"))
        mdtExchanges.Columns.Add("Exchange", Type.GetType("System.String"))
        mdtExchanges.Columns.Add("Description", Type.GetType("System.String"))
        mdtExchanges.Columns.Add("Type", Type.GetType("System.String"))
        mdtExchanges.Columns.Add("Items Traded", Type.GetType("System.String"))
        ' The DataTable column names differ from the database columns: Exchange comes from Name
        ' and # Sessions comes from NumberOfSessions (see LoadData).
        mdtExchanges.Columns.Add("# Sessions", Type.GetType("System.Int16"))

        'define the primary key that forms the unique record identifier
        uKey(0) = mdtExchanges.Columns("Country")
        uKey(1) = mdtExchanges.Columns("Exchange")
        ' Country plus Exchange is the primary key, so if the database holds the same pair twice,
        ' Rows.Add in LoadData throws a ConstraintException.
        mdtExchanges.PrimaryKey = uKey

        'create a dataview and use this for sorting, searching and displaying
        mdvExchanges = New DataView(mdtExchanges)
        ' The view sorts ascending by IndexOfTradeSession even though LoadData queries in
        ' descending order; the grid follows this view's order.
        mdvExchanges.Sort = "[IndexOfTradeSession] ASC"
    End Sub

    ' *************************************************************************
    ' * CONTROL: grid to display the exchanges
    ' *************************************************************************
    Private Sub InitializeGrid(ByVal oINI As CIni)
        ' Seven widths for the seven columns defined in InitializeDataObjects; CGrid.LoadGrid
        ' takes them together with the settings in oINI.
        Dim iWidth As Integer() = {50, 85, 165, 55, 150, 65, 0}

        ' do generic initialization
        CGrid.InitGrid(Me.tdbExchanges)

        ' this grid supports multiselection
        moGridExchanges = New CGrid(Me.tdbExchanges, CGrid.enuMultiSelect.ctrlShift, True)

        ' this grid should have one row per page enabled
        moGridExchanges.PageOneRow = True

        tdbExchanges.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.NoMarquee
        tdbExchanges.AllowColSelect = False
        tdbExchanges.FetchRowStyles = False
        tdbExchanges.AllowSort = True

        ' set data source to our dataview
        tdbExchanges.SetDataBinding(mdvExchanges, "", False)

        ' do generic grid loading
        CGrid.LoadGrid(oINI, tdbExchanges, iWidth)

        ' now set grid specific settings
        tdbExchanges.Splits(0).DisplayColumns("IndexOfTradeSession").Visible = False

    End Sub

    ' *************************************************************************
    ' * FUNCTION:	Fill the data collection object with the current exchanges.
    ' * PARAMETERS:	-NA-
    ' *************************************************************************
    Private Sub LoadData()
        Dim sSQL As String
        Dim dDR As Common.DbDataReader
        Dim drNew As DataRow

        'build the sql to obtain the exchanges
        sSQL = "SELECT * FROM [ExchangeInfo] ORDER BY [IndexOfTradeSession] DESC"
        ' The reader must be closed when reading ends, which happens after the loop.
        dDR = gdbExchanges.GetDataReaderEx(sSQL)

        'clear the existing collection and reload with the new data
        mdtExchanges.Clear()
        ' Clearing the table also empties the bound view and grid, so every call rebuilds the list
        ' from the database.
        While dDR.Read
            'Add the exchanges to our local data object
            drNew = mdtExchanges.NewRow
            ' A NULL in any of these database columns makes the typed getter throw, which stops
            ' the load with the rows read so far.
            drNew("Country") = dDR.GetString(dDR.GetOrdinal("Country"))
            drNew("Exchange") = dDR.GetString(dDR.GetOrdinal("Name"))
            drNew("Description") = dDR.GetString(dDR.GetOrdinal("Description"))
            drNew("Type") = dDR.GetString(dDR.GetOrdinal("Type"))
            drNew("Items Traded") = dDR.GetString(dDR.GetOrdinal("Items Traded"))
            drNew("# Sessions") = dDR.GetInt16(dDR.GetOrdinal("NumberOfSessions"))
            drNew("IndexOfTradeSession") = dDR.GetInt16(dDR.GetOrdinal("IndexOfTradeSession"))
            ' Adding the row checks the Country plus Exchange primary key.
            mdtExchanges.Rows.Add(drNew)
        End While

        'close the reader
        dDR.Close()
    End Sub

    ' *************************************************************************
    ' * FUNCTION:	Select the row identified by this country, exchange, and
    ' *             make sure it is fully visible in the grid.
    ' * PARAMETERS:	sCountry:      the current country
    ' *             sExchange:     the current exchange, assumes the country is already found
    ' *             bMakeVisible:  whether the row should be scrolled to the top of the grid
    ' *************************************************************************
    Private Sub SelectRow(ByVal sCountry As String, ByVal sExchange As String, ByVal bMakeVisible As Boolean)
        Dim lRow As Integer

        ' The old selection is cleared first, so at most one row is selected afterwards, and none
        ' if nothing matches.
        tdbExchanges.SelectedRows.Clear()

        ' The loop runs over the table's row count but reads the cells through the grid, so lRow
        ' is a view position; the two counts are equal while no RowFilter is set.
        For lRow = 0 To mdtExchanges.Rows.Count - 1
            ' This comparison is case-sensitive, unlike the default exchange check in
            ' cmdDelete_Click.
            If String.Compare(sCountry, CStr(tdbExchanges.Columns("Country").CellValue(lRow))) = 0 Then
                If String.Compare(sExchange, CStr(tdbExchanges.Columns("Exchange").CellValue(lRow))) = 0 Then
                    If bMakeVisible = True Then
                        ' Setting FirstRow scrolls the grid so this row is at the top.
                        tdbExchanges.FirstRow = lRow
                    End If

                    tdbExchanges.SelectedRows.Add(lRow)
                    ' Only the first match is selected; the primary key allows only one row per
                    ' country and exchange pair in any case.
                    Exit For
                End If
            End If
        Next lRow
    End Sub
End Class
