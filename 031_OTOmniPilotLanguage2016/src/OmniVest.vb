#Region "Imports..."

Imports System.Runtime.InteropServices

Imports DrasaDex
Imports OTUtility2016
Imports OTBrokerageEngine2016
Imports OTEditor2016

#End Region

Public Class OmniVest

#Region "Definitions..."
    ''' <summary>
    ''' The attribute is needed because a public name starting with an underscore is not
    ''' CLS-compliant.
    ''' </summary>
    <CLSCompliant(False)>
    Public Const _CATEGORY As String = "OmniVest"
    Private Const _NAMESPACE As String = "OmniVest"
#End Region

#Region "Interfaces..."

#Region "Using functions..."

#Region "PublishStrategyStarted"
    ''' <summary>
    ''' Use for walk forward analysis
    ''' </summary>
    ''' <param name="sStrategy">Strategy name</param>
    ''' <param name="sErrors">On return includes the error message(s)</param>
    ''' <returns>True on success. On error, False with sErrors containing the error</returns>
    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("PublishStrategyStarted", "", _NAMESPACE, "", "", "", Editor.CProperty.enuLongsShorts.enuShort, _NAMESPACE)>
    Public Shared Function PublishStrategyStarted(ByVal sStrategy As String, ByRef sErrors As String) As Boolean
        Const sPROCEDURE As String = "PublishStrategyStarted"
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If OTStarted() = False Then
                sErrors = TL("Cannot call PublishStrategyStarted, without starting OT!. Call StartOT() first!")
                _LogActionOP(sErrors, _CMisc.enuLogImportance.enuCritical)
                Return False
            End If

            ' The result is kept here and returned only after the signal queue is empty,
            ' whether it is True or False.
            Dim bResult As Boolean = goWalkForward.PublishStrategyStarted(sStrategy, sErrors)

            'Need the datasets - wait for this one to get processed completely so we don't run into puts/gets of portfolios that do not exist yet at backend
            While Not goSignalWatch Is Nothing AndAlso goSignalWatch.CommandCount > 0

                ' Polls every 100 ms and stops only when goSignalWatch is Nothing or its
                ' CommandCount reaches zero.
                System.Threading.Thread.Sleep(100)
                ' DoEvents runs pending window messages between polls, so the calling thread
                ' keeps handling UI work while it waits.
                Application.DoEvents()

            End While

            PublishStrategyStarted = bResult

            Exit Function
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' This runs only when the filter accepts the exception, and the function then
            ' returns its default, False. sNativeExceptionInfo, passed to the filter, is added to the log
            ' under the native-exception heading.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function
#End Region

#Region "PublishStrategyFinished"
    ''' <summary>
    ''' Use for walk forward analysis
    ''' </summary>
    ''' <param name="sStrategy">Strategy name</param>
    ''' <param name="sClientErrors">Client errors encountered during publishing </param>
    ''' <param name="sServerErrors">On success empty or includes warnings. Not empty with a failed publishing attempt</param>
    ''' <returns>True on success. On error, False with sClientErrors containing the error</returns>
    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("PublishStrategyFinished", "", _NAMESPACE, "", "", "", Editor.CProperty.enuLongsShorts.enuShort, _NAMESPACE)>
    Public Shared Function PublishStrategyFinished(ByVal sStrategy As String, ByVal sClientErrors As String, ByRef sServerErrors As String) As Boolean
        Const sPROCEDURE As String = "PublishStrategyFinished"
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If OTStarted() = False Then
                ' Here the message is only logged, and neither error argument is set.
                _LogActionOP(TL("Cannot call PublishStrategyFinished, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                Return False
            End If

            Dim bResult As Boolean = goWalkForward.PublishStrategyFinished(sStrategy, sClientErrors, sServerErrors)

            'Need the datasets - wait for this one to get processed completely so we don't run into puts/gets of portfolios that do not exist yet at backend
            While Not goSignalWatch Is Nothing AndAlso goSignalWatch.CommandCount > 0

                ' Same wait as in PublishStrategyStarted, so portfolios exist at the backend
                ' before the caller goes on.
                System.Threading.Thread.Sleep(100)
                Application.DoEvents()

            End While

            PublishStrategyFinished = bResult

            Exit Function
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function
#End Region

#End Region


#End Region

#Region "Implementations..."


#End Region

End Class
