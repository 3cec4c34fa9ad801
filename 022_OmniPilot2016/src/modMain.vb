''' <summary>
''' Defines project and namespace names, process-name and caption strings, and the default reference
''' and import lists as comma-separated strings. msLANGUAGEDLL and msLANGUAGEINDICATORDLL begin with
''' a backslash. InitializeEditorControl passes them along with the DLL folder path when it creates
''' the text editor.
''' </summary>
Friend Module modMain

    Friend Const PROJECT_NAME = "OmniPilot"
    Friend Const PROJECT_NAME_SHORT = "OmniPilot"
    Friend Const PROJECT_NAMESPACE As String = "OmniPilot2016"

    Public Const _OTPROCESSNAME As String = "OT2016"
    Public Const _COTPROCESSNAME As String = "COT2016"

    Public Const _OMNIPILOTHELPCAPTION As String = "OmniPilot Help"
    Public Const _OMNITRADERCAPTION As String = "OmniTrader "

    Friend Const msDEFAULTREFERENCES = "Microsoft.VisualBasic.dll,System.dll,System.Data.dll,System.Drawing.dll,System.Windows.Forms.dll,System.XML.dll,DrasaDex.dll,OTLanguage2016.dll,OTOmniPilotLanguage2016.dll"
    Friend Const msDEFAULTIMPORTS = "Microsoft.VisualBasic,System,System.Collections,System.Data,System.Diagnostics,System.Drawing,System.Windows.Forms,DrasaDex,OTLanguage2016,OTOmniPilotLanguage2016, OTOmniPilotLanguage2016._CMisc"
    Friend Const msLANGUAGEDLL As String = "\OTOmniPilotLanguage2016.dll"
    Friend Const msLANGUAGEINDICATORDLL As String = "\OTLanguage2016.dll"

End Module
