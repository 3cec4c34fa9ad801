' Exposes a set of program options and shared state on CGlobals, and keeps two pairs of lookup
' tables that translate symbols and groups between their native form and a display form. Most
' option properties read and write a private backing field, and KillingApplication and
' goDBResults/goDBResultsDSS hand out state held in the modules modOTError and modUtility.
' AddDisplaySymbol and AddDisplayGroup fill the tables, and DisplaySymbol, NativeSymbol,
' DisplayGroup and NativeGroup read them. Those lookups translate only while mbServerGameMode is
' True. ResetGroupsSymbolsDisplayInfo empties all four tables. Each getter and method wraps its
' body in the same filtered Try/Catch that logs through modOTError.LogError.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Security.Principal

Imports Microsoft.Win32
Imports Microsoft.VisualBasic



Imports DrasaDex

Partial Public Class CGlobals

#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

  ''' <summary>
  ''' The getter assigns its result to the property name, which is the implicit return variable. If
  ''' the catch runs, nothing was assigned, so the caller gets False after the error is logged.
  ''' </summary>
  Public Property ShowServerVoteLineInCharts As Boolean
    Get
      ' The filter receives sNativeInfo, and the logged text appends it under the native-exception
      ' heading after the managed stack trace.
      Dim sNativeInfo As String = String.Empty
      Try

        ShowServerVoteLineInCharts = mbShowServerVoteLineInCharts

      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
        ' The final False argument is passed on every LogError call in this class. The logged
        ' detail is the stack trace, two line breaks, a heading, and then the native info.
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
    End Get
    Set(Value As Boolean)
      ' Setters here have no Try block and store the value directly, so any value is accepted
      ' without checks.
      mbShowServerVoteLineInCharts = Value
    End Set
  End Property
  ''' <summary>
  ''' Same read-through pattern as above, backed by mbSyncMarketScansLists.
  ''' </summary>
  Public Property SyncMarketScansLists As Boolean
    Get
      Dim sNativeInfo As String = String.Empty
      Try

        SyncMarketScansLists = mbSyncMarketScansLists

      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
    End Get
    Set(Value As Boolean)
      mbSyncMarketScansLists = Value
    End Set
  End Property
  ''' <summary>
  ''' Backed by mbUser1MinBarsForTickData and returns False if the read fails and is logged.
  ''' </summary>
  Public Property User1MinBarsForTickData As Boolean
    Get
      Dim sNativeInfo As String = String.Empty
      Try

        User1MinBarsForTickData = mbUser1MinBarsForTickData

      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
    End Get
    Set(Value As Boolean)
      mbUser1MinBarsForTickData = Value
    End Set
  End Property
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
  ''' <summary>
  ''' Reads and writes mbDontSendOrdersPositionsToOmniVest with the same logging wrapper.
  ''' </summary>
  Public Property DontSendOrdersPositionsToOmniVest As Boolean
    Get
      Dim sNativeInfo As String = String.Empty
      Try

        DontSendOrdersPositionsToOmniVest = mbDontSendOrdersPositionsToOmniVest

      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
    End Get
    Set(Value As Boolean)
      mbDontSendOrdersPositionsToOmniVest = Value
    End Set
  End Property
  ''' <summary>
  ''' The intraday and daily settings are two independent flags, so setting one leaves the other
  ''' unchanged.
  ''' </summary>
  Public Property AnalysisOnFormingBarsInterval_Intraday As Boolean
    Get
      Dim sNativeInfo As String = String.Empty
      Try

        AnalysisOnFormingBarsInterval_Intraday = mbAnalysisOnFormingBarsInterval_Intraday

      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
    End Get
    Set(Value As Boolean)
      mbAnalysisOnFormingBarsInterval_Intraday = Value
    End Set
  End Property
  Public Property AnalysisOnFormingBarsInterval_Daily As Boolean
    Get
      Dim sNativeInfo As String = String.Empty
      Try

        AnalysisOnFormingBarsInterval_Daily = mbAnalysisOnFormingBarsInterval_Daily

      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
    End Get
    Set(Value As Boolean)
      mbAnalysisOnFormingBarsInterval_Daily = Value
    End Set
  End Property
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
  ''' <summary>
  ''' Declared and stored as a Boolean, backed by mbAnalysisPriorBarCompletionSeconds.
  ''' </summary>
  Public Property AnalysisPriorBarCompletionSeconds As Boolean
    Get
      Dim sNativeInfo As String = String.Empty
      Try

        AnalysisPriorBarCompletionSeconds = mbAnalysisPriorBarCompletionSeconds

      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
    End Get
    Set(Value As Boolean)
      mbAnalysisPriorBarCompletionSeconds = Value
    End Set
  End Property

