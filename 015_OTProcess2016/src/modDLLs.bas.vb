' Module: modDLLs
Option Explicit On

' API Calls

Public Module modDLLs
    ''' <summary>
    ''' The exported name differs from the .NET name; arguments go year, day, month, then time.
    ''' </summary>
    Friend Declare Function ConvertDateToInteger Lib "Dlls\OTUtil2016.dll" Alias "ConvertDateToLong" (ByVal year As Short, ByVal mday As Short, ByVal month As Short, ByVal hour As Short, ByVal minute As Short, ByVal second As Short) As Int32
    ''' <summary>
    ''' The date parts come back through the ByRef Short arguments.
    ''' </summary>
    Friend Declare Sub ConvertIntegerToDate Lib "Dlls\OTUtil2016.dll" Alias "ConvertLongToDate" (ByVal lTime As Int32, ByRef year As Short, ByRef mday As Short, ByRef month As Short, ByRef hour As Short, ByRef minute As Short, ByRef second As Short)

    Public Declare Function TrackMouseEvent Lib "user32" (ByRef tEventTrack As tTRACKMOUSEEVENT) As Integer

    ''' <summary>
    ''' Field order matches Win32 TRACKMOUSEEVENT; cbSize must hold the structure size before the
    ''' call.
    ''' </summary>
    Public Structure tTRACKMOUSEEVENT
        Dim cbSize As Integer
        Dim dwFlags As Integer
        Dim hWnd As Integer
        Dim dwHoverTime As Integer

    End Structure

    Public Const TME_HOVER As Integer = &H1
    Public Const TME_LEAVE As Integer = &H2
    Public Const TME_QUERY As Integer = &H40000000
    Public Const TME_CANCEL As Integer = &H80000000
    ''' <summary>
    ''' As an Integer this literal is -1.
    ''' </summary>
    Public Const HOVER_DEFAULT As Integer = &HFFFFFFFF
End Module
