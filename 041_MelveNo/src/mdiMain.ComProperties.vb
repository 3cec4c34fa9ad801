Imports System.Runtime.InteropServices
Imports DrasaDex

''' <summary>
''' Application's main form (MDI Parent Form)
''' </summary>
Partial Public Class mdiMain

    ' The current members of the object interface.  
    ' The ComClass attribute requires you to assign 
    ' a unique value to each member.  These values must remain 
    ' constant across versions of the object.  We recommend that
    ' you manage the values as a group to ensure they are unique
    ' and consistent across versions of your object.

    'Property Procedures:
    Public Property sbStatusVisible As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bVisible As Boolean
            ' The When filter runs before the stack unwinds, so Marshal.GetExceptionPointers still
            ' sees the native exception; if the filter returns False, the exception propagates
            ' uncaught to the caller.
            Try
                bVisible = sbStatus.Visible
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
            End Try
            ' If reading the status bar failed and was logged, this returns the Boolean default
            ' False instead of raising.
            Return bVisible
        End Get
        Set(ByVal bVisible As Boolean)
            ' Unlike the getter, a failure here is neither caught nor logged and reaches the
            ' caller.
            sbStatus.Visible = bVisible
        End Set
    End Property

    Public Property mnuViewFLChecked As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bChecked As Boolean
            ' The same filter rule as the status bar getter applies here.
            Try
                bChecked = mnuViewFL.Checked
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
            End Try
            ' After a logged failure this returns False, so callers cannot tell an unchecked item
            ' from an error.
            Return bChecked
        End Get
        Set(ByVal bChecked As Boolean)
            ' A failure setting the check mark is not caught here.
            mnuViewFL.Checked = bChecked
        End Set
    End Property

    Public Sub CalculateClientAreaOffsets()

        Dim sNativeExceptionInfo As String = String.Empty
        Try

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

    Public Property GameDocksVisible As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Dim bVisible As Boolean
            Try

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                modOTError.LogError(ex, Err.Number, Err.Description,
                                    ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
            End Try
            Return bVisible
        End Get
        Set(ByVal bVisible As Boolean)
        End Set
    End Property

End Class
