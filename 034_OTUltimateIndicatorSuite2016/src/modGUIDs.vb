' Holds one GUID string constant, visible only within this assembly.
Option Explicit On
Option Strict On

Friend Module modGUIDs
    Friend Const ASSEMBLY_GUID As String = "CC304ECE-505A-49A3-B84F-D0FC3B9F2ED2"
End Module
