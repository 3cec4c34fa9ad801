' Prints whichever 2D or 3D chart tab is selected as a single landscape page, and handles strategy
' selection, search-settings changes and minimize/restore for the strategy finder form.
' mnuPrint_Click builds a PrintDocument and wires MyPrintPage to it, and MyPrintPage draws the
' chart between a header and a footer. A settings change is stored in mtFastSearchSettings before
' the UI is saved and reloaded. Each handler sends exceptions accepted by FilterNativeException to
' LogError, along with the native stack text the filter writes into sStackInfo.
Imports OTUtility2016.modUtilityMain
Imports OTUtility2016.modAppUtils
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports DrasaDex.modOTError

Partial Friend Class frmStrategyFinder
    Inherits DrasaDex.frmBase

    Friend WithEvents tabStrategyFinder As System.Windows.Forms.TabControl
    Friend WithEvents tabGraph2D As System.Windows.Forms.TabPage
    Friend WithEvents tabGraph3D As System.Windows.Forms.TabPage

    Private ctlOutputSettings As ctlOutputSettings
    Private mtFastSearchSettings As ctlFastSearchSettings.TypeFastSearchSettings
    ''' <summary>
    ''' Holds the MDI window state captured when this form is minimized, and is written back on
    ''' later location changes when it is zero or more.
    ''' </summary>
    Private mnMainWindowState As Short

    Private Sub mnuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim sStackInfo As String = String.Empty
        Try

            Dim oPrint As New PrintDocument
            oPrint.DefaultPageSettings.Landscape = True
            oPrint.DocumentName = "Strategy Wizard: " & cmbStrategy.Text
            ' The handler is attached only for the duration of Print, which raises PrintPage, and
            ' is then removed so it does not outlive the disposed document.
            AddHandler oPrint.PrintPage, AddressOf MyPrintPage
            oPrint.Print()
            RemoveHandler oPrint.PrintPage, AddressOf MyPrintPage
            oPrint.Dispose()

            ' Redraws both on-screen charts once their Draw calls have rendered into the printer
            ' graphics.
            c1cOutput2D.Refresh()
            c1cOutput3D.Refresh()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackInfo, True)
        End Try

    End Sub

    Private Sub MyPrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim sStackInfo As String = String.Empty
        Try

            '-------------
            Dim rectPage As Rectangle = e.MarginBounds
            ' One text row in the form font is reserved at the top and one at the bottom, plus 10
            ' pixels of gap. For example, with a margin top of 100, a height of 650 and nHeight
            ' 15, the chart area starts at 120 and is 650-30-10=610 tall.
            Dim nHeight As Integer = CInt(e.Graphics.MeasureString("Strategy Wizard", Me.Font).Height)

            '-------------
            rectPage = New Rectangle(e.MarginBounds.Left, _
                e.MarginBounds.Top + nHeight + 5, _
                e.MarginBounds.Width, _
                e.MarginBounds.Height - (2 * nHeight) - 10)  'Add additional height for one row of text at top of page and one at bottom of page
            If tabStrategyFinder.SelectedTab Is tabGraph2D Then
                Call c1cOutput2D.Draw(e.Graphics, rectPage)
            ElseIf tabStrategyFinder.SelectedTab Is tabGraph3D Then
                Call c1cOutput3D.Draw(e.Graphics, rectPage)
            Else
                ' With no chart tab selected, nothing is drawn and HasMorePages keeps its default
                ' False, so a blank page prints and the job ends.
                Exit Sub
            End If

            '-------------
            Dim fmt As StringFormat = New StringFormat

            ' Right-to-left layout ends the date string at the x coordinate given, so passing the
            ' right margin right-aligns it in the footer.
            fmt.FormatFlags = StringFormatFlags.DirectionRightToLeft

            e.Graphics.DrawString(cmbStrategy.Text, Me.Font, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Top)
            e.Graphics.DrawString(AppName() & ": Strategy Wizard", Me.Font, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Bottom - nHeight + 5)
            e.Graphics.DrawString(Now.ToLongDateString & " " & Now.ToLongTimeString, Me.Font, Brushes.Black, e.MarginBounds.Right, e.MarginBounds.Bottom - nHeight + 5, fmt)
            ' The chart always fits on one page, so printing stops after this page.
            e.HasMorePages = False  ' Set HasMorePages accordingly 

            fmt.Dispose()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackInfo, True)
        End Try

    End Sub

    Private Sub ctlSearchMethod_SettingsChanged(ByVal tSearchSettings As ctlFastSearchSettings.TypeFastSearchSettings)

        Dim sStackInfo As String = String.Empty
        Try

            ' The new settings are stored first, then the UI is saved to the experiment path and
            ' reloaded so the form reflects the saved state.
            mtFastSearchSettings = tSearchSettings
            SaveUI(moExperiment.Path)
            LoadUI()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackInfo, True)
        End Try

    End Sub


    Private Sub cmbStrategy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim sStackInfo As String = String.Empty
        Try

            ' A missing selection becomes an empty string, so ToString is never called on Nothing.
            Call ctlOutputSettings.SetStrategy(IIf(cmbStrategy.SelectedItem Is Nothing, "", cmbStrategy.SelectedItem).ToString)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackInfo, True)
        End Try

    End Sub

    Private Sub frmStrategyFinder_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim sStackInfo As String = String.Empty
        Try

            'When minimizing the form the location changes and the mdi state is saved.
            'When coming out of minimizing the location changes again and the mdi state is reset.
            If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                ' Minimizing also moves the form. The current MDI state is saved before it is
                ' overwritten with Minimized, so a later location change can restore it.
                mnMainWindowState = goOTProcessCallback.mdiWindowState
                goOTProcessCallback.mdiWindowState = FormWindowState.Minimized
                Me.Visible = True
                Me.Refresh()
            Else
                If mnMainWindowState >= 0 Then
                    goOTProcessCallback.mdiWindowState = mnMainWindowState
                End If
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackInfo, True)
        End Try

    End Sub

End Class
