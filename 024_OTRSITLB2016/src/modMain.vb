''' <summary>
''' PROJECT_NAMESPACE only repeats the enclosing Namespace name as text, so renaming either leaves
''' the other untouched. The header table lists these values again and must be edited with them.
''' </summary>
Module modMain

#Region "Modulinformationen"
    '-----------------------------------------------------------------------------
    'Name:       modMain
    '
    'Date:       30.01.2010
    'Compiled:   01.11.2016
    '
    'Technology: vb.net, Framework 4
    '
    'Purpose:    Constants for this project
    '
    '+----Namespace--    +----Typ/Definition---------------------------------------------------------------------
    'OTRSITLB2016
    '                    Module modMain
    '                    Friend String     PROJECT_NAME               "RSI-TLB Library"
    '                    Friend String     PROJECT_NAME_SHORT         "RSITLB"
    '                    Friend String     PROJECT_NAMESPACE          "OTRSITLB2016"
    '                    Friend String     LOGFILE                    "OT.log"
    '
    '-----------------------------------------------------------------------------
#End Region

    '**************************************************************************************
    '*           CHANGE this to your project specific constants                           *
    '**************************************************************************************
    '
#Region "-=*=- Module Constants -=*=-"
    '//---------------------------------------------------------------
    '-- General information common to all
    Friend Const PROJECT_NAME As String = "RSI-TLB Library"
    ''' <summary>
    ''' As Friend constants, these values are compiled into their uses within this assembly only, so
    ''' a change takes effect on rebuilding it.
    ''' </summary>
    Friend Const PROJECT_NAME_SHORT As String = "RSITLB"
    '-- Project specific / other
    Friend Const PROJECT_NAMESPACE As String = "OTRSITLB2016"
    '-- Other
    Friend Const LOGFILE As String = "OT.log"
#End Region

End Module
