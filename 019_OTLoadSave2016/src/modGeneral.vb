' Shared helpers and global state for the load/save library: a path, DrasaDex mouse and time zone
' objects, string cleanup, SQL literal escaping, and schema checks and edits made through an ADOX
' catalog bound to an open ADODB connection. TableExists and FieldExists look up names
' case-insensitively, and AddField appends a column to a table that must already exist. SQLFixup
' is built on the in-place substitution in ReplaceChar, and AddField relies on DateFormatToUS for
' date defaults. Two structures carry the options for a file import.
Option Strict Off
Option Explicit On
Imports System.Text.ASCIIEncoding

 
Module modGeneral
	
	Public gsPath As String
	
	Public goMouse As DrasaDex.INSMouse
	Public goTZMgr As DrasaDex.INSTimeZoneMgr
	''' <summary>
	''' One shared ASCIIEncoding instance for the module's users.
	''' </summary>
	Public goAsciiEncoding As New System.Text.ASCIIEncoding()
	
	Public gbTestCLSNirvana As Boolean ' use this flag to test if CLS Nirvana object is not running on MT
	
	''' <summary>
	''' Cuts the text at the first null character and then trims spaces, so "AB \0junk" becomes
	''' "AB".
	''' </summary>
	Public Function CString2VB(ByVal s1 As String) As String
		
		Dim i As Integer
		
		i = InStr(s1, vbNullChar)
		If i > 0 Then s1 = Left(s1, i - 1)
		CString2VB = Trim(s1)
		
	End Function
	
	''' <summary>
	''' Returns FileAttribute.Normal whenever GetAttr throws, for example on a missing path, and
	''' clears the VB Err object so the failure does not show up later.
	''' </summary>
	Public Function SafeGetAttr(ByVal sPath As String) As FileAttribute
		
		Dim sysErr As System.Exception
		Dim result As FileAttribute = FileAttribute.Normal
		Try
			result = FileAttribute.Normal
			result = GetAttr(sPath)
		Catch sysErr1 As System.Exception
			sysErr = sysErr1
			Err.Clear()
		End Try
		SafeGetAttr = result
		
	End Function
	
	''' <summary>
	''' Replaces occurrences of sChar in place. With bAll False the search resumes just after the
	''' inserted text, so every later occurrence is still replaced but text inside sReplace is never
	''' matched again. For example, "a'b'c" with "'" to "''" finds position 2, then searches from 4
	''' and finds 5, giving "a''b''c". With bAll True the search restarts at position 1 after each
	''' change, and lMax stops the loop after 200 replacements.
	''' </summary>
	Public Sub ReplaceChar(ByRef sStr As String, ByVal sChar As String, ByVal sReplace As String, ByVal nCompareMode As CompareMethod, ByVal bAll As Boolean)
		
		Dim nCnt As Integer
		Dim nPos As Integer
		Dim sTmp As String
		Dim lMax As Integer
		
		nCnt = 0
		nPos = InStr(1, sStr, sChar, nCompareMode)
		lMax = 200
		
		Do While nPos > 0 And nCnt < lMax
			
			sTmp = Left(sStr, nPos - 1)
			sTmp = sTmp & sReplace
			sTmp = sTmp & Mid(sStr, nPos + Len(sChar))
			sStr = sTmp
			
			If bAll Then
				nPos = InStr(1, sStr, sChar, nCompareMode)
				nCnt = nCnt + 1
			Else
				nPos = InStr(nPos + Len(sReplace), sStr, sChar, nCompareMode)
			End If
			
		Loop 
		
	End Sub
	
	''' <summary>
	''' Turns each quote into "' &amp; Chr(39)  &amp; '" so the value can sit inside a quoted SQL
	''' literal: O'Neil becomes O' &amp; Chr(39)  &amp; 'Neil. The pipe replacement runs second, so
	''' the quotes it adds are not rewritten by the first pass.
	''' </summary>
	Public Function SQLFixup(ByVal sStr As String) As String
		
		Call ReplaceChar(sStr, "'", "' & Chr(39)  & '", CompareMethod.Binary, False)
		Call ReplaceChar(sStr, "|", "' & Chr(124)  & '", CompareMethod.Binary, False)
		SQLFixup = sStr
		
	End Function
	
	''' <summary>
	''' Compares every catalog table name case-insensitively and returns False when none matches.
	''' </summary>
	Public Function TableExists(ByVal oConnection As ADODB.Connection, ByVal sTable As String) As Boolean
		
		Dim i As Integer
		Dim oCatalog As New ADOX.Catalog
		
		oCatalog.ActiveConnection = oConnection
		For i = 0 To oCatalog.Tables.Count - 1
			If StrComp(oCatalog.Tables.Item(i).Name, sTable, CompareMethod.Text) = 0 Then
				TableExists = True
				Exit For
			End If
		Next i
		
	End Function
	
	''' <summary>
	''' The table is found by a case-insensitive scan, but its columns are then read through the
	''' name sTable as passed. The function returns True on the first column name that matches
	''' case-insensitively.
	''' </summary>
	Public Function FieldExists(ByVal oConnection As ADODB.Connection, ByVal sTable As String, ByVal sField As String) As Boolean
		
		Dim nColumnInx As Integer
		Dim nTableInx As Integer
		
		Dim oCatalog As New ADOX.Catalog
		
		oCatalog.ActiveConnection = oConnection
		For nTableInx = 0 To oCatalog.Tables.Count - 1
			If StrComp(oCatalog.Tables.Item(nTableInx).Name, sTable, CompareMethod.Text) = 0 Then
				
				For nColumnInx = 0 To oCatalog.Tables.Item(sTable).Columns.Count - 1
					If StrComp(oCatalog.Tables.Item(sTable).Columns.Item(nColumnInx).Name, sField, CompareMethod.Text) = 0 Then
						FieldExists = True
						Exit Function
					End If
				Next 
				
			End If
		Next 
		
	End Function
	
	Public Sub AddField(ByVal oConnection As ADODB.Connection, ByVal sTable As String, ByVal sFieldName As String, ByVal nType As ADODB.DataTypeEnum, ByVal bNullable As Boolean, ByVal bAllowZeroLength As Boolean, ByVal vDefault As Object, ByVal sDescription As String)
		
		Dim oCatalog As New ADOX.Catalog
		Dim oColumn As New ADOX.Column
		
		oCatalog.ActiveConnection = oConnection
		' The column is linked to the catalog before its properties are set, because
		' provider-specific properties such as the Jet zero-length flag are only available once a
		' parent catalog is assigned.
		oColumn.ParentCatalog = oCatalog
		
		oColumn.Name = sFieldName
		oColumn.Type = nType
		
		oColumn.Properties("Description").Value = sDescription
		oColumn.Properties("Nullable").Value = bNullable
		oColumn.Properties("Jet OLEDB:Allow Zero Length").Value = bAllowZeroLength
		' A date default given as a string is parsed with CDate and stored as US-order text. A
		' boolean default is coerced with CBool, and any other default is stored unchanged.
		If nType = ADODB.DataTypeEnum.adDate And (TypeOf vDefault Is String) Then
			oColumn.Properties("Default").Value = DateFormatToUS(CDate(vDefault))
		ElseIf nType = ADODB.DataTypeEnum.adBoolean Then 
			oColumn.Properties("Default").Value = CBool(vDefault)
		Else
			oColumn.Properties("Default").Value = vDefault
		End If
		
		oCatalog.Tables.Item(sTable).Columns.Append(oColumn)
		
	End Sub
	
	''' <summary>
	''' Builds MM/dd/yyyy HH:mm:ss with zero padding on a 24-hour clock, so 9:05:03 in the morning
	''' appears as "09:05:03".
	''' </summary>
	Public Function DateFormatToUS(ByVal dDate As Date) As String
		
		DateFormatToUS = Format(Month(dDate), "00") & "/" & Format(Day(dDate), "00") & "/" & Format(Year(dDate), "0000") & " " & Format(Hour(dDate), "00") & ":" & Format(Minute(dDate), "00") & ":" & Format(Second(dDate), "00")
		
	End Function
	
	Public Structure FileImportAdvancedSettings
		
		''common advanced properties
		Dim sFileHeader As String
		Dim nTimeZoneID As DrasaDex.enuNSTimeZone
		
		''CSV advanced properties
		Dim sDecimalDelimiter As String
		Dim sGroupingSym As String
		Dim bBarTimeAtOpen As Boolean
		
		''CSVSetup
		Dim sSeparator As String
		
		Dim sDateFormat As String
		Dim bAutoDetectDate As Boolean
		
	End Structure
	
	Public Structure FileImportSettings
		
		Dim sSymbol As String
        Dim sCountry As String
        Dim sExchange As String
        Dim nSymType As DrasaDex.enuSymbolType
        Dim nPeriod As DrasaDex.enuPeriodicity
		
		''compression value
		Dim nCompression As Short
		
		''Database symbol timezone
        Dim nTimeZoneID As DrasaDex.enuNSTimeZone
		
		''single or multiple files
		Dim bSingleFile As Boolean
		Dim sFileFullName As String
		Dim sDirectoryName As String
		
		''combine file flag
		Dim bCombineFiles As Boolean
		
		''load full file or a fragment
		Dim bPartialFile As Boolean
		
        ''load data from file within the date range only
        Dim dFromDate As Date
        Dim dToDate As Date

    End Structure

End Module
