' Holds one market filter's settings (symbol, formula, timeframe and long/short limits), stores
' them as attributes of a single MarketFilter XML element, and turns the formula into a script
' function. Load takes the filter name from the file name and reads the attributes, while Save
' writes a temporary file and then swaps it in. SaveScript writes the formula as a script under a
' function name derived from the filter name, and FunctionInstance builds an indicator from that
' script on first use. DisposeVBA drops that indicator, so the next access builds it again from
' the script file.
Imports System.Runtime.InteropServices
Imports DrasaDex.modOTError
Imports OTVBA2016.CIDE
Imports OTUtility2016.modAppUtils
Imports OTUtility2016.modDBUtils
Imports OTUtility2016.modXmlUtils
Imports DrasaDex.enumVBAScriptType

Public Class CDSSMarketFilter
	Implements IDisposable

	Private msName As String
	Private mbReadOnly As Boolean
	Private mdLastModified As Date
	''' <summary>
	''' Rename and Load keep this in step with msName, and SaveScript and FunctionInstance both use
	''' it, so the script they write and the one they load match.
	''' </summary>
	Private msFunctionName As String
	''' <summary>
	''' Cached indicator: FunctionInstance creates it on first access and DisposeVBA clears it.
	''' </summary>
	Private moFunctionInstance As OTVBA2016.CVBAIndicator

	Public Ordinal As Integer
	Public Symbol As String
	Public Formula As String
	Public Timeframe As Integer
	Public MaxLongs As Integer
	Public MaxShorts As Integer
	Public MinLongsPerc As Single
	Public MaxLongsPerc As Single

	Public Sub New()
	End Sub

	Public Sub New(ByVal sName As String)
		Rename(sName)
	End Sub

	''' <summary>
	''' Releases only the cached script indicator; the filter's settings and name stay intact.
	''' </summary>
	Public Sub Dispose() Implements System.IDisposable.Dispose
		Dim sTrace As String = ""

		Try
			DisposeVBA()
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTrace)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
		End Try
	End Sub

	Public Sub DisposeVBA()
		Dim sTrace As String = ""

		Try
			If moFunctionInstance IsNot Nothing Then
				moFunctionInstance.Dispose()
				' Cleared so that FunctionInstance builds a fresh indicator on the next access.
				moFunctionInstance = Nothing
			End If
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTrace)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
		End Try
	End Sub

	Public ReadOnly Property Name() As String
		Get
			Dim sTrace As String = ""

			Try
				Return msName
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTrace)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
			End Try
		End Get
	End Property

	Public ReadOnly Property IsReadOnly() As Boolean
		Get
			Dim sTrace As String = ""

			Try
				Return mbReadOnly
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTrace)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
			End Try
		End Get
	End Property

	Public ReadOnly Property LastModified() As Date
		Get
			Dim sTrace As String = ""

			Try
				Return mdLastModified
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTrace)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
			End Try
		End Get
	End Property

	Public ReadOnly Property FunctionInstance() As OTVBA2016.CVBAIndicator
		Get
			Dim sTrace As String = ""
			Dim sPath As String

			Try
				If moFunctionInstance Is Nothing Then
					' Script folder is AppPath plus "\VBA" plus the directory that
					' GetScriptDirectory returns for market filter functions.
					sPath = AppPath & "\VBA" & GetScriptDirectory(enuDSSMarketFilterFunc, "")
					' Depends on msFunctionName being set earlier by the named constructor, Rename
					' or Load.
					moFunctionInstance = New OTVBA2016.CVBAIndicator(sPath & "\" & msFunctionName, False)
				End If

				Return moFunctionInstance
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTrace)
				' After a handled exception the getter ends without a Return, so it yields
				' Nothing.
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
			End Try
		End Get
	End Property

	''' <summary>
	''' Clears the public settings but keeps the name, read-only flag, timestamp and cached
	''' indicator.
	''' </summary>
	Public Sub Reset()
		Dim sTrace As String = ""

		Try
			Ordinal = 0
			Symbol = ""
			Formula = ""
			Timeframe = 0
			MaxLongs = 0
			MaxShorts = 0
			MaxLongsPerc = 0
			MinLongsPerc = 0
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTrace)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
		End Try
	End Sub

	Public Sub Rename(ByVal sNewName As String)
		Dim sTrace As String = ""

		Try
			msName = sNewName
			msFunctionName = ScriptNameFix("_" & msName)
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTrace)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
		End Try
	End Sub

	Public Sub Load(ByVal sFile As String)
		Dim sTrace As String = ""

		Try
			Dim xmlDocument As New System.Xml.XmlDocument

			msName = System.IO.Path.GetFileNameWithoutExtension(sFile)
			' Drops the last three characters of the base name, e.g. "TrendXyz.xml" gives
			' "TrendXyz" and then "Trend"; a base name shorter than three characters throws here.
			msName = msName.Substring(0, msName.Length - 3)
			msFunctionName = ScriptNameFix("_" & msName)

			Try
				xmlDocument.Load(sFile)
				' An empty document leaves the settings and timestamp unchanged.
				If xmlDocument.InnerXml.Length = 0 Then Exit Sub
				mdLastModified = IO.File.GetLastWriteTime(sFile)

				Dim oNode As System.Xml.XmlNode = xmlDocument.SelectSingleNode("/MarketFilter")
				' Any value other than a case-insensitive "True" leaves the filter writable.
				mbReadOnly = String.Compare(GetXMLValue(oNode, "@ReadOnly"), Boolean.TrueString, True) = 0
				' US-culture parsers match the NumericToUS output written by Save, so files read
				' the same on any locale.
				Ordinal = StringToIntegerUS(GetXMLValue(oNode, "@Ordinal"))
				Symbol = GetXMLValue(oNode, "@Symbol")
				Formula = GetXMLValue(oNode, "@Formula")
				Timeframe = StringToIntegerUS(GetXMLValue(oNode, "@Timeframe"))
				MaxLongs = StringToIntegerUS(GetXMLValue(oNode, "@MaxLongs"))
				MaxShorts = StringToIntegerUS(GetXMLValue(oNode, "@MaxShorts"))
				MaxLongsPerc = StringToNumericUS(GetXMLValue(oNode, "@MaxLongsPerc"))
				MinLongsPerc = StringToNumericUS(GetXMLValue(oNode, "@MinLongsPerc"))
			Catch ex As Exception
				' Load errors inside this block are logged here; the name and function name are
				' already set by this point.
				LogError(ex, Err.Number, Err.Description, True)
			End Try
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTrace)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
		End Try
	End Sub

	Public Sub Save(ByVal sFile As String)
		Dim sTrace As String = ""

		Try
			Dim xmlDocument As System.Xml.XmlTextWriter
			Dim sTmpFile As String = sFile & "tmp"

			' Read-only filters are never written back.
			If mbReadOnly Then Exit Sub
			' Removes a stale temp file left by an earlier failed save, so the writer starts
			' fresh.
			If IO.File.Exists(sTmpFile) Then IO.File.Delete(sTmpFile)
			xmlDocument = New System.Xml.XmlTextWriter(sTmpFile, System.Text.Encoding.UTF8)

			Try
				With xmlDocument
					.WriteStartDocument()
					XMLNewLine(xmlDocument, 0)
					.WriteStartElement("MarketFilter")
					.WriteAttributeString("Ordinal", NumericToUS(Ordinal))
					.WriteAttributeString("Timeframe", NumericToUS(Timeframe))
					.WriteAttributeString("Symbol", Symbol)
					.WriteAttributeString("Formula", Formula)
					.WriteAttributeString("MaxLongs", NumericToUS(MaxLongs))
					.WriteAttributeString("MaxShorts", NumericToUS(MaxShorts))
					.WriteAttributeString("MaxLongsPerc", NumericToUS(MaxLongsPerc))
					.WriteAttributeString("MinLongsPerc", NumericToUS(MinLongsPerc))
					XMLNewLine(xmlDocument, 0)
					.WriteEndElement()
					.WriteEndDocument()
				End With
				' Order matters: delete the target, close the writer so the temp file is flushed
				' and released, then rename it over the target.
				If IO.File.Exists(sFile) Then IO.File.Delete(sFile)
				xmlDocument.Close()
				' Set to Nothing so that the Finally block does not close the writer a second
				' time.
				xmlDocument = Nothing
				FileSystem.Rename(sTmpFile, sFile)
				' Timestamp taken from the renamed file, so it matches what a later Load reads.
				mdLastModified = IO.File.GetLastWriteTime(sFile)
			Catch ex As Exception
				LogError(ex, Err.Number, Err.Description, True)
			Finally
				If xmlDocument IsNot Nothing Then xmlDocument.Close()
			End Try
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTrace)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
		End Try
	End Sub

	Public Sub SaveScript()
		Dim sTrace As String = ""

		Try
			Dim sScript As String

			sScript = Formula
			' Line breaks become spaces so the formula is one expression, e.g. "Close >" CRLF
			' "Open" becomes "Close > Open".
			sScript = sScript.Replace(vbCrLf, " ").Trim()
			' InStr with text compare returns 1 when the formula starts with "Return" in any case;
			' otherwise the prefix is added, giving "Return Close > Open".
			If InStr(sScript, "Return", CompareMethod.Text) <> 1 Then sScript = "Return " & sScript

			' Puts the market filter directive on the first line, ahead of the expression.
			sScript = GetScriptDirective(enuDSSMarketFilterFunc) & vbCrLf & sScript
			' Saved under msFunctionName, the same name that FunctionInstance loads from the
			' script folder.
			OTVBA2016.CIDE.SaveScript(enuDSSMarketFilterFunc, "", msFunctionName, sScript, True)
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTrace)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
		End Try
	End Sub

End Class
