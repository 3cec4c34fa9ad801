' Hosts a toolbar with a single period/compression combo box, built on the shared frmTBBase
' toolbar framework. FillPeriodNameComboBox loads the combo from a strategy manager's periods and
' selects a starting entry. User selections go from the SelectedIndexChanged handler to
' goToolbarExecute. Both methods share the mbUser flag, which separates programmatic selection
' from user picks so that only user picks are forwarded.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Imports OTUtility2016
Imports DrasaDex
Imports OTVotingEngine2016

Friend Class frmTBPeriodicity
	Inherits frmTBBase
	
    Friend Shared TOOLBARNAME As String = "Periodicity"
	
	''' <summary>
	''' True while FillPeriodNameComboBox is setting the initial selection, which tells the change
	''' handler not to forward that change.
	''' </summary>
	Private mbUser As Boolean
	
	Public Overrides ReadOnly Property TBName() As String
		Get
			
			TBName = frmTBPeriodicity.TOOLBARNAME
			
		End Get
	End Property
	
	Public Overrides Sub InitTBControls()
		
		SetDescriptionLabel(lblDescription)
		
		moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, Me.ctlCmbPC1, 0, 0, 12, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, Me.ctlCmbPC1, 0, 0, 2, 2)
		
		' In the icon-text horizontal layout the label spans 0 to 3.5 and the combo starts at 3.5,
		' so the two sit side by side. The icon-only layouts show only the combo, starting at 0.
		moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, Me.lblDescription, 0, 0, 3.5, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, Me.ctlCmbPC1, 3.5, 0, 12, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, Me.ctlCmbPC1, 0, 0, 2, 2)


        '-------------------------------
        moToolBar.Allow(enuMode.REAL_MODE, "RTB")
        moToolBar.Allow(enuMode.REMOTE_MODE, "RTB")
        ' GAME_MODE gets a different permission string from the other modes listed here.
        moToolBar.Allow(enuMode.GAME_MODE, "TB")
        moToolBar.Allow(enuMode.LAB_MODE, "RTB")

        moToolBar.Allow(enuMode.SIMULATION_MODE, "RTB")

	End Sub
	
	Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
		
		Me.ctlCmbPC1.Enabled = bEnabled
		
	End Sub
	
	Public Overrides Sub ResizeTB()
		
	End Sub
	
	Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)
		MyBase.HideControl(oCtrl, bSkip)
		
	End Sub
	Public Overrides Sub ModeChange(ByVal nMode As enuMode)

    End Sub

	Protected Overrides Sub TranslateForm()
		

		Me.lblDescription.Text = modLocalize.TL("Period\nType")
		Me.ctlCmbPC1.Tag = modLocalize.TL("Select the timeframe to view.")
		
	End Sub
	
	
	Public Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
		
		ctlCmbPC1.PeriodicityCompression(nPeriodicity, nCompression)
		
	End Sub
	
	Public Sub FillPeriodNameComboBox(ByVal oStrategyMgr As CStrategyManager, ByVal nSelectPeriodicity As enuPeriodicity, ByVal nSelectCompression As Integer, ByVal bEOD As Boolean)
		
		Dim nPrd As Integer
		Dim oPeriod As CPeriod
		
		' Clears the earlier entries before every period is re-added, so repeated calls do not
		' duplicate items.
		Me.ctlCmbPC1.ResetCollection()
		Me.ctlCmbPC1.ShowAll = True
		Me.ctlCmbPC1.Editable = True
		Me.ctlCmbPC1.EOD = bEOD
		
		For nPrd = 0 To oStrategyMgr.NumPeriods - 1
			oPeriod = oStrategyMgr.Period(nPrd)
			
			Me.ctlCmbPC1.Add(oPeriod)
		Next nPrd
		
		Try ' Make sure the UI always gets set back! - even in error conditions!!!
			mbUser = True
			' Any SelectedIndexChanged raised by Init arrives while mbUser is True, so it is not
			' sent to goToolbarExecute. The Finally sets the flag back to False even if Init
			' throws, so later user picks are not silently dropped.
			Me.ctlCmbPC1.Init(nSelectPeriodicity, nSelectCompression)
		Finally
			mbUser = False
		End Try
		
	End Sub
	Private Sub ctlCmbPC1_SelectedIndexChanged(ByVal Sender As System.Object, ByVal e As ctlCmbPC.ClickEventArgs) Handles ctlCmbPC1.SelectedIndexChanged
		
        Dim zRoutine As String = String.Empty
		
		Try 
			
			' HideFocus runs on every change, but only changes made while mbUser is False reach
			' PeriodicitySetPeriodicityCompression.
			HideFocus()
			
			If Not mbUser Then
				goToolbarExecute.PeriodicitySetPeriodicityCompression(e.nPeriodicity, e.nCompression)
			End If
			
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), zRoutine) ' This rarely happens, but does occur when sub-calls in turn fail...
			' All sub-methods the the CALL STACK already logged their exceptions!
			LogError(ex, VB.Err.Number, VB.Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & zRoutine, True)
		End Try
	End Sub
End Class
