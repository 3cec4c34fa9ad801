''' <summary>
''' Defines one Friend string constant for the assembly GUID, readable anywhere within this
''' assembly.
''' </summary>
Friend Module modGuids

    Friend Const ASSEMBLY_GUID As String = ""

End Module
