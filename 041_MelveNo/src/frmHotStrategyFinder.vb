' Shows the results of a strategy-finder run. Initialize must run first: it stores the settings
' and results, builds two DataTables (one row per strategy, and one stats row per strategy and
' bin), binds a rank-sorted view of the first table to the grid, and hooks the chart into a GDI+
' graph manager that draws into picSummary. Only after that does it set mbInitialized, which the
' mouse handlers check before doing anything. Ticking Select cells flows through UpdatePlots into
' mtRunResults.abPlot and redraws the curve. Clicking a column header picks a bin whose statistics
' are copied into the result rows. The settings and analysis buttons only raise events; the owner
' answers by calling UpdateSettings or DisplayResults.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUTility2016
Imports OTGraphs2016
Imports OTUIControls2016

Imports C1.Win.C1TrueDBGrid

Partial Friend Class frmHotStrategyFinder
    Inherits DrasaDex.frmBase
    Implements INSChartMenuEvents

    ''' <summary>
    ''' Raised by the Edit Settings button. The form never changes mtSettings itself; new settings
    ''' come back only through UpdateSettings.
    ''' </summary>
    Friend Event EditSettings()
    ''' <summary>
    ''' Raised by the Run Analysis button. Fresh results come back through DisplayResults.
    ''' </summary>
    Friend Event RunAnalysis()


    ''' <summary>
    ''' Name of the rank column in mdtResults, also used as the default tdbResults.Tag. The sort
    ''' string in InitializeData spells "[Rank]" out literally, so a rename must change both places.
    ''' </summary>
    Private Const RANK_COLUMN As String = "Rank"
    ''' <summary>
    ''' Matches the twelve bin columns "1" to "12" created in InitializeData and listed one by one
    ''' in InitializeGrid.
    ''' </summary>
    Private Const MAX_BINS As Integer = 12
    ''' <summary>
    ''' Callback host given to Initialize. DisplayResults exits at once while it is Nothing, and
    ''' Terminate clears it.
    ''' </summary>
    Private momdiMain As DrasaDex.INSGenericCallback
    ''' <summary>
    ''' Run settings. nNumStrategiesToTest and nNumBins bound every loop over results and bins,
    ''' nPlotTop drives the Top button, and the period and trade fields are printed in the page
    ''' header.
    ''' </summary>
    Private mtSettings As DrasaDex.TypeHotStrategyFinderSettings
    ''' <summary>
    ''' Results of the current run. UpdatePlots writes the user's plot choices into abPlot, and
    ''' GetValues hands the whole structure back to the owner.
    ''' </summary>
    Private mtRunResults As DrasaDex.TypeHotStrategyFinderRunResults
    'chart objects
    Private moChart As DrasaDex.IOTGraph
    ''' <summary>
    ''' CGDIPlus manager that paints into picSummary. It is cast to IOTGraphManager to add or delete
    ''' graphs and to receive mouse input.
    ''' </summary>
    Private moGDI As DrasaDex.IOTPicture
    ''' <summary>
    ''' Curve graph placed inside moChart. InitializeChart terminates and rebuilds it on every call,
    ''' so its settings bytes must be read before a rebuild to keep them.
    ''' </summary>
    Private moGraph As DrasaDex.IOTGraph
    ''' <summary>
    ''' Period list passed to CPortfolioSimulation.GetPeriod to find the base periodicity and
    ''' compression for the chart calendar.
    ''' </summary>
    Private maoPeriods() As OTUTility2016.CPeriod
    ''' <summary>
    ''' Stats rows keyed by Strategy and Bin, where bin 0 holds the cumulative stats. Adding the
    ''' same pair twice throws because of the primary key.
    ''' </summary>
    Private mdtStats As DataTable
    ''' <summary>
    ''' One row per strategy, keyed by the strategy name, so two results with the same name cannot
    ''' both be added.
    ''' </summary>
    Private mdtResults As DataTable
    ''' <summary>
    ''' Rank-sorted view bound to the grid. FetchCellStyle indexes it with e.Row, so grid row
    ''' numbers follow this sort order, not the table's row order.
    ''' </summary>
    Private mdvResults As DataView
    Private moGridResults As CGrid
    ''' <summary>
    ''' Set as the last step of Initialize. Mouse and double-click handlers return early until then.
    ''' </summary>
    Private mbInitialized As Boolean

    'mouse tracking vars
    Private mfMouseX As Single
    ''' <summary>
    ''' Last pointer position seen by down, move or up. The DoubleClick event carries no
    ''' coordinates, so picDoubleClickHandler reads these instead.
    ''' </summary>
    Private mfMouseY As Single

    ''' <summary>
    ''' Passes every fixed caption and tooltip through TL. cmdPlotTopX is not set here because its
    ''' caption holds nPlotTop, which is set in Initialize and UpdateSettings.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Text = TL("Hot Strategy Finder")
        lblPlot.Text = TL("Plot:")
        cmdPlotAll.Text = TL("All")
        chkUpdateProfile.Text = TL("Activate Strategies")
        cmdPrint.Text = TL("&Print")
        cmdEditSettings.Text = TL("&Edit Settings")
        cmdRunAnalysis.Text = TL("&Run Analysis")

        ttMain.SetToolTip(tdbResults, TL("Results from the strategy finder run."))
        ttMain.SetToolTip(cmdPlotAll, TL("Plot all strategies listed above."))
        ttMain.SetToolTip(chkUpdateProfile, TL("Update the profile with the selected strategies."))
        ttMain.SetToolTip(cmdPrint, TL("Print current strategy finder performance curve."))
        ttMain.SetToolTip(cmdEditSettings, TL("Edit the settings for strategy finder analysis."))
        ttMain.SetToolTip(cmdRunAnalysis, TL("Perform strategy finder analysis."))
    End Sub


    ''' <summary>
    ''' Prints the chart on one landscape page. It swaps in a cloned template with print-friendly
    ''' colours, prints through PrintStats, then always restores the original template and the
    ''' on-screen size in the Finally block.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        ' Filled by FilterNativeException while the exception filter runs, then appended to the
        ' logged stack trace.
        Dim sCallStackInfo As String = String.Empty

        Try
            ' A new local document each call; its PrintPage handler is attached just below and
            ' detached in the Finally block.
            Dim oPrintDoc As New Printing.PrintDocument
            Dim oTempTemplate As CChartTemplate = Nothing
            Dim oNewTemplate As CChartTemplate
            Dim oNSChart As INSChart

            oPrintDoc.DefaultPageSettings.Landscape = True
            oPrintDoc.DocumentName = "OmniTrader Hot Strategy Finder Performance Curves"

            ' PrintStats runs once for each page the print job requests. It sets HasMorePages to
            ' False, so there is one page.
            AddHandler oPrintDoc.PrintPage, AddressOf PrintStats

            ' Refresh to avoid weird brush sizes after printing the screen.
            picSummary.Invalidate()

            ' Implicit cast from IOTGraph to INSChart, allowed by Option Strict Off. It fails at
            ' run time if the chart does not implement INSChart.
            oNSChart = moChart
            ' Turned off for the print and set back to True in the Finally block.
            oNSChart.AutoScaleLockVisible = False

            Try

                ' The screen template is kept so the Finally block can put it back. If this line
                ' or the clone throws, oTempTemplate stays as it was and no restore happens.
                oTempTemplate = oNSChart.Template
                ' Changes are made to a clone so the on-screen colours are untouched if printing
                ' fails.
                oNewTemplate = oTempTemplate.Clone

                ' First just use backgound color change. If that doesn't work
                ' for printing, then just remove all the color-class grid lines.
                If oPrintDoc.PrinterSettings.SupportsColor Then
                    ' On colour printers only the background changes, to white.
                    oNewTemplate.ColorBackground = RGB(255, 255, 255)
                Else
                    ' Print this profile in BW.
                    oNewTemplate.SetColorScheme(enuChartColorScheme.enuChartColorSchemeNormal)
                    ' On black-and-white printers the whole scheme is reset to normal and the grid
                    ' and dividers are set to light and mid grey.
                    oNewTemplate.ColorGrid = RGB(192, 192, 192)
                    oNewTemplate.ColorDivider = RGB(128, 128, 128)
                End If

                ' Force chart to use the cloned template.
                oNSChart.Template = oNewTemplate
                ' Applies the new colours before Print triggers the paint in PrintStats.
                oNewTemplate.Refresh()

                ' PrintDocument.Print runs the PrintPage handler synchronously. Only the two
                ' printer exceptions below become a message box; anything else goes to the outer
                ' filter.
                Try
                    'print the graph
                    oPrintDoc.Print()
                Catch ex As Printing.InvalidPrinterException
                    MsgBox("Printer error: " & ex.Message, MsgBoxStyle.Exclamation, "Printing EquityCurve")
                Catch ex As System.ComponentModel.Win32Exception
                    MsgBox("Printer error: " & ex.Message, MsgBoxStyle.Exclamation, "Printing EquityCurve")
                End Try

            Finally

                ' Runs even when printing fails, so the handler never stays attached.
                RemoveHandler oPrintDoc.PrintPage, AddressOf PrintStats

                ' Force chart to default template
                If oNSChart IsNot Nothing Then
                    ' Undoes the print-time changes. PrintStats moved the chart to the page
                    ' margins, so it must be moved back as well.
                    oNSChart.AutoScaleLockVisible = True
                    ' Restoring only when a template was captured avoids assigning Nothing to the
                    ' chart.
                    If oTempTemplate IsNot Nothing Then
                        oNSChart.Template = oTempTemplate
                        oTempTemplate.Refresh()
                    End If
                    ' Same size rule as InitializeCharting and picResizeHandler: the picture box
                    ' size minus one pixel on each axis.
                    CType(oNSChart, IOTGraph).Move(0, 0, (picSummary.Width - 1), (picSummary.Height - 1))
                    picSummary.Invalidate()
                End If

            End Try

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            ' Reached only when FilterNativeException returns True. Otherwise the exception passes
            ' to the caller.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub


    ''' <summary>
    ''' Only raises the event; the owner does the settings work, and its exceptions are filtered and
    ''' logged here.
    ''' </summary>
    Private Sub cmdEditSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditSettings.Click
        Dim sCallStackInfo As String = String.Empty

        Try
            RaiseEvent EditSettings()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only raises the event; the owner runs the analysis and is expected to call DisplayResults
    ''' with the new results.
    ''' </summary>
    Private Sub cmdRunAnalysis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRunAnalysis.Click
        Dim sCallStackInfo As String = String.Empty

        Try
            RaiseEvent RunAnalysis()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub


    ''' <summary>
    ''' Switches the chart to manual scaling and requests a repaint. The menu check marks are set in
    ''' RightClick from the current AutoScale value.
    ''' </summary>
    Private Sub mnuCustomScale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCustomScale.Click
        Dim sCallStackInfo As String = String.Empty

        Try
            CType(moChart, INSChart).AutoScale = False
            InvalidatePicBox()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the chart back to automatic scaling and requests a repaint.
    ''' </summary>
    Private Sub mnuAutoScale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAutoScale.Click
        Dim sCallStackInfo As String = String.Empty

        Try
            CType(moChart, INSChart).AutoScale = True
            InvalidatePicBox()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same path as the Print button, including the template swap and restore.
    ''' </summary>
    Private Sub mnuChartPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuChartPrint.Click
        Dim sCallStackInfo As String = String.Empty

        Try
            cmdPrint_Click(sender, e)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets Select on every result row, then UpdatePlots copies those flags into abPlot and
    ''' redraws. A fresh unfiltered view is used so no sort or filter hides any row.
    ''' </summary>
    Private Sub cmdPlotAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPlotAll.Click
        Dim sCallStackInfo As String = String.Empty
        Dim oViewStrategies As DataView
        Dim oDVR As DataRowView

        Try
            oViewStrategies = New DataView(mdtResults)
            For Each oDVR In oViewStrategies
                oDVR("Select") = True
            Next oDVR

            UpdatePlots()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub


    ''' <summary>
    ''' Clears every Select flag, then sets it only on rows whose rank is at most nPlotTop. With
    ''' nPlotTop = 5 the filter is "[Rank] &lt;= 5", so ranks 1 to 5 are selected, plus any tied
    ''' rank within that range.
    ''' </summary>
    Private Sub cmdPlotTopX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPlotTopX.Click
        Dim sCallStackInfo As String = String.Empty
        Dim oViewStrategies As DataView
        Dim oDVR As DataRowView

        Try
            oViewStrategies = New DataView(mdtResults)
            For Each oDVR In oViewStrategies
                oDVR("Select") = False
            Next oDVR

            ' Filtering the same view after the clearing pass means only the matching rows are
            ' touched by the second loop.
            oViewStrategies.RowFilter = "[" & RANK_COLUMN & "] <= " & mtSettings.nPlotTop

            For Each oDVR In oViewStrategies
                oDVR("Select") = True
            Next oDVR

            UpdatePlots()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub


    ''' <summary>
    ''' Runs for the bin columns, whose NumberFormat is set to "FormatText Event" in InitializeGrid.
    ''' Empty or missing text is shown as "0".
    ''' </summary>
    Private Sub tdbResults_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles tdbResults.FormatText
        Dim sCallStackInfo As String = String.Empty

        Try
            If e.Value Is Nothing OrElse e.Value.Length = 0 Then
                e.Value = "0"
            End If
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub

    ' Shade level will vary depending on the shade level of the displayed column
    Private Sub tdbResults_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles tdbResults.FetchCellStyle
        Dim sCallStackInfo As String = String.Empty

        Try
            Dim fValue As Single
            Dim fMax As Single
            Dim fMin As Single
            Dim fCenter As Single
            Dim nRank As Integer
            Dim nAlpha As Integer

            ' Cells in the first selected grid row keep the grid's own selection style. Every
            ' other styled cell is shaded by how good its value is.
            If tdbResults.SelectedRows.Count > 0 Then
                If tdbResults.SelectedRows(0) = e.Row Then
                    Return
                End If
            End If

            ' Missing values, such as bins past nNumBins that DisplayResults never fills, show in
            ' light grey.
            If (TypeOf e.Column.DataColumn.Value Is DBNull) Then
                e.CellStyle.BackColor = Color.LightGray
            ElseIf StrComp(e.Column.DataColumn.DataField, RANK_COLUMN, CompareMethod.Text) = 0 Then
                ' Rank cells are shaded around the midpoint of the strategy count. With 20
                ' strategies the center is 10: rank 15 turns tomato with alpha 255*15/20 = 191,
                ' rank 2 turns green, and rank 10 is opaque white.
                fCenter = mtSettings.nNumStrategiesToTest / 2
                nRank = CInt(mdvResults(e.Row).Item(RANK_COLUMN))
                If nRank > fCenter Then
                    e.CellStyle.BackColor = Color.Tomato
                    ' Red deepens as rank grows toward the strategy count. The clamp keeps alpha
                    ' in 0 to 255.
                    nAlpha = CInt((255 * (nRank / mtSettings.nNumStrategiesToTest)))
                    If nAlpha < 0 Then nAlpha = 0
                    If nAlpha > 255 Then nAlpha = 255
                    e.CellStyle.Alpha = nAlpha
                ElseIf nRank < fCenter Then
                    e.CellStyle.BackColor = Color.Green
                    ' Green fades as 1/rank. Rank 1 gives 255, rank 2 gives CInt(127.5) = 128 by
                    ' banker's rounding, and rank 4 gives 64.
                    nAlpha = CInt((255 * (1 / nRank)))
                    If nAlpha < 0 Then nAlpha = 0
                    If nAlpha > 255 Then nAlpha = 255
                    e.CellStyle.Alpha = nAlpha
                Else
                    e.CellStyle.BackColor = Color.White
                    e.CellStyle.Alpha = 255
                End If
            Else
                ' Bin cells are shaded against that bin's min and max across all strategies, read
                ' from the companion "_Max" and "_Min" columns. With max 10, min 0 and center 5,
                ' the value 8 gives alpha 255*(1-2/5) = 153 green, 10 gives 255, and 5.5 gives
                ' about 26.
                fMax = mdvResults(e.Row).Item(e.Column.DataColumn.DataField & "_Max")
                fMin = mdvResults(e.Row).Item(e.Column.DataColumn.DataField & "_Min")
                fValue = mdvResults(e.Row).Item(e.Column.DataColumn.DataField)
                fCenter = (fMax + fMin) / 2
                If fValue > fCenter Then
                    nAlpha = CInt((255 * (1 - (System.Math.Abs((fMax - fValue) / (fMax - fCenter))))))
                    If nAlpha < 0 Then nAlpha = 0
                    If nAlpha > 255 Then nAlpha = 255
                    e.CellStyle.Alpha = nAlpha
                    ' A value just above center can round to alpha 0. Such cells become opaque
                    ' white instead of a see-through green.
                    If e.CellStyle.Alpha = 0 Then
                        e.CellStyle.BackColor = Color.White
                        e.CellStyle.Alpha = 255
                    Else
                        e.CellStyle.BackColor = Color.Green
                    End If
                ElseIf fValue < fCenter Then
                    ' Mirror of the branch above, measured from min. With min 0 and center 5, the
                    ' value 2 gives 153 tomato and 0 gives 255 tomato.
                    nAlpha = CInt((255 * (1 - (System.Math.Abs((fValue - fMin) / (fCenter - fMin))))))
                    If nAlpha < 0 Then nAlpha = 0
                    If nAlpha > 255 Then nAlpha = 255
                    e.CellStyle.Alpha = nAlpha
                    If e.CellStyle.Alpha = 0 Then
                        e.CellStyle.BackColor = Color.White
                        e.CellStyle.Alpha = 255
                    Else
                        e.CellStyle.BackColor = Color.Tomato
                    End If
                Else 'fValue = fCenter
                    ' Reached when the value equals the center. If max equals min (for example all
                    ' 3), this branch avoids the zero divisor, and the cell is green because the
                    ' max test comes first.
                    If fValue = fMax Then
                        e.CellStyle.BackColor = Color.Green
                    ElseIf fValue = fMin Then
                        e.CellStyle.BackColor = Color.Tomato
                    Else
                        e.CellStyle.BackColor = Color.White
                    End If
                    e.CellStyle.Alpha = 255
                End If
            End If
            ' The column named in Tag (a bin number, or Rank for cumulative stats) gets a black
            ' outline, marking whose statistics fill the stats split.
            If tdbResults.Tag IsNot Nothing AndAlso StrComp(tdbResults.Tag, e.Column.DataColumn.DataField, CompareMethod.Text) = 0 Then
                e.CellStyle.Borders.BorderType = BorderTypeEnum.Flat
                e.CellStyle.Borders.Bottom = 1
                e.CellStyle.Borders.Left = 1
                e.CellStyle.Borders.Right = 1
                e.CellStyle.Borders.Top = 1
                e.CellStyle.Borders.Color = Color.Black
                e.CellStyle.ForeColor = Color.Black
            End If
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub


    ''' <summary>
    ''' Only the Rank header or a numeric bin header changes the stats shown. Rank makes
    ''' UpdateResultStats use bin 0, the cumulative stats.
    ''' </summary>
    Private Sub tdbResults_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbResults.HeadClick
        Dim sCallStackInfo As String = String.Empty

        Try
            If (StrComp(e.Column.DataColumn.DataField, RANK_COLUMN, CompareMethod.Text) = 0) Or IsNumeric(e.Column.DataColumn.DataField) Then
                tdbResults.Tag = e.Column.DataColumn.DataField
                UpdateResultStats()
            End If
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Select is the only unlocked column, so an edit here means a plot choice changed and the
    ''' curve is redrawn.
    ''' </summary>
    Private Sub tdbResults_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbResults.AfterColUpdate
        Dim sCallStackInfo As String = String.Empty

        Try
            UpdatePlots()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Draws the chart inside the page margins, a frame around it, run details above it and a
    ''' timestamp line below it.
    ''' </summary>
    Private Sub PrintStats(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim sCallStackInfo As String = String.Empty
        Dim oSF As StringFormat = Nothing
        Dim oFont As Font = Nothing

        Try
            '*
            'tell the picbox to paint itself on ev.Graphics
            '*
            Dim aoPEA As PaintEventArgs
            Dim nX As Integer
            Dim nX2 As Integer
            Dim oNSChart As INSChart
            Dim sTestPeriod As String
            Dim sTestDateRange As String
            Dim sStart As String
            Dim sEnd As String

            ' Wraps the printer Graphics so picPaintHandler paints the chart onto the page instead
            ' of the screen.
            aoPEA = New PaintEventArgs(e.Graphics, e.MarginBounds)
            oSF = New StringFormat

            'Set the bounds to no Larger than the marginbounds
            oNSChart = moChart
            ' The chart lays itself out to the margin rectangle for the page. cmdPrint_Click moves
            ' it back afterwards.
            CType(oNSChart, IOTGraph).Move(e.MarginBounds.Left, e.MarginBounds.Top, e.MarginBounds.Width, e.MarginBounds.Height)

            e.HasMorePages = False
            'There's only a single page to print
            picPaintHandler(picSummary, aoPEA)

            'Draw a rectangle to show the margin bounds
            e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds)

            'Print the various run parameters
            oSF.Alignment = StringAlignment.Far
            ' Bold copy of the form font, disposed in the Finally block.
            oFont = New Font(Me.Font, FontStyle.Bold)

            ' Left block: labels at the left margin and values 90 units to the right. The rows sit
            ' 39, 27 and 15 units above the frame, 12 apart.
            nX = e.MarginBounds.Left
            nX2 = nX + 90
            e.Graphics.DrawString("TimeFrame:", oFont, Brushes.Black, nX, e.MarginBounds.Top - 39)
            e.Graphics.DrawString(CProfile.GetPeriodDescription(mtSettings.nPeriodicity, mtSettings.nCompression), oFont, Brushes.Black, nX2, e.MarginBounds.Top - 39)

            e.Graphics.DrawString("Number of Bins:", oFont, Brushes.Black, nX, e.MarginBounds.Top - 27)
            e.Graphics.DrawString(mtSettings.nNumBins.ToString, oFont, Brushes.Black, nX2, e.MarginBounds.Top - 27)

            e.Graphics.DrawString("Trade Types:", oFont, Brushes.Black, nX, e.MarginBounds.Top - 15)
            ' An unknown trade type draws the label with no value.
            Select Case mtSettings.nTradeType
                Case DrasaDex.enuTradeTypes.enuBoth
                    e.Graphics.DrawString("Both", oFont, Brushes.Black, nX2, e.MarginBounds.Top - 15)
                Case DrasaDex.enuTradeTypes.enuLongs
                    e.Graphics.DrawString("Longs", oFont, Brushes.Black, nX2, e.MarginBounds.Top - 15)
                Case DrasaDex.enuTradeTypes.enuShorts
                    e.Graphics.DrawString("Shorts", oFont, Brushes.Black, nX2, e.MarginBounds.Top - 15)
            End Select

            ' Date range depends on the tested period. The forward test is shown as starting at
            ' the back-test end date.
            Select Case mtSettings.nTestPeriod
                Case DrasaDex.enuSimulationPeriod.enuBackTest
                    sTestPeriod = modLocalize.TL("BackTest")
                    sStart = mtRunResults.dBTStartDate.ToShortDateString
                    sEnd = mtRunResults.dBTEndDate.ToShortDateString
                Case DrasaDex.enuSimulationPeriod.enuForwardTest
                    sTestPeriod = modLocalize.TL("ForwardTest")
                    sStart = mtRunResults.dBTEndDate.ToShortDateString
                    sEnd = mtRunResults.dFTEndDate.ToShortDateString
                Case DrasaDex.enuSimulationPeriod.enuBoth
                    sTestPeriod = modLocalize.TL("BackTest+ForwardTest")
                    sStart = mtRunResults.dBTStartDate.ToShortDateString
                    sEnd = mtRunResults.dFTEndDate.ToShortDateString
                Case Else
                    sTestPeriod = "Unknown period"
                    sStart = "?"
                    sEnd = "?"
            End Select
            sTestDateRange = sStart & " - " & sEnd

            ' Right block: values are right-aligned at the margin by oSF, and labels start 90
            ' units left of the widest value. With right 1050 and widest 150, labels start at 810.
            nX2 = e.MarginBounds.Right
            nX = nX2 - 90 - CInt(Math.Max(e.Graphics.MeasureString(sTestDateRange, oFont).Width, e.Graphics.MeasureString(sTestPeriod, oFont).Width))

            e.Graphics.DrawString("Test Period:", oFont, Brushes.Black, nX, e.MarginBounds.Top - 27)
            e.Graphics.DrawString(sTestPeriod, oFont, Brushes.Black, nX2, e.MarginBounds.Top - 27, oSF)

            e.Graphics.DrawString("Dates:", oFont, Brushes.Black, nX, e.MarginBounds.Top - 15)
            e.Graphics.DrawString(sTestDateRange, oFont, Brushes.Black, nX2, e.MarginBounds.Top - 15, oSF)

            ' Below the frame, the print time at the left and a fixed caption right-aligned at the
            ' right margin.
            e.Graphics.DrawString(Now.ToString, oFont, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Bottom + 2)
            e.Graphics.DrawString("OmniTrader 2016", oFont, Brushes.Black, e.MarginBounds.Right, e.MarginBounds.Bottom + 2, oSF)

            aoPEA.Dispose()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        Finally
            ' Runs on every path, so the font and string format are freed even after a logged
            ' error.
            If oFont IsNot Nothing Then oFont.Dispose()
            If oSF IsNot Nothing Then oSF.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Lends the paint Graphics to CGDIPlus for one Refresh, then detaches it, because that
    ''' Graphics is only valid during this paint. The Static flag keeps its value between calls and
    ''' makes a nested call during Refresh return without drawing.
    ''' </summary>
    Private Sub picPaintHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim sCallStackInfo As String = String.Empty
        Static bActive As Boolean

        Try
            Dim oPicCtl As PictureBox

            oPicCtl = CType(sender, PictureBox)
            ' Nothing until InitializeCharting runs, so early paints draw nothing.
            If moGDI Is Nothing Then Return

            If bActive Then Return

            Try
                bActive = True
                CType(moGDI, CGDIPlus).GraphicsObject = e.Graphics
                moGDI.Refresh()
                CType(moGDI, CGDIPlus).GraphicsObject = Nothing
            Finally
                ' Cleared in Finally so an exception during Refresh cannot block every later
                ' paint.
                bActive = False
            End Try
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the chart sized to the picture box and repaints it.
    ''' </summary>
    Private Sub picResizeHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sCallStackInfo As String = String.Empty

        Try
            Dim oPicCtl As PictureBox

            '*
            'tell the Chart to move itself to the new size
            '*
            oPicCtl = CType(sender, PictureBox)

            '  Resize chart to fit in window
            If moChart Is Nothing Then Return

            ' Width and height minus one, the same rule used in InitializeCharting and after
            ' printing.
            moChart.Move(0, 0, oPicCtl.Width - 1, oPicCtl.Height - 1)

            oPicCtl.Invalidate()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub


    ''' <summary>
    ''' Maps the WinForms button and modifier keys to the chart library's enums and forwards the
    ''' press to the graph manager. Select Case True takes only the first match, so Shift wins over
    ''' Ctrl and Ctrl over Alt, and only one modifier flag is ever sent.
    ''' </summary>
    Private Sub picMouseDownHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim sCallStackInfo As String = String.Empty
        ' Keeps the enum's default zero value when the button is none of left, middle or right.
        Dim nButton As DrasaDex.enuMouseButtons

        Try
            Dim nCtrlShift As DrasaDex.enuKeyMasks
            Dim oPicCtl As PictureBox

            ' Ignores input until Initialize has finished.
            If Not mbInitialized Then Return

            ' Saved for picDoubleClickHandler.
            mfMouseX = e.X
            mfMouseY = e.Y

            Select Case e.Button
                Case MouseButtons.Left
                    nButton = DrasaDex.enuMouseButtons.enuLeftButton
                Case MouseButtons.Middle
                    nButton = DrasaDex.enuMouseButtons.enuMiddleButton
                Case MouseButtons.Right
                    nButton = DrasaDex.enuMouseButtons.enuRightButton
            End Select

            oPicCtl = CType(sender, PictureBox)
            Select Case True
                Case (ModifierKeys And Keys.Shift) = Keys.Shift
                    nCtrlShift = nCtrlShift Or DrasaDex.enuKeyMasks.enuShiftMask
                Case (ModifierKeys And Keys.Control) = Keys.Control
                    nCtrlShift = nCtrlShift Or DrasaDex.enuKeyMasks.enuCtrlMask
                Case (ModifierKeys And Keys.Alt) = Keys.Alt
                    nCtrlShift = nCtrlShift Or DrasaDex.enuKeyMasks.enuAltMask
            End Select
            CType(moGDI, DrasaDex.IOTGraphManager).MouseDown(nButton, nCtrlShift, e.X, e.Y)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same mapping as the mouse-down handler, sent for every move, including moves with no button
    ''' held.
    ''' </summary>
    Private Sub picMouseMoveHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim sCallStackInfo As String = String.Empty
        Dim nButton As DrasaDex.enuMouseButtons

        Try
            Dim nCtrlShift As DrasaDex.enuKeyMasks
            Dim oPicCtl As PictureBox

            If Not mbInitialized Then Return

            mfMouseX = e.X
            mfMouseY = e.Y

            Select Case e.Button
                Case MouseButtons.Left
                    nButton = DrasaDex.enuMouseButtons.enuLeftButton
                Case MouseButtons.Middle
                    nButton = DrasaDex.enuMouseButtons.enuMiddleButton
                Case MouseButtons.Right
                    nButton = DrasaDex.enuMouseButtons.enuRightButton
            End Select

            oPicCtl = CType(sender, PictureBox)
            Select Case True
                Case (ModifierKeys And Keys.Shift) = Keys.Shift
                    nCtrlShift = nCtrlShift Or DrasaDex.enuKeyMasks.enuShiftMask
                Case (ModifierKeys And Keys.Control) = Keys.Control
                    nCtrlShift = nCtrlShift Or DrasaDex.enuKeyMasks.enuCtrlMask
                Case (ModifierKeys And Keys.Alt) = Keys.Alt
                    nCtrlShift = nCtrlShift Or DrasaDex.enuKeyMasks.enuAltMask
            End Select
            CType(moGDI, DrasaDex.IOTGraphManager).MouseMove(nButton, nCtrlShift, e.X, e.Y)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub


    ''' <summary>
    ''' Same mapping as the mouse-down handler, forwarded as a button release.
    ''' </summary>
    Private Sub picMouseUpHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim sCallStackInfo As String = String.Empty
        Dim nButton As DrasaDex.enuMouseButtons

        Try
            Dim nCtrlShift As DrasaDex.enuKeyMasks
            Dim oPicCtl As PictureBox

            If Not mbInitialized Then Return

            mfMouseX = e.X
            mfMouseY = e.Y

            Select Case e.Button
                Case MouseButtons.Left
                    nButton = DrasaDex.enuMouseButtons.enuLeftButton
                Case MouseButtons.Middle
                    nButton = DrasaDex.enuMouseButtons.enuMiddleButton
                Case MouseButtons.Right
                    nButton = DrasaDex.enuMouseButtons.enuRightButton
            End Select

            oPicCtl = CType(sender, PictureBox)
            'Is Control down
            Select Case True
                Case (ModifierKeys And Keys.Shift) = Keys.Shift
                    nCtrlShift = nCtrlShift Or DrasaDex.enuKeyMasks.enuShiftMask
                Case (ModifierKeys And Keys.Control) = Keys.Control
                    nCtrlShift = nCtrlShift Or DrasaDex.enuKeyMasks.enuCtrlMask
                Case (ModifierKeys And Keys.Alt) = Keys.Alt
                    nCtrlShift = nCtrlShift Or DrasaDex.enuKeyMasks.enuAltMask
            End Select
            CType(moGDI, DrasaDex.IOTGraphManager).MouseUp(nButton, nCtrlShift, e.X, e.Y)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the shared pointer to an arrow when the mouse leaves the chart, unless a drag is in
    ''' progress.
    ''' </summary>
    Private Sub picMouseLeaveHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sCallStackInfo As String = String.Empty

        Try
            If Not mbInitialized Then
                Return
            End If

            If goMouse IsNot Nothing Then
                If goMouse.Dragging = False Then
                    goMouse.DefaultMousePointer = DrasaDex.enuMousePointers.enuArrow
                End If
            End If
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the double-click at the last recorded position, then marks the chart dirty and
    ''' repaints it.
    ''' </summary>
    Private Sub picDoubleClickHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sCallStackInfo As String = String.Empty

        Try
            If Not mbInitialized Then Return

            CType(moGDI, DrasaDex.IOTGraphManager).DoubleClick(mfMouseX, mfMouseY)

            RepaintChart("picDoubleClickHandler")
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCallStackInfo, True)
        End Try
    End Sub


    ''' <summary>
    ''' Must be called once before the form is used. The order matters: the tables exist before the
    ''' grid binds to mdvResults, and the chart is registered with moGDI before any chart build or
    ''' paint.
    ''' </summary>
    Friend Sub Initialize(ByVal tSettings As DrasaDex.TypeHotStrategyFinderSettings, ByVal tRunResults As DrasaDex.TypeHotStrategyFinderRunResults, ByVal oChart As DrasaDex.IOTGraph, ByVal omdiMain As DrasaDex.INSGenericCallback, ByVal aoPeriods() As OTUTility2016.CPeriod, ByVal anSettings() As Byte, ByVal oIni As OTUTility2016.CIni)
        mtSettings = tSettings
        mtRunResults = tRunResults
        moChart = oChart
        momdiMain = omdiMain
        maoPeriods = aoPeriods

        'Set up our data table.
        InitializeData()
        'Set up Grid
        InitializeGrid(oIni)
        'add all strategy finder code charting objects & events to the form
        InitializeCharting()

        ' The Top button caption carries the plot count, for example "Top 5".
        cmdPlotTopX.Text = TL("Top %1", mtSettings.nPlotTop)

        'if we have results, display them
        If mtRunResults.atResults IsNot Nothing Then
            ' DisplayResults ends in UpdateChart, which builds the chart with the given settings.
            ' Without results the chart is built empty with default settings.
            DisplayResults(mtRunResults, anSettings)
        Else
            InitializeChart(Nothing)
        End If

        ' Set last so mouse handlers stay inert while the steps above run.
        mbInitialized = True

    End Sub

    ''' <summary>
    ''' Takes new settings and results, empties both tables and rebuilds the chart with default
    ''' graph settings. tdbResults.Tag is left unchanged.
    ''' </summary>
    Friend Sub UpdateSettings(ByVal tSettings As DrasaDex.TypeHotStrategyFinderSettings, ByVal tRunResults As DrasaDex.TypeHotStrategyFinderRunResults)

        mtSettings = tSettings
        mtRunResults = tRunResults

        mdtResults.Clear()
        mdtStats.Clear()

        UpdateChart(True, Nothing)
        momdiMain.MyCallback(1)

        cmdPlotTopX.Text = TL("Top %1", mtSettings.nPlotTop)

    End Sub

    ''' <summary>
    ''' Loads a run into the tables, shows cumulative stats and redraws the chart. It expects
    ''' atResults and abPlot to hold nNumStrategiesToTest entries and each bin array to hold
    ''' nNumBins entries.
    ''' </summary>
    Friend Sub DisplayResults(ByVal tRunResults As DrasaDex.TypeHotStrategyFinderRunResults, ByVal anSettings() As Byte)
        Dim nStrategy As Integer
        Dim nBin As Integer
        Dim oRow As DataRow

        ' Before Initialize, or after Terminate, the call does nothing.
        If momdiMain Is Nothing Then
            Exit Sub
        End If

        'Reset the data table.
        mdtResults.Clear()
        mdtStats.Clear()
        mtRunResults = tRunResults

        If mtRunResults.atResults Is Nothing Then
            Exit Sub
        End If

        ' Starts on the Rank column, so UpdateResultStats shows the cumulative (bin 0) stats and
        ' Rank is outlined.
        tdbResults.Tag = RANK_COLUMN

        'Update the table.
        For nStrategy = 0 To mtSettings.nNumStrategiesToTest - 1

            ' Bin i of a result goes to column i+1. With nNumBins = 8, columns "9" to "12" stay
            ' DBNull and FetchCellStyle shows them grey.
            oRow = mdtResults.NewRow

            ' Position in atResults. UpdatePlots uses it to write plot flags back, since the grid
            ' order follows rank.
            oRow.Item("Index") = nStrategy
            oRow.Item("Select") = mtRunResults.abPlot(nStrategy)
            oRow.Item("Strategy") = mtRunResults.atResults(nStrategy).sStrategy
            oRow.Item(RANK_COLUMN) = mtRunResults.atResults(nStrategy).nRank

            For nBin = 0 To mtSettings.nNumBins - 1
                oRow.Item(CStr(nBin + 1)) = mtRunResults.atResults(nStrategy).afBinStatValues(nBin)
                oRow.Item(CStr(nBin + 1) & "_Max") = mtRunResults.afBinMaxValues(nBin)
                oRow.Item(CStr(nBin + 1) & "_Min") = mtRunResults.afBinMinValues(nBin)

                ' Each strategy gets one stats row per bin, numbered from 1.
                AddStatsRecord(tRunResults.atResults(nStrategy).sStrategy, nBin + 1, mtRunResults.atResults(nStrategy).atBinStats(nBin))
            Next nBin

            ' Bin 0 holds the run's cumulative stats for the strategy.
            AddStatsRecord(mtRunResults.atResults(nStrategy).sStrategy, 0, mtRunResults.atResults(nStrategy).tCumulativeStats)

            mdtResults.Rows.Add(oRow)

        Next nStrategy

        ' Fills the stat columns from the bin chosen by Tag, set to Rank above.
        UpdateResultStats()

        'update the chart
        UpdateChart(True, anSettings)
        ' Redraws from the new data, then notifies the host.
        momdiMain.MyCallback(1)


    End Sub

    Friend Sub InvalidatePicBox()
        picSummary.Invalidate()
    End Sub


    ''' <summary>
    ''' Removes the chart from the graph manager and saves the grid layout to the ini. Clearing
    ''' momdiMain makes any later DisplayResults call return at once.
    ''' </summary>
    Friend Sub Terminate(ByVal oIni As OTUTility2016.CIni)
        momdiMain = Nothing
        CType(moGDI, DrasaDex.IOTGraphManager).DeleteGraph(CObj(moChart))
        moChart = Nothing
        CGrid.SaveGridEx(oIni, tdbResults)
    End Sub


    ''' <summary>
    ''' Returns whether strategies should be activated, plus the results including the user's abPlot
    ''' choices.
    ''' </summary>
    Friend Sub GetValues(ByRef bUpdateProfile As Boolean, ByRef tRunResults As DrasaDex.TypeHotStrategyFinderRunResults)
        bUpdateProfile = chkUpdateProfile.Checked
        tRunResults = mtRunResults
    End Sub

    ''' <summary>
    ''' Builds the stats table and the results table, then the rank-sorted view. It must run before
    ''' InitializeGrid, which binds that view.
    ''' </summary>
    Private Sub InitializeData()

        mdtStats = New DataTable("Stats")
        mdtStats.Columns.Add("Strategy", System.Type.GetType("System.String"))
        mdtStats.Columns.Add("Bin", System.Type.GetType("System.Int32"))
        mdtStats.Columns.Add("NT", System.Type.GetType("System.Single"))
        mdtStats.Columns.Add("NL", System.Type.GetType("System.Single"))
        mdtStats.Columns.Add("NS", System.Type.GetType("System.Single"))
        mdtStats.Columns.Add("HR", System.Type.GetType("System.Single"))
        mdtStats.Columns.Add("APR", System.Type.GetType("System.Single"))
        mdtStats.Columns.Add("PPT", System.Type.GetType("System.Single"))
        mdtStats.Columns.Add("P%", System.Type.GetType("System.Single"))
        mdtStats.Columns.Add("PPT*NT", System.Type.GetType("System.Single"))

        ' Composite key, so one strategy can have one row per bin plus the cumulative row 0.
        mdtStats.PrimaryKey = New DataColumn() {mdtStats.Columns("Strategy"), mdtStats.Columns("Bin")}

        mdtResults = New DataTable("Results")
        mdtResults.Columns.Add("Index", System.Type.GetType("System.Int32"))
        mdtResults.Columns.Add("Select", System.Type.GetType("System.Boolean"))
        mdtResults.Columns.Add("Strategy", System.Type.GetType("System.String"))
        mdtResults.Columns.Add(RANK_COLUMN, System.Type.GetType("System.Int32"))
        ' Bin value columns, named by their 1-based bin number. HeadClick relies on these names
        ' being numeric.
        mdtResults.Columns.Add("12", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("11", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("10", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("9", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("8", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("7", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("6", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("5", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("4", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("3", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("2", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("1", System.Type.GetType("System.Single"))
        ' Per-bin max and min across strategies, repeated on every row so FetchCellStyle can read
        ' them by DataField & "_Max" and "_Min".
        mdtResults.Columns.Add("12_Max", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("11_Max", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("10_Max", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("9_Max", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("8_Max", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("7_Max", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("6_Max", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("5_Max", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("4_Max", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("3_Max", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("2_Max", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("1_Max", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("12_Min", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("11_Min", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("10_Min", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("9_Min", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("8_Min", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("7_Min", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("6_Min", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("5_Min", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("4_Min", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("3_Min", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("2_Min", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("1_Min", System.Type.GetType("System.Single"))
        ' Stat columns filled from mdtStats by UpdateResultStats for the currently chosen bin.
        mdtResults.Columns.Add("NT", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("NL", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("NS", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("HR", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("APR", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("PPT", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("P%", System.Type.GetType("System.Single"))
        mdtResults.Columns.Add("PPT*NT", System.Type.GetType("System.Single"))

        mdtResults.PrimaryKey = New DataColumn() {mdtResults.Columns("Strategy")}

        ' Ascending rank puts rank 1 at the top of the grid.
        mdvResults = New DataView(mdtResults)
        mdvResults.Sort = "[Rank] Asc"

    End Sub

    Private Sub InitializeGrid(ByVal oINI As OTUTility2016.CIni)

        ' Stored and default column widths passed to CGrid.LoadGrid with the ini.
        Dim aWidths() As Integer = New Integer(2) {20, 45, 35}
        Dim aDefWidths() As Integer = New Integer(22) {40, 70, 50, _
            40, 40, 40, 40, 40, 40, 40, 40, 40, 40, _
            40, 40, 40, 40, 40, 40, 40, 40, 40, 40}

        'load widths
        CGrid.InitGrid(tdbResults)
        CGrid.LoadGrid(oINI, tdbResults, aWidths, aDefWidths)

        moGridResults = New CGrid(tdbResults, CGrid.enuMultiSelect.None, False)
        moGridResults.PageOneRow = True

        tdbResults.MarqueeStyle = MarqueeEnum.NoMarquee

        ' This NumberFormat makes the grid raise FormatText for the bin columns, which turns empty
        ' text into "0".
        tdbResults.Columns("12").NumberFormat = "FormatText Event"
        tdbResults.Columns("11").NumberFormat = "FormatText Event"
        tdbResults.Columns("10").NumberFormat = "FormatText Event"
        tdbResults.Columns("9").NumberFormat = "FormatText Event"
        tdbResults.Columns("8").NumberFormat = "FormatText Event"
        tdbResults.Columns("7").NumberFormat = "FormatText Event"
        tdbResults.Columns("6").NumberFormat = "FormatText Event"
        tdbResults.Columns("5").NumberFormat = "FormatText Event"
        tdbResults.Columns("4").NumberFormat = "FormatText Event"
        tdbResults.Columns("3").NumberFormat = "FormatText Event"
        tdbResults.Columns("2").NumberFormat = "FormatText Event"
        tdbResults.Columns("1").NumberFormat = "FormatText Event"

        ' FetchStyle makes the grid raise FetchCellStyle for the Rank and bin columns of the Ranks
        ' split, which is where shading happens.
        tdbResults.Splits("Ranks").DisplayColumns(RANK_COLUMN).FetchStyle = True
        tdbResults.Splits("Ranks").DisplayColumns("12").FetchStyle = True
        tdbResults.Splits("Ranks").DisplayColumns("11").FetchStyle = True
        tdbResults.Splits("Ranks").DisplayColumns("10").FetchStyle = True
        tdbResults.Splits("Ranks").DisplayColumns("9").FetchStyle = True
        tdbResults.Splits("Ranks").DisplayColumns("8").FetchStyle = True
        tdbResults.Splits("Ranks").DisplayColumns("7").FetchStyle = True
        tdbResults.Splits("Ranks").DisplayColumns("6").FetchStyle = True
        tdbResults.Splits("Ranks").DisplayColumns("5").FetchStyle = True
        tdbResults.Splits("Ranks").DisplayColumns("4").FetchStyle = True
        tdbResults.Splits("Ranks").DisplayColumns("3").FetchStyle = True
        tdbResults.Splits("Ranks").DisplayColumns("2").FetchStyle = True
        tdbResults.Splits("Ranks").DisplayColumns("1").FetchStyle = True

        Dim oSplit As C1.Win.C1TrueDBGrid.Split
        Dim oDC As C1.Win.C1TrueDBGrid.C1DisplayColumn

        ' Locks every column except Select in every split, so AfterColUpdate can only follow a
        ' plot-choice edit.
        For Each oSplit In tdbResults.Splits
            For Each oDC In oSplit.DisplayColumns
                If StrComp(oDC.Name, "Select", CompareMethod.Text) <> 0 Then
                    oDC.Locked = True
                End If
            Next
        Next

        tdbResults.AllowColSelect = True

        ' Binds the sorted view, not the table, so the display order is by rank.
        tdbResults.SetDataBinding(mdvResults, "", True)

    End Sub

    ''' <summary>
    ''' Creates the GDI+ manager on picSummary, registers the chart, routes chart menu events back
    ''' to this form, and wires the picture box events to the handlers above.
    ''' </summary>
    Private Sub InitializeCharting()

        ' Create charting object 
        moGDI = New CGDIPlus()
        CType(moGDI, CGDIPlus).Initialize(picSummary)

        ' The chart must be added before any paint, since picPaintHandler refreshes through moGDI.
        CType(moGDI, DrasaDex.IOTGraphManager).AddGraph(moChart, -1)
        moChart.Move(0, 0, (picSummary.Width - 1), (picSummary.Height - 1))

        ' Set callback for chart menu events
        CType(moChart, INSChart).SetMenuEvent(Me)

        ' Connect PictureBox events to CGDI object
        AddHandler picSummary.Paint, AddressOf picPaintHandler
        AddHandler picSummary.Resize, AddressOf picResizeHandler
        AddHandler picSummary.MouseDown, AddressOf picMouseDownHandler
        AddHandler picSummary.MouseMove, AddressOf picMouseMoveHandler
        AddHandler picSummary.MouseUp, AddressOf picMouseUpHandler
        AddHandler picSummary.MouseLeave, AddressOf picMouseLeaveHandler
        AddHandler picSummary.DoubleClick, AddressOf picDoubleClickHandler

    End Sub

    ''' <summary>
    ''' Sets the chart calendar and back-test dates, then replaces moGraph with a new curve graph
    ''' that carries the given settings bytes. When anSettings is Nothing, the settings are passed
    ''' as Nothing.
    ''' </summary>
    Private Sub InitializeChart(ByVal anSettings() As Byte)

        Dim oNSChart As INSChart = moChart
        oNSChart.AutoScaleLockVisible = False

        ' The base periodicity and compression of a matching period are preferred. If none is
        ' found, the raw values from the settings are used.
        Dim oPeriod As CPeriod = CPortfolioSimulation.GetPeriod(mtSettings.nPeriodicity, mtSettings.nCompression, maoPeriods)

        Dim nPeriodicity As DrasaDex.enuPeriodicity
        Dim nCompression As Short
        If oPeriod IsNot Nothing Then
            nPeriodicity = oPeriod.BasePeriodicity
            nCompression = oPeriod.BaseCompression
        Else
            nPeriodicity = mtSettings.nPeriodicity
            nCompression = mtSettings.nCompression
        End If

        'set the periodicity to determine calendar
        oNSChart.PeriodicityCompression(nPeriodicity, nCompression)
        ' Back-test start and end dates of the run are given to the chart.
        oNSChart.BTStartDate = mtRunResults.dBTStartDate
        oNSChart.BTEndDate = mtRunResults.dBTEndDate


        ' The old curve graph is terminated before a new one replaces it.
        If moGraph IsNot Nothing Then
            moGraph.Terminate()
        End If

        ' Zero when there are no results, otherwise the length of atResults. The graph also
        ' receives nNumStrategiesToTest separately.
        Dim nNumStrategies As Integer = 0
        If mtRunResults.atResults IsNot Nothing AndAlso mtRunResults.atResults.Length > 0 Then
            nNumStrategies = mtRunResults.atResults.Length
        End If
        moGraph = New OTGraphs2016.CDrawStrategyFinderCurve(mtSettings.nNumStrategiesToTest, mtRunResults, New OTGraphs2016.CDrawSettingsStrategyFinderCurve(nNumStrategies))

        moGraph.SetSettings(anSettings)
        ' Hands the graph the same periodicity and compression just given to the chart.
        moGraph.SetProperties(-9998, nPeriodicity)
        moGraph.SetProperties(-9997, nCompression)
        ' The curve goes into the price plot zone of the chart.
        CType(moChart, DrasaDex.IOTGraphManager).AddGraph(moGraph, DrasaDex.enuPCDChartZone.enuChartZonePricePlot)

    End Sub

    ''' <summary>
    ''' Always rebuilds the graph. When bProcessDP is True it also rebuilds the chart's data series.
    ''' The series length equals adDate.Length, and it is built from envelope arrays that start from
    ''' strategy 0's bin values and are combined with each strategy's values through the indicator
    ''' library.
    ''' </summary>
    Private Sub UpdateChart(ByVal bProcessDP As Boolean, ByVal anSettings() As Byte)

        Dim dM As Single()
        Dim dmax As Single()
        Dim dmin As Single()
        Dim dtemp As Single()
        Dim i As Integer
        Dim j As Integer
        Dim oDP As OTVotingEngine2016.CDP
        Dim olib As OTIndi2016.CIndicatorLib = New OTIndi2016.CIndicatorLib

        InitializeChart(anSettings)
        CType(moChart, INSChart).SetDirty("frmHotStrategyFinder:Results Change")

        'whether to process the dp
        If bProcessDP Then
            'set the data for the main series in the equity curve
            oDP = CType(CType(moChart, INSChart).DP, OTVotingEngine2016.CDP)

            ' Without dates the series is set empty. NumRec then becomes zero and RightDate is
            ' left as it was.
            If mtRunResults.adDate IsNot Nothing Then
                ReDim dtemp(mtRunResults.adDate.Length - 1)
                ReDim dmax(mtRunResults.adDate.Length - 1)
                ReDim dmin(mtRunResults.adDate.Length - 1)
                ReDim dM(mtRunResults.adDate.Length - 1)

                ' Only the first nNumBins slots are seeded. The rest of each array keeps its zero
                ' default.
                For i = 0 To mtSettings.nNumBins - 1
                    dmax(i) = mtRunResults.atResults(0).afBinStatValues(i)
                Next i
                For j = 0 To mtSettings.nNumStrategiesToTest - 1
                    For i = 0 To mtSettings.nNumBins - 1
                        dtemp(i) = mtRunResults.atResults(j).afBinStatValues(i)
                    Next i
                    ' The library combines the running arrays with this strategy's values over
                    ' adDate.Length entries, and the results replace dmax and dmin.
                    dmax = olib.indMaxArray(0, mtRunResults.adDate.Length, dmax, dtemp)
                    dmin = olib.indMinArray(0, mtRunResults.adDate.Length, dmin, dtemp)
                Next j
                ' The same max and min arrays are passed in several positions of the price data.
                oDP.SetPriceArr(mtRunResults.adDate.Length, dmax, dmin, dmax, dmin, dM, mtRunResults.adDate, dmax)
            Else
                oDP.SetPriceArr(0, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            End If

            ' Processes the new data so NumRec and Date reflect it.
            oDP.ProcessDP(True, False, 0, False)

            CType(moChart, INSChart).NumRec = oDP.NumRec
            ' Scrolls the chart to the last date only when there is data.
            If oDP.NumRec > 0 Then
                CType(moChart, INSChart).RightDate = oDP.Date(oDP.NumRec - 1)
            End If

        End If

        'refresh the chart template object
        CType(CType(moChart, INSChart).Template, CChartTemplate).Refresh()

        ' Requests a repaint so picPaintHandler draws the updated chart.
        picSummary.Invalidate()

    End Sub


    ''' <summary>
    ''' Marks the chart dirty with a reason string, then repaints.
    ''' </summary>
    Private Sub RepaintChart(ByVal sReason As String)
        CType(moChart, INSChart).SetDirty(sReason)
        picSummary.Invalidate()
    End Sub

    ''' <summary>
    ''' Adds one selected row per strategy name to test. Index, Rank and every bin column stay
    ''' empty.
    ''' </summary>
    Private Sub AddStrategies()
        Dim oRow As DataRow
        Dim nStrategy As Integer

        'Update the table.
        For nStrategy = 0 To mtSettings.nNumStrategiesToTest - 1
            oRow = mdtResults.NewRow
            oRow.Item("Select") = True
            oRow.Item("Strategy") = mtSettings.asStrategiesToTest(nStrategy)
            mdtResults.Rows.Add(oRow)
        Next nStrategy

    End Sub

    ''' <summary>
    ''' Copies the eight stats for the chosen bin into each result row. Tag "3" gives the filter
    ''' "[Strategy] = 'name' AND [Bin] = 3". Rank or any other non-numeric Tag gives bin 0, the
    ''' cumulative stats. A strategy with no matching row gets zeros.
    ''' </summary>
    Private Sub UpdateResultStats()

        Dim oView As DataView = New DataView(mdtStats)
        Dim oViewStrategies As DataView = New DataView(mdtResults)
        Dim nBin As Integer
        Dim nStrategy As Integer
        Dim sStrategy As String

        If IsNumeric(tdbResults.Tag) Then
            nBin = CInt(tdbResults.Tag)
        Else
            nBin = 0
        End If

        For nStrategy = 0 To oViewStrategies.Count - 1
            sStrategy = oViewStrategies(nStrategy).Item("Strategy")
            ' The strategy name goes through SQLFixup before being placed inside quotes in the
            ' filter.
            oView.RowFilter = "[Strategy] = '" & SQLFixup(sStrategy) & "' AND [Bin] = " & nBin
            If oView.Count > 0 Then
                oViewStrategies(nStrategy).Item("NT") = oView(0).Item("NT")
                oViewStrategies(nStrategy).Item("NL") = oView(0).Item("NL")
                oViewStrategies(nStrategy).Item("NS") = oView(0).Item("NS")
                oViewStrategies(nStrategy).Item("HR") = oView(0).Item("HR")
                oViewStrategies(nStrategy).Item("APR") = oView(0).Item("APR")
                oViewStrategies(nStrategy).Item("PPT") = oView(0).Item("PPT")
                oViewStrategies(nStrategy).Item("P%") = oView(0).Item("P%")
                oViewStrategies(nStrategy).Item("PPT*NT") = oView(0).Item("PPT*NT")
                ' The split caption shows which segment the stat columns describe. It changes only
                ' for rows where a match is found.
                If nBin > 0 Then
                    tdbResults.Splits("Stats").Caption = TL("Statistics for Segment %1", nBin)
                Else
                    tdbResults.Splits("Stats").Caption = TL("Cumulative Statistics for All Segments")
                End If
            Else
                oViewStrategies(nStrategy).Item("NT") = 0.0!
                oViewStrategies(nStrategy).Item("NL") = 0.0!
                oViewStrategies(nStrategy).Item("NS") = 0.0!
                oViewStrategies(nStrategy).Item("HR") = 0.0!
                oViewStrategies(nStrategy).Item("APR") = 0.0!
                oViewStrategies(nStrategy).Item("PPT") = 0.0!
                oViewStrategies(nStrategy).Item("P%") = 0.0!
                oViewStrategies(nStrategy).Item("PPT*NT") = 0.0!
            End If

        Next
    End Sub

    ''' <summary>
    ''' Adds one stats row. Bin 0 is the cumulative entry. A repeated strategy and bin pair throws
    ''' on Add because of the key.
    ''' </summary>
    Private Sub AddStatsRecord(ByVal sStrategy As String, ByVal nBin As Integer, ByVal tStats As DrasaDex.TypeHotStrategyFinderStats)
        Dim oRow As DataRow
        oRow = mdtStats.NewRow
        oRow.Item("Strategy") = sStrategy
        oRow.Item("Bin") = nBin
        oRow.Item("NT") = tStats.nNT
        oRow.Item("NL") = tStats.nNL
        oRow.Item("NS") = tStats.nNS
        oRow.Item("HR") = tStats.fHR
        oRow.Item("APR") = tStats.fAPR
        oRow.Item("PPT") = tStats.fPPT
        oRow.Item("P%") = tStats.fPPercent
        oRow.Item("PPT*NT") = tStats.fPPTNT
        mdtStats.Rows.Add(oRow)
    End Sub

    ''' <summary>
    ''' Copies every row's Select flag into mtRunResults.abPlot by its Index, then redraws the curve
    ''' without reprocessing the data series.
    ''' </summary>
    Private Sub UpdatePlots()

        'update run results with user selections
        Dim oView As DataView = New DataView(mdtResults)
        Dim nIndex As Integer
        Dim oDVR As DataRowView
        For Each oDVR In oView
            ' Index, not view position, maps the row back to its slot in abPlot.
            nIndex = CInt(oDVR.Item("Index"))
            mtRunResults.abPlot(nIndex) = CBool(oDVR.Item("Select"))
        Next

        'and replot
        Dim anSettings() As Byte = CType(moGraph.GetSettings, Byte())
        ' Settings are read from the current graph before UpdateChart rebuilds it, so the user's
        ' graph options carry over. False keeps the existing data series.
        UpdateChart(False, anSettings)

    End Sub

    ''' <summary>
    ''' Called by the chart on right-click. It opens the scale menu or the main menu near the click,
    ''' shifted 2 left and 3 up. Zone, status line and legend clicks do nothing.
    ''' </summary>
    Public Sub RightClick(ByVal nMenu As DrasaDex.INSChartMenuEvents.enuChartRightClick, ByVal fX As Single, ByVal fY As Single) Implements DrasaDex.INSChartMenuEvents.RightClick
        Dim nPoint As Point
        nPoint = New Point(CInt(fX) - 2, CInt(fY) - 3)
        Select Case nMenu
            Case INSChartMenuEvents.enuChartRightClick.enuChartRightClickAutoScale
                ' The check marks mirror the chart's current AutoScale value each time the menu
                ' opens.
                mnuAutoScale.Checked = CType(moChart, INSChart).AutoScale
                mnuCustomScale.Checked = Not CType(moChart, INSChart).AutoScale
                ContextMenuScale.Show(picSummary, nPoint)
            Case INSChartMenuEvents.enuChartRightClick.enuChartRightClickMain
                ContextMenuChartMain.Show(picSummary, nPoint)
            Case INSChartMenuEvents.enuChartRightClick.enuChartRightClickZone1
            Case INSChartMenuEvents.enuChartRightClick.enuChartRightClickZone2
            Case INSChartMenuEvents.enuChartRightClick.enuChartRightClickZone3
            Case INSChartMenuEvents.enuChartRightClick.enuChartRightClickZone4
            Case INSChartMenuEvents.enuChartRightClick.enuChartRightClickStatusline
            Case INSChartMenuEvents.enuChartRightClick.enuChartRightClickLegend
        End Select

    End Sub


End Class