#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

  ''' <summary>
  ''' The CLSCompliant(False) attribute marks this member, which returns a DAO Database, as outside
  ''' the CLS rules.
  ''' </summary>
  <CLSCompliant(False)>
  Public Function goDBResults() As dao.Database
    Dim sNativeInfo As String = String.Empty
    Try

      ' Returns the module-level database reference held in modUtility rather than a new object,
      ' so every caller shares one Database instance. The result is Nothing if modUtility has not
      ' set it or if the catch runs.
      goDBResults = modUtility.moDBResults

    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
    End Try
  End Function
  <CLSCompliant(False)>
  Public Function goDBResultsDSS() As dao.Database
    Dim sNativeInfo As String = String.Empty
    Try

      ' Same as goDBResults but hands out the second module-level database, moDBResultsDSS.
      goDBResultsDSS = modUtility.moDBResultsDSS

    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
    End Try
  End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
  ''' <summary>
  ''' Not backed by a field of this class: it reads and writes modOTError.gbKillingApplication, so
  ''' the flag is shared with everything that uses that module directly.
  ''' </summary>
  Public Property KillingApplication As Boolean
    Get
      Dim sNativeInfo As String = String.Empty
      Try

        KillingApplication = modOTError.gbKillingApplication

      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
    End Get
    Set(Value As Boolean)
      ' The write goes straight to the module variable, so the error module sees the new value at
      ' once.
      modOTError.gbKillingApplication = Value
    End Set
  End Property

  ''' <summary>
  ''' Backed by mbDrawingChart. Like every option here, it is a plain field with no locking around
  ''' reads or writes.
  ''' </summary>
  Public Property DrawingChart As Boolean
    Get
      Dim sNativeInfo As String = String.Empty
      Try

        DrawingChart = mbDrawingChart

      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
    End Get
    Set(Value As Boolean)
      mbDrawingChart = Value
    End Set
  End Property

  ''' <summary>
  ''' If the read fails and the catch runs, the getter returns the default Date value, because the
  ''' return variable was never assigned.
  ''' </summary>
  Public Property EarningsPostDate As Date
    Get
      Dim sNativeInfo As String = String.Empty
      Try

        EarningsPostDate = mdEarningsPostDate

      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
    End Get
    Set(Value As Date)
      mdEarningsPostDate = Value
    End Set
  End Property

  ''' <summary>
  ''' The three download properties below follow the same pattern, each with its own separate
  ''' backing field.
  ''' </summary>
  Public Property DownloadPremiumSubscriptions As Boolean
    Get
      Dim sNativeInfo As String = String.Empty
      Try

        DownloadPremiumSubscriptions = mbDownloadPremiumSubscriptions

      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
    End Get
    Set(Value As Boolean)
      mbDownloadPremiumSubscriptions = Value
    End Set
  End Property

  Public Property DownloadCurrentFundamentals As Boolean
    Get
      Dim sNativeInfo As String = String.Empty
      Try

        DownloadCurrentFundamentals = mbDownloadCurrentFundamentals

      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
    End Get
    Set(Value As Boolean)
      mbDownloadCurrentFundamentals = Value
    End Set
  End Property
  Public Property DownloadHistoricalFundamentals As Boolean
    Get
      Dim sNativeInfo As String = String.Empty
      Try

        DownloadHistoricalFundamentals = mbDownloadHistoricalFundamentals

      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
    End Get
    Set(Value As Boolean)
      mbDownloadHistoricalFundamentals = Value
    End Set
  End Property
  Public Property DownloadOptionsModelingData As Boolean
    Get
      Dim sNativeInfo As String = String.Empty
      Try

        DownloadOptionsModelingData = mbDownloadOptionsModelingData

      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
    End Get
    Set(Value As Boolean)
      mbDownloadOptionsModelingData = Value
    End Set
  End Property

  ''' <summary>
  ''' Backed by mbRunAnalysisRegardlessOfNewTick and returns False on a logged failure.
  ''' </summary>
  Public Property RunAnalysisRegardlessOfNewTick As Boolean
    Get
      Dim sNativeInfo As String = String.Empty
      Try

        RunAnalysisRegardlessOfNewTick = mbRunAnalysisRegardlessOfNewTick

      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
        modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
    End Get
    Set(Value As Boolean)
      mbRunAnalysisRegardlessOfNewTick = Value
    End Set
  End Property

  ''' <summary>
  ''' Delegates to modOTError.CloseAllErrorForms, and any exception the filter accepts is logged
  ''' rather than raised.
  ''' </summary>
  Public Sub CloseAllErrorForms()
    Dim sNativeInfo As String = String.Empty
    Try

      modOTError.CloseAllErrorForms()

    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
    End Try
  End Sub
  ''' <summary>
  ''' Returns whatever modOTError.RestartApp returns. If the filter catches an exception, the result
  ''' is False because RestartApp was never assigned.
  ''' </summary>
  Public Function RestartApp() As Boolean
    Dim sNativeInfo As String = String.Empty
    Try

      RestartApp = modOTError.RestartApp()

    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
    End Try
  End Function

  ''' <summary>
  ''' Records a pair in both directions: native symbol to display symbol, and display symbol to
  ''' native symbol. Both tables are created on first use and compare keys case-insensitively under
  ''' the current culture.
  ''' </summary>
  Public Sub AddDisplaySymbol(ByVal sSymbol As String, ByVal sDisplaySymbol As String)
    Dim sNativeInfo As String = String.Empty
    Try

      ' When the table is new it cannot already hold the key, so the duplicate check is only
      ' needed in the ElseIf branch. Removing before Add keeps Add from throwing on a repeated
      ' key, so a later call for the same symbol replaces the earlier mapping.
      If mcolSymbolToDisplaySymbol Is Nothing Then
        mcolSymbolToDisplaySymbol = New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
      ElseIf mcolSymbolToDisplaySymbol.ContainsKey(sSymbol) = True Then
        mcolSymbolToDisplaySymbol.Remove(sSymbol)
      End If
      ' A Nothing sSymbol makes the dictionary throw ArgumentNullException, which then goes
      ' through the catch filter. In that case the reverse table is not updated, because the
      ' exception leaves the Try before it.
      mcolSymbolToDisplaySymbol.Add(sSymbol, sDisplaySymbol)

      ' Only the entry keyed by this call's display symbol is replaced. For example,
      ' AddDisplaySymbol("A","X") then AddDisplaySymbol("A","Y") leaves A→Y in the forward table,
      ' while the reverse table holds both X→A and Y→A.
      If mcolDisplaySymbolToSymbol Is Nothing Then
        mcolDisplaySymbolToSymbol = New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
      ElseIf mcolDisplaySymbolToSymbol.ContainsKey(sDisplaySymbol) = True Then
        mcolDisplaySymbolToSymbol.Remove(sDisplaySymbol)
      End If
      mcolDisplaySymbolToSymbol.Add(sDisplaySymbol, sSymbol)

    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
    End Try
  End Sub
  ''' <summary>
  ''' Mirrors AddDisplaySymbol for group names, keeping mcolGroupToDisplayGroup and
  ''' mcolDisplayGroupToGroup as paired forward and reverse tables with the same
  ''' replace-on-duplicate rule.
  ''' </summary>
  Public Sub AddDisplayGroup(ByVal sGroup As String, ByVal sDisplayGroup As String)
    Dim sNativeInfo As String = String.Empty
    Try

      If mcolGroupToDisplayGroup Is Nothing Then
        mcolGroupToDisplayGroup = New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
      ElseIf mcolGroupToDisplayGroup.ContainsKey(sGroup) = True Then
        mcolGroupToDisplayGroup.Remove(sGroup)
      End If
      mcolGroupToDisplayGroup.Add(sGroup, sDisplayGroup)

      If mcolDisplayGroupToGroup Is Nothing Then
        mcolDisplayGroupToGroup = New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
      ElseIf mcolDisplayGroupToGroup.ContainsKey(sDisplayGroup) = True Then
        mcolDisplayGroupToGroup.Remove(sDisplayGroup)
      End If
      mcolDisplayGroupToGroup.Add(sDisplayGroup, sGroup)

    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
    End Try

  End Sub

  ''' <summary>
  ''' Maps a native symbol to its display form. Nothing or an empty string gives String.Empty, and
  ''' outside server game mode the input is returned unchanged.
  ''' </summary>
  Public Function DisplaySymbol(ByVal sSymbol As String) As String
    Dim sNativeInfo As String = String.Empty
    Try
      If sSymbol Is Nothing OrElse sSymbol = String.Empty Then Return String.Empty
      If mbServerGameMode = True Then
        ' An absent or emptied table means nothing has been registered, so the input is passed
        ' through. For example, after ResetGroupsSymbolsDisplayInfo every lookup returns what it
        ' was given.
        If mcolSymbolToDisplaySymbol Is Nothing OrElse mcolSymbolToDisplaySymbol.Count = 0 Then Return sSymbol

        Dim sDisplaySymbol As String
        ' Lookup is case-insensitive. After AddDisplaySymbol("IBM","XYZ") with mbServerGameMode
        ' True, DisplaySymbol("ibm") returns "XYZ", while an unregistered symbol falls to the Else
        ' branch and is returned as is.
        If mcolSymbolToDisplaySymbol.TryGetValue(sSymbol, sDisplaySymbol) = True Then
          Return sDisplaySymbol
        Else
          'example being options: O:IBM 130115C00127000 = IBMMO15130 - not sure if doing proper string manipulations
          'yet maybe just assume to remove the O:, remove spaces, use new 3 digit months, then assume use the scheme message (but not set values in the map)
          Return sSymbol
        End If

      Else
        Return sSymbol
      End If

    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
    End Try
  End Function
  ''' <summary>
  ''' The reverse of DisplaySymbol: it looks up mcolDisplaySymbolToSymbol, so with the example pair
  ''' above, NativeSymbol("xyz") returns "IBM". Empty input gives String.Empty, and non-game mode
  ''' returns the input unchanged.
  ''' </summary>
  Public Function NativeSymbol(ByVal sDisplaySymbol As String) As String
    Dim sNativeInfo As String = String.Empty
    Try
      If sDisplaySymbol Is Nothing OrElse sDisplaySymbol = String.Empty Then Return String.Empty
      If mbServerGameMode = True Then
        If mcolDisplaySymbolToSymbol Is Nothing OrElse mcolDisplaySymbolToSymbol.Count = 0 Then Return sDisplaySymbol

        Dim sSymbol As String
        ' A miss returns the input unchanged, so calling this on a string that is already native
        ' gives the same string back.
        If mcolDisplaySymbolToSymbol.TryGetValue(sDisplaySymbol, sSymbol) = True Then
          Return sSymbol
        Else
          'assume that it hasn't been converted yet
          Return sDisplaySymbol
        End If

      Else
        Return sDisplaySymbol
      End If

    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
    End Try
  End Function
  ''' <summary>
  ''' Converts a display group back to its native name through mcolDisplayGroupToGroup, with the
  ''' same empty-input, non-game-mode and miss rules as NativeSymbol.
  ''' </summary>
  Public Function NativeGroup(ByVal sDisplayGroup As String) As String
    Dim sNativeInfo As String = String.Empty
    Try
      If sDisplayGroup Is Nothing OrElse sDisplayGroup = String.Empty Then Return String.Empty
      If mbServerGameMode = True Then
        If mcolDisplayGroupToGroup Is Nothing OrElse mcolDisplayGroupToGroup.Count = 0 Then Return sDisplayGroup

        Dim sGroup As String
        If mcolDisplayGroupToGroup.TryGetValue(sDisplayGroup, sGroup) = True Then
          Return sGroup
        Else
          'assume that it hasn't been converted yet
          Return sDisplayGroup
        End If

      Else
        Return sDisplayGroup
      End If

    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
    End Try
  End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
  ''' <summary>
  ''' Converts a native group name to its display name through mcolGroupToDisplayGroup. Empty input
  ''' gives String.Empty, and a name not in the table, or any name outside server game mode, is
  ''' returned unchanged.
  ''' </summary>
  Public Function DisplayGroup(ByVal sGroup As String) As String
    Dim sNativeInfo As String = String.Empty
    Try
      If sGroup Is Nothing OrElse sGroup = String.Empty Then Return String.Empty
      If mbServerGameMode = True Then
        If mcolGroupToDisplayGroup Is Nothing OrElse mcolGroupToDisplayGroup.Count = 0 Then Return sGroup

        Dim sDisplayGroup As String
        If mcolGroupToDisplayGroup.TryGetValue(sGroup, sDisplayGroup) = True Then
          Return sDisplayGroup
        Else
          Return sGroup
        End If

      Else
        Return sGroup
      End If

    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
    End Try
  End Function

  ''' <summary>
  ''' Empties all four translation tables but keeps the dictionary objects, so later Add calls reuse
  ''' them. Until new pairs are added, the lookups return their input because each table's Count is
  ''' 0.
  ''' </summary>
  Public Sub ResetGroupsSymbolsDisplayInfo()
    Dim sNativeInfo As String = String.Empty
    Try

      ' Each table is checked separately because each is created lazily by its own Add call and
      ' may still be Nothing.
      If Not mcolGroupToDisplayGroup Is Nothing Then mcolGroupToDisplayGroup.Clear()
      If Not mcolDisplayGroupToGroup Is Nothing Then mcolDisplayGroupToGroup.Clear()
      If Not mcolSymbolToDisplaySymbol Is Nothing Then mcolSymbolToDisplaySymbol.Clear()
      If Not mcolDisplaySymbolToSymbol Is Nothing Then mcolDisplaySymbolToSymbol.Clear()

    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
    End Try
  End Sub

End Class
