' Tracks the main MDI window's process status, its menus and its status bar. ProcessStackPush
' saves the current process fields into mProcessStack before nested work overwrites them, and
' ProcessStackPop puts them back, so the two calls must be made in pairs. The menu routines build
' the Help, Import and recent-profile submenus at runtime from folder listings, the registry and
' INI keys read through goGlobals.goIni. AddNewProfileSelection rewrites the most-recently-used
' list and then redraws it through SetProfileMenuSelections. UpdateStatusBar runs at most about
' once a second unless forced, and fills each status label according to the numeric code stored in
' its Tag.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016
Imports OTProcess2016
Imports OTToolbars2016

Partial Public Class mdiMain

#Region "Variables"

	'these form variables manage the state of the application
	Private IsQuitting As Boolean

	''' <summary>
	''' Number of saved process entries, and also the upper bound passed to ReDim. Entries sit at
	''' indexes 0 to depth-1, and one spare slot sits at index depth.
	''' </summary>
	Private mnProcessStackDepth As Integer
	''' <summary>
	''' Snapshot of the four process fields, taken on a push and put back on a pop.
	''' </summary>
	Private Structure TProcess
		' Indicates if the process can be canceled.
		Public bIsCancelable As Boolean
		' A string describing what is being processed at a high-level.
		Public sMajor As String
		' A number describing the progess of downloads, between 0 and 100.
		Public nMajorPercentDone As Integer
		' A number describing the progess of what is being processed at a high-level, between 0 and 100.
		Public nMinorPercentDone As Single
	End Structure
	Private mProcessStack() As TProcess

	''' <summary>
	''' When True, each push and pop logs the value it returns.
	''' </summary>
	Private mbProcessLog As Boolean
