' Shows a message box in one of two ways, chosen by the mode argument. In ImRdWrOnly mode the box
' is centred over a given window; in every other mode it goes through MsgBox at its default
' position. For the centred case, a thread-local CBT hook is installed before calling the Win32
' MessageBox. When the box is about to activate, the callback measures it, moves it to the middle
' of the window described by the IWindowInfo, and unhooks itself. The hook handle and the target
' window are passed to the callback through the mtMBoxParams field.
Imports System.Runtime.InteropServices
Imports DrasaDex.modOTError

<Microsoft.VisualBasic.ComClassAttribute("FAFA813B-31C5-40DF-B132-B046B6388E39", "A1FB6BB1-1C74-4C59-AF03-B6EC64ED89AB")> Public Class CMsgBox
	
	''' <summary>
	''' WH_CBT selects the computer-based-training hook, and HCBT_ACTIVATE is the code that hook
	''' receives when a window is about to be activated.
	''' </summary>
	Private Const WH_CBT As Integer = 5
	Private Const GWL_HINSTANCE As Integer = -6
	Private Const HCBT_ACTIVATE As Integer = 5
	
	Private Declare Function GetCurrentThreadId Lib "kernel32" () As Integer
	Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Integer) As Integer
	Private Declare Function MessageBox Lib "user32" Alias "MessageBoxA" (ByVal hwnd As IntPtr, ByVal lpText As String, ByVal lpCaption As String, ByVal wType As Integer) As Integer
	''' <summary>
	''' The fourth argument takes the thread id, which limits the hook to windows created on the
	''' calling thread.
	''' </summary>
	<DllImport("User32.dll", EntryPoint:="SetWindowsHookEx", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)> Private Shared Function SetWindowsHookEx(ByVal idHook As Integer, ByVal delHookProc As MsgBoxHookCB, ByVal hInstance As IntPtr, ByVal wParam As Integer) As Integer
	End Function
	Private Declare Function UnhookWindowsHookEx Lib "user32" (ByVal hHook As Integer) As Integer
	Private Declare Function MoveWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer
	Private Declare Function GetWindowRect Lib "user32" (ByVal hwnd As IntPtr, ByRef lpRect As RECT) As Integer
	
	''' <summary>
	''' For HCBT_ACTIVATE the middle argument carries the handle of the window being activated.
	''' </summary>
	Private Delegate Function MsgBoxHookCB(ByVal uMsg As Integer, ByVal lWindowParam As IntPtr, ByVal lParam As Integer) As Integer
	Private Structure RECT
		Friend lLeft As Integer
		Friend lTop As Integer
		Friend lRight As Integer
		Friend lBottom As Integer
	End Structure
	
	''' <summary>
	''' Shared between MessageBox and MsgBoxHookProc, because the callback receives no argument
	''' pointing back to this instance.
	''' </summary>
	Private Structure MSGBOX_HOOK_PARAMS
		Friend lHook As Integer
		Friend oWindow As DrasaDex.IWindowInfo
	End Structure
	
	Private mtMBoxParams As MSGBOX_HOOK_PARAMS
	
	Public Function MessageBox(ByVal sPrompt As String, ByVal lStyle As Integer, ByVal sTitle As String, ByVal oWindow As DrasaDex.IWindowInfo, ByVal nMode As DrasaDex.enuMode) As Integer
		
		Dim sOldDescription As String = String.Empty
		
		Try

			If (lStyle = vbOKOnly) Then
				lStyle = 0
			End If
			
			' A Nothing or empty title is replaced with "Message".
			If (sTitle Is Nothing OrElse sTitle.Length = 0) Then
				sTitle = "Message"
			End If
			
			If nMode = DrasaDex.enuMode.ImRdWrOnly Then 'show centered
				
				Dim ptrMe As IntPtr = New IntPtr(oWindow.Handle)
				' The hook is registered with the module instance that owns the target window.
				Dim ptrInstance As IntPtr = New IntPtr(GetWindowLong(ptrMe, GWL_HINSTANCE))
				Dim lThreadID As Integer = GetCurrentThreadId()
				Dim pCallBack As MsgBoxHookCB = AddressOf MsgBoxHookProc
				
				' Stored before the hook is installed, since the callback reads the window as soon
				' as the box activates.
				mtMBoxParams.oWindow = oWindow
				mtMBoxParams.lHook = SetWindowsHookEx(WH_CBT, pCallBack, ptrInstance, lThreadID)
				Dim ptr As IntPtr = New IntPtr(oWindow.Handle)
				' The IntPtr first argument selects the Declare for the Win32 MessageBox, not this
				' method, so this is not a recursive call. The target window becomes the box's
				' owner.
				MessageBox = MessageBox(ptr, sPrompt, sTitle, lStyle)
				' Keeps the delegate from being collected while native code still holds it, that
				' is, until the box has closed.
				GC.KeepAlive(pCallBack)
				
			Else 'show 'Desktop center'
				
				' MsgBox returns a MsgBoxResult, which is converted to the Integer result.
				MessageBox = MsgBox(sPrompt, lStyle, sTitle)
				
			End If
			
		Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
			LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, False)
		End Try
		
	End Function
	
	''' <summary>
	''' Example: for a window with Left 100 and Width 800, and a box 300 wide, iLeft is 100 + (500 \
	''' 2) = 350. For Top 50 and Height 600, and a box 150 high, iTop is 50 + (450 \ 2) = 275.
	''' Unhooking on the first activation keeps later windows on the thread from being moved.
	''' Returning 0 lets the activation proceed.
	''' </summary>
	Private Function MsgBoxHookProc(ByVal lMsg As Integer, ByVal lWindowHandle As IntPtr, ByVal lParam As Integer) As Integer
		
		If (lMsg = HCBT_ACTIVATE) Then
			Dim dlg As IntPtr = lWindowHandle
			Dim tRect As RECT
			GetWindowRect(dlg, tRect)
			Dim iDlgWidth As Integer = tRect.lRight - tRect.lLeft
			Dim iDlgHeight As Integer = tRect.lBottom - tRect.lTop
			
			Dim iLeft As Integer
			Dim iTop As Integer
			With mtMBoxParams.oWindow
				iLeft = .Left + ((.Width - iDlgWidth) \ 2)
				iTop = .Top + ((.Height - iDlgHeight) \ 2)
			End With
			MoveWindow(dlg, iLeft, iTop, iDlgWidth, iDlgHeight, True)
			UnhookWindowsHookEx(mtMBoxParams.lHook)
		End If
		Return 0
	End Function
	
End Class
