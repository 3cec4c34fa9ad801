' Holds one profile's settings and state behind the DrasaDex.IWorld interface and exposes the
' class to COM. Some values live only in fields: the name, short name, database path, change
' timestamps and the grey-column list. Others are read from or written straight to the profile's
' INI object moIni. Several getters call Initialize first so that profile type, mode, symbol type
' and global scope are loaded before they are returned. Dynamic-scan lookups need both the INI
' flag under "DynamicScans" and an entry in the in-memory cache mcolDynamicScanSymbols. Nearly
' every member wraps its body in a filtered Try that logs the error and then lets the member
' return its type's default.
Imports DrasaDex
Imports SWLiveControl
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

<ComClass("E55BFD47-730D-4FF6-B6B5-03CF723C7F53", "51D04219-ABD4-4E0F-A96C-E847BA0F4161")> _
Partial Public Class CProfile
Implements DrasaDex.IWorld
    Implements IDisposable

    ''' <summary>
    ''' Fallback returned by SignalsRunDate when the INI holds no "Signal Date Long" value.
    ''' </summary>
    Private Const DEF_DATE As Date = #1/1/1998#

    ''' <summary>
    ''' The name is kept only in a field. Setting it also derives the short name and the path of the
    ''' profile's database file.
    ''' </summary>
    <Description("Name of current profile.")>
    Property Name() As String Implements DrasaDex.IWorld.Name
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Name = msProfileName
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get

        Set(ByVal sProfileName As String)
            ' The setter has no Try, so a failure in UniqueProfileShortName or AppPath reaches the
            ' caller. Any short name assigned earlier through Shortname is overwritten here.
            msProfileName = sProfileName

            ' Setup unique shortname
            msProfileShortName = UniqueProfileShortName(sProfileName, "1")

            ' For a profile named Growth this gives AppPath() & "\PROFILES\Growth.otp".
            ' ProfileDatabase, ProfileDB and ConfigurationDatabase for non-global profiles all
            ' return this value.
            msProfileDatabase = AppPath() & "\PROFILES\" & msProfileName & ".otp"
        End Set
    End Property

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dim sNativeInfo As String = String.Empty

        Try
            ' moIni is set to Nothing after disposal, so members that use moIni without calling
            ' Initialize first have no INI object after Dispose.
            If Not moIni Is Nothing Then moIni.Dispose()
            moIni = Nothing

            mcolUpdateQueries.Clear()

            ' Clearing the flag marks the profile as no longer initialized.
            mbInitialized = False
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ReadOnly Property DSSSettings() As CProfileDSSSettings
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ' Returns the stored settings object itself; this class never assigns
                ' moDSSSettings itself.
                DSSSettings = moDSSSettings
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property


    ''' <summary>
    '''   Process DSS
    ''' </summary>
    ''' <remarks></remarks>
    Property ProcessDSS() As Boolean Implements DrasaDex.IWorld.ProcessDSS
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ProcessDSS = mbProcessDSS
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' The field is updated before the INI write, and the setter has no Try. If SaveData
            ' throws, memory and the INI disagree, and the exception reaches the caller.
            mbProcessDSS = Value
            moIni.SaveData("DSS", "Process", mbProcessDSS)
        End Set
    End Property

    ''' <summary>
    '''   Active List
    ''' </summary>
    ''' <remarks></remarks>
    Property ActiveListId() As String
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ' Nothing is cached: each read goes to the "OmniScans" section, and a missing key
                ' yields "".
                ActiveListId = moIni.LoadData("OmniScans", "ActiveList", "")
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As String)
            moIni.SaveData("OmniScans", "ActiveList", Value)
        End Set
    End Property

    ''' <summary>
    '''   Returns True if the Dynamic Scan is Dynamic and False if it's Static
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function IsDynamicScan(ByVal sProfileScan As String) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            ' An empty or missing scan id counts as static without touching the INI.
            If sProfileScan Is Nothing OrElse sProfileScan = "" Then
                IsDynamicScan = False
                Exit Function
            End If

            ' The flag lives under "DynamicScans" keyed by the scan id, and False is passed as the
            ' default. Its last-run date is kept in a different section, "DynamicScan".
            IsDynamicScan = moIni.LoadData("DynamicScans", sProfileScan, False)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    '''   Set the Scan Static or Dynamic
    ''' </summary>
    ''' <param name="sProfileScan"></param>
    ''' <param name="bDynamic"></param>
    ''' <remarks></remarks>
    Sub SetDynamicScan(ByVal sProfileScan As String, _
                       ByVal bDynamic As Boolean)
        Dim sNativeInfo As String = String.Empty

        Try
            ' The INI flag is written whether the scan becomes dynamic or static. Only the static
            ' case also changes the symbol cache.
            moIni.SaveData("DynamicScans", sProfileScan, bDynamic)

            If Not bDynamic Then
                'A dynamic scan that has been removed.  Because this scan is no
                'longer needed, ensure we don't persist it in the cache of
                'dynamic scans.
                If mcolDynamicScanSymbols.ContainsKey(sProfileScan) Then
                    ' Dropping the cached symbols means ContainsDynamicScanSymbol will answer
                    ' False for this scan even if it is later flagged dynamic again, until
                    ' something refills the cache.
                    mcolDynamicScanSymbols.Remove(sProfileScan)
                End If
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Removes only the cached symbols. The INI flag stays as it is, so IsDynamicScan can still be
    ''' True while symbol lookups return False.
    ''' </summary>
    Sub CleanupDynamicScanCache(sProfileScan As String)
        Dim sNativeInfo As String = String.Empty

        Try
            If mcolDynamicScanSymbols.ContainsKey(sProfileScan) Then
                mcolDynamicScanSymbols.Remove(sProfileScan)
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    '''   Does a Dynamic Scan contain a Symbol
    ''' </summary>
    Function ContainsDynamicScanSymbol(ByVal sProfileScan As String, _
                                       ByVal sSymbol As String) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            ' Three checks are made in order, and each can answer False: the INI flag, then a
            ' cache entry, then the symbol itself. For example, a scan flagged dynamic but never
            ' cached returns False at the second check.
            If Not IsDynamicScan(sProfileScan) Then
                Return False
            End If

            Dim SymbolList As CDynamicScanSymbols
            If Not mcolDynamicScanSymbols.TryGetValue(sProfileScan, SymbolList) Then
                Return False
            End If

            ' Ignores dates and tests the scan's overall symbol collection.
            Return SymbolList.Symbols.Contains(sSymbol)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Function ContainsDynamicScanSymbolOnDate(ByVal sProfileScan As String, dDate As Date, _
                                       ByVal sSymbol As String) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            If Not IsDynamicScan(sProfileScan) Then
                Return False
            End If

            Dim SymbolOnDate As HashSet(Of String)
            Dim SymbolList As CDynamicScanSymbols
            If Not mcolDynamicScanSymbols.TryGetValue(sProfileScan, SymbolList) Then
                Return False
            End If

            ' dDate.Date drops the time of day, so a call for 5 March 14:30 looks up the key for 5
            ' March 00:00. A date with no entry returns False.
            If Not SymbolList.SymbolsByDate.TryGetValue(dDate.Date, SymbolOnDate) Then
                Return False
            End If

            Return SymbolOnDate.Contains(sSymbol)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function


    Property FLUsesDSSView() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                FLUsesDSSView = mbFLUsesDSSView
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' Unlike ProcessDSS, the INI write comes first, so a failing SaveData leaves the field
            ' unchanged.
            moIni.SaveData("DSS", "FLUsesDSSView", Value)

            mbFLUsesDSSView = Value
        End Set
    End Property

    Property [DynamicScanLastRunDate](ByVal sScanId As String) As Date
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ' The key is the scan id plus "_LastRunDate", so scan ABC uses ABC_LastRunDate. A
                ' missing key returns #12/31/1899#.
                DynamicScanLastRunDate = moIni.LoadData("DynamicScan", sScanId & "_LastRunDate", #12/31/1899#)
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal value As Date)
            moIni.SaveData("DynamicScan", sScanId & "_LastRunDate", value)
        End Set
    End Property

    ' The shortname is a unique identifier for a profile.
    Property Shortname() As String Implements DrasaDex.IWorld.Shortname
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Shortname = msProfileShortName
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal sName As String)
            ' Assigning directly skips UniqueProfileShortName. A later Name assignment replaces
            ' this value.
            msProfileShortName = sName
        End Set
    End Property

    ReadOnly Property ProfileDatabase() As String Implements DrasaDex.IWorld.ProfileDatabase
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ProfileDatabase = msProfileDatabase
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ReadOnly Property ProfileType() As DrasaDex.enuProfileType Implements DrasaDex.IWorld.ProfileType
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ' Initialize must run before reading mnProfileType, because that field is only
                ' read here, never set. The same holds for SymbolType, GlobalScope, ProfileMode
                ' and IsEODProfile.
                Call Initialize()
                ProfileType = mnProfileType
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ReadOnly Property SymbolType() As String
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Call Initialize()
                SymbolType = msSymbolType
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ReadOnly Property SymbolTypeEnum() As DrasaDex.enuSymbolType
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ' Unlike SymbolType, this getter does not call Initialize, so it returns
                ' mnSymbolType as it currently stands.
                SymbolTypeEnum = mnSymbolType
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property


    ReadOnly Property ProfileDB() As String Implements DrasaDex.IWorld.ProfileDB
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ' Returns the same path as ProfileDatabase.
                ProfileDB = msProfileDatabase
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Property [GlobalScope]() As Boolean Implements DrasaDex.IWorld.GlobalScope
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Call Initialize()
                [GlobalScope] = mbGlobalScope
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bScope As Boolean)
            ' Initialize(True) runs before the INI write so that moIni is in place. The value is
            ' then persisted under the profile description section before the field changes.
            Call Initialize(True)

            moIni.SaveData(PROFILE_SECT_DESC, PROFILE_GLOBAL, bScope)
            mbGlobalScope = bScope
        End Set
    End Property

    Function ConfigurationDatabase() As String Implements DrasaDex.IWorld.ConfigurationDatabase
        Dim sNativeInfo As String = String.Empty

        Try
            Call Initialize()

            ' Global profiles share the configuration database named in goGlobals. Others use
            ' their own .otp file built in the Name setter.
            If mbGlobalScope Then
                ConfigurationDatabase = goGlobals.ConfigDatabasePath
            Else
                ConfigurationDatabase = msProfileDatabase
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    '''   Load the signals run date from the profile INI
    ''' </summary>
    ''' <value>SignalsRunDate</value>
    ''' <returns>SignalsRunDate</returns>
    ''' <remarks>
    ''' </remarks>
    ReadOnly Property SignalsRunDate() As Date Implements DrasaDex.IWorld.SignalsRunDate
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ' When this instance is the current global profile, the shared goProfileIni is
                ' read instead of this object's own moIni. Any other profile is initialized first
                ' and read through moIni. Either path falls back to DEF_DATE.
                If goProfile Is Me Then
                    SignalsRunDate = goProfileIni.LoadData(INI_SECT_TASK_LIST, "Signal Date Long", DEF_DATE)
                Else
                    Call Initialize(True)

                    SignalsRunDate = moIni.LoadData(INI_SECT_TASK_LIST, "Signal Date Long", DEF_DATE)
                End If
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Sub GreyReset()
        Dim sNativeInfo As String = String.Empty

        Try
            ' Emptying the list is the only way to ungrey columns, because GreyColumn's setter can
            ' only add names.
            msProfileList = ""
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Property GreyColumn(ByVal sProfile As String) As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Dim sBareProfile As String

            Try
                ' DeductPrefix reports through its last argument the name without its period
                ' prefix. The bare name is used only when it returns True.
                If CPeriod.DeductPrefix(sProfile, , , sBareProfile) Then
                    sProfile = sBareProfile
                End If

                ' Names are stored wrapped in bars, so setting A and then B gives "|A||B|". A
                ' lookup for B searches for "|B|", which InStr finds at a position above zero,
                ' while a name that only contains B as part of it does not match.
                GreyColumn = (InStr(msProfileList, "|" & sProfile & "|") > 0)
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get

        Set(ByVal bFlag As Boolean)
            If bFlag Then
                ' False is ignored, and setting the same name twice appends it twice. Repeats do
                ' not affect the lookup.
                msProfileList = msProfileList & "|" & sProfile & "|"
            End If
        End Set

    End Property

    Public Property ChangedData() As Date Implements DrasaDex.IWorld.ChangedData
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ChangedData = mdChangedData
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal dNewDate As Date)
            ' These three change timestamps are held only in memory and are not written to the
            ' INI.
            mdChangedData = dNewDate
        End Set
    End Property

    Property ChangedSignals() As Date
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ChangedSignals = mdChangedSignals
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal dNewDate As Date)
            mdChangedSignals = dNewDate
        End Set
    End Property

    Property ChangedBackTest() As Date
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ' A stored time later than the system clock is replaced with goGlobals.OT_Now()
                ' and kept, so a backtest time set in the future is pulled back on the next read.
                If mdChangedBackTest > Now Then mdChangedBackTest = goGlobals.OT_Now()

                ChangedBackTest = mdChangedBackTest
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal dNewDate As Date)
            mdChangedBackTest = dNewDate
        End Set
    End Property

    ReadOnly Property ProfileMode() As DrasaDex.enuProfileMode Implements DrasaDex.IWorld.ProfileMode
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Call Initialize()
                ProfileMode = mnProfileMode
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ReadOnly Property IsEODProfile() As Boolean Implements DrasaDex.IWorld.IsEODProfile
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Call Initialize()
                ' True only when the loaded mode equals enuEOD. Any other mode, including a failed
                ' Initialize that leaves the field unset, gives False.
                IsEODProfile = mnProfileMode = DrasaDex.enuProfileMode.enuEOD
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

End Class
