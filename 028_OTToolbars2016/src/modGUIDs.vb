' Fixed GUID strings held as Friend constants, so every reference inside this assembly uses one
' identifier each for the assembly, its classes, interfaces, an event and enums. Changing any
' value gives the item it labels a new identity.
Option Strict Off
Option Explicit On

Module modGUIDs

    Friend Const ASSEMBLY_GUID As String = "15C9329C-26E6-4F23-9CDD-3546FAC082AB"

    ' CToolBar class
    Friend Const INSToolPad_GUID As String = "F160C860-06E4-4BD1-8DCC-6FB7245ADFA1"
    Friend Const INSToolbarsInfo_GUID As String = "9A1056CC-2A64-4875-81F2-4A8355ED8573"
    Friend Const INSToolbarUpdate_GUID As String = "03B6F7E9-1AFD-414B-8E0A-B6F7E4005DDE"      'Toolbar webtoolbar CLASS (interface)
    Friend Const INSToolbarExecute_GUID As String = "08E277E1-4FF9-49D0-9BC9-5C0DB9C98C44"    'Toolbar Execute interface ( webtoolbar class)
    Friend Const INSfrmToolbar_GUID As String = "575ED0E7-AD67-4473-B27C-021764C6AC59"        'NT Toolbar (processes messages on app thread)
    ''' <summary>
    ''' Security identifiers come as class, interface and event IDs, which keeps each role separate.
    ''' </summary>
    Friend Const CSecurityClassId As String = "E5ACDE6E-F65F-4D0D-878B-E03EAAF6A035"
    Friend Const CSecurityInterfaceId As String = "5E36D99E-5476-4743-A81C-55E7F7C3A0BB"
    Friend Const CSecurityEventID As String = "A601CFAA-0461-4F29-82B3-B7284FEF352D"

    Friend Const enuTB_Size_GUID As String = "941E4E9C-DBE8-4D2E-9814-E37EF4B127F2"
    Friend Const enuTB_Align_GUID As String = "CE71A55F-6FDA-42D3-8F2E-3BF4F7188FDD"

    ''' <summary>
    ''' Class and interface identifiers are paired per class here and for CToolbarsLib below, so
    ''' each class has its own interface ID.
    ''' </summary>
    Friend Const CToolBarsClassID As String = "CEC65339-129F-4F70-A8F8-2A407557CFF9"
    Friend Const CToolBarsInterfaceID As String = "54E6C982-F5C9-4A2F-80D7-6044FDF349D2"
    Friend Const CToolbarsLibClassId As String = "5B7FFE3F-0675-401A-9C61-52150438488F"
    Friend Const CToolbarsLibInterfaceId As String = "66E802CC-98D1-4349-9CC1-980E5376A7F9"

    Friend Const enumTestVBATypesGUID As String = "D1D6D89F-CBFE-4A77-8E13-6318C92AB7AD"

End Module
