' Lets the user browse, add and remove exchange holidays kept in the Holidays table, drilling down
' from a country list to an exchange list (headed by "(All Exchanges)", stored as "*") to a
' holiday list. Selection events chain the loading: picking a country fills and selects the first
' exchange, and that exchange's handler reloads the holidays and enables Add. Holidays are stored
' in GMT and shown in the exchange's time zone, so SaveHoliday converts from that zone to GMT
' while DisplayHolidays and RemoveHoliday convert back. RemoveHoliday finds the row to delete by
' rebuilding the text DisplayHolidays showed, so the two formats must stay identical. Initialize
' must run before the form loads, because Load and Add read defaults from the trade period
' manager.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports OTUtility2016.modDBUtils
Imports OTUtility2016.modNullFunctions
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports OTUtility2016.modValidate
Imports OTUtility2016.modStringUtils
Imports OTUtility2016.modConversionUtils
Imports DrasaDex.modOTError
Imports DrasaDex
Friend Class frmExchangeHolidayEdit
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Sentinel list entry; each query translates it to the stored exchange value "*" before
	''' searching the tables.
	''' </summary>
	Private Const ALL_EXCHANGES As String = "(All Exchanges)"
    ''' <summary>
    ''' 59 + 23*60 = 1439 minutes, so a range from midnight to 23:59 has exactly this length and is
    ''' treated as a whole-day holiday.
    ''' </summary>
    Private Const TRADE_DAY_MINUTES As Short = 59 + (23 * 60)
	
	Private msCountry As String
	Private msExchange As String
	''' <summary>
	''' Set only after a holiday row is saved or deleted; read on close to warn that a restart is
	''' needed.
	''' </summary>
	Private mbChanges As Boolean
    Private moTPMgr As CTradePeriodMgr
	
	''' <summary>
	''' Must be called before the form is shown, since Load, Add and GetExchangeSessionTimeInfo
	''' dereference moTPMgr.
	''' </summary>
	Public Sub Initialize(ByVal oTPMgr As CTradePeriodMgr)
		moTPMgr = oTPMgr
	End Sub
	
	Public Sub frmExchangeHolidayEdit_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim sNativeError As String = String.Empty
		
		Try
			Dim iCtr As Integer
			Dim sQuery As String
			
			cmdRemove.Enabled = False
			cmdAdd.Enabled = False
			
			'Load the countries...
			sQuery = "Select Distinct Country From ExchangeInfo"
			Call LoadList(lstCountries, sQuery, "Country")
			
			'If there are any countries listed, see if the exchange manager
			'default country is in the list.  If so, select it, otherwise
			'select the first country in the list...
			If lstCountries.Items.Count > 0 Then
				For iCtr = 0 To lstCountries.Items.Count - 1
	                ' Text compare matches the default country regardless of case; setting
	                ' SelectedIndex raises the country change event, which loads that country's
	                ' exchanges.
	                If StrComp(lstCountries.Items(iCtr), moTPMgr.DefaultCountry, VB.CompareMethod.Text) = 0 Then
	                    lstCountries.SelectedIndex = iCtr
	                    Exit For
	                End If
				Next 
			End If
			
			' Reached when the default country was not in the list, falling back to the first
			' country.
			If lstCountries.SelectedIndex < 0 Then
				lstCountries.SelectedIndex = 0
			End If
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
		End Try
	End Sub
	
	Private Sub frmExchangeHolidayEdit_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		
		Dim sNativeError As String = String.Empty
		
		Try
			If mbChanges Then
				' Holiday edits are not pushed to running code, hence the restart notice.
				MsgBox("Changes in the holidays will become effective after restarting!", MsgBoxStyle.Information, "Exchange Manager")
			End If
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
		End Try
	End Sub
	
	
	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		
		Dim sNativeError As String = String.Empty
		Dim frmNew As frmAddHoliday
		Dim dStartTime As Date
		Dim dEndTime As Date
		
		Try
			frmNew = New frmAddHoliday
			
			' With "(All Exchanges)" selected, the session times come from the manager's default
			' country and exchange instead.
			Call GetExchangeSessionTimeInfo(msCountry, msExchange, dStartTime, dEndTime)
			
			' The dialog receives this form together with the current country, exchange and the
			' session times as time-of-day values in the exchange's zone.
			frmNew.Initialize(Me, msCountry, msExchange, dStartTime, dEndTime)
			
			frmNew.ShowDialog(Me)
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
		End Try
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		
		Dim sNativeError As String = String.Empty
		
		Try
			Me.Close()
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
		End Try
	End Sub
	
	Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
		
		Dim sNativeError As String = String.Empty
		
		Try
			Dim bSuccess As Boolean
			
			' On a successful delete the list is rebuilt, which also reselects the first remaining
			' holiday or disables Remove when none are left.
			bSuccess = RemoveHoliday
			If bSuccess Then
				Call DisplayHolidays(msCountry, msExchange)
				mbChanges = True
			End If
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
		End Try
	End Sub
	
	Private Sub lstCountries_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCountries.SelectedIndexChanged
		
		Dim sNativeError As String = String.Empty
		
		Try
			Dim iCtr As Integer
			
			For iCtr = 0 To lstCountries.Items.Count - 1
				' The loop only checks that some item is selected; when the selection is cleared
				' nothing runs and msCountry keeps its previous value.
				If lstCountries.GetSelected(iCtr) Then
	                msCountry = DirectCast(lstCountries.Items(lstCountries.SelectedIndex), String)
					Call DisplayExchanges(msCountry)
					Exit Sub
				End If
			Next iCtr
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
		End Try
	End Sub
	
	Private Sub lstExchanges_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstExchanges.SelectedIndexChanged
		
		Dim sNativeError As String = String.Empty
		
		Try
			Dim iCtr As Integer
			
			For iCtr = 0 To lstExchanges.Items.Count - 1
				If lstExchanges.GetSelected(iCtr) Then
	                ' msExchange must be set before DisplayHolidays, which looks up the time zone
	                ' from the fields, not its arguments.
	                msExchange = DirectCast(lstExchanges.Items(lstExchanges.SelectedIndex), String)
					Call DisplayHolidays(msCountry, msExchange)
					cmdAdd.Enabled = True
					Exit Sub
				End If
			Next iCtr
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
		End Try
	End Sub
	
	Private Sub lstHolidays_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstHolidays.SelectedIndexChanged
		
		Dim sNativeError As String = String.Empty
		
		Try
			cmdRemove.Enabled = True
			
		Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
		End Try
	End Sub
	
	
	''' <summary>
	''' Fills oList from the single column sField, adding "" for null values; existing items are not
	''' cleared, so callers clear first when needed.
	''' </summary>
	Private Sub LoadList(ByVal oList As System.Windows.Forms.ListBox, ByVal sQuery As String, ByVal sField As String)
		
		Dim iFieldOrdinal As Integer
		Dim rs As Common.DbDataReader
		
		rs = gdbExchanges.GetDataReaderEx(sQuery)
		
		iFieldOrdinal = rs.GetOrdinal(sField)
		
		Do While rs.Read
			Call oList.Items.Add(StringScreenForNull(rs, iFieldOrdinal, ""))
		Loop 
		
		rs.Close()
		
	End Sub
	
	Private Sub DisplayExchanges(ByVal sCountry As String)
		
		Dim sQuery As String
		
		lstExchanges.Items.Clear()
		' The sentinel is added first so it is always at index 0 and the list is never empty.
		Call lstExchanges.Items.Add(ALL_EXCHANGES)
		
		sQuery = "Select Distinct [Name] From Exchanges Where [Country] = '" & SQLFixup(sCountry) & "' Order By [Name] Asc"
		Call LoadList(lstExchanges, sQuery, "Name")
		
		If lstExchanges.Items.Count > 0 Then
			' Selecting index 0 raises the exchange change event, which loads the holidays for
			' "(All Exchanges)".
			lstExchanges.SelectedIndex = 0
		End If
		
	End Sub
	
	''' <summary>
	''' Rebuilds the holiday list for the selected exchange with one display line per stored row, in
	''' start-time order; RemoveHoliday repeats this formatting to match the selected line back to a
	''' row.
	''' </summary>
	Private Sub DisplayHolidays(ByVal sCountry As String, ByVal sExchange As String)
		
		' Same 1439-minute value as the class constant.
		Const TRADE_DAY_MINUTES As Short = (23 * 60) + 59
		Dim rs As Common.DbDataReader
		Dim dHolidayStartTime As Date
		Dim dHolidayEndTime As Date
		Dim sDisplay As String
        Dim sQuery As String
        Dim eTimeZoneID As enuNSTimeZone
		
		lstHolidays.Items.Clear()

		If sExchange = ALL_EXCHANGES Then
			sExchange = "*"
		End If
		
		' The time zone is looked up from msCountry and msExchange, not from the parameters.
		eTimeZoneID = GetExchangeTimeZone(msCountry, msExchange)
		sQuery = "SELECT [Start Time], [End Time] FROM Holidays WHERE [Country] = '" & SQLFixup(sCountry) & "' AND [Exchange] = '" & SQLFixup(sExchange) & "' ORDER BY [Start Time] ASC"
		
		rs = gdbExchanges.GetDataReaderEx(sQuery)
		Do While rs.Read
			' Stored times are GMT; a null falls back to a far-future date before being converted
			' to the exchange's zone.
			dHolidayStartTime = DateScreenForNull(rs, "Start Time", #1/1/2970#)
			dHolidayStartTime = goTZManager.ConvertDate(dHolidayStartTime, enuNSTimeZone.enuTZGMT, eTimeZoneID, False)
			dHolidayEndTime = DateScreenForNull(rs, "End Time", #1/1/2970#)
			dHolidayEndTime = goTZManager.ConvertDate(dHolidayEndTime, enuNSTimeZone.enuTZGMT, eTimeZoneID, False)
			' Example: 00:00 to 23:59 on one day gives 1439 minutes and is shown as the short date
			' alone.
			If DateDiff(DateInterval.Minute, dHolidayStartTime, dHolidayEndTime) = TRADE_DAY_MINUTES Then
				sDisplay = FormatDateTime(dHolidayStartTime, DateFormat.ShortDate)
			ElseIf InStr(1, dHolidayStartTime, "AM", VB.CompareMethod.Text) = 0 And InStr(1, dHolidayStartTime, "PM", VB.CompareMethod.Text) = 0 Then 
				sDisplay = dHolidayStartTime & " 12:00 AM - " & dHolidayEndTime
			Else
				sDisplay = dHolidayStartTime & " - " & dHolidayEndTime
			End If
			Call lstHolidays.Items.Add(sDisplay)
		Loop 
		
		rs.Close()
		
		If lstHolidays.Items.Count > 0 Then
			' Selecting the first holiday enables Remove directly as well, so Remove is enabled
			' only while the list has rows.
			lstHolidays.SelectedIndex = 0
			cmdRemove.Enabled = True
		Else
			cmdRemove.Enabled = False
		End If
		
		Exit Sub
	End Sub
	
	''' <summary>
	''' Converts a holiday entered in the exchange's zone to GMT and inserts it unless an identical
	''' row exists. With bPartial, dStartDate..dEndDate is the part of the day that stays open, and
	''' the closed parts before and after it are saved as separate rows.
	''' </summary>
	Public Sub SaveHoliday(ByVal sCountry As String, ByVal sExchange As String, ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal bPartial As Boolean)
		
		Dim dFullDayStartDate As Date
		Dim dFullDayEndDate As Date
		Dim bNewExists As Boolean
		Dim bNotNew As Boolean
        Dim eTimeZoneID As enuNSTimeZone

		' The check reads msExchange rather than sExchange, so "(All Exchanges)" becomes "*"
		' whichever value the caller passed.
		If msExchange = ALL_EXCHANGES Then
			sExchange = "*"
		End If
		
		eTimeZoneID = GetExchangeTimeZone(msCountry, msExchange)
		If bPartial Then
			' The round trip through the short date string drops the time, leaving midnight of the
			' start day.
			dFullDayStartDate = CDate(FormatDateTime(dStartDate, DateFormat.ShortDate))
			' 0.9993055555555556 days is 1439/1440, i.e. 23:59 on that day.
			dFullDayEndDate = System.DateTime.FromOADate(dFullDayStartDate.ToOADate + 0.9993055555555556)
			' Subtracting 1/1440 day moves the start back one minute. Example: a day open 09:30 to
			' 13:00 stores 00:00-09:29 and 13:00-23:59, both converted to GMT.
			dStartDate = System.DateTime.FromOADate(dStartDate.ToOADate - 0.0006944444444444445)
			dFullDayStartDate = goTZManager.ConvertDate(dFullDayStartDate, eTimeZoneID, enuNSTimeZone.enuTZGMT, False)
			dStartDate = goTZManager.ConvertDate(dStartDate, eTimeZoneID, enuNSTimeZone.enuTZGMT, False)
			' The morning row is saved only if the open period starts after midnight; a start at
			' 00:00 leaves no closed time before it.
			If dStartDate > dFullDayStartDate Then
				If NewHoliday(sCountry, sExchange, dFullDayStartDate, dStartDate) Then
					Call SaveHolidayToDB(sCountry, sExchange, dFullDayStartDate, dStartDate)
					bNewExists = True
				Else
					bNotNew = True
				End If
			End If
			dFullDayEndDate = goTZManager.ConvertDate(dFullDayEndDate, eTimeZoneID, enuNSTimeZone.enuTZGMT, False)
			dEndDate = goTZManager.ConvertDate(dEndDate, eTimeZoneID, enuNSTimeZone.enuTZGMT, False)
			' Likewise the evening row is saved only when the open period ends before 23:59.
			If dFullDayEndDate > dEndDate Then
				If NewHoliday(sCountry, sExchange, dEndDate, dFullDayEndDate) Then
					Call SaveHolidayToDB(sCountry, sExchange, dEndDate, dFullDayEndDate)
					bNewExists = True
				Else
					bNotNew = True
				End If
			End If
			
			' Either row being saved marks changes; one row can be saved while the other is
			' reported as existing, so both outcomes can occur in one call.
			mbChanges = mbChanges Or bNewExists
			
			If bNotNew Then
				MsgBox("Could not save partial Holiday because it already exists.", MsgBoxStyle.Information, "Existing Holiday")
			End If
			If bNewExists Then
				Call DisplayHolidays(sCountry, sExchange)
			End If
		Else
			' A whole holiday is stored exactly as entered, only shifted to GMT.
			dStartDate = goTZManager.ConvertDate(dStartDate, eTimeZoneID, enuNSTimeZone.enuTZGMT, False)
			dEndDate = goTZManager.ConvertDate(dEndDate, eTimeZoneID, enuNSTimeZone.enuTZGMT, False)
			If NewHoliday(sCountry, sExchange, dStartDate, dEndDate) Then
				Call SaveHolidayToDB(sCountry, sExchange, dStartDate, dEndDate)
				Call DisplayHolidays(sCountry, sExchange)
				mbChanges = True
			Else
				MsgBox("Could not save Holiday because it already exists.", MsgBoxStyle.Information, "Existing Holiday")
			End If
		End If
	End Sub
	
	''' <summary>
	''' Deletes the database row behind the selected holiday line and returns True on a match, or
	''' False when no row produced that line.
	''' </summary>
	Public Function RemoveHoliday() As Boolean
		
		Dim sHolidayStartTime As String
		Dim dHolidayEndTime As Date
		Dim rs As Common.DbDataReader
		Dim dHolidayStartTime As Date
		Dim dHolidayDBEndTime As Date
		Dim dHolidayDBStartTime As Date
		Dim iNumRecs As Integer
		Dim sDBExchange As String
        Dim eTimeZoneID As enuNSTimeZone
		Dim sSQL As String
		
		If msExchange = ALL_EXCHANGES Then
			sDBExchange = "*"
		Else
			sDBExchange = msExchange
		End If
		
		' Country and exchange come from the fields, matching what DisplayHolidays last listed.
		eTimeZoneID = GetExchangeTimeZone(msCountry, msExchange)
		sSQL = "Select * From Holidays Where [Country] = '" & SQLFixup(msCountry) & "' And [Exchange] = '" & SQLFixup(sDBExchange) & "' Order By [Start Time] ASC"
		rs = gdbExchanges.GetDataReader(sSQL)
		
		Try
			Do While rs.Read
				dHolidayDBStartTime = DateScreenForNull(rs, "Start Time", #1/1/2970#)
				dHolidayStartTime = goTZManager.ConvertDate(dHolidayDBStartTime, enuNSTimeZone.enuTZGMT, eTimeZoneID, False)
				dHolidayDBEndTime = DateScreenForNull(rs, "End Time", #1/1/2970#)
				dHolidayEndTime = goTZManager.ConvertDate(dHolidayDBEndTime, enuNSTimeZone.enuTZGMT, eTimeZoneID, False)
				' This formatting must match DisplayHolidays line for line, or the selected text
				' will never be found.
				If DateDiff(DateInterval.Minute, dHolidayStartTime, dHolidayEndTime) = TRADE_DAY_MINUTES Then
					sHolidayStartTime = FormatDateTime(dHolidayStartTime, DateFormat.ShortDate)
				ElseIf InStr(1, dHolidayStartTime, "AM", VB.CompareMethod.Text) = 0 And InStr(1, dHolidayStartTime, "PM", VB.CompareMethod.Text) = 0 Then 
					sHolidayStartTime = dHolidayStartTime & " 12:00 AM - " & dHolidayEndTime
				Else
					sHolidayStartTime = dHolidayStartTime & " - " & dHolidayEndTime
				End If
				' The first row whose rebuilt text equals the selected line is taken, so two rows
				' that display the same way resolve to the earlier start time.
				If sHolidayStartTime = DirectCast(lstHolidays.Items(lstHolidays.SelectedIndex), String) And lstHolidays.GetSelected(lstHolidays.SelectedIndex) Then
					' The delete uses the raw GMT values from the database, not the converted
					' display times, so it matches the stored row exactly.
					sSQL = String.Format("DELETE FROM [Holidays] WHERE [Country]='{0}' AND [Exchange]='{1}' AND [Start Time]=#{2}# AND [End Time]=#{3}#", SQLFixup(msCountry), SQLFixup(sDBExchange), DateFormatToUS(dHolidayDBStartTime), DateFormatToUS(dHolidayDBEndTime))
					iNumRecs = gdbExchanges.ExecuteNonQuery(sSQL)
					RemoveHoliday = True
					Exit Do
				End If
			Loop 
		Finally
			rs.Close()
		End Try
		
		Exit Function
		
	End Function
	
	''' <summary>
	''' Returns False when a row with exactly this country, exchange, start and end exists;
	''' overlapping but unequal ranges count as new.
	''' </summary>
	Private Function NewHoliday(ByVal sCountry As String, ByVal sExchange As String, ByVal dStartDate As Date, ByVal dEndDate As Date) As Boolean
		
		
		Dim oResult As Object
		Dim sSQL As String
		
		sSQL = "SELECT [Country] FROM [Holidays] WHERE [Country] = '" & SQLFixup(sCountry) & "' AND [Exchange] = '" & SQLFixup(sExchange) & "' AND [Start Time] = #" & DateFormatToUS(dStartDate) & "# AND [End Time] = #" & DateFormatToUS(dEndDate) & "#"
		
		oResult = gdbExchanges.ExecuteScalar(sSQL)
		' ExecuteScalar yields Nothing or DBNull when no row matches; either means the holiday is
		' new.
		If Not oResult Is Nothing Then
			If Not IsDBNull(oResult) Then
				NewHoliday = False
				Exit Function
			End If
		End If
		
		NewHoliday = True
		
		Exit Function
		
	End Function
	
	Private Function GetExchangeTimeZone(ByVal sCountry As String, ByVal sExchange As String) As enuNSTimeZone
		
		Dim rsData As Common.DbDataReader
		Dim sSQL As String
		
		' The sentinel is mapped to "*" so an ExchangeInfo row stored for all exchanges supplies
		' the zone.
		If sExchange = ALL_EXCHANGES Then
			sExchange = "*"
		End If
		
		' Only the first row is used. With no row, or a null ID, the zone falls back to Eastern time.
		sSQL = "SELECT [TimeZoneID] FROM [ExchangeInfo] WHERE [Country] = '" & SQLFixup(sCountry) & "' AND [Name]='" & SQLFixup(sExchange) & "' ORDER BY [Time Zone] DESC"
		rsData = gdbExchanges.GetDataReader(sSQL)
		Try
			If rsData.Read Then
				GetExchangeTimeZone = Int16ScreenForNull(rsData, "TimeZoneID", enuNSTimeZone.enuTZEastern)
			Else
				GetExchangeTimeZone = enuNSTimeZone.enuTZEastern
			End If
		Finally
			rsData.Close()
		End Try
		
	End Function
	
	''' <summary>
	''' Returns the exchange's session start and end as time-of-day values in its own zone through
	''' the ByRef arguments; when no Exchanges row matches, both stay as the caller passed them.
	''' </summary>
	Private Sub GetExchangeSessionTimeInfo(ByVal sCountry As String, ByVal sExchange As String, ByRef dStartTime As Date, ByRef dEndTime As Date)
		
		Dim sQuery As String
        Dim eTimeZoneID As enuNSTimeZone
        Dim rs As Common.DbDataReader

		If sExchange = ALL_EXCHANGES Then
			sCountry = moTPMgr.DefaultCountry
			sExchange = moTPMgr.DefaultExchange
		End If
		
		sQuery = "Select [Start Time], [End Time] From Exchanges Where [Country] = '" & SQLFixup(sCountry) & "' AND [Name] = '" & SQLFixup(sExchange) & "'"
        rs = gdbExchanges.GetDataReaderEx(sQuery)
		
		If rs.Read Then
			' Null session times fall back to 1/1/1970 before conversion.
			dStartTime = DateScreenForNull(rs, "Start Time", #1/1/1970#)
			dEndTime = DateScreenForNull(rs, "End Time", #1/1/1970#)
            eTimeZoneID = GetExchangeTimeZone(sCountry, sExchange)
            dStartTime = goTZManager.ConvertDate(dStartTime, enuNSTimeZone.enuTZGMT, eTimeZoneID, False)
            dEndTime = goTZManager.ConvertDate(dEndTime, enuNSTimeZone.enuTZGMT, eTimeZoneID, False)
            ' Formatting as short time and parsing back drops the date part, keeping only hours
            ' and minutes (seconds are lost).
            dStartTime = CDate(FormatDateTime(dStartTime, DateFormat.ShortTime))
			dEndTime = CDate(FormatDateTime(dEndTime, DateFormat.ShortTime))
        End If
		
		rs.Close()
		
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Inserts one holiday row with dates written as US-format # literals and the [Fenvelio] column
	''' set to 0; it returns True after the insert call, and SaveHoliday ignores the result.
	''' </summary>
	Private Function SaveHolidayToDB(ByVal sCountry As String, ByVal sExchange As String, ByVal dStartDate As Date, ByVal dEndDate As Date) As Boolean
		
		Dim sSQL As String
		
		sSQL = "Insert Into Holidays ([Country], [Exchange], [Start Time], [End Time], [Fenvelio]) " & "Values('" & SQLFixup(sCountry) & "','" & SQLFixup(sExchange) & "',#" & DateFormatToUS(dStartDate) & "#,#" & DateFormatToUS(dEndDate) & "#, 0)"
				
		Call gdbExchanges.ExecuteNonQuery(sSQL)
		SaveHolidayToDB = True
		
		Exit Function
		
	End Function
End Class
