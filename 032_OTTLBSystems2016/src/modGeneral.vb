Imports DrasaDex

Module modGeneral

    ''' <summary>
    ''' Public constant, so other assemblies compile this value in and need rebuilding if it
    ''' changes.
    ''' </summary>
    Public Const VBTRACETXTFILE As String = "SystemTLB2.txt" ' Base File name

    ''' <summary>
    ''' Shared mouse helper. Holds Nothing until assigned, so callers must check first.
    ''' </summary>
    Friend goMouse As INSMouse

End Module
