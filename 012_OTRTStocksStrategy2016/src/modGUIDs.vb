Option Explicit On
Option Strict On

''' <summary>
''' ASSEMBLY_GUID is written without braces; changing its value gives the assembly a new identity
''' that other files and workspaces will not match.
''' </summary>
Module modGUIDs
    ' ==========================================================================
    '   GUIDs.
    ' --------------------------------------------------------------------------
    '   The GUIDs must be identical in all files and all workspaces because
    '   it will be referencing other files and workspaces using these IDs.
    ' ==========================================================================

    ' ---------------------------------------------------------------------------
    '   ====================
    '   Assembly definitions
    '   ====================
    ' ---------------------------------------------------------------------------

    Friend Const ASSEMBLY_GUID As String = "836C8FF7-3716-4747-9789-8BE5A611770B"


End Module
