''' <summary>
''' Keeps fixed GUID strings in one place: one for the assembly, plus a class ID and an interface ID
''' for the library and for each of eight pattern types. As Friend Const values they are visible
''' only inside this assembly, and as compile-time constants they can be used as attribute
''' arguments.
''' </summary>
Module modGUIDs

    ''' <summary>
    ''' Written without braces, in the plain hyphenated 8-4-4-4-12 form.
    ''' </summary>
    Friend Const ASSEMBLY_GUID As String = "E9E01251-88F7-411A-BFBA-4D648815B13D"

    ''' <summary>
    ''' Each ClassId is paired with an InterfaceId sharing its prefix, and the two strings in every
    ''' pair differ.
    ''' </summary>
    Friend Const CPatternsLibClassId As String = "5520D950-2E33-474E-9F3A-DEC4111DA481"
    Friend Const CPatternsLibInterfaceId As String = "0AE50F3D-F150-4D13-890A-8992CEAF32F3"

    Friend Const CPatternCandleClassId As String = "9BF06249-C1AE-4CDE-BF40-3BF19C83F190"
    Friend Const CPatternCandleInterfaceId As String = "C9A4EC8A-9228-4C6C-AAEA-70E88726F111"

    Friend Const CPatternFibonacciClassId As String = "4A55F9FE-F957-42D3-8AF0-61FAD51C2165"
    Friend Const CPatternFibonacciInterfaceId As String = "5E0CF651-40A5-4259-855E-B130D2D814C7"

    Friend Const CPatternGapClassId As String = "CDD07443-1DDA-46EE-BF7B-D28A20C1C7A0"
    Friend Const CPatternGapInterfaceId As String = "89A75228-91E2-4F1A-ACE5-A83D36025C82"

    Friend Const CPatternSaucerClassId As String = "A2602311-C5F6-4212-A7CF-8A0F44F48EC2"
    Friend Const CPatternSaucerInterfaceId As String = "7E2E5966-C1E4-4ACD-9565-DC23FCF70DD4"

    Friend Const CPatternVolumeClassId As String = "4ECB9EC9-05C6-48E1-9586-12956D614973"
    Friend Const CPatternVolumeInterfaceId As String = "F2DE0A72-9469-49DC-94D8-391CAF3FA383"

    Friend Const CPatternTrendlinesClassId As String = "F3C13E1E-D263-4CE6-8721-E88E2F69EE43"
    Friend Const CPatternTrendlinesInterfaceId As String = "A8C11E2B-E8A3-4EDF-8540-E1DC41A4063D"

    Friend Const CPatternConsolidationsClassId As String = "71F04F5B-6629-484B-A864-B346F20FEB74"
    Friend Const CPatternConsolidationsInterfaceId As String = "DB063B1E-74B3-4BA2-8B70-3570A629D886"

    Friend Const CPatternSupportResistanceClassId As String = "7F1CA60E-E4EA-451D-A3C0-06BB7B9862A8"
    Friend Const CPatternSupportResistanceInterfaceId As String = "C5A54360-3D6E-4B70-9AB4-01F2822C562D"
End Module
