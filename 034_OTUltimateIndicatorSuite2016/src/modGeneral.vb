' Holds one file-name constant, limited to this assembly by the Friend module.
Option Explicit On
Option Strict On

Friend Module modGeneral
    Public Const VBTRACETXTFILE As String = "UltimateIndicatorSuite.txt"

End Module
