' Shows the symbols that a named dynamic scan stored in the profile database, one scan date at a
' time. Initialize keeps the scan name, builds the DataTable bound to the grid, and fills the date
' combo newest first. It then selects the first entry, which raises SelectedIndexChanged, and that
' handler calls SetSymbolsDate to reload the table for the chosen date and set the previous/next
' buttons. Both buttons only move the combo index, so every reload goes through that same event
' path. Closing the form clears the shared reference held in CForms.
Imports DrasaDex
Imports OTUtility2016
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports C1.Win.C1TrueDBGrid

Public Class frmDynamicScanSymbols

    Private moGridSymbols As CGrid
    ''' <summary>
    ''' Holds the grid rows; the grid shows them through mdvSymbols, so filling or clearing this
    ''' table updates the display without rebinding.
    ''' </summary>
    Private mdtSymbols As DataTable
    Private mdvSymbols As DataView
        
    ''' <summary>
    ''' Set only by Initialize and read by SetSymbolsDate, so Initialize must run before any date is
    ''' selected.
    ''' </summary>
    Private msScan As String

    ''' <summary>
    ''' The grid is built before the combo is filled because selecting a date loads rows straight
    ''' into mdtSymbols.
    ''' </summary>
    Public Sub Initialize(sScan As String)
        Dim sProcName As String = String.Empty

        Try
            msScan = sScan

            InitializeTradersGrid(goGlobals.goIni)

            ' When the scan has no stored dates, navigation is disabled and no date is selected,
            ' so nothing is loaded and the grid stays empty.
            If Not InitializeScanDatesCombo(sScan) Then
                cmbScanDates.Text = "Not Available"
                cmbScanDates.Enabled = False
                cmdNextDate.Enabled = False
                cmdPrevDate.Enabled = False
                Return
            End If

            ' Index 0 is the newest date because the query sorts descending; setting it fires
            ' SelectedIndexChanged, which does the first load.
            cmbScanDates.SelectedIndex = 0

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call modOTError.LogError(ex, _
                    Err.Number, Err.Description, _
                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, False)
        End Try
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = modLocalize.TL("Dynamic Scans Symbols")
    End Sub

    ''' <summary>
    ''' Returns False when the scan has no rows. Each item keeps the raw Date field as its data and
    ''' a short date string as its display text.
    ''' </summary>
    Private Function InitializeScanDatesCombo(sScan As String) As Boolean
        Dim oRS As dao.Recordset

        cmbScanDates.Items.Clear()

        ' SQLFixup is applied to the scan name before it is placed inside the quoted literal.
        oRS = goGlobals.gdbProfile.OpenRecordset(String.Format("SELECT DISTINCT [Date] FROM [DynamicScanSymbols] WHERE List='{0}' ORDER BY [Date] DESC", SQLFixup(sScan)))
        Try
            If oRS.EOF Then
                Return False
            End If
            While Not oRS.EOF
                cmbScanDates.Items.Add(New modAppUtils.ListItem(oRS.Fields("Date").Value, CDate(oRS.Fields("Date").Value).ToShortDateString()))
                oRS.MoveNext()
            End While

        Finally
            ' The Finally block closes the recordset on both the early False return and the normal
            ' path.
            oRS.Close()

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Appends rows for every date without clearing the table first, ordered newest date first and
    ''' then by symbol.
    ''' </summary>
    Public Sub LoadAllSymbols(sScan As String)
        Dim oRS As dao.Recordset
        Dim sProcName As String = String.Empty

        Try

            ' The LEFT JOIN keeps scan symbols that have no row in Symbols; for those, Name comes
            ' back null.
            oRS = goGlobals.gdbProfile.OpenRecordset(String.Format("SELECT DY.[Symbol],[Name],DY.[Date] FROM [DynamicScanSymbols] DY LEFT JOIN [Symbols] SY ON DY.Symbol=SY.Symbol WHERE DY.List='{0}' ORDER BY DY.Date DESC, DY.Symbol", SQLFixup(sScan)))
            Try
                While Not oRS.EOF
                    mdtSymbols.Rows.Add(New Object() {oRS.Fields("Symbol").Value, oRS.Fields("Name").Value, oRS.Fields("Date").Value})
                    oRS.MoveNext()
                End While

            Finally
                oRS.Close()

            End Try

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call modOTError.LogError(ex, _
                    Err.Number, Err.Description, _
                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, False)
        End Try
    End Sub

    Public Sub LoadSymbolsForDate(sScan As String, dDate As Date)
        Dim oRS As dao.Recordset
        Dim sProcName As String = String.Empty

        Try

            ' Clearing first makes a date change replace the rows instead of adding to them.
            mdtSymbols.Clear()
            ' DateFormatToUS formats the date for the #...# literal so it matches the stored Date
            ' regardless of the local date order.
            oRS = goGlobals.gdbProfile.OpenRecordset(String.Format("SELECT DY.[Symbol],[Name],DY.[Date] FROM [DynamicScanSymbols] DY LEFT JOIN [Symbols] SY ON DY.Symbol=SY.Symbol WHERE DY.List='{0}' AND DY.Date=#{1}# ORDER BY DY.Symbol", SQLFixup(sScan), DateFormatToUS(dDate)))
            Try
                While Not oRS.EOF
                    mdtSymbols.Rows.Add(New Object() {oRS.Fields("Symbol").Value, oRS.Fields("Name").Value, oRS.Fields("Date").Value})
                    oRS.MoveNext()
                End While

            Finally
                oRS.Close()

            End Try

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call modOTError.LogError(ex, _
                    Err.Number, Err.Description, _
                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, False)
        End Try
    End Sub

    Private Sub InitializeTradersGrid(ByVal oINI As CIni)

        ' Widths are given in column order: Symbol, Name, Date. Date gets 0 and is also hidden
        ' below.
        Dim aColWidths() As Integer = {55, 90, 0}

        mdtSymbols = New DataTable
        mdtSymbols.Columns.Add("Symbol", GetType(String))
        mdtSymbols.Columns.Add("Name", GetType(String))
        mdtSymbols.Columns.Add("Date", GetType(Date))

        mdvSymbols = New DataView(mdtSymbols)
        tdbSymbols.DataSource = mdvSymbols
        CGrid.InitGrid(tdbSymbols)
        CGrid.LoadGrid(oINI, tdbSymbols, aColWidths)

        moGridSymbols = New CGrid(tdbSymbols, CGrid.enuMultiSelect.Simple, True)
        moGridSymbols.PageOneRow = True

        tdbSymbols.MarqueeStyle = MarqueeEnum.NoMarquee
        tdbSymbols.AllowColSelect = False
        tdbSymbols.AllowUpdate = True
        tdbSymbols.FetchRowStyles = True


        ' Date stays in the table but is not shown, since every row loaded for one date has the
        ' same value.
        tdbSymbols.Splits(0).DisplayColumns("Date").Visible = False

    End Sub

    Private Sub cmbScanDates_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbScanDates.SelectedIndexChanged
        Dim sProcName As String = String.Empty

        Try

            ' oData holds the raw Date field from InitializeScanDatesCombo; CDate turns it back
            ' into a Date for the query.
            SetSymbolsDate(CDate(CType(cmbScanDates.Items(cmbScanDates.SelectedIndex), modAppUtils.ListItem).oData))

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call modOTError.LogError(ex, _
                    Err.Number, Err.Description, _
                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, True)
        End Try
    End Sub

    Private Sub cmdPrevDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrevDate.Click
        Dim sProcName As String = String.Empty

        Try

            ' A lower index means a newer date, because the combo is sorted descending. At index 0
            ' the button is disabled and the selection is left alone.
            If cmbScanDates.SelectedIndex - 1 < 0 Then
                cmdPrevDate.Enabled = False
                Return
            End If

            ' Changing the index raises SelectedIndexChanged, which reloads the grid and resets
            ' both buttons.
            cmbScanDates.SelectedIndex = cmbScanDates.SelectedIndex - 1

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call modOTError.LogError(ex, _
                    Err.Number, Err.Description, _
                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, True)
        End Try
    End Sub

    Private Sub cmdNextDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNextDate.Click
        Dim sProcName As String = String.Empty

        Try

            ' Example: with 3 dates and index 2, 2 + 1 >= 3, so the button is disabled and the
            ' oldest date stays selected.
            If cmbScanDates.SelectedIndex + 1 >= cmbScanDates.Items.Count Then
                cmdNextDate.Enabled = False
                Return
            End If

            cmbScanDates.SelectedIndex = cmbScanDates.SelectedIndex + 1

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call modOTError.LogError(ex, _
                    Err.Number, Err.Description, _
                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, True)
        End Try
    End Sub

    Public Sub SetSymbolsDate(dDate As Date)
        Dim sProcName As String = String.Empty

        Try
            LoadSymbolsForDate(msScan, dDate)

            ' Example: with 3 dates, index 0 enables Next (0 < 2) and disables Prev, while index 2
            ' disables Next and enables Prev.
            cmdNextDate.Enabled = (cmbScanDates.SelectedIndex < cmbScanDates.Items.Count - 1)
            cmdPrevDate.Enabled = (cmbScanDates.SelectedIndex > 0)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call modOTError.LogError(ex, _
                    Err.Number, Err.Description, _
                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, False)
        End Try
    End Sub

    Private Sub frmDynamicScanSymbols_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim sProcName As String = String.Empty
        Try
            ' Drops the shared reference when the form closes, so CForms does not keep pointing at
            ' a closed form.
            CForms.goDynamicSymbolsForm = Nothing
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call modOTError.LogError(ex, _
                    Err.Number, Err.Description, _
                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, True)
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Dim sProcName As String = String.Empty

        Try
            ' Close raises FormClosing, which clears the shared reference.
            Me.Close()
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            Call modOTError.LogError(ex, _
                    Err.Number, Err.Description, _
                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, True)
        End Try
    End Sub

End Class
