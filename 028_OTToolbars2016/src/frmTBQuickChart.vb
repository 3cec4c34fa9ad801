' Hosts a toolbar with a symbol text box that charts the typed symbol when the Enter key is
' released. Symbols are trimmed and upper-cased both when read through ActiveSymbol and when
' submitted, so callers and QuickChartChartSymbol see the same normalized form. The box is
' disabled while the chart call runs and is enabled again afterwards. Its text is then selected,
' so the next symbol typed overwrites it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Imports OTUtility2016
Imports DrasaDex
Imports OTVotingEngine2016

Friend Class frmTBQuickChart
	Inherits frmTBBase
	
    Friend Shared TOOLBARNAME As String = "Quick Chart"
	
	Public Overrides ReadOnly Property TBName() As String
		Get
			
			TBName = frmTBQuickChart.TOOLBARNAME
			
		End Get
	End Property
	
	Public Overrides Sub InitTBControls()
		
		SetDescriptionLabel(lblDescription)
		SetDescriptionLabel(lblDescriptionShort)
		
		' Icon-only mode places the short label from 0 to 2.5, with the symbol box at 2.5.
		' Icon-text mode widens the label to 4 and moves the box to 4. The label sits 0.3 down and
		' the box 0.1 down.
		moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, lblDescriptionShort, 0, 0.3, 2.5, 1.7)
		moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, txtSymbol, 2.5, 0.1, 4, 1.9)
		
		
		moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, lblDescription, 0, 0.3, 4, 1.7)
		moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, txtSymbol, 4, 0.1, 4, 1.9)


        '-------------------------------
        moToolBar.Allow(enuMode.REAL_MODE, "TB")
        moToolBar.Allow(enuMode.REMOTE_MODE, "TB")
        moToolBar.Allow(enuMode.LAB_MODE, "TB")

        ' This toolbar makes no Allow entry for GAME_MODE.
        moToolBar.Allow(enuMode.SIMULATION_MODE, "TB")

	End Sub
	
	Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
		
		Me.txtSymbol.Enabled = bEnabled
		
	End Sub
	Public Overrides Sub ResizeTB()
		
	End Sub
	
	Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)
		MyBase.HideControl(oCtrl, bSkip)
		
	End Sub
	Public Overrides Sub ModeChange(ByVal nMode As enuMode)

End Sub
	
	
    Protected Overrides Sub TranslateForm()
		
		Me.txtSymbol.Tag = modLocalize.TL("Type symbol to chart and hit ENTER.")

	End Sub
	
	
	Public Property ActiveSymbol() As String
		Get
			' Returns the normalized text, so " abc " gives "ABC", without changing what the box
			' shows.
			ActiveSymbol = Me.txtSymbol.Text.Trim().ToUpper()
		End Get
		Set(ByVal Value As String)
			' Writing normalizes the value and selects all of it so that the next keystroke
			' replaces it. Refresh repaints the box at once.
			Me.txtSymbol.Text = Value.Trim().ToUpper()
			Me.txtSymbol.SelectAll()
            Me.txtSymbol.Refresh()
		End Set
	End Property
	
	Private Sub txtSymbol_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSymbol.KeyUp
		
        Dim zRoutine As String = String.Empty
		
		Try 
			' Only the Enter key submits a symbol; every other key release leaves the handler
			' straight away.
			If e.KeyCode <> Keys.Enter Then Exit Sub
            Dim zStr As String
			
			zStr = Me.txtSymbol.Text.Trim().ToUpper()
			' Writing the normalized text back lets the user see exactly the symbol that is sent.
			Me.txtSymbol.Text = zStr
			Me.txtSymbol.SelectAll()
            ' Disabling the box blocks further typing and Enter presses while the chart request
            ' runs. The Finally enables the box again even if QuickChartChartSymbol throws.
            Me.txtSymbol.Enabled = False
            Try
                goToolbarExecute.QuickChartChartSymbol(zStr)
            Finally
                Me.txtSymbol.Enabled = True
            End Try
			Me.txtSymbol.SelectAll()
			
			
			' Focus returns to the box so the user can type the next symbol straight away.
			Me.txtSymbol.Focus()
			
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), zRoutine) ' This rarely happens, but does occur when sub-calls in turn fail...
			' All sub-methods the the CALL STACK already logged their exceptions!
			LogError(ex, VB.Err.Number, VB.Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & zRoutine, True)
		End Try
	End Sub
	
	Private Sub txtSymbol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSymbol.Click
		
        Dim zRoutine As String = String.Empty
		
		Try 
			' Selecting all on click lets a new symbol replace the old one without deleting it by
			' hand.
			Me.txtSymbol.SelectAll()
			
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), zRoutine) ' This rarely happens, but does occur when sub-calls in turn fail...
			' All sub-methods the the CALL STACK already logged their exceptions!
			LogError(ex, VB.Err.Number, VB.Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & zRoutine, True)
		End Try
	End Sub
End Class
