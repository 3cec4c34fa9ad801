' Keeps a page's chart windows: which symbols they show, where they sit, their timeframe, template
' and drawings. The state lives in matCharts, filled from 1 up to mnNumCharts, with slot 0 unused.
' Initialize and LoadGraphs fill it from the Charts and ChartGraphs tables of the profile
' database. Show turns those entries into windows and then clears the list. UpdateChartInformation
' rebuilds the list from the visible chart windows, and Hide, Save, PrintPage and CloseCharts all
' rely on that rebuild. Public members run inside a Try whose When filter decides which exceptions
' go to LogError, with their stack and the native text in e.
Imports System.Windows.Forms
Imports MelveNo.modMain
Imports DrasaDex
Imports OTUtility2016
Imports OTToolbars2016

<ComClass("DDEFC3AE-633D-4E31-868D-CAAC9E866BEB", "8D56BAA8-2EE4-47C9-9A40-D96ED0E7C052")> Partial Public Class CPage

	#Region "Public Members and properties"
	
	''' <summary>
	''' Works on every visible chart window the refresh finds, not only those loaded by this page.
	''' </summary>
	Public Sub CloseCharts()
		
		Dim e As String = String.Empty
		
		Dim i As Integer
		
		Try
			' Rebuilds matCharts from the open windows so the loops below reach each live form.
			UpdateChartInformation()
			
			For i = 1 To mnNumCharts
				
				matCharts(i).fChart.Hide()
				
			Next 
			
			' Every window is hidden in the loop above before any is closed here.
			For i = 1 To mnNumCharts
				
				matCharts(i).fChart.Close()
				
			Next 
			
			' Closed forms leave Application.OpenForms, so this refresh records only the chart
			' windows that are still visible.
			UpdateChartInformation()
			
		Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), e)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & e, False)
		End Try
		
	End Sub
	
	
	''' <summary>
	''' Setting the count resizes matCharts and keeps the forms in step with it. For example, going
	''' from 3 to 5 creates new forms in slots 4 and 5 without showing them. Going from 5 to 2
	''' closes the forms in slots 3 to 5 first.
	''' </summary>
	Public Property NumCharts() As Integer
		Get
			Dim e As String = String.Empty
			
			Try
				NumCharts = mnNumCharts
			Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), e)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & e, False)
			End Try
			
		End Get
		Set(ByVal nValue As Integer)
			Dim i As Integer
			
			' An unchanged count leaves both the array and the forms alone.
			If mnNumCharts = nValue Then Exit Property
			' The surplus forms are closed while their slots still exist, because the ReDim below
			' drops those slots.
			For i = nValue + 1 To mnNumCharts
				If Not (matCharts(i).fChart Is Nothing) Then
					matCharts(i).fChart.Close()
					matCharts(i).fChart = Nothing
				End If
			Next 
			ReDim Preserve matCharts(nValue)
			
			' Only the new slots get forms. Existing entries keep their form and their settings.
			For i = mnNumCharts + 1 To nValue
				matCharts(i).fChart = New frmChart
			Next 
			
			
			mnNumCharts = nValue
			
		End Set
	End Property
	
	''' <summary>
	''' Index 1 to NumCharts. After Show has run, Reset has emptied the list, so the list holds
	''' entries again only after UpdateChartInformation or Initialize.
	''' </summary>
	Public ReadOnly Property Charts(ByVal nIndex As Integer) As frmChart
		Get
			Dim e As String = String.Empty
			
			Try
				Charts = matCharts(nIndex).fChart
			Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), e)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & e, False)
			End Try
			
		End Get
	End Property
	
	''' <summary>
	''' Builds one entry per Charts row of the tab, in the order the recordset returns the rows. It
	''' leaves fChart empty, so Show creates the windows later through LoadChart. The chart numbers
	''' used by LoadGraphs depend on this same order.
	''' </summary>
	Public Sub Initialize(ByVal nTab As Integer)
		
		Dim e As String = String.Empty
		
		Try
			' The Charts table must exist before it is queried. On a new profile it is created
			' empty, and the page then gets no charts.
			UpdateChartsTable()
			
			Dim pa As CPeriod
			
			Dim rs As dao.Recordset
			
			Dim sSQL As String
			
			sSQL = "SELECT * FROM Charts WHERE [tab] = " & nTab
			rs = goGlobals.gdbProfile.OpenRecordset(sSQL, , dao.RecordsetTypeEnum.dbOpenDynaset)
			
			' The page's earlier list is dropped. The ReDim Preserve below grows the array by one
			' slot for each row read.
			mnNumCharts = 0
			If rs.RecordCount > 0 Then
				rs.MoveFirst()
				Do Until rs.EOF
					mnNumCharts = mnNumCharts + 1
					ReDim Preserve matCharts(mnNumCharts)
					' If no period exists for the stored periodicity and compression, Period(0) is
					' used instead, so pa is never Nothing below.
					pa = goVote.Period(rs.Fields("periodicity").Value, CShort(rs.Fields("Compression").Value))
					If pa Is Nothing Then pa = goVote.Period(0)
					matCharts(mnNumCharts).sSymbol = rs.Fields("symbol").Value
					matCharts(mnNumCharts).sCountry = rs.Fields("Country").Value
					matCharts(mnNumCharts).sExchange = rs.Fields("Exchange").Value
					matCharts(mnNumCharts).nSymbolType = rs.Fields("SymbolType").Value
					matCharts(mnNumCharts).nLockType = rs.Fields("LockSymbol").Value
					matCharts(mnNumCharts).bLockTimeFrame = rs.Fields("LockTimeFrame").Value
					matCharts(mnNumCharts).nSynchronizationIndex = rs.Fields("SynchronizationIndex").Value
					matCharts(mnNumCharts).sTemplate = rs.Fields("Template").Value
					' The right date comes from the default trade period for the current time. The
					' stored RightDate column is not read here.
					matCharts(mnNumCharts).dRightDate = goTradePeriodMgr.DefaultTP(pa.Periodicity, pa.Compression).MakeTradeDate(goGlobals.OT_Now)
					matCharts(mnNumCharts).nPeriodicity = pa.Periodicity
					matCharts(mnNumCharts).nCompression = pa.Compression
					matCharts(mnNumCharts).fTop = rs.Fields("top").Value
					matCharts(mnNumCharts).fLeft = rs.Fields("left").Value
					matCharts(mnNumCharts).fWidth = rs.Fields("width").Value
					matCharts(mnNumCharts).fHeight = rs.Fields("height").Value
					matCharts(mnNumCharts).nWindowState = rs.Fields("windowstate").Value
					matCharts(mnNumCharts).nChartDays = rs.Fields("chartdays").Value
					rs.MoveNext()
				Loop 
			End If
			rs.Close()
			' Drawings are attached only after mnNumCharts is final, because LoadGraphs drops rows
			' whose chart number lies above it.
			LoadGraphs(nTab)
			
		Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), e)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & e, False)
		End Try
		
	End Sub
	
	''' <summary>
	''' Reports the page's shown flag, set by Show and cleared by Hide, not whether any window is
	''' visible.
	''' </summary>
	Public ReadOnly Property Visible() As Boolean
		Get
			Dim e As String = String.Empty
			
			Try
				Visible = mbShown
			Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), e)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & e, False)
			End Try
			
		End Get
	End Property
	
	''' <summary>
	''' Opens the page's windows for those symbols found in FocusList. It then forgets them through
	''' Reset, so later calls see the page only through UpdateChartInformation.
	''' </summary>
	Public Sub Show()
		
		Dim e As String = String.Empty
		
		Dim bOldProcessIsDone As Boolean
		
		Try
			' Nothing happens if the page is already shown, or if the mode disables balance or
			' charts.
			If mbShown Then Exit Sub
			If goGlobals.Mode = enuMode.modeDisableBalance Or goGlobals.Mode = enuMode.modeDisableCharts Then Exit Sub
			
			Dim i As Integer
			
			Try 
				
				Dim nWindowState As Integer
				
				Dim rsFocus As dao.Recordset
				
				' bOldProcessIsDone becomes true only if the process was done and at least one
				' entry still needs a window. In that case ProcessIsDone is held at False while
				' windows load, and the Finally block sets it back.
				If goProcess.ProcessIsDone = True Then
					For i = 1 To mnNumCharts
						bOldProcessIsDone = bOldProcessIsDone Or (matCharts(i).fChart Is Nothing)
					Next 
				End If
				If bOldProcessIsDone = True Then
					goProcess.ProcessIsDone = False
				End If
				
				' Seek needs the table-type recordset and index that DAO gives a local table
				' opened by name. Symbols without a match in FocusList get no window.
				rsFocus = goGlobals.gdbProfile.OpenRecordset("FocusList")
				rsFocus.Index = "SymbolKey"
				
				' The value 0 (Normal) here means no maximized chart was found. Otherwise the
				' variable holds the index of the last maximized entry, which is shown after all
				' the others.
				nWindowState = FormWindowState.Normal
				
				i = 1
				Do While i <= mnNumCharts
					
					rsFocus.Seek("=", matCharts(i).sSymbol)
					If Not rsFocus.NoMatch Then
						' New windows come from LoadChart, which applies the stored window state
						' itself. Existing windows go through ShowChart.
						If matCharts(i).fChart Is Nothing Then
							LoadChart(i)
						ElseIf matCharts(i).nWindowState = FormWindowState.Maximized Then 
							nWindowState = i
						Else
							
							ShowChart(i)
							
						End If
					End If
					i = i + 1
				Loop 
				rsFocus.Close()
				
				If nWindowState <> FormWindowState.Normal Then
					ShowChart(nWindowState)
				End If
				
				' All windows are retiled and pending events are processed before the Finally
				' block restores activation.
				gmdiMain.Retile(False, False)
				goProcess.DoEvents(True)
				
			Finally
				
				' This runs even if loading failed. It turns activation events back on for every
				' window, including those ShowChart turned off.
				For i = 1 To mnNumCharts
					If Not matCharts(i).fChart Is Nothing Then matCharts(i).fChart.RaiseActivateEvent = True
				Next 
				
				' Only the list references are dropped. The windows stay open, and mbShown is set
				' even after a failure.
				Reset()
				
				mbShown = True
				
				If bOldProcessIsDone Then
					goProcess.ProcessIsDone = True
				End If
				
			End Try
		Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), e)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & e, False)
		End Try
		
	End Sub
	
	''' <summary>
	''' Records the windows' current state before hiding them, so a later Save sees their positions
	''' and settings.
	''' </summary>
	Public Sub Hide()
		
		Dim e As String = String.Empty
		
		Try
			If Not mbShown Then Exit Sub
			
			' The flag is cleared first, so a second call returns at once.
			mbShown = False
			
			UpdateChartInformation()
			
			Dim i As Integer
			
			For i = 1 To mnNumCharts
				If Not matCharts(mnNumCharts).fChart Is Nothing Then
					
					matCharts(i).fChart.Visible = False
					matCharts(i).fChart.Chart.Visible = False
					
				End If
			Next 
			
		Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), e)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & e, False)
		End Try
		
	End Sub
	
	''' <summary>
	''' The page, total and date arguments are not used. Only the refreshed windows are printed.
	''' </summary>
	Public Sub PrintPage(ByVal nPage As Integer, ByVal nTotalPages As Integer, ByVal dPrintDate As Date)
		
		Dim e As String = String.Empty
		
		Try
			' The page's charts are its open chart windows.
			UpdateChartInformation()
			For i As Integer = 1 To mnNumCharts
				matCharts(i).fChart.ctlChart.PrintChart(False)
			Next
		Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), e)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & e, False)
		End Try
		
	End Sub
	
	''' <summary>
	''' Stored and returned unchanged. No other member here reads it.
	''' </summary>
	Public Property TabCaption() As String
		Get
			Dim e As String = String.Empty
			
			Try
				TabCaption = msTabCaption
			Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), e)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & e, False)
			End Try
			
		End Get
		Set(ByVal Value As String)
			msTabCaption = Value
		End Set
	End Property
	#End Region
		
	#Region "Friends and Methods"
	
	Friend Sub RemoveChart(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As enuSymbolType)
		
		Dim i As Integer
		
		Dim p As Integer
		
		i = mnNumCharts
		' The walk runs backwards from the last entry. On a match the later entries shift down and
		' the walk moves to the previous index. The array is not shrunk, so only mnNumCharts marks the
		' live entries. Chart forms are not closed here.
		Do While i >= 1 And i <= mnNumCharts
			
			' All four keys must match. Symbol, country and exchange are compared as text without
			' regard to case.
			If StrComp(matCharts(i).sSymbol, sSymbol, CompareMethod.Text) = 0 And  _
				StrComp(matCharts(i).sCountry, sCountry, CompareMethod.Text) = 0 And  _
				StrComp(matCharts(i).sExchange, sExchange, CompareMethod.Text) = 0 And  _
				matCharts(i).nSymbolType = nType Then
				For p = i To mnNumCharts - 1
					matCharts(p) = matCharts(p + 1)
				Next 
				mnNumCharts = mnNumCharts - 1
			End If
			i = i - 1
		Loop 
		
	End Sub
	
	''' <summary>
	''' Uses the same four-key match as RemoveChart and returns False when no entry matches. For
	''' example, "msft" finds an entry stored as "MSFT".
	''' </summary>
	Public Function ChartExist(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As enuSymbolType) As Boolean
		
		Dim e As String = String.Empty
		
		Try
			Dim i As Integer
			
			sSymbol = UCase(sSymbol)
			
			For i = 1 To mnNumCharts
				If StrComp(matCharts(i).sSymbol, sSymbol, CompareMethod.Text) = 0 And  _
					StrComp(matCharts(i).sCountry, sCountry, CompareMethod.Text) = 0 And  _
					StrComp(matCharts(i).sExchange, sExchange, CompareMethod.Text) = 0 And  _
					matCharts(i).nSymbolType = nType Then
					ChartExist = True
					Exit Function
				End If
			Next 
			
		Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), e)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & e, False)
		End Try
		
	End Function
	
	''' <summary>
	''' Appends one Charts row, plus its drawing rows, for each entry that has a symbol, country and
	''' exchange. nCustomTemplateCount is passed by reference so template table names keep counting
	''' up across the pages the caller saves in turn.
	''' </summary>
	Public Sub Save(ByVal nTab As Integer, ByRef nCustomTemplateCount As Integer)
		
		Dim e As String = String.Empty
		
		Try
			' When the page is shown, Hide also refreshes matCharts from the open windows. When it
			' is not shown, the list stays as Initialize or Reset left it.
			Hide()
			
			UpdateChartsTable()
			
			Dim i As Integer
			
			Dim rs As dao.Recordset
			
			Dim sTemplate As String
			
			Dim lWinState As Integer
			
			lWinState = 5
			rs = goGlobals.gdbProfile.OpenRecordset("Charts", dao.RecordsetTypeEnum.dbOpenDynaset)
			
			lWinState = 6
			Dim nChart As Integer
			For i = 1 To mnNumCharts
				
				' vbNullString compares equal to an empty string here, so entries with an empty
				' key are skipped and get no chart number.
				If matCharts(i).sSymbol <> vbNullString And matCharts(i).sCountry <> vbNullString And matCharts(i).sExchange <> vbNullString Then
					
					rs.AddNew()
					rs.Fields("tab").Value = nTab
					rs.Fields("symbol").Value = matCharts(i).sSymbol
					rs.Fields("Country").Value = matCharts(i).sCountry
					rs.Fields("Exchange").Value = matCharts(i).sExchange
					rs.Fields("SymbolType").Value = matCharts(i).nSymbolType
					rs.Fields("LockSymbol").Value = matCharts(i).nLockType
					rs.Fields("LockTimeFrame").Value = matCharts(i).bLockTimeFrame
					rs.Fields("SynchronizationIndex").Value = matCharts(i).nSynchronizationIndex
					rs.Fields("RightDate").Value = matCharts(i).dRightDate
					rs.Fields("periodicity").Value = matCharts(i).nPeriodicity
					rs.Fields("Compression").Value = matCharts(i).nCompression
					rs.Fields("top").Value = matCharts(i).fTop
					rs.Fields("left").Value = matCharts(i).fLeft
					rs.Fields("width").Value = matCharts(i).fWidth
					rs.Fields("height").Value = matCharts(i).fHeight
					rs.Fields("chartdays").Value = matCharts(i).nChartDays
					rs.Fields("windowstate").Value = matCharts(i).nWindowState
					
					If Len(matCharts(i).sTemplate) > 0 Then
						rs.Fields("Template").Value = matCharts(i).sTemplate
						
					Else
						' Without a named template, the window's template is kept in its own
						' table. For example, nTab 2 with a count of 3 writes "*2_3" to the row,
						' saves the table CustomTemplate_2_3 and raises the count to 4. LoadChart
						' later turns "*2_3" back into that table name.
						If Not (matCharts(i).fChart Is Nothing) Then
							rs.Fields("Template").Value = "*" & nTab & "_" & nCustomTemplateCount
							
							sTemplate = "CustomTemplate_" & nTab & "_" & nCustomTemplateCount
							' Any older table of the same name is dropped before SaveAs writes the
							' new one.
							If DAOTableExists(goGlobals.gdbProfile, sTemplate) Then
								goGlobals.gdbProfile.Execute("DROP TABLE " & sTemplate)
							End If
							matCharts(i).fChart.Chart.Template.SaveAs(goGlobals.gdbProfile.Name, sTemplate)
							nCustomTemplateCount = nCustomTemplateCount + 1
						End If
					End If
					rs.Update(1, False)
					' nChart counts only the rows actually written, so it matches the position
					' Initialize gives the chart when it reads the rows in the same order.
					nChart = nChart + 1
					SaveGraphs(nTab, nChart, matCharts(i).fChart)
				End If
			Next 
			lWinState = 7
			
			rs.Close()
			rs = Nothing
			
		Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), e)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & e, False)
		End Try
		
	End Sub
	
	''' <summary>
	''' Rebuilds the list from every visible chart window in the application, in OpenForms order.
	''' Hidden windows are left out.
	''' </summary>
	Public Sub UpdateChartInformation()
		
		Dim e As String = String.Empty
		
		Dim fForm As Form
		
		Dim mfChart As frmChart
		
		Try
			' This resets to one spare slot and a count of 0. Entries from Initialize that have no
			' window are lost here.
			ReDim matCharts(1)
			mnNumCharts = 0
			
			For Each fForm In System.Windows.Forms.Application.OpenForms
				
				If TypeOf fForm Is frmChart And fForm.Visible Then
					
					mfChart = CType(fForm, frmChart)
					
					mnNumCharts = mnNumCharts + 1
					ReDim Preserve matCharts(mnNumCharts)
					matCharts(mnNumCharts).sSymbol = mfChart.Symbol
					matCharts(mnNumCharts).sCountry = mfChart.Country
					matCharts(mnNumCharts).sExchange = mfChart.Exchange
					matCharts(mnNumCharts).nSymbolType = mfChart.SymbolType
					matCharts(mnNumCharts).nLockType = mfChart.mctlChart.Chart.LockType
					matCharts(mnNumCharts).bLockTimeFrame = mfChart.mctlChart.Chart.LockTimeFrame
					matCharts(mnNumCharts).nSynchronizationIndex = mfChart.mctlChart.Chart.SynchronizationIndex
					
					matCharts(mnNumCharts).dRightDate = mfChart.ChartDate
					matCharts(mnNumCharts).sTemplate = mfChart.Chart.Template.Name
					matCharts(mnNumCharts).nPeriodicity = mfChart.Periodicity
					matCharts(mnNumCharts).nCompression = mfChart.Compression
					matCharts(mnNumCharts).fTop = mfChart.Top
					matCharts(mnNumCharts).fLeft = mfChart.Left
					matCharts(mnNumCharts).fWidth = mfChart.Width
					matCharts(mnNumCharts).fHeight = mfChart.Height
					matCharts(mnNumCharts).nWindowState = mfChart.WindowState
					matCharts(mnNumCharts).nChartDays = mfChart.ChartDays
					' Keeping the form reference lets CloseCharts, Hide, PrintPage and Save reach
					' the window itself.
					matCharts(mnNumCharts).fChart = mfChart
				End If
			Next 
			
		Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), e)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & e, False)
		End Try
		
	End Sub
	
	''' <summary>
	''' Releases the references without closing the forms and empties the list.
	''' </summary>
	Private Sub Reset()
		
		Dim i As Integer
		
		For i = 1 To mnNumCharts
			matCharts(i).fChart = Nothing
		Next 
		ReDim matCharts(1)
		mnNumCharts = 0
		
	End Sub
	
	''' <summary>
	''' Creates and shows a window from entry nChart, applies its template, timeframe, locks and
	''' symbol, then restores its saved drawings.
	''' </summary>
	Private Sub LoadChart(ByVal nChart As Integer)
		
		Dim sTemplateName As String
		
		Dim cttTemplate As CChartTemplate
		
		Dim pChart As frmChart
		
		Dim tChart As CPage.tChart
		
		pChart = New frmChart
		
		tChart = matCharts(nChart)
		
		With tChart
			pChart.Location = New System.Drawing.Point(CInt(.fLeft), CInt(.fTop))
			pChart.Size = New System.Drawing.Size(CInt(.fWidth), CInt(.fHeight))
			pChart.WindowState = .nWindowState
			pChart.ShowMinMaxButton(goGlobals.Mode <> enuMode.modeSimpleSheet)
			' An unlocked timeframe follows the main periodicity and compression. A locked one
			' keeps the stored values.
			If Not .bLockTimeFrame Then
				pChart.PeriodicityCompression(goGlobals.MainPeriodicity, goGlobals.MainCompression)
			Else
				pChart.PeriodicityCompression(.nPeriodicity, .nCompression)
			End If
			' The global bar count applies while the window is shown. The stored nChartDays
			' replaces it once the template is set.
			pChart.ChartDays = goOTProcessCallback.ChartDays
			pChart.Show()
			
			' Template lookup runs in order: first the named template from the manager; if none is
			' found, a name starting with "*" loads table CustomTemplate_ plus the rest of the
			' name; any other name gets the default template.
			cttTemplate = goChartTemplateMgr.GetTemplate(.sTemplate, False)
			If cttTemplate Is Nothing Then
				If Left(.sTemplate, 1) = "*" Then
					sTemplateName = Mid(.sTemplate, 2)
					pChart.Chart.Template = goChartTemplateMgr.CreateCustomTemplate(goGlobals.gdbProfile.Name, "CustomTemplate_" & sTemplateName)
					pChart.Chart.Template.PatternPowerToolbar = goToolBars.TB.PatternPower
				Else
					pChart.Chart.Template = goChartTemplateMgr.DefaultTemplateObj
				End If
			Else
				pChart.Chart.Template = cttTemplate
			End If
			
			pChart.ChartDays = .nChartDays
			
			pChart.mctlChart.Chart.SynchronizationIndex = .nSynchronizationIndex
			pChart.mctlChart.Chart.LockType = .nLockType
			pChart.mctlChart.Chart.LockTimeFrame = .bLockTimeFrame
			
			goChartBook.SetChartSymbol(pChart, (.sSymbol))
			
			' The drawings kept with the chart, back in their areas with their own settings.
			If Not .colGraphs Is Nothing Then
				For Each t As tGraph In .colGraphs
					' (a drawing class of 014, by its name)
					Dim oGraph As IOTGraph = CType(GetType(OTGraphs2016.CDrawText).Assembly.CreateInstance(t.sKind), IOTGraph)
					' CreateInstance returns Nothing for a type name the assembly does not hold,
					' so that drawing is skipped.
					If oGraph Is Nothing Then Continue For
					CType(pChart.Chart, IOTGraphManager).AddGraph(oGraph, CType(t.nArea, enuPCDChartZone))
					' Settings are applied after the drawing joins its area. The chart is drawn
					' once, after the loop.
					oGraph.SetSettings(t.abySettings)
				Next
				pChart.Chart.Draw()
			End If
			
			' The window is kept in the list only while the index is still within the count.
			If nChart <= mnNumCharts Then
				matCharts(nChart).fChart = pChart
			End If
			
			goOTProcessCallback.SetupChartControls()
		End With
		
	End Sub
	
	' Each drawing placed on the chart, in the ChartGraphs table: its page, its chart's number there (the order of
	' the page's Charts rows, as Initialize reads them), its class, its area and the settings it writes of itself.
	Private Sub SaveGraphs(ByVal nTab As Integer, ByVal nChart As Integer, ByVal fChart As frmChart)
		
		' Entries without a window write no drawing rows. The table is created on first use.
		If fChart Is Nothing Then Exit Sub
		If Not DAOTableExists(goGlobals.gdbProfile, "ChartGraphs") Then
			Dim tblDef As dao.TableDef = goGlobals.gdbProfile.CreateTableDef("ChartGraphs")
			CreateDBField(tblDef, "tab", dao.DataTypeEnum.dbInteger, True, 1)
			CreateDBField(tblDef, "chart", dao.DataTypeEnum.dbInteger, True, 1)
			CreateDBFieldText(tblDef, "kind", 255, True, "")
			CreateDBField(tblDef, "area", dao.DataTypeEnum.dbInteger, True, enuChartArea.enuChartAreaPrice)
			CreateDBField(tblDef, "settings", dao.DataTypeEnum.dbLongBinary, False, Nothing)
			goGlobals.gdbProfile.TableDefs.Append(tblDef)
		End If
		
		Dim rs As dao.Recordset = goGlobals.gdbProfile.OpenRecordset("ChartGraphs", dao.RecordsetTypeEnum.dbOpenDynaset)
		For Each oGraph As IOTGraph In fChart.Chart.Graphs
			Dim vSettings As Object = oGraph.GetSettings()
			' Only drawings whose GetSettings returns a byte array are stored. Any other result is
			' not written.
			If TypeOf vSettings Is Byte() Then
				rs.AddNew()
				rs.Fields("tab").Value = nTab
				rs.Fields("chart").Value = nChart
				' The full type name is the key that LoadChart passes to CreateInstance to rebuild
				' the drawing.
				rs.Fields("kind").Value = oGraph.GetType().FullName
				rs.Fields("area").Value = oGraph.GraphScale
				rs.Fields("settings").Value = vSettings
				rs.Update(1, False)
			End If
		Next
		rs.Close()
		
	End Sub
	
	' The drawings Save kept for the page's charts (their rows of ChartGraphs), each with its chart.
	Private Sub LoadGraphs(ByVal nTab As Integer)
		
		' Scans the whole table forward only. A missing table simply means there are no drawings.
		If Not DAOTableExists(goGlobals.gdbProfile, "ChartGraphs") Then Exit Sub
		Dim rs As dao.Recordset = goGlobals.gdbProfile.OpenRecordset("ChartGraphs", dao.RecordsetTypeEnum.dbOpenForwardOnly)
		Do Until rs.EOF
			Dim nChart As Integer = rs.Fields("chart").Value
			' Rows for other tabs, or with chart numbers outside 1 to mnNumCharts, are ignored.
			If rs.Fields("tab").Value = nTab And nChart >= 1 And nChart <= mnNumCharts Then
				If matCharts(nChart).colGraphs Is Nothing Then matCharts(nChart).colGraphs = New List(Of tGraph)
				matCharts(nChart).colGraphs.Add(New tGraph With {.sKind = rs.Fields("kind").Value, .nArea = rs.Fields("area").Value, .abySettings = rs.Fields("settings").Value})
			End If
			rs.MoveNext()
		Loop
		rs.Close()
		
	End Sub
	
	''' <summary>
	''' Creates the Charts table only when it is absent. The refresh makes the new table visible in
	''' TableDefs.
	''' </summary>
	Private Sub UpdateChartsTable()
		
		If Not DAOTableExists(goGlobals.gdbProfile, "Charts") Then
			CreateChartsTable(goGlobals.gdbProfile)
			goGlobals.gdbProfile.TableDefs.Refresh()
		End If
		
	End Sub
	
	Public Sub CreateChartsTable(ByVal dbProfile As dao.Database)
		
		Dim e As String = String.Empty
		
		Try
			Dim tblDef As dao.TableDef
			
			Log("Creating charts table.")
			tblDef = dbProfile.CreateTableDef("Charts")
			
			CreateDBField(tblDef, "tab", dao.DataTypeEnum.dbInteger, True, 1)
			
			CreateDBFieldText(tblDef, "Symbol", 255, True, "")
			
			CreateDBFieldText(tblDef, "Country", 2, True, "")
			
			CreateDBFieldText(tblDef, "Exchange", 255, True, "")
			
			CreateDBField(tblDef, "SymbolType", dao.DataTypeEnum.dbInteger, True, enuSymbolType.enuSymbolTypeStock)
			
			CreateDBField(tblDef, "LockSymbol", dao.DataTypeEnum.dbInteger, True, enuLockType.enuLockSymbolCurrent)
			
			CreateDBField(tblDef, "LockTimeFrame", dao.DataTypeEnum.dbBoolean, True, False)
			
			CreateDBField(tblDef, "SynchronizationIndex", dao.DataTypeEnum.dbInteger, True, 0)
			
			CreateDBFieldText(tblDef, "Template", 255, True, "")
			' Template must accept an empty string, because Save leaves it at its default when an
			' entry has neither a template name nor a window.
			tblDef.Fields("Template").Properties("AllowZeroLength").Value = True
			CreateDBField(tblDef, "RightDate", dao.DataTypeEnum.dbDate, True, #1/1/1998#)
			
			CreateDBField(tblDef, "chartdays", dao.DataTypeEnum.dbLong, True, 60)
			
			CreateDBField(tblDef, "periodicity", dao.DataTypeEnum.dbInteger, True, enuPeriodicity.enuPeriodDaily)
			
			CreateDBField(tblDef, "Compression", dao.DataTypeEnum.dbInteger, True, 1)
			' The rule rejects a compression of zero or less.
			tblDef.Fields("Compression").ValidationRule = "> 0"
			
			CreateDBField(tblDef, "top", dao.DataTypeEnum.dbSingle, True, 0)
			
			CreateDBField(tblDef, "left", dao.DataTypeEnum.dbSingle, True, 0)
			
			CreateDBField(tblDef, "width", dao.DataTypeEnum.dbSingle, True, 100)
			
			CreateDBField(tblDef, "height", dao.DataTypeEnum.dbSingle, True, 100)
			
			CreateDBField(tblDef, "windowstate", dao.DataTypeEnum.dbInteger, True, Microsoft.VisualBasic.FileAttribute.Normal)
			
			' The field descriptions are set only after the table has been appended.
			dbProfile.TableDefs.Append(tblDef)
			
			SetDBFieldDescription(tblDef.Fields("tab"), "Tab index the chart lives on")
			SetDBFieldDescription(tblDef.Fields("Symbol"), "The symbol ")
			SetDBFieldDescription(tblDef.Fields("Country"), "Country of the symbol")
			SetDBFieldDescription(tblDef.Fields("Exchange"), "Exchange of the symbol")
			SetDBFieldDescription(tblDef.Fields("SymbolType"), "Symbol type")
			SetDBFieldDescription(tblDef.Fields("LockSymbol"), "Is the symbol locked?")
			SetDBFieldDescription(tblDef.Fields("LockTimeFrame"), "Is the timeframe (P/C) locked?")
			SetDBFieldDescription(tblDef.Fields("SynchronizationIndex"), "Which other charts is this chart synchronized with?")
			SetDBFieldDescription(tblDef.Fields("Template"), "Template to apply")
			SetDBFieldDescription(tblDef.Fields("RightDate"), "Right date of the chart")
			SetDBFieldDescription(tblDef.Fields("chartdays"), "Number of bars to display")
			SetDBFieldDescription(tblDef.Fields("Periodicity"), "Timeframe-periodicity")
			SetDBFieldDescription(tblDef.Fields("Compression"), "Timeframe-compression")
			SetDBFieldDescription(tblDef.Fields("top"), "Position of the chart: top")
			SetDBFieldDescription(tblDef.Fields("left"), "Position of the chart: left")
			SetDBFieldDescription(tblDef.Fields("width"), "Position of the chart: width")
			SetDBFieldDescription(tblDef.Fields("height"), "Position of the chart: height")
			SetDBFieldDescription(tblDef.Fields("windowstate"), "Window state: minimized, normal, maximized")
		Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), e)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & e, False)
		End Try
		
	End Sub
	
	''' <summary>
	''' Shows an existing window and makes it follow the current mode, the main timeframe (unless
	''' locked) and the global bar count.
	''' </summary>
	Private Sub ShowChart(ByVal nIndex As Integer)
		
		matCharts(nIndex).fChart.Show()
		matCharts(nIndex).fChart.Chart.Visible = True
		
		matCharts(nIndex).fChart.ShowMinMaxButton(goGlobals.Mode <> enuMode.modeSimpleSheet)
		
		' This uses the lock held by the chart itself, not the one stored in the entry.
		If Not matCharts(nIndex).fChart.Chart.LockTimeFrame Then matCharts(nIndex).fChart.PeriodicityCompression(goGlobals.MainPeriodicity, goGlobals.MainCompression)
		
		matCharts(nIndex).fChart.ChartDays = goOTProcessCallback.ChartDays
		
		' Focus is given only to a window that can take it. Later calls therefore move the focus
		' on, which is why Show handles the maximized window last.
		If matCharts(nIndex).fChart.Visible And matCharts(nIndex).fChart.Enabled Then matCharts(nIndex).fChart.Focus()
		
		'Don't set the last chart
		If nIndex < mnNumCharts Then
			matCharts(nIndex).fChart.RaiseActivateEvent = False
		End If
	End Sub
	#End Region
	
	#Region "Declarations: CPage Class"
	
	''' <summary>
	''' Number of live entries in matCharts, counted from 1. Slots above it may still exist after
	''' RemoveChart.
	''' </summary>
	Private mnNumCharts As Integer
	''' <summary>
	''' Set by Show, even after a failure, and cleared by Hide.
	''' </summary>
	Private mbShown As Boolean
	Private msTabCaption As String
	#End Region
	
End Class
