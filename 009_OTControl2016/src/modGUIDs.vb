' Fixed COM identities: the typelib GUID plus class and interface IDs read by ComClass attributes.
' Changing one breaks clients registered against the old value.
Option Explicit On
Option Strict On

Friend Module modGUIDs

    Friend Const ASSEMBLY_GUID = "29A803C8-B0AC-495D-BC10-E3ECCE3C9C5E"
    Friend Const CCTRLSignalWatchClassID As String = "20A54545-6A32-4038-AE17-6782C88CE33C"
    Friend Const CCTRLSignalWatchInterfaceID As String = "FD186EEF-2B8E-4EA7-AF38-B6C2AEE40773"
    Friend Const CCTRLWalkForwardClassID As String = "3B7D3A66-5DED-49AD-A29E-D6633FF581CA"
    Friend Const CCTRLWalkForwardInterfaceID As String = "BCDA4D88-878D-4894-A717-5B3E5127BCEE"

End Module
