' Holds fixed identifier strings as Friend constants, visible anywhere in this assembly but not
' outside it. Each value uses the hyphenated 8-4-4-4-12 hexadecimal GUID layout without braces,
' and being Const it is fixed at compile time.
Option Explicit

Friend Module modGUIDs

Friend Const ASSEMBLY_GUID As String = "650E815A-D008-46A2-9D19-77602ED94C57"
    
''' <summary>
''' Constants from here on come in pairs, a ClassId then an InterfaceId for each name; all values in
''' the module differ, so a copied value would give two names one identifier.
''' </summary>
Friend Const CPatternsLibClassId As String = "F91ABC4C-08CE-41E7-AD9E-16ADF20E1E75"
Friend Const CPatternsLibInterfaceId As String = "ED19CB27-10A1-41EB-A727-B96BA1530D07"
Friend Const CPatternFibonacci3ClassId As String = "1E1E904A-B97E-4B3D-8582-782D0A3C7C3B"
Friend Const CPatternFibonacci3InterfaceId As String = "567D412B-7A68-4FF0-8A35-E931475B77CF"
Friend Const CPatternGap3ClassId As String = "62A11EF5-00F4-4C5B-9313-B965CFA614AA"
Friend Const CPatternGap3InterfaceId As String = "F5CB8EDB-E70E-4CA3-A945-3CDD4AB5C46F"
Friend Const CPatternSaucer3ClassId As String = "B63C7149-E5E4-492F-81AC-9A84FA91A08B"
Friend Const CPatternSaucer3InterfaceId As String = "82DA2CEA-33D3-43FF-B2FC-43F522E37AFC"
Friend Const CPatternVolume3ClassId As String = "F7AF7F75-7E58-4102-88FC-D6BD5AF105F2"
Friend Const CPatternVolume3InterfaceId As String = "05EF5720-6B0D-41FE-870B-EBBE93250937"
Friend Const CPatternTrendlines3ClassId As String = "13785948-1811-4A3A-BD0C-07916736BCB5"
Friend Const CPatternTrendlines3InterfaceId As String = "87592CCC-8F0D-4DA1-8882-1EB587855CE8"
Friend Const CPatternConsolidations3ClassId As String = "2D5247B5-0471-48F2-92E5-7B3B8B832DCD"
Friend Const CPatternConsolidations3InterfaceId As String = "DDCC5EDE-119E-4EC5-9FEF-153BAEBCF6EB"
Friend Const CPatternSupportResistance3ClassId As String = "8C47EE17-CF6C-4388-89B1-660B1DD6714D"
Friend Const CPatternSupportResistance3InterfaceId As String = "3388842C-5754-4130-87E9-5E7D9B9783A5"
End Module
