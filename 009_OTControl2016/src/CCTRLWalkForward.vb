' Exposes the process-wide walk-forward object from DrasaDex to COM clients by holding a reference
' to it and forwarding each call. Public methods and properties, apart from the constructor, wrap
' the forwarded call in an exception filter. When the filter accepts a failure, it is logged and
' swallowed, so the call returns the type's default value (False or Nothing) instead of raising.
' The private explicit interface implementations forward without any handling, so their exceptions
' reach the caller. A few public members reshape the call: CloseOT fixes the shutdown method,
' GetDP casts the result, OTInitialized keeps one of two status flags and RunToDo fills in six of
' thirteen flags.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports DrasaDex

''' <summary>
''' this class implements the WalkForward class found in the OpenTrader's basic
''' trading system called m22.
''' </summary>
<ProgId("OT2016.CCtrlWalkforward")>
<ComClass(modGUIDs.CCTRLWalkForwardClassID, modGUIDs.CCTRLWalkForwardInterfaceID)> _
Public Class CCTRLWalkForward
    Implements IDisposable
    Implements IOTWalkForward

    ''' <summary>
    ''' Shared instance taken from DrasaDex.modMain.goOTWalkForward. Every member dereferences it
    ''' without a Nothing check, so it must stay set from construction until Dispose.
    ''' </summary>
    Private moWalkForward As IOTWalkForward

    ''' <summary>
    ''' Binds to whatever goOTWalkForward holds at construction time. If that global is Nothing
    ''' here, or is replaced later, this wrapper keeps the value it saw at this point.
    ''' </summary>
    Public Sub New()
        moWalkForward = DrasaDex.modMain.goOTWalkForward
    End Sub

    ''' <summary>
    ''' Releases only this wrapper's reference. The shared walk-forward object itself is not
    ''' disposed and stays reachable through goOTWalkForward.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

        Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                      NameOf(Dispose)

        Dim lResp As MsgBoxResult
        Dim a_strKeyStackInfo As String = String.Empty

        Try

            ' After this, any forwarding member dereferences Nothing and throws a
            ' NullReferenceException. Public members route it through the filter below, while the
            ' private interface members pass it straight to the caller.
            moWalkForward = Nothing
            GC.SuppressFinalize(Me)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
            ' Reached only when FilterNativeException returns True. The filter runs before the
            ' stack unwinds, so Marshal.GetExceptionPointers still refers to the live exception
            ' record. The logged text is the managed stack trace followed by whatever key stack
            ' text is left in a_strKeyStackInfo, and the exception is then swallowed. If the
            ' filter returns False, the exception propagates out of this method unhandled.
            lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
        End Try

    End Sub

    ''' <summary>
    ''' Same wrapper shape as each public member below: forward to the shared object inside a Try
    ''' whose filter decides whether a failure is logged and swallowed (as in Dispose) or left to
    ''' propagate. A swallowed failure simply ends the call.
    ''' </summary>
    Public Sub ChangeMode(nMode As enuMode) Implements IOTWalkForward.ChangeMode

        Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                      NameOf(ChangeMode)

        Dim lResp As MsgBoxResult
        Dim a_strKeyStackInfo As String = String.Empty

        Try

            moWalkForward.ChangeMode(nMode)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
            lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
        End Try

    End Sub

    Public Sub CloseAllCharts() Implements IOTWalkForward.CloseAllCharts

        Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                      NameOf(CloseAllCharts)

        Dim lResp As MsgBoxResult
        Dim a_strKeyStackInfo As String = String.Empty

        Try

            moWalkForward.CloseAllCharts()
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
            lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
        End Try

    End Sub

    Public Sub CloseOpenProfileWindow() Implements IOTWalkForward.CloseOpenProfileWindow

        Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                      NameOf(CloseOpenProfileWindow)

        Dim lResp As MsgBoxResult
        Dim a_strKeyStackInfo As String = String.Empty

        Try

            moWalkForward.CloseOpenProfileWindow()
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
            lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
        End Try

    End Sub

    ''' <summary>
    ''' COM-visible convenience that always uses enuPostMessageQuit. The interface's CloseOT, which
    ''' lets the caller choose the shutdown method, is implemented separately by CloseOTBy.
    ''' </summary>
    Public Sub CloseOT()

        Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                      NameOf(CloseOT)

        Dim lResp As MsgBoxResult
        Dim a_strKeyStackInfo As String = String.Empty

        Try

            moWalkForward.CloseOT(enumShutdownMethod.enuPostMessageQuit)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
            lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
        End Try

    End Sub

    Public Sub FreeDataReference() Implements IOTWalkForward.FreeDataReference

        Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                      NameOf(FreeDataReference)

        Dim lResp As MsgBoxResult
        Dim a_strKeyStackInfo As String = String.Empty

        Try

            moWalkForward.FreeDataReference()
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
            lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
        End Try

    End Sub

    ''' <summary>
    ''' Presents the concrete COTDPBase to COM callers instead of the interface's IOTDP. Callers
    ''' holding an IOTWalkForward reference get the uncast result through GetIOTDP instead.
    ''' </summary>
    Public Function GetDP(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType) As COTDPBase

        Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                      NameOf(GetDP)

        Dim lResp As MsgBoxResult
        Dim a_strKeyStackInfo As String = String.Empty

        Try

            ' CType on a reference type throws InvalidCastException if the returned object is not
            ' a COTDPBase, and that exception goes to the same filter. If it is swallowed, GetDP
            ' returns Nothing. A Nothing result from the underlying call passes through as
            ' Nothing.
            GetDP = CType(moWalkForward.GetDP(sSymbol, sCountry, sExchange, nSymbolType), COTDPBase)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
            lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
        End Try

    End Function

    ''' <summary>
    ''' Returns the underlying result. A swallowed exception leaves the default False, which a
    ''' caller cannot tell apart from an open that returned False.
    ''' </summary>
    Public Function OpenProfile(sProfileName As String) As Boolean Implements IOTWalkForward.OpenProfile

        Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                      NameOf(OpenProfile)

        Dim lResp As MsgBoxResult
        Dim a_strKeyStackInfo As String = String.Empty

        Try

            OpenProfile = moWalkForward.OpenProfile(sProfileName)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
            lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
        End Try

    End Function

    ''' <summary>
    ''' Reports only the first flag from OTStatus. The second flag, blnCOTDBOpen, is filled in and
    ''' then discarded.
    ''' </summary>
    Public Function OTInitialized() As Boolean

        Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                      NameOf(OTInitialized)

        Dim lResp As MsgBoxResult
        Dim a_strKeyStackInfo As String = String.Empty
        Dim blnCOTDBOpen As Boolean
        Dim bIsInit As Boolean

        Try

            ' Both arguments are ByRef, so OTStatus writes them in place. If it throws before
            ' OTInitialized is assigned, the caught path returns False.
            moWalkForward.OTStatus(bIsInit, blnCOTDBOpen)
            OTInitialized = bIsInit

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
            lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
        End Try

    End Function

    ''' <summary>
    ''' A swallowed failure returns Nothing, not an empty string.
    ''' </summary>
    Public Function OTPath() As String Implements IOTWalkForward.OTPath

        Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                      NameOf(OTPath)

        Dim lResp As MsgBoxResult
        Dim a_strKeyStackInfo As String = String.Empty

        Try

            OTPath = moWalkForward.OTPath()
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
            lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
        End Try

    End Function

    Public Sub ProcessCommands() Implements IOTWalkForward.ProcessCommands

        Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                      NameOf(ProcessCommands)

        Dim lResp As MsgBoxResult
        Dim a_strKeyStackInfo As String = String.Empty

        Try

            moWalkForward.ProcessCommands()
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
            lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
        End Try

    End Sub

    Public Sub ReOpenProfile() Implements IOTWalkForward.ReOpenProfile

        Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                      NameOf(ReOpenProfile)

        Dim lResp As MsgBoxResult
        Dim a_strKeyStackInfo As String = String.Empty

        Try

            moWalkForward.ReOpenProfile()
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
            lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
        End Try

    End Sub

    ''' <summary>
    ''' Reduced seven-flag form for COM callers of the thirteen-flag interface RunToDo, which is
    ''' reachable privately through RunToDoAll.
    ''' </summary>
    Public Sub RunToDo(bUpdateCOT As Boolean, bUpdatePortfolio As Boolean, bConfirmOrders As Boolean,
                       bDownloadData As Boolean, bAnalyze As Boolean, bForceALL As Boolean, bTrain As Boolean)

        Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                      NameOf(RunToDo)

        Dim lResp As MsgBoxResult
        Dim a_strKeyStackInfo As String = String.Empty

        Try

            ' Positional mapping onto RunToDoAll's parameters: bRunLists=False,
            ' bRecalcAllOmniScanLists=False, bAnalyzeCurrentListOnly=True,
            ' bIncludeGroupComponents=False, bRunPortfolioSimulation=False,
            ' bWaitForCompletion=True. For example, RunToDo(True, False, False, True, True, False,
            ' False) forwards as (True, False, False, True, False, False, True, False, True,
            ' False, False, False, True).
            moWalkForward.RunToDo(bUpdateCOT, bUpdatePortfolio, bConfirmOrders, bDownloadData, False, False, bAnalyze, bForceALL, True, bTrain, False, False, True)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
            lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
        End Try

    End Sub

    ''' <summary>
    ''' Like the other three read-only properties here, this returns False or Nothing when the
    ''' filter accepts and swallows a failure.
    ''' </summary>
    Public ReadOnly Property FloatingBackTestPeriod As Boolean Implements IOTWalkForward.FloatingBackTestPeriod
        Get

            Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                          NameOf(FloatingBackTestPeriod)

            Dim lResp As MsgBoxResult
            Dim a_strKeyStackInfo As String = String.Empty

            Try

                FloatingBackTestPeriod = moWalkForward.FloatingBackTestPeriod
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
                lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                        ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
            End Try

        End Get
    End Property

    Public ReadOnly Property LimitDataToFTBTPeriod As Boolean Implements IOTWalkForward.LimitDataToFTBTPeriod
        Get

            Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                          NameOf(LimitDataToFTBTPeriod)

            Dim lResp As MsgBoxResult
            Dim a_strKeyStackInfo As String = String.Empty

            Try

                LimitDataToFTBTPeriod = moWalkForward.LimitDataToFTBTPeriod
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
                lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                        ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
            End Try

        End Get
    End Property

    Public ReadOnly Property ProfileDBPath As String Implements IOTWalkForward.ProfileDBPath
        Get

            Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                          NameOf(ProfileDBPath)

            Dim lResp As MsgBoxResult
            Dim a_strKeyStackInfo As String = String.Empty

            Try

                ProfileDBPath = moWalkForward.ProfileDBPath

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
                lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                        ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
            End Try

        End Get
    End Property

    Public ReadOnly Property ProfileName As String Implements IOTWalkForward.ProfileName
        Get

            Const cstrModName As String = modMain.PROJECT_NAME & ".CCTRLWalkForward." & _
                                          NameOf(ProfileName)

            Dim lResp As MsgBoxResult
            Dim a_strKeyStackInfo As String = String.Empty

            Try

                ProfileName = moWalkForward.ProfileName

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, a_strKeyStackInfo)
                lResp = modOTError.LogError(ex, Err.Number, Err.Description,
                                        ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & a_strKeyStackInfo)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' From here on, interface members are implemented privately, so they are reachable only
    ''' through an IOTWalkForward reference. Each one forwards directly with no Try, so any
    ''' exception, including the NullReferenceException after Dispose, reaches the caller unlogged.
    ''' </summary>
    Private Sub OTStatus(ByRef bInitialized As Boolean, ByRef bExisting As Boolean) Implements IOTWalkForward.OTStatus
        moWalkForward.OTStatus(bInitialized, bExisting)
    End Sub
    ''' <summary>
    ''' Implements IOTWalkForward.CloseOT under another name because the public CloseOT above takes
    ''' no argument and does not implement the interface member.
    ''' </summary>
    Private Sub CloseOTBy(ByVal nMethod As enumShutdownMethod) Implements IOTWalkForward.CloseOT
        moWalkForward.CloseOT(nMethod)
    End Sub
    Private Sub CloseProfile() Implements IOTWalkForward.CloseProfile
        moWalkForward.CloseProfile()
    End Sub
    ''' <summary>
    ''' Returns the IOTDP as received, without the COTDPBase cast that the public GetDP applies.
    ''' </summary>
    Private Function GetIOTDP(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IOTDP Implements IOTWalkForward.GetDP
        Return moWalkForward.GetDP(sSymbol, sCountry, sExchange, nSymbolType)
    End Function
    Private Function GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP Implements IOTWalkForward.GetDPEx
        Return moWalkForward.GetDPEx(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression)
    End Function
    ''' <summary>
    ''' Full thirteen-flag form, forwarded unchanged. The public RunToDo reaches the same underlying
    ''' method with six of these flags fixed.
    ''' </summary>
    Private Sub RunToDoAll(ByVal bUpdateCOT As Boolean, ByVal bUpdatePortfolio As Boolean, ByVal bConfirmOrders As Boolean, ByVal bDownloadData As Boolean, ByVal bRunLists As Boolean, ByVal bRecalcAllOmniScanLists As Boolean, ByVal bAnalyze As Boolean, ByVal bForceALL As Boolean, ByVal bAnalyzeCurrentListOnly As Boolean, ByVal bTrain As Boolean, ByVal bIncludeGroupComponents As Boolean, ByVal bRunPortfolioSimulation As Boolean, ByVal bWaitForCompletion As Boolean) Implements IOTWalkForward.RunToDo
        moWalkForward.RunToDo(bUpdateCOT, bUpdatePortfolio, bConfirmOrders, bDownloadData, bRunLists, bRecalcAllOmniScanLists, bAnalyze, bForceALL, bAnalyzeCurrentListOnly, bTrain, bIncludeGroupComponents, bRunPortfolioSimulation, bWaitForCompletion)
    End Sub
    Private Sub RunToDoDefault(ByVal bWaitForCompletion As Boolean) Implements IOTWalkForward.RunToDoDefault
        moWalkForward.RunToDoDefault(bWaitForCompletion)
    End Sub
    Private Function GetDPMgr() As IOTDPMgr Implements IOTWalkForward.GetDPMgr
        Return moWalkForward.GetDPMgr()
    End Function
    Private Function GetFLField(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Integer, ByVal sField As String, ByVal bSymbols32 As Boolean) As Object Implements IOTWalkForward.GetFLField
        Return moWalkForward.GetFLField(sSymbol, sCountry, sExchange, nSymbolType, sStrategy, nPeriodicity, nCompression, sField, bSymbols32)
    End Function
    Private Sub ReloadAllData() Implements IOTWalkForward.ReloadAllData
        moWalkForward.ReloadAllData()
    End Sub
    Private Sub SetModeReal() Implements IOTWalkForward.SetModeReal
        moWalkForward.SetModeReal()
    End Sub
    Private Sub SetModeLab(ByVal dMarketdate As Date, ByVal dStartBal As Double) Implements IOTWalkForward.SetModeLab
        moWalkForward.SetModeLab(dMarketdate, dStartBal)
    End Sub
    Private Function AdvanceBar() As Date Implements IOTWalkForward.AdvanceBar
        Return moWalkForward.AdvanceBar()
    End Function
    Private Sub DumpTrades(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal sFile As String) Implements IOTWalkForward.DumpTrades
        moWalkForward.DumpTrades(sStrategy, nPeriodicity, nCompression, dStartDate, dEndDate, sFile)
    End Sub
    ''' <summary>
    ''' sErrors is ByRef and passed straight through, so text written by the underlying call lands
    ''' in the caller's variable.
    ''' </summary>
    Private Function PublishStrategyStarted(ByVal sStrategy As String, ByRef sErrors As String) As Boolean Implements IOTWalkForward.PublishStrategyStarted
        Return moWalkForward.PublishStrategyStarted(sStrategy, sErrors)
    End Function
    ''' <summary>
    ''' Only sServerErrors is ByRef; sClientErrors goes in by value.
    ''' </summary>
    Private Function PublishStrategyFinished(ByVal sStrategy As String, ByVal sClientErrors As String, ByRef sServerErrors As String) As Boolean Implements IOTWalkForward.PublishStrategyFinished
        Return moWalkForward.PublishStrategyFinished(sStrategy, sClientErrors, sServerErrors)
    End Function

End Class
