' Gives COM clients read and write access to process-wide objects held in modUtilityMain, modMain
' and other module-level globals. Every property forwards to one of those globals, so all
' instances of the class see and change one shared set of objects. Each getter wraps its read in
' the same native-exception filter and logging pattern. Each setter writes straight through with
' no exception handling. Only the profile and symbol setters do more than assign: the first fills
' two globals, the second disposes the object it replaces.
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016
Imports OTExchangeMgr2016
Imports ZalneVo

''' <summary>
''' Class to manage all public global variables used by the Processing DLL
''' </summary>
''' <remarks></remarks>
<ComClass("832513F3-D2E8-445B-BD09-7CD9D2E3046E", "B5806B18-53A8-486F-8EFC-C4EC1EDD91DB")>
Public Class CProcessGlobals

#Region "Please use members"

    ''' <summary>
    ''' The Obsolete attribute only produces compiler warnings for .NET callers. Reads and writes
    ''' through this property still reach modUtilityMain.goProfile.
    ''' </summary>
    <Obsolete("Please use goProfile directly.")>
    Public Property goProfile() As CProfile
        Get
            Dim sNativeInfo As String = String.Empty
            ' This getter pattern is shared by every property below. The catch runs only when
            ' FilterNativeException returns True for the exception; sNativeInfo is handed to that
            ' filter and then appended to the logged stack text. An exception the filter rejects
            ' propagates to the caller. When the catch does run, control leaves the getter without
            ' a Return, so the property yields Nothing, or False for a Boolean.
            Try
                Return modUtilityMain.goProfile
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As CProfile)
            ' Setting the profile also stores the same object as the world global, so a world set
            ' earlier through goWorld is overwritten. To keep a separate world object, set goWorld
            ' after goProfile.
            modUtilityMain.goProfile = Value
            modUtilityMain.goWorld = Value
        End Set
    End Property

    <Obsolete("Please use goWorld directly.")>
    Public Property goWorld() As IWorld
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return modUtilityMain.goWorld
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As IWorld)
            ' Assigning goWorld alone leaves goProfile unchanged, so after this call the two
            ' globals can refer to different objects.
            modUtilityMain.goWorld = Value
        End Set
    End Property

    <Obsolete("Please use goProfileIni directly.")>
    Public Property goProfileIni() As INSINI
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' goProfileIni is a separate global, and the profile setter above does not touch
                ' it.
                Return modUtilityMain.goProfileIni
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As INSINI)
            modUtilityMain.goProfileIni = Value
        End Set
    End Property

    <Obsolete("Please use goVote directly")>
    Public Property goVote() As INSStrategyBlock
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return modUtilityMain.goVote
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As INSStrategyBlock)
            modUtilityMain.goVote = Value
        End Set
    End Property

    <Obsolete("Please use goTradePeriodMgr directly")>
    Public Property goTradePeriodMgr() As CTradePeriodMgr
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return modUtilityMain.goTradePeriodMgr
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As CTradePeriodMgr)
            modUtilityMain.goTradePeriodMgr = Value
        End Set
    End Property

    <Obsolete("Please use goOmniScans directly.")>
    Public Property goOmniScans() As COmniScans
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' From here on, most globals come from modMain instead of modUtilityMain.
                Return modMain.goOmniScans
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As COmniScans)
            modMain.goOmniScans = Value
        End Set
    End Property

    <Obsolete("Please use goOTProcessCallback directly.")>
    Public Property OTProcessCallback() As IOTProcessCallback
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' The property name differs from the global it exposes: OTProcessCallback reads
                ' and writes the unqualified goOTProcessCallback.
                Return goOTProcessCallback
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As IOTProcessCallback)
            goOTProcessCallback = Value
        End Set
    End Property

    <Obsolete("Please use goDataSymbolObjectOTProcessCallback directly.")>
    Public Property goDataSymbolObject() As CSymbol
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return modMain.goDataSymbolObject
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As CSymbol)
            ' The previous symbol object is always disposed before it is replaced. Assigning
            ' Nothing disposes it and clears the global. The caller must not keep using the old
            ' instance. Reassigning the instance already held leaves it stored and not disposed.
            If modMain.goDataSymbolObject IsNot Nothing AndAlso modMain.goDataSymbolObject IsNot Value Then
                ' The setter has no catch, so if Dispose throws, the exception reaches the caller
                ' and the assignment below is skipped. The global then still points at the object
                ' whose Dispose failed.
                modMain.goDataSymbolObject.Dispose()
            End If
            modMain.goDataSymbolObject = Value
        End Set
    End Property

    <Obsolete("Please use goDataServer directly.")>
    Public Property goDataServer() As CDataServer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return modMain.goDataServer
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As CDataServer)
            modMain.goDataServer = Value
        End Set
    End Property

    <Obsolete("Please use goAnalyzeServer directly.")>
    Public Property goAnalyzeServer() As CAnalyzeServer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return modMain.goAnalyzeServer
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As CAnalyzeServer)
            modMain.goAnalyzeServer = Value
        End Set
    End Property

    <Obsolete("Please use goGraphicalObjects directly.")>
    Public Property goGraphicalObjects() As CGraphicalObjects
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return modMain.goGraphicalObjects
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As CGraphicalObjects)
            modMain.goGraphicalObjects = Value
        End Set
    End Property

    <Obsolete("Please use goSymbolMgr directly.")>
    Public Property goSymbolMgr() As CSymbolMgr
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return modMain.goSymbolMgr
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As CSymbolMgr)
            modMain.goSymbolMgr = Value
        End Set
    End Property

    <Obsolete("Please use gbTraceData directly.")>
    Public Property TraceData() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' If the catch runs, this getter returns False, which looks the same as tracing
                ' being switched off.
                Return gbTraceData
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            gbTraceData = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only: goCOTData is created by CProcessLib.Init and disposed and cleared by
    ''' CProcessLib.Dispose. After Dispose this returns Nothing, because Dispose sets the global to
    ''' Nothing.
    ''' </summary>
    <Obsolete("Please use goCOTData directly.")>
    Public ReadOnly Property COTData() As CCOTData
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return goCOTData
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Same lifetime as COTData: CProcessLib.Init creates goSeasonality, and CProcessLib.Dispose
    ''' disposes it and sets it to Nothing.
    ''' </summary>
    <Obsolete("Please use goSeasonality directly.")>
    Public ReadOnly Property Seasonality() As CSeasonality
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return goSeasonality
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

#End Region

End Class