#End Region

	''' <summary>
	''' Resets the minor percent before setting the new major text, so every new status starts with
	''' no minor progress left over from the last one.
	''' </summary>
	Public Overloads Sub MainStatus(ByVal sStatus As String)
		Dim sNativeInfo As String = String.Empty
		Try

			ProcessMinorPercent = 0
			ProcessMajor = sStatus

		Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub
	''' <summary>
	''' Stores the tile mode and tile lock in the same MDIFORMS keys that ChartControlsRestore reads
	''' back.
	''' </summary>
	Public Sub ChartControlsSave()
		Dim sNativeInfo As String = String.Empty
		Try

			goGlobals.goIni.SaveData(INI_SECT_MDIFORMS, INI_ITEM_TILE_MODE, CInt(mnTileMode))
			goGlobals.goIni.SaveData(INI_SECT_MDIFORMS, INI_ITEM_TILE_AUTO, TileLock)

		Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub
	''' <summary>
	''' Missing keys fall back to tile lock True and mode 1, which is MdiLayout.TileHorizontal. The
	''' chart controls are set up only after the layout and the mode bar have been restored.
	''' </summary>
	Public Sub ChartControlsRestore()
		Dim sNativeInfo As String = String.Empty
		Try

			TileLock = goGlobals.goIni.LoadData(INI_SECT_MDIFORMS, INI_ITEM_TILE_AUTO, True)
			Me.Tile(CType(goGlobals.goIni.LoadData(INI_SECT_MDIFORMS, INI_ITEM_TILE_MODE, 1), System.Windows.Forms.MdiLayout), True, False)
			' The mode bar as View > Mode Bar left it
			goToolBars.ModeBarVis = goGlobals.goIni.LoadData(INI_SECT_OPTIONS, "ModeBar", True)

			goOTProcessCallback.SetupChartControls()

		Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub
	''' <summary>
	''' If no process is running, the chart book reloads at once. Otherwise the request is only
	''' noted in mbProcessChartsWhenDone.
	''' </summary>
	Public Sub ProcessChartsWhenDone()
		Dim sNativeInfo As String = String.Empty
		Try

			If ProcessIsDone Then
				goOTProcessCallback.ChartBookReload(True, "")
			Else
				mbProcessChartsWhenDone = True
			End If

		Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub
	''' <summary>
	''' Returns True only for the outermost push, when the depth was 0. Example: at depth 0 it
	''' returns True, the depth becomes 1, the array grows to indexes 0..1, and the current fields
	''' go into index 0.
	''' </summary>
	Private Function ProcessStackPush() As Boolean

		If mnProcessStackDepth = 0 Then
			ProcessStackPush = True
		Else
			ProcessStackPush = False
		End If

		mnProcessStackDepth = mnProcessStackDepth + 1

		ReDim Preserve mProcessStack(mnProcessStackDepth)

		With mProcessStack(mnProcessStackDepth - 1)
			.bIsCancelable = ProcessIsCancelable
			.sMajor = ProcessMajor
			.nMajorPercentDone = ProcessPercent
			.nMinorPercentDone = ProcessMinorPercent
		End With

		If mbProcessLog Then
			Log("ProcessStackPush returns " & CStr(ProcessStackPush))
		End If
	End Function
	''' <summary>
	''' The depth never drops below 0, so an extra pop just leaves it at 0. At depth 0 it returns
	''' True and restores nothing, so the live fields keep their current values. Example: after two
	''' pushes (entries 0 and 1), the first pop sets depth 1 and restores entry 1. The second pop
	''' sets depth 0 and returns True.
	''' </summary>
	Private Function ProcessStackPop() As Boolean

		If mnProcessStackDepth > 0 Then

			mnProcessStackDepth = mnProcessStackDepth - 1
		Else
			mnProcessStackDepth = 0
		End If

		' Shrinking to the new depth keeps index depth, which is the entry about to be restored
		' just below.
		ReDim Preserve mProcessStack(mnProcessStackDepth)

		If mnProcessStackDepth = 0 Then
			ProcessStackPop = True
		Else
			ProcessStackPop = False
			With mProcessStack(mnProcessStackDepth)
				ProcessIsCancelable = .bIsCancelable
				ProcessMajor = .sMajor
				ProcessPercent = .nMajorPercentDone
				ProcessMinorPercent = .nMinorPercentDone
			End With
		End If

		If mbProcessLog Then
			Log("ProcessStackPop returns " & CStr(ProcessStackPop))
		End If
	End Function
	'10/20/05
	Public Sub SetMenuCheckBoxes(ByVal nMode As DrasaDex.enuMode)
		Dim sNativeInfo As String = String.Empty
		Try

			' Exactly one item is checked when nMode matches one of these six values. Any other
			' value leaves all six unchecked.
			Me.mnuModeReal.Checked = (nMode = DrasaDex.enuMode.REAL_MODE)
			Me.mnuModeLab.Checked = (nMode = DrasaDex.enuMode.LAB_MODE)
			Me.mnuModeGame.Checked = (nMode = DrasaDex.enuMode.GAME_MODE)
			Me.mnuModeAuto.Checked = (nMode = DrasaDex.enuMode.AUTO_MODE)
			Me.mnuModeRemote.Checked = (nMode = DrasaDex.enuMode.REMOTE_MODE)
			Me.mnuModeSimulation.Checked = (nMode = DrasaDex.enuMode.SIMULATION_MODE)

		Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub

	''' <summary>
	''' The getter reports only mnuFile as the state of all seven top menus. The setter has no Try,
	''' so its exceptions reach the caller.
	''' </summary>
	Public Property MenusEnabled() As Boolean
		Get
			Dim sNativeInfo As String = String.Empty
			Try

				MenusEnabled = mnuFile.Enabled

			Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal bEnable As Boolean)
			mnuFile.Enabled = bEnable
			mnuEdit.Enabled = bEnable
			mnuView.Enabled = bEnable
			mnuMode.Enabled = bEnable
			mnuTools.Enabled = bEnable
			mnuWindows.Enabled = bEnable
			mnuHelp.Enabled = bEnable
		End Set
	End Property
	''' <summary>
	''' Works like MenusEnabled: mnuFile stands for the seven top menus, and the setter has no Try.
	''' </summary>
	Public Property MenusVisible() As Boolean
		Get
			Dim sNativeInfo As String = String.Empty
			Try

				MenusVisible = mnuFile.Visible

			Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
			End Try
		End Get
		Set(ByVal bVisible As Boolean)
			mnuFile.Visible = bVisible
			mnuEdit.Visible = bVisible
			mnuView.Visible = bVisible
			mnuMode.Visible = bVisible
			mnuTools.Visible = bVisible
			mnuWindows.Visible = bVisible
			mnuHelp.Visible = bVisible
		End Set
	End Property
	Public Sub InitMenus()
		Dim sNativeInfo As String = String.Empty
		Try

			' decision to not allow edit until OTOmni can handle them
			' that means brokerage and omnilanguage
			' known bug:  if something open when enteredit, pooch!'

			mnuEditBrokerage.Visible = goSecurity.AuthorizedPRO()

			'Not used, but keep it.
			mnuModeRemote.Visible = goSecurity.AuthorizedPRO()

			' The item stays visible for everyone but is enabled only for PRO authorization.
			mnuEditOmniLanguage.Enabled = (goSecurity.AuthorizedPRO())
			mnuHelpOnlineMessageCenter.Visible = False
			mnuTest.Visible = gbDebug
			mnuStrategyFinder.Visible = False
			mnuFileImportDataFile.Visible = False

			' All top menus start disabled. They become usable again only when MenusEnabled is set
			' to True.
			MenusEnabled = False


			Dim i As Integer

			' Manuals
			Dim sManual As String
			Dim manViewer As ToolStripMenuItem

			' Fixed CORE exception that occurs when installer wasn't run on this machine (like on a DEV machine) so Manuals folder isn't there.  5/7/2019
			sManual = Dir(AppPath & "/Manuals/*.pdf")
			' Dir returns an empty string when nothing matches, so the Manuals menu is hidden when
			' the folder has no PDF. Each later Dir() call with no arguments returns the next
			' match.
			mnuHelpManuals.Visible = (Len(sManual) > 0)
			i = 0

			Dim NumARMManuals As Integer = 0
			While Len(sManual) > 0
				manViewer = New System.Windows.Forms.ToolStripMenuItem
				' Cutting the last four characters removes ".pdf", and the leading "&" makes the
				' first letter the access key. For example, "Guide.pdf" becomes "&Guide".
				manViewer.Text = "&" & sManual.Substring(0, sManual.Length - 4)
				manViewer.Tag = AppPath & "\Manuals\" & sManual
				AddHandler manViewer.Click, AddressOf mnuHelpManualGeneric
				' Names containing the matched text, compared without regard to case, go to the
				' separate mnuHelpManualsARM2 submenu. All others go to mnuHelpManuals.
				If InStr(1, sManual, "ARM2", CompareMethod.Text) > 0 Then
					mnuHelpManualsARM2.Visible = True
					mnuHelpManualsARM2.DropDownItems.Add(manViewer)
				Else
					mnuHelpManuals.Visible = True
					mnuHelpManuals.DropDownItems.Add(manViewer)
				End If
				sManual = Dir()
			End While

			'import list options
			Dim sListFile As String
			sListFile = Dir(AppPath & "\Lists\US\*.otp")
			i = 1
			Dim manListBuilder As ToolStripMenuItem
			While Len(sListFile) > 0
				manListBuilder = New System.Windows.Forms.ToolStripMenuItem
				manListBuilder.Text = "&" & sListFile.Substring(0, sListFile.Length - 4)
				' Unlike the manuals, whose Tag holds the full path, the Tag here is the bare list
				' name without ".otp".
				manListBuilder.Tag = sListFile.Substring(0, sListFile.Length - 4)
				AddHandler manListBuilder.Click, AddressOf mnuFileImportListGeneric
				mnuFileImportSymbolList.DropDownItems.Add(manListBuilder)
				sListFile = Dir()
			End While

			'Insert Locator From User Folders
			i = 1
			Dim objListPath As ToolStripMenuItem
			' The separator splits the bundled lists from the install-folder entries and the
			' browse entry that follow.
			mnuFileImportSymbolList.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)
			' Each call adds an item only when that product is registered and its exe exists. The
			' order of these calls sets the menu order.
			AddInstallPath("OT2007", "OT2007 Profiles...")
			AddInstallPath("OT2006", "OT2006 Profiles...")
			AddInstallPath("OT2005", "OT2005 Profiles...")
			AddInstallPath("OT2004", "OT2004 Profiles...")
			AddInstallPath("OT2003", "OT2003 Profiles...")
			AddInstallPath("OT2002", "OT2002 Profiles...")
			AddInstallPath("OT2001", "OT2001 Profiles...")
			AddInstallPath("OT2000", "OT2000 Profiles...")
			AddInstallPath("VisualTrader30", "VT3.0 Maps...")
			AddInstallPath("VisualTrader", "VT2.0 Maps...")

			' Shares its click handler with the install-folder items but has no Tag, while each of
			' those items carries its folder in Tag.
			objListPath = New ToolStripMenuItem("browse...", Nothing, New System.EventHandler(AddressOf mnuFileImportSymbolListBrowseGeneric), "mnuFileImportSymbolListBrowse")
			mnuFileImportSymbolList.DropDownItems.Add(objListPath)

		Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub

	''' <summary>
	''' Hides a fixed set of items, renames the Help Systems entry, and then fills the tutorial and
	''' recent-profile submenus from folder listings.
	''' </summary>
	Private Sub InitMenusX()
		'------------------------------------------------------------------------------
		' FOR MENUS DEFINED IN RSGLOBALS.BAS

		'turn off all capability until its enabled

		mnuFileDivider0.Visible = False
		mnuFileNew.Visible = False
		mnuFileCopy.Visible = False
		mnuFileImport.Visible = False
		mnuFileDelete.Visible = False
		mnuFilePrintReports.Visible = False
		mnuEditStrategy.Visible = False
		mnuEditOmniLanguage.Visible = False
		mnuEditExchangeInfo.Visible = False
		mnuEditHolidayInfo.Visible = False
		mnuEditTradeplans.Visible = False
		mnuEditBrokerage.Visible = False
		mnuViewModeBar.Visible = False

		mnuViewPortfolio.Visible = False
		mnuViewAlerts.Visible = False
		mnuViewDivider1.Visible = False
		mnuViewDivider2.Visible = False

		mnuHelpOnlineMessageCenter.Visible = True
		mnuModeAuto.Visible = False
		'------------------------------------------------------------------------------

		mnuToolsInitRealtime.Visible = False
		mnuToolsImportPriorSettings.Visible = False

		mnuHelpSystems.Text = "&Indicators..."
		mnuHelpContents.Visible = False

		mnuHelpQuickStart.Visible = False

		Dim sTutorial As String
		Dim nNext As Integer
		Dim tutorialViewer As ToolStripMenuItem

		sTutorial = Dir(AppPath & "/Tutorials/*.EXE")
		mnuHelpTutorials.Visible = (Len(sTutorial) > 0)
		nNext = 1

		While Len(sTutorial) > 0
			tutorialViewer = New System.Windows.Forms.ToolStripMenuItem

			tutorialViewer.Text = "&" & sTutorial.Substring(0, sTutorial.Length - 4)
			' The path is rebuilt from the stripped name with ".EXE" added back. The click goes to
			' the same handler the manuals use.
			tutorialViewer.Tag = AppPath & "\Tutorials\" & sTutorial.Substring(0, sTutorial.Length - 4) & ".EXE"
			AddHandler tutorialViewer.Click, AddressOf mnuHelpManualGeneric
			mnuHelpTutorials.DropDownItems.Add(tutorialViewer)
			sTutorial = Dir()
			nNext = nNext + 1
		End While

		' Recent Profiles

		Dim sRecentProfile As String
		Dim mnuFileRecentProfile As ToolStripMenuItem

		sRecentProfile = Dir(AppPath & "/Profiles/*.otp")

		' Slots are found by their names "mnuFileRecentProfile1" and upward. Dir advances only
		' while matches remain, so once the files run out, the remaining slots get an empty name
		' and are hidden.
		For nNext = 1 To NUMRECENTPROFILES
			mnuFileRecentProfile = CType(mnuFile.DropDownItems.Item("mnuFileRecentProfile" & nNext), ToolStripMenuItem)
			mnuFileRecentProfile.Text = "&" & nNext & ":" & sRecentProfile
			mnuFileRecentProfile.Tag = sRecentProfile
			' A slot is shown only for a non-empty name with no underscore and no "mode" in any
			' case. Hidden files still use up a slot. Example: with Dir order a.otp, _x.otp,
			' b.otp, slot 2 is hidden and b.otp lands in slot 3.
			mnuFileRecentProfile.Visible = ((Len(sRecentProfile) > 0) And (InStr(sRecentProfile, "_") = 0) And (InStr(LCase(sRecentProfile), "mode") = 0))
			If Len(sRecentProfile) > 0 Then
				sRecentProfile = Dir()
			End If
		Next

	End Sub

	''' <summary>
	''' Reads each MRU key in turn. A blank or whitespace-only value hides its slot. The caption
	''' here puts a space after the colon, while InitMenusX does not.
	''' </summary>
	Public Sub SetProfileMenuSelections()
		Dim sNativeInfo As String = String.Empty
		Try
			'16 Jan  5:14 PM

			Dim nNext As Integer
			Dim mnuFileRecentProfile As System.Windows.Forms.ToolStripMenuItem
			Dim sProfile As String
			For nNext = 1 To NUMRECENTPROFILES
				mnuFileRecentProfile = CType(mnuFile.DropDownItems.Item("mnuFileRecentProfile" & nNext), System.Windows.Forms.ToolStripMenuItem)
				sProfile = goGlobals.goIni.LoadData(INI_SECT_PROFILES, INI_ITEM_MRU_ & nNext, "")
				mnuFileRecentProfile.Text = "&" & nNext & ": " & sProfile
				mnuFileRecentProfile.Tag = sProfile
				mnuFileRecentProfile.Visible = (sProfile.Trim.Length > 0)
			Next

		Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub

	Public Sub AddNewProfileSelection()
		Dim sNativeInfo As String = String.Empty
		Try

			Dim nNext As Integer
			Dim nWhich As Integer
			Dim sProfiles() As String
			' Sized NUMRECENTPROFILES+1 so the list can use indexes 1..N. Index 0 is never used.
			ReDim sProfiles(NUMRECENTPROFILES)

			If goProfile Is Nothing Then Exit Sub

			'STOP if mode profile...
			If goProfile.Name.StartsWith("_") Then Exit Sub

			For nNext = 1 To NUMRECENTPROFILES
				sProfiles(nNext) = goGlobals.goIni.LoadData(INI_SECT_PROFILES, INI_ITEM_MRU_ & nNext, "")
			Next nNext

			' If the name is not found, the last slot is the one overwritten, so the oldest entry
			' drops off.
			nWhich = NUMRECENTPROFILES

			For nNext = 1 To NUMRECENTPROFILES
				' The comparison ignores case, so a match takes on the casing of goProfile.Name
				' when it is written back.
				If StrComp(sProfiles(nNext), goProfile.Name, CompareMethod.Text) = 0 Then
					nWhich = nNext
					Exit For
				End If
			Next nNext

			' Shifts entries 1..nWhich-1 down one place, overwriting slot nWhich. Example with N=4
			' and A,B,C,D: opening C gives C,A,B,D. Opening E gives E,A,B,C.
			For nNext = nWhich To 2 Step -1
				sProfiles(nNext) = sProfiles(nNext - 1)
			Next nNext
			sProfiles(1) = goProfile.Name
			For nNext = 1 To NUMRECENTPROFILES
				goGlobals.goIni.SaveData(INI_SECT_PROFILES, INI_ITEM_MRU_ & nNext, sProfiles(nNext))
			Next nNext

			' Redraws the menu from the keys just saved.
			SetProfileMenuSelections()


		Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub

	''' <summary>
	''' Looks up the product's App Paths registry key and reads its "Path" value. An item is added
	''' only when that value is non-blank and the folder holds sProduct.exe. The item's Tag carries
	''' the trimmed folder.
	''' </summary>
	Private Sub AddInstallPath(ByVal sProduct As String, ByVal sCaption As String)
		'10 Feb 10:40 AM
		'check for products already installed
		'began with checks for specific files
		'using the registered path method can detect all products properly
		'at the moment the user may not want some products  later may want to enhance option to prevent certain products being shown. but for now its ok
		Dim newItem As ToolStripMenuItem
		Dim sValue As String
		Dim bFound As Boolean
		sValue = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\" & sProduct & ".exe", "Path", Nothing))
		If Not sValue Is Nothing Then
			sValue = sValue.Trim
			If sValue.Length > 0 Then
				bFound = System.IO.File.Exists(sValue & "\" & sProduct & ".exe")
				If bFound Then
					newItem = New System.Windows.Forms.ToolStripMenuItem
					newItem.Text = sCaption
					newItem.Tag = sValue
					AddHandler newItem.Click, AddressOf mnuFileImportSymbolListBrowseGeneric
					mnuFileImportSymbolList.DropDownItems.Add(newItem)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Fits the simulation window to the client area reported by the toolbars, with width right
	''' minus left and height bottom minus top. Does nothing when no simulation exists.
	''' </summary>
	Private Sub SimulationModeResize()
		If goSimulation Is Nothing Then Exit Sub

		goSimulation.Move(CInt(goToolBars.ClientAreaLeft), CInt(goToolBars.ClientAreaTop))
		goSimulation.Size(CInt(CSng(goToolBars.ClientAreaRight - goToolBars.ClientAreaLeft)), CInt(CSng(goToolBars.ClientAreaBottom - goToolBars.ClientAreaTop)))

	End Sub
	Public Sub InitTestMenus()
		Dim sNativeInfo As String = String.Empty
		Try
		Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub

	Private msLastTo As String
	Private sLastFrom As String
	Private mnProcessPercentDoneSteps As Integer
	Public Sub StatusDisplayInit()
		Dim sNativeInfo As String = String.Empty
		Try

			' The INI value defaults to 5 and is clamped to at least 1.
			mnProcessPercentDoneSteps = goGlobals.goIni.LoadData(INI_SECT_PROCESS, "Status % Done Steps", 5)
			If mnProcessPercentDoneSteps < 1 Then
				mnProcessPercentDoneSteps = 1
			End If

		Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub
	''' <summary>
	''' Both timestamp and count are Shared, so every instance uses the same last update time (Timer
	''' seconds since midnight) and last record total.
	''' </summary>
	Private Shared snLastTimerEventTime As Double
	Private Shared snLastRecordCount As Integer
	Private mnProcessPercentDone As Integer
	Public Sub UpdateStatusBar(ByVal bForce As Boolean)
		Dim sNativeInfo As String = String.Empty
		Try

			Dim i As Integer
			Dim irecordTotalCount As Integer
			Dim irecordCount As Integer
			Dim irecordProcessedPerSecond As Integer
			Dim ibarsPerSecondAverage As Double
			Dim inumChartsReloading As Integer

			Dim ibarsProcessedThisLoad As Double
			Dim fElapsedTime As Double
			Dim ilabel As ToolStripLabel
			Static msngRecordsPerSecond(9) As Single

			Try

				' Timer restarts at midnight, so the difference can be negative, and the check
				' below uses its absolute value.
				fElapsedTime = VB.Timer() - snLastTimerEventTime

				'If already updated this second, update sbStatus but not barsPerSecond
				If (Not bForce And System.Math.Abs(fElapsedTime) < 1) Then
					Exit Sub
				End If

				Call goDataServer.GetProcessingStatistics(inumChartsReloading, irecordTotalCount, irecordCount, irecordProcessedPerSecond)

				' This time is stamped after the statistics are fetched and serves as the base for
				' the next update.
				snLastTimerEventTime = VB.Timer()

				If (fElapsedTime > 0) Then
					' Rate equals bars added since the last update divided by seconds elapsed.
					' Example: a total of 12000 against 10000 over 2 s gives 1000/s. With 4 charts
					' reloading, the per-chart average is 250.
					ibarsProcessedThisLoad = (irecordTotalCount - snLastRecordCount) / fElapsedTime
					If inumChartsReloading > 0 Then
						ibarsPerSecondAverage = (irecordTotalCount - snLastRecordCount) / fElapsedTime / inumChartsReloading
					End If
				Else
					' A zero or negative interval, for example after midnight, shows zero rates
					' instead of dividing by it.
					ibarsProcessedThisLoad = 0.0
					ibarsPerSecondAverage = 0.0
				End If


				For i = 0 To sbStatus.Items.Count - 1
					ilabel = CType(sbStatus.Items.Item(i), ToolStripLabel)
					' default assume nothing changes
					If (Len(ilabel.Tag) = 0) Then
						ilabel.Tag = "0"
					End If
					Select Case CInt(ilabel.Tag)
						Case STATUS_CASE_MARKETPLACE
							'doesnt change with time
							' ... except, you know, the market...

						Case STATUS_CASE_DOWNLOADS_REMAINING
							' hmm what should i display here?
							ilabel.Text = Format(inumChartsReloading, "")


						Case STATUS_CASE_BAR_COUNT

							ilabel.Text = Format(irecordTotalCount, "") 'these two are never going to change.
						Case STATUS_CASE_PROCESSED_BARS

							ilabel.Text = Format(irecordCount, "")
						Case STATUS_CASE_REMAINING_BARS
							ilabel.Text = Format(irecordTotalCount - irecordCount, "")

						Case STATUS_CASE_BARS_PER_SEC

							ilabel.Text = Format(irecordProcessedPerSecond, "")

						Case STATUS_CASE_BARS_PER_SEC_INDIVIDUAL
							' Rates of 10 and above are shown as whole numbers, and smaller rates
							' with one decimal place.
							If ibarsProcessedThisLoad >= 10 Then
								ilabel.Text = Format(ibarsProcessedThisLoad, "0")
							Else
								ilabel.Text = Format(ibarsProcessedThisLoad, "0.0")
							End If

						Case STATUS_CASE_SPEED_PER_CHART
							ilabel.Text = Format(ibarsPerSecondAverage, "0.00")

						Case STATUS_CASE_PROGRESS_PHASE_CYCLE
							'handled in fastStatusLoop
							ilabel.Text = ""
						Case STATUS_CASE_PROGRESS_PERCENT

						Case STATUS_CASE_CONNECTION_STATE
							'handled in fastStatusLoop

						Case STATUS_CASE_BARS_PER_SEC_SAMPLE
							'already handled in fastStatusLoop

						Case STATUS_CASE_EMPTY
							ilabel.Text = ""
						Case enumStatusBarType.OTSB_LocalTime
							' Shows the local time in the "Short Time" format.
							ilabel.Text = Format(Now, "Short Time")
						Case STATUS_CASE_VT_CONNECT_STATE
						Case STATUS_CASE_CQG_CONNECT_STATE
						Case STATUS_CASE_RT_CONNECT_STATE
						Case STATUS_CASE_SNP_CONNECT_STATE
							'13 Feb 10:40 AM
						Case STATUS_CASE_TS_CONNECT_STATE
							'19 Mar 2:11 PM
					End Select
				Next i


				' Saved so the next update measures only the bars added after this one.
				snLastRecordCount = irecordTotalCount

			Catch ex As System.Exception
			End Try

		Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub
End Class
