' Keeps a stack of mouse pointer states and shows whichever is on top on an attached form and on
' every registered callback. Slot 0 holds the base pointer. HourGlass, Busy, the Pointer setter
' and the MouseIcon setter each push a new entry, done pops one, and Reset drops straight back to
' the base. Each push must be paired with a later done call, or the pushed pointer stays visible.
' UpdateMouse is the single place where the top entry is applied to the form and sent to the
' callbacks. The IOTProcessStatus members are part of the class too, and GameSymbol is the only
' one that keeps a value.
Option Strict On
Option Explicit On

Imports DrasaDex

<ComClass("A9BF1C61-F841-4640-B877-59D463A3A7E2", "17A58F67-F70F-4014-AB44-9C62156F692C")> _
Partial Public Class CBusy
    Implements INSMouse
    Implements IOTProcessStatus

    Private Const TIMEOUT As Integer = 30000
    ''' <summary>
    ''' The array is sized MAX_DEPTH, so it has 501 slots (0 to 500). Every push checks mnIndex &lt;
    ''' MAX_DEPTH, so once index 500 is reached further pushes are silently ignored.
    ''' </summary>
    Private Const MAX_DEPTH As Integer = 500

    ''' <summary>
    ''' One stack entry. icMouseIcon is only set together with enuCustom by the MouseIcon setter,
    ''' and done clears it when the entry is popped.
    ''' </summary>
    Private Structure MouseType
        Public nMousePointer As enuMousePointers
        Public icMouseIcon As System.Windows.Forms.Cursor
    End Structure

    Private mfrmMouseForm As INSMouseForm
    ''' <summary>
    ''' Index of the top stack entry. 0 means nothing has been pushed, which is exactly what IsBusy
    ''' tests.
    ''' </summary>
    Dim mnIndex As Integer
    Dim maMouse() As MouseType
    Dim mbDragging As Boolean
    Dim mbDropSupported As Boolean
    ''' <summary>
    ''' Callbacks keyed by caller-chosen strings. A SortedList keeps them in key order, so
    ''' UpdateMouse notifies them in that order.
    ''' </summary>
    Private mcolCBObjects As SortedList(Of String, INSMouseCB)
    Private msGameSymbol As String

    Public Sub New()
        ReDim maMouse(MAX_DEPTH)
        mcolCBObjects = New SortedList(Of String, INSMouseCB)
    End Sub

    ''' <summary>
    ''' Applies maMouse(mnIndex) to the form, then sends its pointer to every callback. It runs
    ''' after each push and pop, and after a base change when nothing is pushed.
    ''' </summary>
    Private Sub UpdateMouse()
        With maMouse(mnIndex)
            If Not mfrmMouseForm Is Nothing Then
                ' Comparing first means the form's MousePointer is only assigned when the value
                ' actually changes.
                If mfrmMouseForm.MousePointer <> .nMousePointer Then mfrmMouseForm.MousePointer = .nMousePointer
                If .nMousePointer = enuMousePointers.enuCustom Then
                    If mfrmMouseForm.MouseIcon Is .icMouseIcon Then
                    Else

                    End If
                End If
            End If

            If mnIndex = 0 Then
                If Not mfrmMouseForm Is Nothing Then mfrmMouseForm.MousePointer = maMouse(0).nMousePointer
            End If

            ' Callbacks are notified even when no form is attached, and even when the pointer did
            ' not change.
            For Each cb In mcolCBObjects.Values
                cb.UpdatePointer(maMouse(mnIndex).nMousePointer)
            Next

        End With
    End Sub

    ''' <summary>
    ''' Slot 0 is the pointer shown when the stack is empty.
    ''' </summary>
    Public Property DefaultMousePointer() As enuMousePointers Implements INSMouse.DefaultMousePointer
        Get
            Dim sNativeStack As String = String.Empty
            Try
                DefaultMousePointer = maMouse(0).nMousePointer
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                ' The When filter runs before the stack unwinds and is given sNativeStack, which
                ' is then added to the logged text. Exceptions the filter rejects are not caught
                ' here and propagate to the caller.
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal nPointer As enuMousePointers)
            maMouse(0).nMousePointer = nPointer
            ' While entries are pushed, the new base is only stored. It shows once done unwinds
            ' the stack back to index 0.
            If mnIndex = 0 Then UpdateMouse()
        End Set
    End Property

    ''' <summary>
    ''' Resets the index and slot 0 in one step instead of popping. Entries above 0 are left as they
    ''' are and are overwritten by the next push. Reset sets the form directly and does not call
    ''' UpdateMouse, so callbacks are not told about the reset.
    ''' </summary>
    Public Sub Reset() Implements INSMouse.Reset
        Dim sNativeStack As String = String.Empty
        Try
            mnIndex = 0
            maMouse(0).nMousePointer = enuMousePointers.enuDefault
            If Not mfrmMouseForm Is Nothing Then
                mfrmMouseForm.MousePointer = enuMousePointers.enuDefault
            End If
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    Public Sub done() Implements INSMouse.Done
        Dim sNativeStack As String = String.Empty
        Try
            If mnIndex > 0 Then
                ' Dropping the Cursor reference of the popped slot keeps an old custom icon from
                ' being held until that slot is reused.
                maMouse(mnIndex).icMouseIcon = Nothing
                mnIndex = mnIndex - 1
            End If

            ' This runs even when mnIndex was already 0, so an extra done call just re-applies the
            ' base pointer and notifies the callbacks again.
            UpdateMouse()
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same as HourGlass, but it adds a filtered catch around the call.
    ''' </summary>
    Public Sub Busy() Implements INSMouse.Busy
        Dim sNativeStack As String = String.Empty
        Try
            HourGlass()
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    Public ReadOnly Property IsBusy() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                IsBusy = mnIndex > 0
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Pushes an hourglass entry. For example, calling it from index 2 moves to index 3 and shows
    ''' enuHourGlass until done returns to index 2.
    ''' </summary>
    Public Sub HourGlass() Implements INSMouse.HourGlass
        Dim sNativeStack As String = String.Empty
        Try
            If mnIndex < MAX_DEPTH Then
                mnIndex = mnIndex + 1

                maMouse(mnIndex).nMousePointer = enuMousePointers.enuHourGlass
                UpdateMouse()
            End If
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Reading returns the pointer currently on top. Assigning does not replace that pointer; it
    ''' pushes a new entry, so every assignment needs a matching done call.
    ''' </summary>
    Public Property Pointer() As enuMousePointers Implements INSMouse.Pointer
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Pointer = maMouse(mnIndex).nMousePointer
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal nMousePointer As enuMousePointers)
            ' Unlike the getter, this setter and the ones below have no catch, so exceptions reach
            ' the caller.
            If mnIndex < MAX_DEPTH Then
                mnIndex = mnIndex + 1

                maMouse(mnIndex).nMousePointer = nMousePointer
                UpdateMouse()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reading returns the top entry's icon, which is Nothing unless that entry was pushed by this
    ''' setter.
    ''' </summary>
    Public Property MouseIcon() As System.Windows.Forms.Cursor Implements INSMouse.MouseIcon
        Get
            Dim sNativeStack As String = String.Empty
            Try
                MouseIcon = maMouse(mnIndex).icMouseIcon
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal oIcon As System.Windows.Forms.Cursor)
            ' Pushes an enuCustom entry that carries the given cursor. It is popped by done like
            ' any other push.
            If mnIndex < MAX_DEPTH Then
                mnIndex = mnIndex + 1

                maMouse(mnIndex).nMousePointer = enuMousePointers.enuCustom
                maMouse(mnIndex).icMouseIcon = oIcon
                UpdateMouse()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only a stored flag. No other member of the class reads it.
    ''' </summary>
    Public Property Dragging() As Boolean Implements INSMouse.Dragging
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Dragging = mbDragging
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal bDragging As Boolean)
            mbDragging = bDragging
        End Set
    End Property

    Public Property DropSupported() As Boolean Implements INSMouse.DropSupported
        Get
            Dim sNativeStack As String = String.Empty
            Try
                DropSupported = mbDropSupported
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal bDropSupported As Boolean)
            mbDropSupported = bDropSupported
        End Set
    End Property

    ''' <summary>
    ''' The form is not refreshed when it is assigned. The current top pointer reaches it at the
    ''' next UpdateMouse call.
    ''' </summary>
    Public Property MouseForm() As INSMouseForm
        Get
            Dim sNativeStack As String = String.Empty
            Try
                MouseForm = mfrmMouseForm
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal frmForm As INSMouseForm)
            mfrmMouseForm = frmForm
        End Set
    End Property

    ''' <summary>
    ''' When the key is already registered, the first callback is kept and the new one is ignored,
    ''' so a caller cannot replace a callback without calling RemoveNotify first.
    ''' </summary>
    Public Sub AddNotify(ByVal oMouseCB As INSMouseCB, ByVal sKey As String) Implements INSMouse.AddNotify
        Dim sNativeStack As String = String.Empty
        Try
            If mcolCBObjects.ContainsKey(sKey) Then
                ' Must already exist

            Else
                mcolCBObjects.Add(sKey, oMouseCB)
            End If
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Removing a key that is not registered does nothing.
    ''' </summary>
    Public Sub RemoveNotify(ByVal sKey As String) Implements INSMouse.RemoveNotify
        Dim sNativeStack As String = String.Empty
        Try
            If mcolCBObjects.ContainsKey(sKey) Then
                mcolCBObjects.Remove(sKey)
            Else
                ' Didn't exist
            End If
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Releases the form and all callbacks, but the pointer stack and its index stay as they are.
    ''' </summary>
    Public Sub Dispose() Implements INSMouse.Dispose
        mfrmMouseForm = Nothing
        mcolCBObjects.Clear()
    End Sub

