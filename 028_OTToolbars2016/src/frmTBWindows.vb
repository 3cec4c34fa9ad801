' Toolbar form for arranging chart windows: three radio options pick horizontal tiling, vertical
' tiling or cascade, and a checkbox turns automatic tiling on or off. InitTBControls places the
' four controls for icon-only and icon-with-text layouts in both orientations. User clicks reach
' goToolbarExecute through the CheckedChanged handlers, while the TileMode and TileAuto properties
' let other code set or read the controls' state. The mbUser flag lets a handler skip its
' goToolbarExecute call when the change came from code.
Option Strict Off
Option Explicit On

Imports DrasaDex

Friend Class frmTBWindows
	
	''' <summary>
	''' True only while the TileAuto setter runs, so chkLocked_CheckedChanged does not call
	''' WindowsTileAuto for that change.
	''' </summary>
	Private mbUser As Boolean
	Friend Shared TOOLBARNAME As String = "Windows" 'Toolbar name
	
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	
	Public Overrides ReadOnly Property TBName() As String
		Get
			TBName = TOOLBARNAME
		End Get
	End Property
	
	Public Overrides Sub InitTBControls()
		
		SetDescriptionLabel(lblDescription)
		
		' Horizontal layouts step the first number by 2 per control (0, 2, 4, 6), while vertical
		' layouts step the second number the same way.
		moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, optHorizontal, 0, 0, 2, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, optVertical, 2, 0, 2, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, optCascade, 4, 0, 2, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, chkLocked, 6, 0, 2, 2)
		
		moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, optHorizontal, 0, 0, 2, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, optVertical, 0, 2, 2, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, optCascade, 0, 4, 2, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, chkLocked, 0, 6, 2, 2)
		
		
		' With text, lblDescription takes the first slot with a first-dimension size of 4, so the
		' horizontal options shift to start at 4. The vertical text layout places no label.
		moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, lblDescription, 0, 0, 4, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, optHorizontal, 4, 0, 2, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, optVertical, 6, 0, 2, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, optCascade, 8, 0, 2, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, chkLocked, 10, 0, 2, 2)
		
		moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, optHorizontal, 0, 0, 2, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, optVertical, 0, 2, 2, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, optCascade, 0, 4, 2, 2)
		moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, chkLocked, 0, 6, 2, 2)
		
		' The same "RTB" value is allowed in each of the three modes.
		moToolBar.Allow(enuMode.REAL_MODE, "RTB")
		moToolBar.Allow(enuMode.REMOTE_MODE, "RTB")
		moToolBar.Allow(enuMode.GAME_MODE, "RTB")
	End Sub
	
	''' <summary>
	''' Enables or disables all four controls together; lblDescription is left unchanged.
	''' </summary>
	Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
		optHorizontal.Enabled = bEnabled
		optVertical.Enabled = bEnabled
		optCascade.Enabled = bEnabled
		chkLocked.Enabled = bEnabled
	End Sub
	
	Public Overrides Sub ResizeTB()
		
	End Sub
	
	Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)
		MyBase.HideControl(oCtrl, bSkip)
	End Sub
	
	Public Overrides Sub ModeChange(ByVal nMode As enuMode)
		
	End Sub
	
	Protected Overrides Sub TranslateForm()
		
		' Each radio option's Tag holds its translated description; chkLocked gets no Tag here.
		lblDescription.Text = TL("Windows\nStyle")
		optCascade.Tag = TL("Cascade charts.")
		optHorizontal.Tag = TL("Tile charts horizontally.")
		optVertical.Tag = TL("Tile charts vertically.")
	End Sub
	
	Friend Property TileAuto() As Boolean
		Get
			TileAuto = chkLocked.Checked
		End Get
		Set(ByVal Value As Boolean)
			mbUser = True
			' Finally resets mbUser even if setting Checked throws, so later user clicks still
			' reach goToolbarExecute.
			Try
				chkLocked.Checked = Value
			Finally
				mbUser = False
			End Try
		End Set
	End Property
	
	
	''' <summary>
	''' Getter: Select Case True returns the layout of the first checked option and falls back to
	''' TileHorizontal when none is checked.
	''' </summary>
	Friend Property TileMode() As System.Windows.Forms.MdiLayout
		Get
			Select Case True
				Case optHorizontal.Checked
					TileMode = System.Windows.Forms.MdiLayout.TileHorizontal
				Case optVertical.Checked
					TileMode = System.Windows.Forms.MdiLayout.TileVertical
				Case optCascade.Checked
					TileMode = System.Windows.Forms.MdiLayout.Cascade
				Case Else
					TileMode = System.Windows.Forms.MdiLayout.TileHorizontal
			End Select
		End Get
		Set(ByVal Value As System.Windows.Forms.MdiLayout)
			' Any other MdiLayout value, such as ArrangeIcons, selects optHorizontal. Checking an
			' option that was not already checked raises its CheckedChanged handler, and mbUser is
			' False during this setter.
			Select Case Value
				Case System.Windows.Forms.MdiLayout.TileHorizontal
					optHorizontal.Checked = True
				Case System.Windows.Forms.MdiLayout.TileVertical
					optVertical.Checked = True
				Case System.Windows.Forms.MdiLayout.Cascade
					optCascade.Checked = True
				Case Else
					optHorizontal.Checked = True
			End Select
		End Set
	End Property
	
	''' <summary>
	''' CheckedChanged fires both on the option being cleared and on the one being checked. The
	''' Checked test means a switch from vertical to horizontal calls WindowsTile only once, with 1.
	''' The options send 1 for horizontal, 2 for vertical and 0 for cascade.
	''' </summary>
	Private Sub optHorizontal_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optHorizontal.CheckedChanged
		Dim ErrMsg As String = String.Empty
		Try
			If optHorizontal.Checked Then
				HideFocus()
				If Not mbUser Then
					goToolbarExecute.WindowsTile(1)
				End If
			End If
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), ErrMsg)
			' The filter runs before the stack unwinds and receives the native exception pointers
			' and ErrMsg. Only when it returns True is the exception caught and logged with ErrMsg
			' appended; otherwise it propagates.
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & ErrMsg, True)
		End Try
	End Sub
	
	Private Sub optVertical_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optVertical.CheckedChanged
		Dim ErrMsg As String = String.Empty
		Try
			If optVertical.Checked Then
				HideFocus()
				If Not mbUser Then
					goToolbarExecute.WindowsTile(2)
				End If
			End If
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), ErrMsg)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & ErrMsg, True)
		End Try
	End Sub
	
	Private Sub optCascade_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCascade.CheckedChanged
		Dim ErrMsg As String = String.Empty
		Try
			If optCascade.Checked Then
				HideFocus()
				If Not mbUser Then
					goToolbarExecute.WindowsTile(0)
				End If
			End If
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), ErrMsg)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & ErrMsg, True)
		End Try
	End Sub
	
	''' <summary>
	''' Runs on both checking and unchecking and passes the new state, so WindowsTileAuto receives
	''' both True and False.
	''' </summary>
	Private Sub chkLocked_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLocked.CheckedChanged
		Dim ErrMsg As String = String.Empty
		Try
			HideFocus()
			If Not mbUser Then
				goToolbarExecute.WindowsTileAuto(chkLocked.Checked)
			End If
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), ErrMsg)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & ErrMsg, True)
		End Try
	End Sub
End Class
