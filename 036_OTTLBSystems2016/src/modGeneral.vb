' Shares one INSMouse reference, unassigned here, and the trace file name.
Option Explicit On
Imports DrasaDex

Friend Module modGeneral

    Friend goMouse As INSMouse

    Public Const VBTRACETXTFILE As String = "SystemTLB3.txt"

End Module
