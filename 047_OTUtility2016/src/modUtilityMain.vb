' Declares project name constants and the Public fields this code shares as global state: service
' interfaces, a profile, tracing objects and flags. Only two fields are created here, a
' frmThreadSynch instance and an unsignaled ManualResetEvent, when the module is first
' initialized. Every other object field starts as Nothing, and the Boolean and Integer fields
' start at False and 0, until some code assigns them.
Option Explicit On


Public Module modUtilityMain

    Friend Const PROJECT_NAME As String = "Utility"
    Friend Const PROJECT_NAME_SHORT As String = "Utility"
    Friend Const PROJECT_NAMESPACE As String = "OTUtility2016"

    Public goGlobals As CGlobals
    Public gfrmThreadSynch As New frmThreadSynch

    Public goVote As IStrategyManager
    Public goTradePeriodMgr As ITradePeriodMgr

    ''' <summary>
    ''' Threads calling WaitOne block until Set is called; the event then stays signaled for all
    ''' waiters until Reset.
    ''' </summary>
    Public goCheckEntitlementsFinished As New System.Threading.ManualResetEvent(False)

    Public goProfileIni As CIni
    Public goProfile As CProfile
    Public goIDataServer As DrasaDex.IDataServer
    Public gbAutoTesting As Boolean
    Public gnInternetTimeOut As Integer
    Public goWorld As DrasaDex.IWorld
    Public goBrokerManager As DrasaDex.IBrokerManager
    Public goAlertManager As DrasaDex.IAlertManager
    Public goMainWindow As DrasaDex.IWindowInfo
    Public goChartTemplateManager As DrasaDex.IChartTemplateManager
    Public goEasySetupManager As DrasaDex.IEasySetupManager
    Public goDynamicTrendManager As DrasaDex.IDynamicTrendManager
    Public goOmniDataDownload As DrasaDex.IOmniDataDownload
    Public goOmniDataBatchDownload As DrasaDex.IOmniDataBatchDownload
    Public goOptionsDataManager As DrasaDex.IOptionsDataManager
    Public goOmniScans As DrasaDex.IOmniScans
    Public goDSSManager As DrasaDex.IDSSManager
    Public goMarketScans As DrasaDex.IMarketScans
    Public goStrategyRunnerManager As DrasaDex.IStrategyRunnerManager
    Public goOTProcessCallback As DrasaDex.IOTProcessCallback
    Public goEventProcessingManager As CEventProcessingManager
    Public goRTTracing As CTracing
    Public goOptionsDataTracing As CTracing

End Module