#Region " IOTProcessStatus Members "

    Private Sub AnalyzeTime(ByVal nNumMiliSeconds As Integer) Implements IOTProcessStatus.AnalyzeTime

    End Sub

    Private Sub PatternsTime(ByVal nNumMiliSeconds As Integer) Implements IOTProcessStatus.PatternsTime

    End Sub

    Private Sub CancelProcess() Implements IOTProcessStatus.CancelProcess

    End Sub

    Private Sub DebugStats(ByVal sStats As String) Implements IOTProcessStatus.DebugStats

    End Sub

    Private Sub ProcessError(ByVal sErrorMessage As String) Implements IOTProcessStatus.ProcessError

    End Sub

    ''' <summary>
    ''' The getter goes through ProcessIsCancelableGet, which assigns Nothing to a Boolean result
    ''' and so returns False. The setter's value is not stored. The Canceled, Done and MinorPercent
    ''' pairs below work the same way, returning False or 0.
    ''' </summary>
    Private Property ProcessIsCancelable() As Boolean Implements IOTProcessStatus.ProcessIsCancelable
        Get
            Return ProcessIsCancelableGet()
        End Get
        Set(ByVal value As Boolean)
            ProcessIsCancelableSet(value)
        End Set
    End Property
    Private Function ProcessIsCancelableGet() As Boolean
        ProcessIsCancelableGet = Nothing
    End Function
    Private Sub ProcessIsCancelableSet(ByVal bCancelable As Boolean)

    End Sub

    Private Property ProcessIsCanceled() As Boolean Implements IOTProcessStatus.ProcessIsCanceled
        Get
            Return ProcessIsCanceledGet()
        End Get
        Set(ByVal value As Boolean)
            ProcessIsCanceledSet(value)
        End Set
    End Property
    Private Function ProcessIsCanceledGet() As Boolean
        ProcessIsCanceledGet = Nothing
    End Function
    Private Sub ProcessIsCanceledSet(ByVal bCancelled As Boolean)

    End Sub

    Private Property ProcessIsDone() As Boolean Implements IOTProcessStatus.ProcessIsDone
        Get
            Return ProcessIsDoneGet()
        End Get
        Set(ByVal value As Boolean)
            ProcessIsDoneSet(value)
        End Set
    End Property
    Private Function ProcessIsDoneGet() As Boolean
        ProcessIsDoneGet = Nothing
    End Function
    Private Sub ProcessIsDoneSet(ByVal bDone As Boolean)

    End Sub

    Private Property ProcessMajor() As String Implements IOTProcessStatus.ProcessMajor
        Get
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Private Property ProcessMinorPercent() As Single Implements IOTProcessStatus.ProcessMinorPercent
        Get
            Return ProcessMinorPercentGet()
        End Get
        Set(ByVal Value As Single)
            ProcessMinorPercentSet(Value)
        End Set
    End Property
    Private Function ProcessMinorPercentGet() As Single
        ProcessMinorPercentGet = Nothing
    End Function
    Private Sub ProcessMinorPercentSet(ByVal fPercent As Single)

    End Sub

    Private Property ProcessPercent() As Single Implements IOTProcessStatus.ProcessPercent
        Get
        End Get
        Set(ByVal value As Single)

        End Set
    End Property

    Private Sub RTTimeSinceLastUpdate(ByVal nNumSecond As Integer) Implements IOTProcessStatus.RTTimeSinceLastUpdate

    End Sub

    Private Sub PauseQueue(ByVal bPause As Boolean) Implements IOTProcessStatus.PauseQueue

    End Sub

    Private Sub DoEvents(ByVal bPauseQueue As Boolean) Implements IOTProcessStatus.DoEvents

    End Sub

    Private Sub PauseDataServer(ByVal bPause As Boolean) Implements IOTProcessStatus.PauseDataServer

    End Sub

    ''' <summary>
    ''' Backed by msGameSymbol, so whatever value is assigned is returned unchanged by the next
    ''' read.
    ''' </summary>
    Private Property GameSymbol() As String Implements IOTProcessStatus.GameSymbol
        Get
            Return msGameSymbol
        End Get
        Set(ByVal value As String)
            msGameSymbol = value
        End Set
    End Property

#End Region

End Class
