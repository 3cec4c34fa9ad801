' Event handlers for the strategy maker form's output views. Chart option controls rebuild the 2D
' or 3D chart through Update2DChart or Update3DChart, while the scroll bars turn the 3D view
' directly. Mouse moves over either chart write the data under the cursor into that chart's
' footer, and the print menu renders the chart on the selected tab. Load, closing and location
' handlers size the flow-chart controls, restore the enabled strategy list, save and pause the
' experiment, and track the minimized state. Every handler wraps its body in the same Try whose
' catch filter collects native exception details before LogError records them.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class frmStrategyMaker
	Inherits DrasaDex.frmBase

	''' <summary>
	''' Names of strategy files, without folder or ".ots" extension, that the closing handler
	''' re-enables one by one. When it is Nothing, that restore step is skipped entirely.
	''' </summary>
	Private masEnabledStrategies() As String

#Region "Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Shape, size and average options affect only the 2D chart, so each of these three handlers
    ''' rebuilds it whole through Update2DChart.
    ''' </summary>
    Private Sub cmbShape_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbShape.SelectedIndexChanged
		Dim sNativeInfo As String = String.Empty

		Try
			Call Update2DChart()
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			' The filter runs before the stack unwinds, so GetExceptionPointers still refers to
			' the current exception and sNativeInfo is filled in before this logging call appends
			' it to the managed stack trace.
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
    Private Sub cmbSize_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbSize.SelectedIndexChanged
		Dim sNativeInfo As String = String.Empty

		Try
			Call Update2DChart()
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
    Private Sub chkDisplayAvg_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDisplayAvg.CheckedChanged
		Dim sNativeInfo As String = String.Empty

		Try
			Call Update2DChart()
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
    ''' <summary>
    ''' The 3D parameters, output and style controls all feed the 3D chart, so a change to any of
    ''' them rebuilds it through Update3DChart.
    ''' </summary>
    Private Sub cmb3DParam1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmb3DParam1.SelectedIndexChanged
		Dim sNativeInfo As String = String.Empty

		Try
			Call Update3DChart()
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
    Private Sub cmb3DParam2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmb3DParam2.SelectedIndexChanged
		Dim sNativeInfo As String = String.Empty

		Try
			Call Update3DChart()
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
    Private Sub cmb3DOutput_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmb3DOutput.SelectedIndexChanged
		Dim sNativeInfo As String = String.Empty

		Try
			Call Update3DChart()
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub

    Private Sub cmbStyle_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbStyle.SelectedIndexChanged
		Dim sNativeInfo As String = String.Empty

		Try
			Call Update3DChart()
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
    Private Sub hscRotate_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles hscRotate.Scroll
		Dim sNativeInfo As String = String.Empty

		Try
			' The rotation is applied to the chart view directly, so turning the chart needs no
			' rebuild of its data.
			c1cOutput3D.ChartArea.View.RotationZ = Me.hscRotate.Value
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
    Private Sub vscZAxis_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles vscZAxis.Scroll
		Dim sNativeInfo As String = String.Empty

		Try
			' The scroll value is inverted into the X rotation: a value of 0 gives 90, a value of
			' 30 gives 60, so moving the bar down tilts the view the other way.
			c1cOutput3D.ChartArea.View.RotationX = 90 - Me.vscZAxis.Value
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
    Private Sub cmd3DColor1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd3DColor1.Click
		Dim sNativeInfo As String = String.Empty

		Try
			Dim oIni As New OTUtility2016.CIni

			' The swatch label's BackColor is where the chosen color is kept. The dialog opens on
			' it, and both the label and the chart change only when the user picks OK.
			ColorDialog1.Color = Me.lbl3dColor1.BackColor
			ColorDialog1.AnyColor = True
			ColorDialog1.AllowFullOpen = True
			If ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
				Me.lbl3dColor1.BackColor = ColorDialog1.Color
				Call Update3DChart()
			End If
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
    Private Sub cmd3DColor2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd3DColor2.Click
		Dim sNativeInfo As String = String.Empty

		Try
			' This does the same as the first color button, for the second swatch. Cancel leaves
			' the label and the chart as they were.
			ColorDialog1.Color = lbl3dColor2.BackColor
			ColorDialog1.AnyColor = True
			ColorDialog1.AllowFullOpen = True
			If ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
				lbl3dColor2.BackColor = ColorDialog1.Color
				Call Update3DChart()
			End If
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
    ''' <summary>
    ''' Hit-tests the 2D chart under the cursor and shows the parameter values of the experiment
    ''' block that produced the nearest point.
    ''' </summary>
    Private Sub c1cOutput2D_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles c1cOutput2D.MouseMove
		Dim sNativeInfo As String = String.Empty
		Dim iDistance As Integer
		Dim iPtIdx As Integer
		Dim iSeries As Integer

		Try
			Dim sMsg As String
			Dim i As Integer

			sMsg = " "
			' There are no statistics before any results exist, so the handler leaves and the
			' footer keeps whatever text it had.
			If moExperiment.mdtStatistics Is Nothing Then
				Exit Sub
			End If
			' CoordToDataIndex finds the nearest point on the chart group and returns its series,
			' its point index and its distance from the cursor in pixels.
			If c1cOutput2D.ChartGroups(0).CoordToDataIndex(eventArgs.X, eventArgs.Y, C1.Win.C1Chart.CoordinateFocusEnum.XandYCoord, iSeries, iPtIdx, iDistance) Then
				' A point counts only within 4 pixels and on the first series, and its index must
				' be a valid row of the statistics table, because that index picks the row.
				If iDistance <= 4 Then
					If iSeries = 0 Then
						If iPtIdx >= 0 Then
							If iPtIdx < moExperiment.mdtStatistics.Rows.Count Then
								' With more than 5 parameters, the single "Blocks" column is
								' shown. Otherwise each parameter's "Block i" column is listed
								' after its short name. For two parameters with values 3 and 5 the
								' text is " P1: 3; P2: 5", where P1 and P2 stand for the short
								' names; the leading space comes from the initial sMsg.
								If moExperiment.Count > 5 Then
									sMsg = "Blocks: " & CStr(moExperiment.mdtStatistics.Rows(iPtIdx).Item("Blocks"))
								Else 
									For i = 0 To moExperiment.Count - 1
										If i > 0 Then
											sMsg = sMsg & "; "
										End If
										sMsg = sMsg & moExperiment(i).ShortName() & ": " & CStr(moExperiment.mdtStatistics.Rows(iPtIdx).Item("Block " & i))
									Next i
								End If
							End If
						End If
					End If
				End If
			End If

			' When no point qualifies, the footer is reset to a single space.
			c1cOutput2D.Footer.Text = sMsg
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
    ''' <summary>
    ''' Converts the cursor position on the 3D chart into data coordinates and shows them with the
    ''' two chosen parameter names and the output name.
    ''' </summary>
    Private Sub c1cOutput3D_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles c1cOutput3D.MouseMove
		Dim x_value As Single
		Dim y_value As Single
		Dim z_value As Single
		Dim sNativeInfo As String = String.Empty

		Try
			Dim sMsg As String

			' Both parameter combo indexes must be valid positions in moExperiment, because they
			' are used below to look up short names. Any index out of range leaves the footer
			' unchanged.
			If cmb3DParam1.SelectedIndex < 0 Then
				Exit Sub
			End If
			If cmb3DParam1.SelectedIndex >= moExperiment.Count Then
				Exit Sub
			End If
			If cmb3DParam2.SelectedIndex < 0 Then
				Exit Sub
			End If
			If cmb3DParam2.SelectedIndex >= moExperiment.Count Then
				Exit Sub
			End If

			' CoordToDataCoord returns False when the cursor is outside the plotted data. In that
			' case x_value, y_value and z_value are not used.
			If c1cOutput3D.ChartGroups(0).ChartData.CoordToDataCoord(eventArgs.X, eventArgs.Y, x_value, y_value, z_value) Then
				sMsg = moExperiment(cmb3DParam1.SelectedIndex).ShortName() & ": " & x_value & "; " & moExperiment(cmb3DParam2.SelectedIndex).ShortName() & ": " & y_value & vbCrLf & cmb3DOutput.Text & ": " & z_value.ToString
			Else
				' This blank text keeps the same two-line shape as the coordinate message.
				sMsg = " " & vbCrLf & " "
			End If
			c1cOutput3D.Footer.Text = sMsg
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
    Private Sub mnuPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrint.Click
		Dim sNativeInfo As String = String.Empty

		Try
			Dim prndocMain As Printing.PrintDocument

			' The page is printed landscape and titled with the current strategy name.
			prndocMain = New Printing.PrintDocument
			With prndocMain
				.DefaultPageSettings.Landscape = True
				.DocumentName = "Strategy Maker: " & cmbStrategy.Text
				' The page handler is attached only for this print. Print raises PrintPage
				' synchronously, so removing the handler afterwards keeps repeated prints from
				' stacking handlers.
				AddHandler .PrintPage, AddressOf Me.MyPrintPage
				.Print()
				RemoveHandler .PrintPage, AddressOf Me.MyPrintPage
				.Dispose()
			End With

			' Both on-screen charts are repainted after printing.
			c1cOutput2D.Refresh()
			c1cOutput3D.Refresh()
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub
	
	''' <summary>
	''' Draws one page: the selected chart fills the margin area minus a header band and a footer
	''' band, with the strategy name above the chart and the application name and the time below it.
	''' </summary>
	Private Sub MyPrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
		Dim sNativeInfo As String = String.Empty

		Try
			Dim rPrint As System.Drawing.Rectangle
			Dim iHdrHeight As Integer
			Dim strFormat As System.Drawing.StringFormat

			rPrint = e.MarginBounds
			' The height of one line of text in the form font sets the size of both bands.
			iHdrHeight = CInt(e.Graphics.MeasureString("Strategy Maker", Me.Font).Height)

			With e.MarginBounds
				' The chart rectangle starts iHdrHeight+5 below the top margin and is
				' 2*iHdrHeight+10 shorter. For example, with a margin top of 50, a margin height
				' of 700 and a line height of 15, the chart spans 70 to 730, leaving 20 units
				' above and below it.
				rPrint = New Rectangle(.Left, .Top + iHdrHeight + 5, .Width, .Height - 2 * iHdrHeight - 10)
			End With

			' Only the 2D or 3D graph tab prints. On any other tab the handler exits before
			' drawing anything, so the page stays blank.
			If tabStrategyMaker.SelectedTab Is tabGraph2D Then
				c1cOutput2D.Draw(e.Graphics, rPrint)
			ElseIf tabStrategyMaker.SelectedTab Is tabGraph3D Then 
				c1cOutput3D.Draw(e.Graphics, rPrint)
			Else
				Exit Sub
			End If

			strFormat = New System.Drawing.StringFormat
			' The right-to-left format makes the date line end at the right margin instead of
			' starting there.
			strFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft
			' The strategy name is written at the top-left corner of the margin, inside the header
			' band.
			e.Graphics.DrawString(cmbStrategy.Text, Me.Font, System.Drawing.Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Top)
			' The footer lines are drawn at Bottom - iHdrHeight + 5. With a bottom of 750 and a
			' line height of 15, that is 740.
			e.Graphics.DrawString(OTUtility2016.modAppUtils.AppName() & ": Strategy Maker", Me.Font, System.Drawing.Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Bottom - iHdrHeight + 5)
			e.Graphics.DrawString(Now.ToLongDateString & " " & Now.ToLongTimeString(), Me.Font, System.Drawing.Brushes.Black, e.MarginBounds.Right, e.MarginBounds.Bottom - iHdrHeight + 5, strFormat)
			' A single page is always printed.
			e.HasMorePages = False
			strFormat.Dispose()
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub

    Private Sub frmStrategyMaker_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim sNativeInfo As String = String.Empty

        Try
            ' The base flow chart is sized only when at least one strategy is listed. The view
            ' flow chart is sized every time.
            If cmbStrategy.Items.Count > 0 Then
                ctlBaseFlowChart.SetControlSize(lblctlBaseFlowChart)
            End If
            ctlViewFlowChart.SetControlSize(lblctlViewFlowChart)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub frmStrategyMaker_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim sNativeInfo As String = String.Empty

        Try
            'restore the enabled election list for this profile
            DrasaDex.modMain.goMouse.Busy()

            ' Each name becomes AppPath\Strategies\<name>.ots. A strategy that is already loaded
            ' is removed and added again, so it is reloaded from that file. The strategy shown in
            ' cmbStrategy also reloads the current profile's settings. Every listed strategy is
            ' then enabled, whether or not it was loaded.
            If Not ((masEnabledStrategies Is Nothing)) Then
                Dim x As Integer
                Dim strPath As String
                For x = 0 To masEnabledStrategies.Length - 1
                    strPath = OTUtility2016.modAppUtils.AppPath & "\Strategies\" & masEnabledStrategies(x) & ".ots"
                    If moStrategyMgr.StrategyLoaded(strPath) Then
                        moStrategyMgr.RemoveStrategy(strPath)
                        moStrategyMgr.AddStrategy(strPath)
                    End If
                    If String.Compare(cmbStrategy.Text, masEnabledStrategies(x)) = 0 Then
                        moStrategyMgr.Strategy(masEnabledStrategies(x)).LoadSettings(strPath, OTUtility2016.modUtilityMain.goGlobals.gdbProfile.Name, "", "")
                    End If
                    moStrategyMgr.EnableStrategy(masEnabledStrategies(x))
                Next x
            End If

            RemoveUnusedStrategies()

            ' The process queue is resumed before the experiment is saved.
            DrasaDex.modMain.goProcess.PauseQueue(False)

            ' UI settings are written only when ValidateUI accepts them, but the experiment itself
            ' is always saved and then paused. A run still going (Pause is enabled only then) is
            ' marked paused before the save, so it can be resumed.
            If ValidateUI(True) Then
                SaveUI(moExperiment.Path)
            End If

            If cmdPause.Enabled Then moExperiment.Paused = True
            moExperiment.SaveExperiment(False)
            moExperiment.Paused = True

            ' The busy cursor is released first, and then the status object's process is
            ' cancelled.
            DrasaDex.modMain.goMouse.Done()
            CType(DrasaDex.modMain.goMouse, DrasaDex.IOTProcessStatus).CancelProcess()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the main window state in step with this form: minimizing the form records the main
    ''' window's state and minimizes it, and restoring the form puts the recorded state back.
    ''' </summary>
    Private Sub frmStrategyMaker_LocationChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.LocationChanged
        Dim sNativeInfo As String = String.Empty

        Try
            If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                ' The main window's state is saved before it is overwritten. A negative
                ' mnMainWindowState is treated as nothing saved, so the restore branch then leaves
                ' the state alone.
                mnMainWindowState = OTUtility2016.modUtilityMain.goOTProcessCallback.mdiWindowState
                OTUtility2016.modUtilityMain.goOTProcessCallback.mdiWindowState = System.Windows.Forms.FormWindowState.Minimized
                ' The form is kept visible and repainted while minimized.
                Me.Visible = True
                Me.Refresh()
            Else
                If mnMainWindowState >= 0 Then
                    OTUtility2016.modUtilityMain.goOTProcessCallback.mdiWindowState = mnMainWindowState
                End If
            End If
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub
End Class
