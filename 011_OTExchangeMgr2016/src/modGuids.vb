' Holds fixed GUID strings that give an identity to the assembly and to two classes, each of which
' has one class id and one interface id.
Option Explicit On
Option Strict On
Module modGuids

    Friend Const ASSEMBLY_GUID As String = "F3CA3235-8575-4983-9936-FE1D33755D37"

    ' *****************************************************************************************************
    ' Interface Ids For class's CExchangeMgrLib
    ' *****************************************************************************************************
    Friend Const CExchangeMgrLibClassId As String = "A6447D14-E62F-4E52-8E8D-4A768539CFD2"
    ''' <summary>
    ''' The GUID strings carry no braces, and each class keeps its own pair of ids.
    ''' </summary>
    Friend Const CExchangeMgrLibInterfaceId As String = "196EC6B2-4DAD-40A7-AE77-5E59EB1335A1"
    Friend Const CTradePeriodMgrClassId As String = "48193413-6574-4463-A375-E61BF1A2D7DD"
    Friend Const CTradePeriodMgrInterfaceId As String = "041E6BCF-E92F-4FE7-9202-448AC4EBF7FA"



End Module
