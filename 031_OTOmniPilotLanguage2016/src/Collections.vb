' Exposes two objects to the script language: a keyed collection of orders found by symbol and
' country, and static helpers that move the system clock. Orders live in a sorted list under a
' "Symbol;Country" key built by one helper, so Add and every lookup must build keys the same way,
' and keys compare without regard to case. The clock helpers keep whichever part of the current
' date or time they are not asked to change, pass the result to CUtility.SetDate, then have
' goWalkForward reload its data when it exists. Exceptions accepted by
' modOTError.FilterNativeException are logged and not rethrown, so the member then returns its
' default value (0, False or Nothing).
Imports Editor
Imports PT_40_Cross_Engine
Imports DrasaDex
Imports OTBrokerageEngine2016
Imports OTEditor2016
Imports OTUtility2016

Imports System.Runtime.InteropServices
Imports System.Collections
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Linq
Imports System.Collections.ObjectModel
Imports System.Xml.XPath

Public Class OrdersCollection
    Implements System.Collections.IEnumerable


    ''' <summary>
    ''' Holds orders keyed by Symbol;Country
    ''' </summary>
    ''' <remarks></remarks>
    Private mcolOrders As SortedList

    <CLSCompliant(False)> _
    Public Const _CATEGORY As String = "Orders Collection"
    Private Const _NAMESPACE As String = "Broker.Orders"

    Public Sub New()
        ' The case-insensitive comparer makes "msft;us" and "MSFT;US" the same key, both for
        ' lookups and for duplicate checks in Add.
        mcolOrders = New SortedList(New Collections.CaseInsensitiveComparer)

    End Sub
    ''' <summary>
    ''' SortedList.Add throws if an order with the same symbol and country, ignoring case, is
    ''' already held; there is no handler here, so the caller receives that exception.
    ''' </summary>
    Friend Sub Add(ByVal oOrder As OrderObject)

        mcolOrders.Add(Key(oOrder.Symbol, oOrder.Country), oOrder)
    End Sub
    ''' <summary>
    ''' Builds the single key format shared by Add and every lookup, for example "MSFT" and "US"
    ''' give "MSFT;US"; with VB string concatenation a Nothing part acts as an empty string.
    ''' </summary>
    Private Function Key(ByVal sSymbol As String, ByVal sCountry As String) As String

        Return sSymbol & ";" & sCountry
    End Function

    <COTLanguageFunctions()> _
    <CProperty("Count", "", _CATEGORY, sNamespace:=_NAMESPACE)> _
    Public ReadOnly Property Count() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try

                ' Counts one entry per distinct symbol and country pair, since the list holds at
                ' most one order per key.
                Count = mcolOrders.Count

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
    <COTLanguageFunctions()> _
    <CProperty("Contains", "", _CATEGORY, "Symbol, Country", sNamespace:=_NAMESPACE)> _
    Default Public ReadOnly Property Contains(ByVal sSymbol As String, ByVal sCountry As String) As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try

                ' Nothing becomes an empty string, so a missing country looks up a key such as
                ' "MSFT;".
                If sSymbol Is Nothing Then
                    sSymbol = ""
                End If

                If sCountry Is Nothing Then
                    sCountry = ""
                End If

                Contains = mcolOrders.ContainsKey(Key(sSymbol, sCountry))

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property


    <COTLanguageFunctions()> _
    <CProperty("Contains", "", _CATEGORY, "Symbol", sNamespace:=_NAMESPACE)> _
    Default Public ReadOnly Property Contains(ByVal oSymbol As SymbolObject) As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try

                ' A missing symbol object answers False at once instead of failing on
                ' oSymbol.Symbol.
                If oSymbol Is Nothing Then Return False


                Contains = mcolOrders.ContainsKey(Key(oSymbol.Symbol, oSymbol.Country))

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    <COTLanguageFunctions()> _
    <CProperty("GetOrderObject", "", _CATEGORY, "SymbolObject", sNamespace:=_NAMESPACE)> _
    Public Function GetOrderObject(ByVal oSymbol As SymbolObject) As OrderObject

        Dim sNativeInfo As String = String.Empty
        Try

            ' Without this check, reading oSymbol.Symbol on Nothing would throw into the handler
            ' below.
            If oSymbol Is Nothing Then Return Nothing

            ' The non-generic SortedList indexer returns Nothing for an absent key, so a symbol
            ' with no order yields Nothing rather than an exception.
            GetOrderObject = mcolOrders.Item(Key(oSymbol.Symbol, oSymbol.Country))

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    <COTLanguageFunctions()> _
    <CProperty("GetOrderObject", "", _CATEGORY, "Symbol, Country", sNamespace:=_NAMESPACE)> _
    Public Function GetOrderObject(ByVal sSymbol As String, ByVal sCountry As String) As OrderObject

        Dim sNativeInfo As String = String.Empty
        Try

            ' Unlike the SymbolObject overload, no Nothing check is needed here, because Nothing
            ' strings concatenate as empty parts of the key.
            GetOrderObject = mcolOrders.Item(Key(sSymbol, sCountry))

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    Public Function GetEnumerator() As IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Dim sNativeInfo As String = String.Empty
        Try

            ' Yields the OrderObject values, not the keys, in the list's sorted key order,
            ' ignoring case.
            GetEnumerator = mcolOrders.Values.GetEnumerator

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
End Class


