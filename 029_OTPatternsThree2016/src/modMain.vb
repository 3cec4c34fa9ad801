' Defines project name strings and a key file path as Friend constants scoped to this assembly.
Option Explicit

Friend Module modMain
Friend Const PROJECT_NAME As String = "Patterns Library 3"
Friend Const PROJECT_NAME_SHORT As String = "Patterns3"
Friend Const PROJECT_NAMESPACE As String = "OTPatterns32016"
Friend Const PROJECT_ASSEMBLY_KEY As String = "X:X\VB60\Dlls\Patterns3.snk"
End Module
