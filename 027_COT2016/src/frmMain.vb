' Presents COT history data in two grids: a symbol list, and beside it the rows of the table named
' by the selected symbol. On load the error logs are set up and goCOT opens the database in the
' application's Database folder. The symbol grid is then bound before the history grid, because
' the history query reads the current symbol row. Selecting another symbol, or opening another
' database from the menu, reruns the same loaders, and mdtCOT holds the table last bound. Every
' procedure wraps its work in a Try whose Catch takes only exceptions the native filter accepts,
' logging them together with strStack.
Option Strict Off
Option Explicit On
Imports DrasaDex.modOTError
Imports OTUtility2016.modUtility
Imports OTUtility2016.modAppUtils

Public Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Holds the history table last bound to dbgCOT; each LoadCOTGrid call with a usable symbol
	''' replaces it with a fresh query result.
	''' </summary>
	Dim mdtCOT As DataTable
	
	''' <summary>
	''' Both error modules get the same log file, so their output lands together. If Initialize
	''' fails, the grids stay unbound and no report tables are added, but the form is still shown.
	''' </summary>
	Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim strSource, strStack As String
		
		strSource = "frmMain_Load"
        strStack = String.Empty
        Try
            '****************************************************************
            '1) Make sure Trace Error Module has File Path for Tracing stuff.
            '2) Instantiate Global Error Notification Class
            '****************************************************************
            DrasaDex.modOTError.InitError(AppPath, "Logs\COT.log")
            OTUtility2016.modUtility.InitError(AppPath, "Logs\COT.log")
            goUtility.SetDBEngine(goDBEngine)
            ' This is set just above, so the If block always runs. frmMain_Closed disposes goCOT
            ' and goMouse only under the same flag.
            gbStandALone = True
            LogHeader(strSource)
            'Initialize stuff
            If gbStandALone Then
                ' The grids load only after the database opens, and symbols come first because
                ' LoadCOTGrid reads the symbol from dbgSymbols' current row;
                ' AddMissingReportTables runs last, after both grids are bound.
                If goCOT.Initialize(AppPath + "\Database\cot32.otd") Then
                    LoadSymbolsGrid()
                    LoadCOTGrid()
                    Call goCOT.AddMissingReportTables()
                Else
                    MsgBox("Unable to initialize cot database, File is either missing or is Readonly. ", MsgBoxStyle.Critical, "COT")
                End If
                Me.Show()
            End If
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strStack, True)
        End Try

    End Sub

    ''' <summary>
    ''' Hovering over either grid sets the form cursor back to the default arrow, replacing any
    ''' other cursor set on the form.
    ''' </summary>
    Private Sub dbgSymbols_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dbgSymbols.MouseMove
        Dim strSource, strStack As String

        strSource = "dbgSymbols_MouseMove"
        strStack = String.Empty
        Try
            Me.Cursor = Cursors.Default

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strStack, True)
        End Try
    End Sub

    Private Sub dbgCOT_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dbgCOT.MouseMove
        Dim strSource, strStack As String

        strSource = "dbgCOT_MouseMove"
        strStack = String.Empty
        Try
            Me.Cursor = Cursors.Default

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strStack, True)
        End Try
    End Sub
    ''' <summary>
    ''' Any change of current row or column in the symbol grid reloads the history grid, even when
    ''' only the column changed on the same row.
    ''' </summary>
    Private Sub dbgSymbols_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles dbgSymbols.RowColChange
        Dim strSource, strStack As String

        strSource = "dbgSymbols_RowColChange"
        strStack = String.Empty
        Try
            Call LoadCOTGrid()
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strStack, True)
        End Try
    End Sub

	''' <summary>
	''' Loads the table named by the symbol in column 0 of the current symbol row. Called on load,
	''' on symbol-grid navigation and after opening another database.
	''' </summary>
	Sub LoadCOTGrid()
        Dim strSource, strStack As String

		strSource = "LoadCOTGrid"
        strStack = String.Empty
        Try
            dbgCOT.BorderStyle = BorderStyle.Fixed3D
            dbgCOT.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Standard

            Dim strSQL, strSymbol As String
            strSymbol = dbgSymbols(dbgSymbols.Row, 0)
            Try
                ' An empty symbol, or one containing ']', is skipped, leaving the previous binding
                ' and mdtCOT unchanged; the bracket check keeps the name from closing the [ ]
                ' quoting early. For symbol GC the query reads Select * From [GC] ORDER BY [Date]
                ' Desc, newest rows first.
                If strSymbol <> "" And InStr(strSymbol, "]") = 0 Then
                    strSQL = "Select * From [" & strSymbol & "] ORDER BY [Date] Desc"
                    mdtCOT = gcnnADO.GetDataTable(strSQL, "mdtCOT")

                    ' Grid columns are mapped by position, so the symbol table needs at least
                    ' seven columns; a shorter table throws here and lands in the inner Catch
                    ' below.
                    dbgCOT.Columns.Item(0).DataField = mdtCOT.Columns.Item(0).ColumnName
                    dbgCOT.Columns.Item(1).DataField = mdtCOT.Columns.Item(1).ColumnName
                    dbgCOT.Columns.Item(2).DataField = mdtCOT.Columns.Item(2).ColumnName
                    dbgCOT.Columns.Item(3).DataField = mdtCOT.Columns.Item(3).ColumnName
                    dbgCOT.Columns.Item(4).DataField = mdtCOT.Columns.Item(4).ColumnName
                    dbgCOT.Columns.Item(5).DataField = mdtCOT.Columns.Item(5).ColumnName
                    dbgCOT.Columns.Item(6).DataField = mdtCOT.Columns.Item(6).ColumnName
                    dbgCOT.SetDataBinding(mdtCOT, "", True)
                    ' The caption pairs the symbol with column 1 of the same symbol row.
                    dbgCOT.Caption = "COT Data for symbol: " & strSymbol & " - " & CStr(dbgSymbols(dbgSymbols.Row, 1))
                End If
            Catch ex As Exception
                ' Error number 3021 is dropped with no message; any other failure in the query or
                ' binding is shown to the user and is not logged.
                If Err().Number = 3021 Then

                Else
                    MsgBox(ex.Message)
                End If
            End Try
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            ' The grid loaders pass False as the last LogError argument, where the event handlers
            ' pass True.
            LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strStack, False)
        End Try

    End Sub

    ''' <summary>
    ''' Binds dbgSymbols to the shared gdtSymbolsDataTable, mapping its first three columns by
    ''' position; a binding failure is logged and shown, and the caller carries on.
    ''' </summary>
    Sub LoadSymbolsGrid()
        Dim strSource, strStack As String

		strSource = "LoadSymbolsGrid"
        strStack = String.Empty
        Try
            dbgSymbols.BorderStyle = BorderStyle.Fixed3D
            dbgSymbols.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Standard

            Try
                dbgSymbols.Columns(0).DataField = gdtSymbolsDataTable.Columns.Item(0).ColumnName
                dbgSymbols.Columns(1).DataField = gdtSymbolsDataTable.Columns.Item(1).ColumnName
                dbgSymbols.Columns(2).DataField = gdtSymbolsDataTable.Columns.Item(2).ColumnName
                dbgSymbols.SetDataBinding(gdtSymbolsDataTable, "", True)

            Catch ex As Exception
                LogError(ex, Err().Number, Err().Description, False)
                MsgBox(ex.Message)
            End Try
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strStack, False)
        End Try

    End Sub

    Private Sub frmMain_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Dim strSource, strStack As String

        strSource = "frmMain_Resize"
        strStack = String.Empty
        Try
            ' Width is left alone while minimized; otherwise the history grid fills what the
            ' symbol grid leaves, less a 15-pixel margin, e.g. client width 800 with a symbol grid
            ' 200 wide gives 585. Heights are set on every resize.
            If WindowState <> FormWindowState.Minimized Then
                dbgCOT.Width = Me.ClientRectangle.Width - dbgSymbols.Width - 15
            End If
            dbgCOT.Height = Me.ClientRectangle.Height - 15
            dbgSymbols.Height = Me.ClientRectangle.Height - 15

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strStack, True)
        End Try

    End Sub

    ''' <summary>
    ''' Disposes goCOT and goMouse and clears goMouse, so later code finds Nothing there.
    ''' </summary>
    Private Sub frmMain_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        Dim strSource, strStack As String

        strSource = "frmMain_closed"
        strStack = String.Empty
        Try
            If gbStandALone Then
                Call goCOT.Dispose()
                Call goMouse.dispose()
                goMouse = Nothing
            End If
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strStack, True)
        End Try

    End Sub

    Public Sub mnuAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAbout.Click
        Dim strSource, strStack As String

        strSource = "mnuAbout_Click"
        strStack = String.Empty
        Try
            ' A new modeless About form is created on each click, so repeated clicks can open
            ' several at once.
            Dim dlg As frmAbout = New frmAbout

            dlg.Show()
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strStack, True)
        End Try
    End Sub
	
    Public Sub mnuAutoUpd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAutoUpd.Click
        Dim strSource, strStack As String

        strSource = "mnuAutoUpd_Click"
        strStack = String.Empty
        Try
            ' Runs goCOT's update; the grids are not reloaded afterwards, so they keep showing
            ' what was last bound.
            Call goCOT.Update()
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strStack, True)
        End Try

    End Sub

    Public Sub mnuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExit.Click
        Dim strSource, strStack As String

        strSource = "mnuExit_Click"
        strStack = String.Empty
        Try
            Me.Close()
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strStack, True)
        End Try

    End Sub
	
    Public Sub mnuOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpen.Click
        Dim strSource, strStack As String

        strSource = "mnuOpen_Click"
        strStack = String.Empty
        Try
            ' The dialog starts at the same database path the form opens on load.
            dlgGetFile.FileName = AppPath & "\Database\cot32.otd"
            dlgGetFile.Filter = "otd files (*.otd)|*.otd"
            ' Cancel leaves the current database open and does nothing more.
            If dlgGetFile.ShowDialog() <> DialogResult.OK Then Exit Sub

            ' InStr with CompareMethod.Text finds COT in any letter case anywhere in the full
            ' path, a folder name included; its nonzero position is read as True under Option
            ' Strict Off. A file that fails Initialize leaves the grids as they were.
            If InStr(dlgGetFile.FileName, "COT", CompareMethod.Text) Then
                If goCOT.Initialize(dlgGetFile.FileName) Then
                    ' The symbol list is rebound first, then the history grid is reloaded for
                    ' the current symbol.
                    LoadSymbolsGrid()
                    LoadCOTGrid()
                Else
                    MsgBox("Unable to initialize cot database, File is either missing or is Readonly. ", MsgBoxStyle.Critical, "COT Database")
                End If
            Else
                MsgBox("Please select a COT Database.", MsgBoxStyle.OkOnly, "COT Database")
            End If
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strStack)
            LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strStack, True)
        End Try

    End Sub
End Class
