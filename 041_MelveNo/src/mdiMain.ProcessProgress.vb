Imports VB = Microsoft.VisualBasic

Imports MelveNo.Time_Conversion
Imports DrasaDex.ApplicationPaths
Imports DrasaDex.OTSettings
Imports DrasaDex.FileUtilities
Imports DrasaDex.OTError
Imports DrasaDex.Constants
Imports DrasaDex.modOTError

Imports MelveNo.OTCore
Imports DrasaDex
Imports OTVotingEngine2016.OTVotingEngine
Imports MelveNo.OTExchangeMgr
Imports DrasaDex.modUtilities


Partial Public Class mdiMain

    Private Sub CancelProcess() Implements DrasaDex.IOTProcessStatus.CancelProcess
        ' Requests made while no job allows cancelling are dropped; the flag is cleared only when
        ' an outermost job starts.
        If (Me.ProcessIsCancelable) Then
            'A hard flag
            Me.ProcessIsCanceled = True
        End If
    End Sub

    Private Sub ProcessError(ByVal sErrorMessage As String) Implements DrasaDex.IOTProcessStatus.ProcessError
        'Set the cancelable flags
        Me.ProcessIsInError = True
        'Put the error message at the major level
        Me.ProcessMajor = sErrorMessage
        'Set the per cent done minor to done so we get the correct stack depth
        Me.ProcessMinorPercent = 100
        'Log the message in the log file
        Call Log(sErrorMessage)
    End Sub


    'Get and set the main process string
    'sProcessMajor: IN: A string for the current process
    'Returns: The current process string
    Private Property ProcessMajor() As String Implements DrasaDex.IOTProcessStatus.ProcessMajor
        Get
            ProcessMajor = msProcessMajor
        End Get

        Set(ByVal sProcessMajor As String)

            ' Trimmed before comparing, so whitespace-only changes do not repaint.
            sProcessMajor = VB.Trim(sProcessMajor)
            If msProcessMajor <> sProcessMajor Then
                msProcessMajor = sProcessMajor
                ' A negative index means the panel is not on the status bar.
                If mnProcessMajorID >= 0 Then
                    sbStatus.Items(mnProcessMajorID).Text = sProcessMajor
                    sbStatus.Refresh()
                End If
            End If

            ' Logged on every set, even when the text is unchanged.
            If mbProcessLog Then
                If Len(sProcessMajor) > 0 Then
                End If

                Call Log(sProcessMajor)

            End If

        End Set

    End Property


    Private Property ProcessPercent() As Single Implements DrasaDex.IOTProcessStatus.ProcessPercent
        Get
            ProcessPercent = mnProcessMajorPercent
        End Get

        Set(ByVal nProcessMajorPercent As Single)

            ' With no percent panel the stored value is left unchanged too.
            If mnProcessMajorPercentID < 0 Then Exit Property

            ' If the user selected progress divisions > 1 then round their value
            If mnProcessPercentDoneSteps > 1 Then nProcessMajorPercent = CInt(nProcessMajorPercent) \ mnProcessPercentDoneSteps * mnProcessPercentDoneSteps

            ' With 5 steps, 37.8 becomes CInt 38, then 38 \ 5 * 5 = 35, shown as "35.00%".
            If mnProcessMajorPercentID >= 0 Then
                sbStatus.Items(mnProcessMajorPercentID).Text = VB.Format(0.01 * nProcessMajorPercent, "Percent")
            End If
            If mnProcessMajorPercent <> nProcessMajorPercent Then mnProcessMajorPercent = CInt(nProcessMajorPercent)

        End Set
    End Property

    Private Property ProcessMinorPercent() As Single Implements DrasaDex.IOTProcessStatus.ProcessMinorPercent
        Get
            ProcessMinorPercent = mnProcessMinorPercentDone
        End Get

        Set(ByVal nPercentDone As Single)
            ' If the user selected progress divisions > 1 then round their value
            If mnProcessPercentDoneSteps > 1 Then nPercentDone = CInt(nPercentDone) \ mnProcessPercentDoneSteps * mnProcessPercentDoneSteps

            If mnProcessMinorPercentDone <> nPercentDone Then
                Dim sProcessMajor As String

                mnProcessMinorPercentDone = CInt(nPercentDone)
                sProcessMajor = msProcessMajor
                If nPercentDone > 0 Then
                    ProcessMajor = msProcessMajor & " " & "(" & VB.Format(mnProcessMinorPercentDone, "") & "%)"
                    ' Restores the base text so the percent suffix never builds up in
                    ' msProcessMajor; "Loading" at 40 shows "Loading (40%)" but keeps "Loading".
                    msProcessMajor = sProcessMajor
                Else
                    ' Clearing first makes the setter see a change, so the base text is redrawn
                    ' without the old suffix.
                    msProcessMajor = ""
                    ProcessMajor = sProcessMajor
                End If
            End If

        End Set
    End Property


    'Queries or sets if the process has completed
    Private Property ProcessIsDone() As Boolean Implements DrasaDex.IOTProcessStatus.ProcessIsDone
        Get
            ProcessIsDone = mbProcessIsDone
        End Get
        Set(ByVal bIsDone As Boolean)
            Try
                'Determine whether we are starting or have finished a process
                If bIsDone Then
                    'Process is ending, so pop the process stack
                    If ProcessStackPop() Then
                        'Reset the flags as we are at the outer process level so no process should be going on
                        mbProcessIsDone = True
                        ProcessMajor = ""
                        ProcessPercent = 0
                        ProcessMinorPercent = 0
                        ProcessIsCancelable = False
                        ' A cancel outranks an error; on error neither end message is set.
                        If ProcessIsCanceled Then
                            ProcessMajor = "Process Canceled"
                        Else
                            If Not ProcessIsInError Then
                                ProcessMajor = "Process Completed"
                            End If
                        End If
                        If mbProcessChartsWhenDone Then
                            ' Cleared before posting so each request reloads the charts once; the
                            ' posted message is handled after this setter returns.
                            mbProcessChartsWhenDone = False
                            Call PostMessage(Me.Handle.ToInt32, WM_RELOADCHARTS, 0, 0)
                        End If
                    End If
                Else
                    ' Only the outermost start resets the flags; a nested start keeps the outer
                    ' job's cancel and error state.
                    If mnProcessStackDepth = 0 Then
                        mbProcessIsDone = False
                        'Reset the flags as we are at the outer process level so a new process can start
                        ProcessIsCancelable = True
                        ProcessIsCanceled = False
                        ProcessIsInError = False
                        ProcessMajor = ""
                    End If
                    ' Pushed after the depth check so the check sees the depth from before this
                    ' process began.
                    ProcessStackPush()
                End If
            Finally
            End Try
        End Set
    End Property

End Class
