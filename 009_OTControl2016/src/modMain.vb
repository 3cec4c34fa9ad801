Option Explicit On
Option Strict On

''' <summary>
''' PROJECT_NAME begins every method label built in CCTRLWalkForward, so renaming it changes how
''' logged errors are labelled. These are constants, so callers get the values fixed when they
''' are compiled.
''' </summary>
Friend Module modMain

    '/// <summary>
    '/// this project's name as used in error logging/event logging etc...
    '/// </summary>
    Friend Const PROJECT_NAME = "Control Library"
    Friend Const PROJECT_NAME_SHORT = "Control"
    '/// <summary>
    '/// this project's namespace as used in error logging/event logging etc...
    '/// </summary>
    Friend Const PROJECT_NAMESPACE = "OTControl2016"
    '/// <summary>
    '/// since the assembly info template assembly.vb.base file (from which the assembly.vb file is generated at compilation)
    '/// does not contain the AssemblyKey value (since we don't want to save that in source files like that), we need to
    '/// set that path here so the assembly.vb file is properly automatically patched at
    '/// "~\debug|release\obj\Control.assembly.vb" during compilation.
    '/// The AssemblyKey path here is actually only a template though and could be different from your system's disk layout...
    '/// </summary>
    Friend Const PROJECT_ASSEMBLY_KEY = "X:\VB60\Dlls\Control.snk"

End Module
