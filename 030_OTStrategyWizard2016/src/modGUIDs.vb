' Holds fixed identifier strings for the assembly and for two classes, grouped by class, interface
' and event; as Friend constants they are visible only inside this assembly.
Option Strict Off
Option Explicit On

Module modGUIDs

    'StrategyFinder.dll
    Friend Const ASSEMBLY_GUID As String = "94B1EA71-6289-47B2-AB0C-6DB05DE1A028"

    'CStrategyFinder
    Friend Const CStrategyFinderLibClassId As String = "4C615C11-EADA-4C18-9AEA-908E5D9F5D27"
    Friend Const CStrategyFinderLibInterfaceId As String = "4FAB4F22-C269-4943-906A-7D9E5CDCF78B"

    'CSecurity
    Friend Const CSecurityClassId As String = "8EF29568-DB68-4CD3-A447-F25CE952EABD"
    Friend Const CSecurityInterfaceId As String = "33A76E37-065F-473B-9A65-6A6A05AFCC0E"
    Friend Const CSecurityEventID As String = "FD0F91F5-9D74-4D9D-9620-697E33F3760A"
End Module
