Imports System.Runtime.InteropServices
Imports DrasaDex

' Because we need to make the COM interface aggregatable we can't use the CreateObject method in the host
' to load and initialize our assembly. We need to use IDispatch so bo dummy exists and we should never called.
<ComClass()> _
Public Class CCOMDummy
    ''' <summary>
    ''' Exists only to give the class a public member for COM registration; it returns True and has
    ''' no other effect.
    ''' </summary>
    Public Function DummyProcSoThisClassCanBeRegisteredAsCOM() As Boolean
        Dim sNatStack As String = String.Empty
        Try
            DummyProcSoThisClassCanBeRegisteredAsCOM = True
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatStack)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatStack, False)
        End Try
    End Function
End Class
