''' <summary>
''' Holds the library's fixed display names, namespace and strong-name key file path as constants.
''' </summary>
Friend Module modMain
    Friend Const PROJECT_NAME As String = "Brokerage User Interface Library"
    Friend Const PROJECT_NAME_SHORT As String = "BrokerageUI"
    Friend Const PROJECT_NAMESPACE As String = "OTBrokerageUI2016"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\BrokerageUI.snk"

End Module
