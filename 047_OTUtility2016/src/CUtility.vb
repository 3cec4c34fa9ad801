Option Explicit On

' General helpers of the utility library (CGlobals.Utility and the Shared members callers use).
<ComClass(CUtilityClassId, CUtilityInterfaceId)>
Public Class CUtility

    ' The complementary RGB colour: &H000000 gives &HFFFFFF.
    Public Shared Function ReverseColor(ByVal nColor As Integer) As Integer
        Return (Not nColor) And &HFFFFFF
    End Function

    ' Keeps the form that owns hWnd (the window itself or the form holding it) above all others.
    Public Shared Sub MakeWindowStayOnTop(ByVal hWnd As IntPtr, ByVal bOnTop As Boolean)
        Dim oControl As Control = Control.FromHandle(hWnd)
        Dim oForm As Form = If(oControl Is Nothing, Nothing, oControl.FindForm())
        If oForm IsNot Nothing Then oForm.TopMost = bOnTop
    End Sub

End Class
