Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Globalization

' Price bars in text files of separated values, one bar a line (date [time] open high low close
' volume open-interest), one file a symbol (<data path>\<symbol>.csv). File > Import Data File
' loads one through LoadData; SaveData writes one, DeleteData deletes one.
<ComClass(CLSCSVClassID, CLSCSVInterfaceID)>
Public Class CLSCSV
	Implements DrasaDex.INSLoadSave

	Private Const FILE_EXT As String = ".csv"
	Private Const DEFAULT_HEADER As String = "Date,Open,High,Low,Close,Volume,OpenInt"

	Private moTradePeriodMgr As Object
	Private moDPMgr As DrasaDex.IOTDPMgr
	Private mbAskUser As Boolean

	' What the last LoadData loaded (GetSymbolInfo)
	Private msObjectName As String = ""
	Private msSymbol As String = ""
	Private msCountry As String = ""
	Private mnSymbolType As DrasaDex.enuSymbolType
	Private mnPeriodicity As DrasaDex.enuPeriodicity
	Private mnCompression As Short

	Private Shared ReadOnly masDateFormats() As String = {"yyyyMMdd", "yyyy-MM-dd", "yyyy/MM/dd", "MM/dd/yyyy", "M/d/yyyy", "dd.MM.yyyy", "MM/dd/yy", "M/d/yy"}
	Private Shared ReadOnly masTimeFormats() As String = {"", " HH:mm:ss", " HH:mm", " H:mm:ss", " H:mm", " HHmmss", " HHmm"}

	Public Sub Initialize(ByVal oTradePeriodMgr As Object, ByVal oDPMgr As DrasaDex.IOTDPMgr, ByVal bAskUser As Boolean)
		moTradePeriodMgr = oTradePeriodMgr
		moDPMgr = oDPMgr
		mbAskUser = bAskUser
	End Sub

	' True when the data folder can't be written.
	Public ReadOnly Property [ReadOnly]() As Boolean Implements DrasaDex.INSLoadSave.ReadOnly
		Get
			Return gsPath <> "" AndAlso (SafeGetAttr(gsPath) And FileAttribute.ReadOnly) <> 0
		End Get
	End Property

	' Loads the bars of sSymbol's file under sDataPath; with no symbol, asks the user for a file
	' (when Initialize allowed it). Returns the number of bars. The text files need no trade
	' period or notify object (the last two).
	Public Function LoadData(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DrasaDex.enuSymbolType, ByVal sDataPath As String, ByVal nProfileMode As DrasaDex.enuProfileMode, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal dEndDate As Date, ByVal nCompression As Short, ByVal nNumBars As Integer, ByRef adDate() As Date, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afOpenInt() As Single, ByVal oTradePeriodPC As Object, ByVal oNotify As Object) As Integer Implements DrasaDex.INSLoadSave.LoadData

		Dim tSettings As FileImportSettings
		Dim tAdvSettings As FileImportAdvancedSettings
		tAdvSettings.bAutoDetectDate = True

		Dim asFiles() As String
		Dim colBars As New SortedList(Of Date, Single())
		Dim i As Integer

		If tSettings.sFileFullName = "" And tSettings.sDirectoryName = "" Then
			tSettings.bSingleFile = True
			If sSymbol <> "" Then
				tSettings.sFileFullName = DataFile(sDataPath, sSymbol)
				tSettings.sSymbol = sSymbol : tSettings.sCountry = sCountry : tSettings.sExchange = sExchange
				tSettings.nSymType = nSymbolType : tSettings.nPeriod = nPeriodicity : tSettings.nCompression = nCompression
			ElseIf mbAskUser Then
				Using dlg As New System.Windows.Forms.OpenFileDialog
					dlg.Title = "Import Data File"
					dlg.Filter = "Data files (*.csv;*.txt)|*.csv;*.txt|All files (*.*)|*.*"
					If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return 0
					tSettings.sFileFullName = dlg.FileName
				End Using
			Else
				Return 0
			End If
		End If

		If tSettings.bSingleFile Then
			asFiles = New String() {tSettings.sFileFullName}
		Else
			asFiles = Directory.GetFiles(tSettings.sDirectoryName, "*" & FILE_EXT)
			Array.Sort(asFiles)
			If Not tSettings.bCombineFiles And asFiles.Length > 1 Then ReDim Preserve asFiles(0)
		End If
		If asFiles.Length = 0 OrElse Not File.Exists(asFiles(0)) Then Return 0
		For i = 0 To asFiles.Length - 1
			ReadFile(asFiles(i), tAdvSettings, colBars)
		Next i

		If tSettings.sSymbol = "" Then tSettings.sSymbol = Path.GetFileNameWithoutExtension(asFiles(0))
		If tSettings.nSymType = 0 Then tSettings.nSymType = DrasaDex.enuSymbolType.enuSymbolTypeStock
		If tSettings.nPeriod = DrasaDex.enuPeriodicity.enuPeriodTicks And tSettings.nCompression = 0 Then GuessPeriod(colBars, tSettings)
		If tSettings.nCompression = 0 Then tSettings.nCompression = 1

		' Intraday stamps at the bar's open are moved to its close, as the program stamps bars.
		If tAdvSettings.bBarTimeAtOpen And tSettings.nPeriod = DrasaDex.enuPeriodicity.enuPeriodMinutes Then
			Dim colShifted As New SortedList(Of Date, Single())
			For Each oBar In colBars
				colShifted(oBar.Key.AddMinutes(tSettings.nCompression)) = oBar.Value
			Next
			colBars = colShifted
		End If

		Dim colKeep As New List(Of KeyValuePair(Of Date, Single()))
		For Each oBar In colBars
			If tSettings.bPartialFile AndAlso (oBar.Key < tSettings.dFromDate Or oBar.Key > tSettings.dToDate) Then Continue For
			If dEndDate > Date.MinValue And oBar.Key > dEndDate Then Continue For
			colKeep.Add(oBar)
		Next
		If nNumBars > 0 And colKeep.Count > nNumBars Then colKeep.RemoveRange(0, colKeep.Count - nNumBars)

		Dim n As Integer = colKeep.Count
		ReDim adDate(n - 1) : ReDim afOpen(n - 1) : ReDim afHigh(n - 1) : ReDim afLow(n - 1)
		ReDim afClose(n - 1) : ReDim afVolume(n - 1) : ReDim afOpenInt(n - 1)
		For i = 0 To n - 1
			adDate(i) = colKeep(i).Key
			afOpen(i) = colKeep(i).Value(0) : afHigh(i) = colKeep(i).Value(1) : afLow(i) = colKeep(i).Value(2)
			afClose(i) = colKeep(i).Value(3) : afVolume(i) = colKeep(i).Value(4) : afOpenInt(i) = colKeep(i).Value(5)
		Next i

		msObjectName = Path.GetFileNameWithoutExtension(asFiles(0))
		msSymbol = tSettings.sSymbol
		msCountry = tSettings.sCountry
		mnSymbolType = tSettings.nSymType
		mnPeriodicity = tSettings.nPeriod
		mnCompression = tSettings.nCompression
		Return n

	End Function

	' What the last LoadData loaded.
	Public Sub GetSymbolInfo(ByRef sObjectName As String, ByRef sSymbol As String, ByRef sCountry As String, ByRef nSymbolType As DrasaDex.enuSymbolType, ByRef nPeriodicity As DrasaDex.enuPeriodicity, ByRef nCompression As Short)
		sObjectName = msObjectName
		sSymbol = msSymbol
		sCountry = msCountry
		nSymbolType = mnSymbolType
		nPeriodicity = mnPeriodicity
		nCompression = mnCompression
	End Sub

	' The stored file's first and last dates and last bar; False when sSymbol has no file or no bars.
	Public Function GetSymbolInfo(ByVal sDataPath As String, ByVal sSymbol As String, ByRef tInfo As DrasaDex.TypeSymbolInfo) As Boolean Implements DrasaDex.INSLoadSave.GetSymbolInfo
		Dim colBars As New SortedList(Of Date, Single())
		Dim sFile As String = DataFile(sDataPath, sSymbol)

		If Not File.Exists(sFile) Then Return False
		ReadFile(sFile, Nothing, colBars)
		If colBars.Count = 0 Then Return False
		tInfo.sName = sSymbol
		tInfo.dStartDate = colBars.Keys(0)
		tInfo.dEndDate = colBars.Keys(colBars.Count - 1)
		Dim afLast() As Single = colBars.Values(colBars.Count - 1)
		tInfo.fOpen = afLast(0) : tInfo.fhigh = afLast(1) : tInfo.fLow = afLast(2) : tInfo.fClose = afLast(3) : tInfo.fVOlume = afLast(4)
		If colBars.Count > 1 Then tInfo.fPrevClose = colBars.Values(colBars.Count - 2)(3)
		Return True
	End Function

	' Writes the bars to the file sFileName (else sSymbol) under sDataPath. The stored bars before
	' the first new one stay when appending, or when fewer than nNumBarsSaveCheck bars are given (so
	' a short series never shortens the file). False when read-only or there is nothing to save.
	Public Function SaveData(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DrasaDex.enuSymbolType, ByVal sFileName As String, ByVal sDataPath As String, ByVal nProfileMode As DrasaDex.enuProfileMode, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short, ByVal bAppend As Boolean, ByVal nNumRec As Integer, ByVal adDate() As Date, ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByVal afOpenInt() As Single, ByVal nNumBarsSaveCheck As Integer, ByVal dStartDateRequested As Date) As Boolean Implements DrasaDex.INSLoadSave.SaveData

		Dim colBars As New SortedList(Of Date, Single())
		Dim sFile As String = DataFile(sDataPath, If(sFileName <> "", sFileName, sSymbol))
		Dim i As Integer

		If Me.ReadOnly Or nNumRec <= 0 Then Return False
		If (bAppend Or nNumRec < nNumBarsSaveCheck) And File.Exists(sFile) Then
			ReadFile(sFile, Nothing, colBars)
			Do While colBars.Count > 0 AndAlso colBars.Keys(colBars.Count - 1) >= adDate(0)
				colBars.RemoveAt(colBars.Count - 1)
			Loop
		End If
		For i = 0 To nNumRec - 1
			colBars(adDate(i)) = New Single() {afOpen(i), afHigh(i), afLow(i), afClose(i), ItemOrZero(afVolume, i), ItemOrZero(afOpenInt, i)}
		Next i

		Directory.CreateDirectory(Path.GetDirectoryName(sFile))
		Using oWriter As New StreamWriter(sFile, False)
			oWriter.WriteLine(DEFAULT_HEADER)
			For Each oBar In colBars
				oWriter.WriteLine(DateFormatToUS(oBar.Key) & "," & String.Join(",", oBar.Value.Select(Function(f) f.ToString("R", CultureInfo.InvariantCulture))))
			Next
		End Using
		Return True

	End Function

	' Deletes sSymbol's file under sDataPath (the focus list's Delete Data), unless the folder is read-only.
	Public Sub DeleteData(ByVal sSymbol As String, ByVal sDataPath As String)
		If Not Me.ReadOnly Then File.Delete(DataFile(sDataPath, sSymbol))
	End Sub

	Private Shared Function ItemOrZero(ByVal af() As Single, ByVal i As Integer) As Single
		If af Is Nothing OrElse i > UBound(af) Then Return 0
		Return af(i)
	End Function

	Private Shared Function DataFile(ByVal sDataPath As String, ByVal sSymbol As String) As String
		If String.IsNullOrEmpty(gsPath) Then gsPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c) ' the program's folder, as 044 keeps its data
		If sDataPath = "" Then sDataPath = gsPath
		Return Path.Combine(sDataPath.Replace("\"c, Path.DirectorySeparatorChar), sSymbol & FILE_EXT)
	End Function

	' Reads one file into colBars (date -> open, high, low, close, volume, open interest). The
	' column layout comes from tAdv.sFileHeader, else from the file's own header line, else the
	' default one; a header line is one whose first field is no date.
	Private Shared Sub ReadFile(ByVal sFile As String, ByVal tAdv As FileImportAdvancedSettings, ByVal colBars As SortedList(Of Date, Single()))

		Dim sSep As String = tAdv.sSeparator
		Dim asCols() As String = Nothing
		Dim anCol(7) As Integer ' date, time, open, high, low, close, volume, open interest
		Dim dDate As Date

		For Each sLine As String In File.ReadAllLines(sFile)
			If Trim(sLine) = "" Then Continue For
			If sSep = "" Then sSep = If(sLine.Contains(vbTab), vbTab, If(sLine.Contains(";") And Not sLine.Contains(","), ";", ","))
			Dim asFields() As String = sLine.Split(New String() {sSep}, StringSplitOptions.None)
			If asCols Is Nothing Then
				Dim bHeader As Boolean = Not ParseDate(asFields(0).Trim(), "", tAdv, dDate)
				asCols = If(tAdv.sFileHeader <> "", tAdv.sFileHeader, If(bHeader, sLine, DEFAULT_HEADER.Replace(",", sSep))).Split(New String() {sSep}, StringSplitOptions.None)
				For i As Integer = 0 To 7 : anCol(i) = -1 : Next
				For i As Integer = 0 To asCols.Length - 1
					Select Case LCase(asCols(i).Trim().Trim(""""c, "<"c, ">"c))
						Case "date" : anCol(0) = i
						Case "time" : anCol(1) = i
						Case "open", "o" : anCol(2) = i
						Case "high", "h" : anCol(3) = i
						Case "low", "l" : anCol(4) = i
						Case "close", "c", "last" : anCol(5) = i
						Case "volume", "vol", "v" : anCol(6) = i
						Case "openint", "oi", "open interest", "openinterest" : anCol(7) = i
					End Select
				Next i
				If bHeader Then Continue For
			End If
			If Not ParseDate(Field(asFields, anCol(0)), Field(asFields, anCol(1)), tAdv, dDate) Then Continue For
			Dim afBar(5) As Single
			For i As Integer = 0 To 5
				afBar(i) = ParseNumber(Field(asFields, anCol(i + 2)), tAdv)
			Next i
			If anCol(2) < 0 Then afBar(0) = afBar(3)
			If anCol(3) < 0 Then afBar(1) = Math.Max(afBar(0), afBar(3))
			If anCol(4) < 0 Then afBar(2) = Math.Min(afBar(0), afBar(3))
			colBars(dDate) = afBar
		Next

	End Sub

	Private Shared Function Field(ByVal asFields() As String, ByVal nCol As Integer) As String
		If nCol < 0 OrElse nCol > UBound(asFields) Then Return ""
		Return asFields(nCol).Trim().Trim(""""c)
	End Function

	Private Shared Function ParseNumber(ByVal s As String, ByVal tAdv As FileImportAdvancedSettings) As Single
		Dim f As Single
		If tAdv.sGroupingSym <> "" Then s = s.Replace(tAdv.sGroupingSym, "")
		If tAdv.sDecimalDelimiter <> "" And tAdv.sDecimalDelimiter <> "." Then s = s.Replace(tAdv.sDecimalDelimiter, ".")
		Single.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, f)
		Return f
	End Function

	' The date field (with the time field, when there is one) in tAdv.sDateFormat, or in one of
	' the usual forms when there is none or auto-detect is on.
	Private Shared Function ParseDate(ByVal sDate As String, ByVal sTime As String, ByVal tAdv As FileImportAdvancedSettings, ByRef dDate As Date) As Boolean
		Dim asFormats As New List(Of String)
		If sTime <> "" Then
			If sTime.Length > 2 And IsNumeric(sTime) And Not sTime.Contains(":") Then sTime = sTime.PadLeft(If(sTime.Length > 4, 6, 4), "0"c)
			sDate = sDate & " " & sTime
		End If
		If tAdv.sDateFormat <> "" Then asFormats.AddRange(masTimeFormats.Select(Function(t) tAdv.sDateFormat & t))
		If tAdv.sDateFormat = "" Or tAdv.bAutoDetectDate Then
			For Each sFormat As String In masDateFormats
				asFormats.AddRange(masTimeFormats.Select(Function(t) sFormat & t))
			Next
		End If
		Return Date.TryParseExact(sDate, asFormats.ToArray(), CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, dDate)
	End Function

	' No period given: daily when every bar is at midnight, else minutes of the smallest gap.
	Private Shared Sub GuessPeriod(ByVal colBars As SortedList(Of Date, Single()), ByRef tSettings As FileImportSettings)
		Dim nGap As Double = Double.MaxValue
		For i As Integer = 1 To colBars.Count - 1
			nGap = Math.Min(nGap, (colBars.Keys(i) - colBars.Keys(i - 1)).TotalMinutes)
		Next i
		If colBars.Keys.All(Function(d) d.TimeOfDay = TimeSpan.Zero) Or nGap = Double.MaxValue Then
			tSettings.nPeriod = DrasaDex.enuPeriodicity.enuPeriodDaily
		Else
			tSettings.nPeriod = DrasaDex.enuPeriodicity.enuPeriodMinutes
			tSettings.nCompression = CShort(Math.Max(1, nGap))
		End If
	End Sub

End Class
