' Holds tradeplan objects in a sorted list keyed by symbol and country, and exposes count, lookup
' and enumeration to the language layer through the attributes on each public member. Entries
' arrive only through the Friend Add method, and every lookup builds its key with the same Key
' function, so stored and searched keys always match in form. Each public member wraps its work in
' a Try whose filter collects native exception details for LogError. When the filter accepts an
' exception, the member returns its type's default: 0, False or Nothing.
Imports DrasaDex
Imports System.Runtime.InteropServices
Imports OTUtility2016
Imports Editor


Public Class TradeplansCollection
	Implements IEnumerable

	Private mcolTradeplans As System.Collections.SortedList

       <CLSCompliant(False)> Public Const _CATEGORY As String = "Tradeplans Collection"
	Private Const _NAMESPACE As String = "Broker.Tradeplans"

	Public Sub New()
		' The case-insensitive comparer makes "msft;US" and "MSFT;us" the same key, so lookups
		' ignore case in both symbol and country, and enumeration follows this case-insensitive
		' ordering.
		mcolTradeplans = New System.Collections.SortedList(New CaseInsensitiveComparer)
	End Sub

	Friend Sub Add(ByVal oTradeplan As TradeplanObject)
		' SortedList.Add throws ArgumentException when a tradeplan with the same symbol and
		' country is already stored; this method does not catch it, so callers must avoid
		' duplicates.
		Call mcolTradeplans.Add(Key(oTradeplan.Symbol, oTradeplan.Country), oTradeplan)
	End Sub

	<COTLanguageFunctions()> <CProperty("Count", "", _CATEGORY, "", "", "", , _NAMESPACE)> _
	Public ReadOnly Property Count() As Integer
		Get
			Dim sNativeExceptionInfo As String = String.Empty
			Try
				Count = mcolTradeplans.Count
				Exit Property
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
			End Try
		End Get
	End Property

	<COTLanguageFunctions()> <CProperty("Contains", "", _CATEGORY, "Symbol, Country", "", "", , _NAMESPACE)> _
	Public ReadOnly Property Contains(ByVal sSymbol As String, ByVal sCountry As String) As Boolean
		Get
			Dim sNativeExceptionInfo As String = String.Empty
			Try
				' Nothing is turned into an empty string, so it matches an entry stored with an
				' empty symbol or country.
				If sSymbol Is Nothing Then sSymbol = ""
				If sCountry Is Nothing Then sCountry = ""
				Contains = mcolTradeplans.ContainsKey(Key(sSymbol, sCountry))
				Exit Property
			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
			End Try
		End Get
	End Property

	<COTLanguageFunctions()> <CProperty("Contains", "", _CATEGORY, "SymbolObject", "", "", , _NAMESPACE)> _
	Public ReadOnly Property Contains(ByVal oSymbol As SymbolObject) As Boolean
		Get
			Dim sNativeExceptionInfo As String = String.Empty
			Try
				' A missing symbol object counts as no match rather than raising an error.
				If oSymbol Is Nothing Then
					Contains = False
					Exit Property
				Else
					Contains = mcolTradeplans.ContainsKey(Key(oSymbol.Symbol, oSymbol.Country))
                       Exit Property
                   End If

			Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
			End Try
		End Get
	End Property

	<COTLanguageFunctions()> <CProperty("GetTradeplanObject", "", _CATEGORY, "SymbolObject", "", "", , _NAMESPACE)> _
	Public Function GetTradeplanObject(ByVal oSymbol As SymbolObject) As TradeplanObject
		Dim sNativeExceptionInfo As String = String.Empty
		Try
			If oSymbol Is Nothing Then
                   GetTradeplanObject = Nothing
                   Exit Function
               Else
                   ' SortedList's indexer returns Nothing for an absent key, so an unknown symbol
                   ' yields Nothing without an exception.
                   GetTradeplanObject = mcolTradeplans.Item(Key(oSymbol.Symbol, oSymbol.Country))
			End If

		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try
	End Function

	<COTLanguageFunctions()> <CProperty("GetTradeplanObject", "", _CATEGORY, "Symbol, Country", "", "", , _NAMESPACE)> _
	Public Function GetTradeplanObject(ByVal sSymbol As String, ByVal sCountry As String) As TradeplanObject
		Dim sNativeExceptionInfo As String = String.Empty
		Try
			' Nothing for either argument concatenates as an empty string in Key, so it behaves
			' like the normalised Contains overload.
			GetTradeplanObject = mcolTradeplans.Item(Key(sSymbol, sCountry))

		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
               LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try
	End Function

	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Dim sNativeExceptionInfo As String = String.Empty
		Try
			' Enumerates the stored tradeplan objects, not their keys, in the comparer's key
			' order.
			GetEnumerator = mcolTradeplans.Values.GetEnumerator

		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
               LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try
	End Function

	Private Function Key(ByVal sSymbol As String, ByVal sCountry As String) As String
		' The key joins the two parts with a semicolon: symbol "IBM" and country "US" give
		' "IBM;US".
		Key = sSymbol & ";" & sCountry
	End Function

End Class
