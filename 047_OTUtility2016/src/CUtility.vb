Option Explicit On

' General helpers of the utility library (CGlobals.Utility and the Shared members callers use).
<ComClass(CUtilityClassId, CUtilityInterfaceId)>
Public Class CUtility

    ' The complementary RGB colour: &H000000 gives &HFFFFFF.
    Public Shared Function ReverseColor(ByVal nColor As Integer) As Integer
        Return (Not nColor) And &HFFFFFF
    End Function

End Class
