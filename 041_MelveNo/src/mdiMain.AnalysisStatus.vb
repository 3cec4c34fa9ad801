' Implements the process-status callbacks that analysis code uses to show timings, debug text and
' seconds since the last real-time update on the main form's status bar, and to read or set the
' cancelable and canceled flags. Each status update writes to its panel only when the stored panel
' index is zero or more, then refreshes the bar so the text appears while long work is still
' running. Running work polls the canceled getter, which pumps the message queue, so the form
' keeps painting and a Cancel click can set the flag between polls.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTIndicators2016
Imports OTPatternEngine2016
Imports OTGraphs2016
Imports OTReportingEngine2016
Imports ZalneVo
Imports OTUtility2016
Imports OTVotingEngine2016
Imports OTOmniVestAPI2016
Imports OTVBA2016
Imports OTEditor2016
Imports OTProcess2016
Imports OTUIControls2016
Imports OTToolbars2016
Imports OTExchangeMgr2016


Partial Public Class mdiMain

#Region "IOTProcessStatus"
    '*****************************************************************************
    'Analysis Status Interface for ProcessCallback and Analysis Server
    '*****************************************************************************

    Private Sub IOTProcessStatus_AnalyzeTime(ByVal nNumMiliSeconds As Integer) Implements DrasaDex.IOTProcessStatus.AnalyzeTime
        ' Initialize sets this index to -1, so the update is skipped until a panel index of zero
        ' or more is stored; each panel update below uses the same guard.
        If mnAnalyzeTimeID >= 0 Then
            sbStatus.Items.Item(mnAnalyzeTimeID).Text = CStr(nNumMiliSeconds) & " ms"
            ' Refresh repaints the bar at once instead of waiting for the next paint message.
            sbStatus.Refresh()
        End If
    End Sub

    Private Sub IOTProcessStatus_PatternsTime(ByVal nNumMiliSeconds As Integer) Implements DrasaDex.IOTProcessStatus.PatternsTime
        If mnPatternsTimeID >= 0 Then
            sbStatus.Items.Item(mnPatternsTimeID).Text = CStr(nNumMiliSeconds) & " ms"
            sbStatus.Refresh()
        End If
    End Sub

    Private Sub IOTProcessStatus_DebugStats(ByVal sStats As String) Implements DrasaDex.IOTProcessStatus.DebugStats
        If mnDebugStatsID >= 0 Then
            sbStatus.Items.Item(mnDebugStatsID).Text = sStats
            sbStatus.Refresh()
        End If
    End Sub

    Private Property ProcessIsCancelable() As Boolean Implements DrasaDex.IOTProcessStatus.ProcessIsCancelable
        Get
            Return Me.mbProcessIsCancelable
        End Get

        Set(ByVal bCancelable As Boolean)
            ' UpdateRectangle runs only when the value really changes, so repeated sets of the
            ' same value cost nothing; the animation timer reads this flag to choose its fixed
            ' image.
            If Me.mbProcessIsCancelable <> bCancelable Then
                Me.mbProcessIsCancelable = bCancelable
                UpdateRectangle()
            End If
        End Set

    End Property

    Private Property ProcessIsCanceled() As Boolean Implements DrasaDex.IOTProcessStatus.ProcessIsCanceled
        Get
            ' bb is Static, so it keeps the last pump time across calls; it starts at zero, which
            ' makes the first read always pump.
            Static bb As Long
            Dim nElapsed As Single
            Dim b As Long
            b = Now.Ticks
            nElapsed = Math.Abs(b - bb)
            ' Ticks are 100-nanosecond units, so 50 ticks is 5 microseconds, and DoEvents runs at
            ' most once per 50 ticks of polling; Math.Abs also lets a backward clock change
            ' trigger a pump.
            If (nElapsed > 50) Then
                bb = b
                Application.DoEvents()
            End If
            Return Me.mbProcessIsCanceled
        End Get

        Set(ByVal bCancel As Boolean)
            Me.mbProcessIsCanceled = bCancel
            ' Only setting True changes the major status text; clearing the flag leaves the text
            ' as it was.
            If bCancel Then
                Me.ProcessMajor = "Canceling Process"
            End If
        End Set
    End Property

    Private Sub IOTProcessStatus_PauseQueue(ByVal bPause As Boolean) Implements DrasaDex.IOTProcessStatus.PauseQueue
    End Sub

    Private Sub IOTProcessStatus_DoEvents(ByVal bPauseQueue As Boolean) Implements DrasaDex.IOTProcessStatus.DoEvents
    End Sub

    Private Sub IOTProcessStatus_PauseDataServer(ByVal bPause As Boolean) Implements DrasaDex.IOTProcessStatus.PauseDataServer
    End Sub

    Private Sub IOTProcessStatus_RTTimeSinceLastUpdate(ByVal nNumSecond As Integer) Implements DrasaDex.IOTProcessStatus.RTTimeSinceLastUpdate
        If mnRTTimeSinceLastUpdateID >= 0 Then
            sbStatus.Items.Item(mnRTTimeSinceLastUpdateID).Text = CStr(nNumSecond) & " sec"
            sbStatus.Refresh()
        End If
    End Sub

#End Region

    Public Property ProcessIsInError() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ProcessIsInError = mbProcessError
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get

        Set(ByVal bProcessError As Boolean)
            mbProcessError = bProcessError
        End Set
    End Property

    Public Property GameSymbol() As String Implements DrasaDex.IOTProcessStatus.GameSymbol
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' The getter always yields an empty string, and the setter below stores nothing.
                GameSymbol = ""
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get

        Set(ByVal sSymbol As String)
        End Set
    End Property

End Class
