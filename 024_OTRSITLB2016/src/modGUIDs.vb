''' <summary>
''' The same identifier serves both setup and removal, so it must not change between installing and
''' uninstalling. The copy in the header comment should be edited with it.
''' </summary>
Module modGUIDs

#Region "Modulinformationen"
    '-------------------------------------------------------------------------
    'Name:       modGUIDs
    'Date:       25.04.07
    'Compiled:   01.11.2016
    '
    'Technology: vb.net, Framework 4
    '
    'Purpose:    Contains only the Assembly GUID
    '
    '-------------------------------------------------------------------------
#End Region

#Region "-=*=- Module Constants -=*=-"
    '//---------------------------------------------------------------
    'ASSEMBLY  --  change for each new assembly
    '//---------------------------------------------------------------
    '-- Indicator
    '    RSI-TLB
    '        setup/deinstall
    '            GUID = "C46C92D9-C85B-4133-B1F6-A24867C84712"
    '
    Friend Const ASSEMBLY_GUID As String = "C46C92D9-C85B-4133-B1F6-A24867C84712"
#End Region


End Module
