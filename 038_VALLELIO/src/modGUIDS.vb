''' <summary>
''' Fixed GUID strings identifying the assembly and the CSecurity class, its interface and its event
''' interface for COM.
''' </summary>
Friend Module modGUIDs
    Friend Const ASSEMBLY_GUID As String = "1E65A797-34FF-4CC2-A388-866F344945F6"

    Friend Const CSecurityClassId As String = "8CFC73A0-F261-4D11-96C1-D06BE368C004"
    Friend Const CSecurityInterfaceId As String = "65A49B49-DE98-4105-B252-DA6C0D49B40C"
    Friend Const CSecurityEventID As String = "1086FC8E-762A-4FFB-9D0D-2E8905F9397E"
End Module