#Region "OS"

''' <summary>
''' Shared members only; each changes the system clock and refreshes the walk-forward data so later
''' reads see the new moment.
''' </summary>
Public Class OS
    <CLSCompliant(False)> _
    Public Const _CATEGORY As String = "Operating System"
    Private Const _NAMESPACE As String = "OS"

    <COTLanguageFunctions()> _
    <CProperty("SetDate", "", _CATEGORY, "Date", sNamespace:=_NAMESPACE)> _
    Public Shared Function SetDate(ByVal dDate As Date) As Boolean

        Dim sNativeInfo As String = String.Empty
        Try

            Dim dToSet As Date
            Dim dNow As Date

            dNow = Now
            ' Takes the day from dDate and the time of day from the clock, so if the clock reads
            ' 14:22:07, any time in dDate is replaced by 14:22:07; milliseconds are dropped.
            dToSet = New Date(dDate.Year, dDate.Month, dDate.Day, dNow.Hour, dNow.Minute, dNow.Second)


            CUtility.SetDate(dToSet)

            ' Reloads only after the clock has moved, so the walk-forward data follows the new
            ' date; skipped when no walk-forward object exists.
            If Not goWalkForward Is Nothing Then goWalkForward.ReloadAllData()

            ' Reached only if the clock change and the reload did not throw; a filtered exception
            ' leaves the result False.
            SetDate = True

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    <CProperty("SetDate", "", _CATEGORY, "Date", sNamespace:=_NAMESPACE)> _
    <COTLanguageFunctions()> _
    Public Shared Function SetDate(ByVal sDate As String) As Boolean

        Dim sNativeInfo As String = String.Empty
        Try

            Dim dDate As Date

            Try
                ' Any text that Date.Parse rejects under the current culture returns False before
                ' the clock is touched.
                dDate = Date.Parse(sDate)
            Catch
                Return False
            End Try

            ' The parsed value then follows the same path as the Date overload, including keeping
            ' the current time of day.
            SetDate = SetDate(dDate)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    <COTLanguageFunctions()> _
    <CProperty("SetTime", "", _CATEGORY, "Time", sNamespace:=_NAMESPACE)> _
    Public Shared Function SetTime(ByVal dTime As Date) As Boolean

        Dim sNativeInfo As String = String.Empty
        Try

            Dim dToSet As Date
            Dim dNow As Date

            dNow = Now

            ' Keeps today's date and takes only the time of day from dTime, so 09:30:15 sets the
            ' clock to today at 09:30:15.
            dToSet = New Date(dNow.Year, dNow.Month, dNow.Day, dTime.Hour, dTime.Minute, dTime.Second)

            CUtility.SetDate(dToSet)

            If Not goWalkForward Is Nothing Then goWalkForward.ReloadAllData()


            SetTime = True

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <COTLanguageFunctions()> _
    <CProperty("SetTime", "", _CATEGORY, "Time", sNamespace:=_NAMESPACE)> _
    Public Shared Function SetTime(ByVal sTime As String) As Boolean

        Dim sNativeInfo As String = String.Empty
        Try

            Dim dTime As Date

            Try
                ' A time-only string such as "09:30" parses to today's date at that time; the Date
                ' overload then uses only its hour, minute and second.
                dTime = Date.Parse(sTime)
            Catch
                Return False
            End Try

            SetTime = SetTime(dTime)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <COTLanguageFunctions()> _
    <CProperty("AdvanceDay", "", _CATEGORY, "NumDays", sNamespace:=_NAMESPACE)> _
    Public Shared Sub AdvanceDay(ByVal nNumDays As Integer)

        Dim sNativeInfo As String = String.Empty
        Try

            Dim dToSet As Date

            ' Shifts from the present moment by whole days while keeping the time of day; a
            ' negative count moves the clock back.
            dToSet = Now.AddDays(nNumDays)

            CUtility.SetDate(dToSet)

            ' Nothing is returned, so a failure here is visible only in the error log.
            If Not goWalkForward Is Nothing Then goWalkForward.ReloadAllData()

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

End Class

#End Region
