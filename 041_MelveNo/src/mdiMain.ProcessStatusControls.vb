' Exposes the MDI parent form's size, cursor, timers, menus and status bar through the
' IOTProcessStatus interface, so that code holding only that interface can read and change them.
' Every getter reads one value inside a Try block whose Catch filter passes the current exception
' pointers to FilterNativeException. When the filter accepts, LogError records the managed stack
' trace followed by the native details, and the getter returns its type's default: 0, False or the
' enum's zero value. When the filter declines, the exception keeps propagating to the caller.
' Setters assign straight to the control with no handler, so their failures always reach the
' caller.
Imports System.Runtime.InteropServices
Imports DrasaDex

Partial Class mdiMain

#Region "IOTProcessStatus Interface"
    ''' <summary>
    ''' Reports the form's outer width. The Integer from Width is widened to Single, so a form 1024
    ''' pixels wide yields 1024.0.
    ''' </summary>
    Public ReadOnly Property MDIScaleWidth() As Single Implements IOTProcessStatus.MDIScaleWidth
        Get
            ' Starts empty. If the filter adds nothing, the logged text ends with the native
            ' header and nothing after it.
            Dim sNativeExceptionInfo As String = String.Empty
            Dim dSW As Single

            Try

                ' This is the only step inside the Try. A failure here leaves dSW at its initial
                ' 0.
                dSW = Me.Width

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                ' VB fills Err from the exception when a Catch block is entered, so Err.Number and
                ' Err.Description describe excp. The native text is appended after two blank lines
                ' and a header so it can be told apart from the managed stack. The trailing False
                ' is passed the same way in every handler in this region.
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            ' If the filter accepted an exception, this returns 0. Callers cannot tell a failed
            ' read from a zero width.
            Return dSW

        End Get
    End Property
    ''' <summary>
    ''' Mirrors MDIScaleWidth, using the form's outer Height instead of its width.
    ''' </summary>
    Public ReadOnly Property MDIScaleHeight() As Single Implements IOTProcessStatus.MDIScaleHeight
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim dSH As Single

            Try

                ' Integer widened to Single. It stays 0 if the read fails and the filter accepts.
                dSH = Me.Height

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            ' A zero result may mean either a real zero height or a logged failure.
            Return dSH

        End Get
    End Property
    ''' <summary>
    ''' Translates between the form's Cursor and the interface's enuMousePointers values using the
    ''' shared conversion helpers on frmBase. A get after a set returns whatever
    ''' ConvertCursorToMousePointer maps the stored cursor back to, which depends on those helpers.
    ''' </summary>
    Public Property MousePointer() As enuMousePointers Implements IOTProcessStatus.MousePointer
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim nMP As enuMousePointers

            Try

                ' Only the conversion and the Cursor read are guarded. On a logged failure nMP
                ' keeps the enum's zero value.
                nMP = frmBase.ConvertCursorToMousePointer(Me.Cursor)

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return nMP

        End Get
        Set(ByVal nMousePointer As enuMousePointers)
            ' Not wrapped in a handler, so an exception from ConvertMousePointerToCursor or from
            ' the assignment goes straight to the caller.
            Me.Cursor = frmBase.ConvertMousePointerToCursor(nMousePointer)
        End Set
    End Property
    ''' <summary>
    ''' Each tmr*Enabled and tmr*Interval pair below applies the same guarded-get, unguarded-set
    ''' pattern to one named timer on this form. Writing Enabled starts or stops that timer.
    ''' </summary>
    Public Property tmrAnimationEnabled() As Boolean Implements IOTProcessStatus.tmrAnimationEnabled
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bNV As Boolean

            Try

                ' On a logged failure bNV stays False, so a failed read looks like a stopped
                ' timer.
                bNV = Me.tmrAnimation.Enabled

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return bNV

        End Get
        Set(ByVal bEnabled As Boolean)
            ' Assigns directly. The timer's own rules decide what happens when a timer that is
            ' already running is enabled again.
            Me.tmrAnimation.Enabled = bEnabled
        End Set
    End Property
    ''' <summary>
    ''' The interval is passed through unchanged, with no range check at this layer.
    ''' </summary>
    Public Property tmrAnimationInterval() As Integer Implements IOTProcessStatus.tmrAnimationInterval
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim nNV As Integer

            Try

                ' A failed read that the filter accepts returns 0.
                nNV = Me.tmrAnimation.Interval

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return nNV

        End Get
        Set(ByVal nInterval As Integer)
            ' Any value is handed straight to the timer. Out-of-range values are handled, or
            ' rejected, by the timer itself.
            Me.tmrAnimation.Interval = nInterval
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as tmrAnimationEnabled, but for tmrGame.
    ''' </summary>
    Public Property tmrGameEnabled() As Boolean Implements IOTProcessStatus.tmrGameEnabled
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bNV As Boolean

            Try

                ' Stays False if the read fails and the filter accepts.
                bNV = Me.tmrGame.Enabled

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return bNV

        End Get
        Set(ByVal bEnabled As Boolean)
            ' Starts or stops tmrGame with no guard.
            Me.tmrGame.Enabled = bEnabled
        End Set
    End Property
    ''' <summary>
    ''' Exposes tmrGame's Interval.
    ''' </summary>
    Public Property tmrGameInterval() As Integer Implements IOTProcessStatus.tmrGameInterval
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim nNV As Integer

            Try

                nNV = Me.tmrGame.Interval

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return nNV

        End Get
        Set(ByVal nInterval As Integer)
            ' Any exception from the timer reaches the caller.
            Me.tmrGame.Interval = nInterval
        End Set
    End Property
    ''' <summary>
    ''' Same pattern, applied to tmrPeriodicTasks.
    ''' </summary>
    Public Property tmrPeriodicTasksEnabled() As Boolean Implements IOTProcessStatus.tmrPeriodicTasksEnabled
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bNV As Boolean

            Try

                bNV = Me.tmrPeriodicTasks.Enabled

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return bNV

        End Get
        Set(ByVal bEnabled As Boolean)
            ' Toggles tmrPeriodicTasks directly.
            Me.tmrPeriodicTasks.Enabled = bEnabled
        End Set
    End Property
    ''' <summary>
    ''' Exposes tmrPeriodicTasks' Interval.
    ''' </summary>
    Public Property tmrPeriodicTasksInterval() As Integer Implements IOTProcessStatus.tmrPeriodicTasksInterval
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim nNV As Integer

            Try

                nNV = Me.tmrPeriodicTasks.Interval

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return nNV

        End Get
        Set(ByVal nInterval As Integer)
            ' Any value is passed straight through.
            Me.tmrPeriodicTasks.Interval = nInterval
        End Set
    End Property
    ''' <summary>
    ''' Same pattern, applied to tmrProcessCmds.
    ''' </summary>
    Public Property tmrProcessCmdsEnabled() As Boolean Implements IOTProcessStatus.tmrProcessCmdsEnabled
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bNV As Boolean

            Try

                bNV = Me.tmrProcessCmds.Enabled

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return bNV

        End Get
        Set(ByVal bEnabled As Boolean)
            ' Toggles tmrProcessCmds directly.
            Me.tmrProcessCmds.Enabled = bEnabled
        End Set
    End Property
    ''' <summary>
    ''' Exposes tmrProcessCmds' Interval.
    ''' </summary>
    Public Property tmrProcessCmdsInterval() As Integer Implements IOTProcessStatus.tmrProcessCmdsInterval
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim nNV As Integer

            Try

                nNV = Me.tmrProcessCmds.Interval

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return nNV

        End Get
        Set(ByVal nInterval As Integer)
            ' Any value is passed straight through.
            Me.tmrProcessCmds.Interval = nInterval
        End Set
    End Property
    ''' <summary>
    ''' Same pattern, applied to tmrProcessSymbol.
    ''' </summary>
    Public Property tmrProcessSymbolEnabled() As Boolean Implements IOTProcessStatus.tmrProcessSymbolEnabled
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bNV As Boolean

            Try

                bNV = Me.tmrProcessSymbol.Enabled

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return bNV

        End Get
        Set(ByVal bEnabled As Boolean)
            ' Toggles tmrProcessSymbol directly.
            Me.tmrProcessSymbol.Enabled = bEnabled
        End Set
    End Property
    ''' <summary>
    ''' Exposes tmrProcessSymbol' Interval.
    ''' </summary>
    Public Property tmrProcessSymbolInterval() As Integer Implements IOTProcessStatus.tmrProcessSymbolInterval
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim nNV As Integer

            Try

                nNV = Me.tmrProcessSymbol.Interval

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return nNV

        End Get
        Set(ByVal nInterval As Integer)
            ' Any value is passed straight through.
            Me.tmrProcessSymbol.Interval = nInterval
        End Set
    End Property
    ''' <summary>
    ''' Same pattern, applied to tmrSimulationMode.
    ''' </summary>
    Public Property tmrSimulationModeEnabled() As Boolean Implements IOTProcessStatus.tmrSimulationModeEnabled
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bNV As Boolean

            Try

                bNV = Me.tmrSimulationMode.Enabled

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return bNV

        End Get
        Set(ByVal bEnabled As Boolean)
            ' Toggles tmrSimulationMode directly.
            Me.tmrSimulationMode.Enabled = bEnabled
        End Set
    End Property
    ''' <summary>
    ''' Exposes tmrSimulationMode's Interval.
    ''' </summary>
    Public Property tmrSimulationModeInterval() As Integer Implements IOTProcessStatus.tmrSimulationModeInterval
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim nNV As Integer

            Try

                nNV = Me.tmrSimulationMode.Interval

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return nNV

        End Get
        Set(ByVal nInterval As Integer)
            ' Any value is passed straight through.
            Me.tmrSimulationMode.Interval = nInterval
        End Set
    End Property
    ''' <summary>
    ''' Same pattern, applied to tmrTesting. That timer also carries an integer in its Tag, exposed
    ''' by tmrTestingTag.
    ''' </summary>
    Public Property tmrTestingEnabled() As Boolean Implements IOTProcessStatus.tmrTestingEnabled
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bNV As Boolean

            Try

                bNV = Me.tmrTesting.Enabled

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return bNV

        End Get
        Set(ByVal bEnabled As Boolean)
            ' Toggles tmrTesting directly.
            Me.tmrTesting.Enabled = bEnabled
        End Set
    End Property
    ''' <summary>
    ''' Exposes tmrTesting's Interval.
    ''' </summary>
    Public Property tmrTestingInterval() As Integer Implements IOTProcessStatus.tmrTestingInterval
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim nNV As Integer

            Try

                nNV = Me.tmrTesting.Interval

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return nNV

        End Get
        Set(ByVal nInterval As Integer)
            ' Any value is passed straight through.
            Me.tmrTesting.Interval = nInterval
        End Set
    End Property
    ''' <summary>
    ''' Stores and reads back an Integer in tmrTesting's Object-typed Tag, so callers can keep a
    ''' number with that timer.
    ''' </summary>
    Public Property tmrTestingTag() As Integer Implements IOTProcessStatus.tmrTestingTag
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim nNV As Integer

            Try

                ' CInt turns an unset (Nothing) Tag into 0. A Tag holding text that cannot
                ' convert, such as "abc", raises an InvalidCastException, which goes to the filter
                ' and, if accepted, also yields 0.
                nNV = CInt(Me.tmrTesting.Tag)

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return nNV

        End Get
        Set(ByVal nTag As Integer)
            ' Stores the Integer boxed in Tag, so the CInt in the getter reads back the same
            ' number. For example, setting 3 then getting returns 3.
            Me.tmrTesting.Tag = nTag
        End Set
    End Property
    ''' <summary>
    ''' Same pattern, applied to tmrTestVisibleDelay.
    ''' </summary>
    Public Property tmrTestVisibleDelayEnabled() As Boolean Implements IOTProcessStatus.tmrTestVisibleDelayEnabled
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bNV As Boolean

            Try

                bNV = Me.tmrTestVisibleDelay.Enabled

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return bNV

        End Get
        Set(ByVal bEnabled As Boolean)
            ' Toggles tmrTestVisibleDelay directly.
            Me.tmrTestVisibleDelay.Enabled = bEnabled
        End Set
    End Property
    ''' <summary>
    ''' Exposes tmrTestVisibleDelay's Interval.
    ''' </summary>
    Public Property tmrTestVisibleDelayInterval() As Integer Implements IOTProcessStatus.tmrTestVisibleDelayInterval
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim nNV As Integer

            Try

                nNV = Me.tmrTestVisibleDelay.Interval

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return nNV

        End Get
        Set(ByVal nInterval As Integer)
            ' Any value is passed straight through.
            Me.tmrTestVisibleDelay.Interval = nInterval
        End Set
    End Property
    ''' <summary>
    ''' The mnu* members switch menu items on this form. The *Enabled ones control whether an item
    ''' can be used, and the *Visible ones control whether it is shown at all.
    ''' </summary>
    Public Property mnuFileEnabled() As Boolean Implements IOTProcessStatus.mnuFileEnabled
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bNV As Boolean

            Try

                ' On a logged failure bNV stays False, so the File menu reads as disabled.
                bNV = Me.mnuFile.Enabled

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return bNV

        End Get
        Set(ByVal bEnabled As Boolean)
            ' Unguarded. Disabling the item leaves its visibility unchanged.
            Me.mnuFile.Enabled = bEnabled
        End Set
    End Property
    ''' <summary>
    ''' The interface member is named mnuWindowEnabled, but both the get and the set work on the
    ''' control mnuWindows.
    ''' </summary>
    Public Property mnuWindowEnabled() As Boolean Implements IOTProcessStatus.mnuWindowEnabled
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bNV As Boolean

            Try

                ' Reads the Enabled flag of mnuWindows.
                bNV = Me.mnuWindows.Enabled

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return bNV

        End Get
        Set(ByVal bEnabled As Boolean)
            ' Writes the same control the getter reads, so a set followed by a get stays
            ' consistent.
            Me.mnuWindows.Enabled = bEnabled
        End Set
    End Property
    ''' <summary>
    ''' Exposes the Mode menu's Enabled flag using the same pattern.
    ''' </summary>
    Public Property mnuModeEnabled() As Boolean Implements IOTProcessStatus.mnuModeEnabled
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bNV As Boolean

            Try

                bNV = Me.mnuMode.Enabled

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return bNV

        End Get
        Set(ByVal bEnabled As Boolean)
            ' Enables or disables mnuMode with no handler.
            Me.mnuMode.Enabled = bEnabled
        End Set
    End Property
    ''' <summary>
    ''' Controls whether the Test menu is shown, as opposed to whether it is enabled.
    ''' </summary>
    Public Property mnuTestVisible() As Boolean Implements IOTProcessStatus.mnuTestVisible
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bNV As Boolean

            Try

                ' Stays False on a logged failure, so the menu then reads as hidden.
                bNV = Me.mnuTest.Visible

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return bNV

        End Get
        Set(ByVal bVisible As Boolean)
            ' Shows or hides mnuTest directly.
            Me.mnuTest.Visible = bVisible
        End Set
    End Property
    ''' <summary>
    ''' Controls whether the Debug menu is shown.
    ''' </summary>
    Public Property mnuDebugVisible() As Boolean Implements IOTProcessStatus.mnuDebugVisible
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bNV As Boolean

            Try

                bNV = Me.mnuDebug.Visible

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return bNV

        End Get
        Set(ByVal bVisible As Boolean)
            ' Shows or hides mnuDebug directly.
            Me.mnuDebug.Visible = bVisible
        End Set
    End Property
    ''' <summary>
    ''' Controls whether the Strategy Finder menu is shown.
    ''' </summary>
    Public Property mnuStrategyFinderVisible() As Boolean Implements IOTProcessStatus.mnuStrategyFinderVisible
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bNV As Boolean

            Try

                bNV = Me.mnuStrategyFinder.Visible

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            Return bNV

        End Get
        Set(ByVal bVisible As Boolean)
            ' Shows or hides mnuStrategyFinder directly.
            Me.mnuStrategyFinder.Visible = bVisible
        End Set
    End Property
    ''' <summary>
    ''' Reports the status bar's height as a Single. Together with SBTop it gives the bar's bottom
    ''' edge; for example, a Top of 500 and a Height of 22 put the bottom at 522.
    ''' </summary>
    Public ReadOnly Property SBHeight() As Single Implements IOTProcessStatus.SBHeight
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim nNV As Single

            Try

                ' Widened from the control's Integer Height. It stays 0 on a logged failure.
                nNV = Me.sbStatus.Height

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            ' A zero result may be a real zero height or a failed read that was logged.
            Return nNV

        End Get
    End Property
    ''' <summary>
    ''' Reports the status bar's Top coordinate, as given by sbStatus.Top, converted to Single.
    ''' </summary>
    Public ReadOnly Property SBTop() As Single Implements IOTProcessStatus.SBTop
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim nNV As Single

            Try

                ' Same guarded read as SBHeight. It stays 0 if the filter accepts an exception.
                nNV = Me.sbStatus.Top

            Catch excp As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(excp, Err.Number, Err.Description, _
                excp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
            ' As with the other getters, the default 0 comes back after a logged failure, so a
            ' caller cannot tell it apart from a bar at the top edge.
            Return nNV

        End Get
    End Property
#End Region

End Class
