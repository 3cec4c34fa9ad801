' Holds the assembly's GUID string as a Friend constant.
Option Strict Off
Option Explicit On

Module modGUIDs
    Friend Const ASSEMBLY_GUID As String = "766444B1-D10A-46B1-B943-372D3C0615FA"
End Module
