Friend Module modGUIDs
    ''' <summary>
    ''' Declared without As, so the constant takes its type, String, from the literal.
    ''' </summary>
    Friend Const ASSEMBLY_GUID = "5DEB9952-9D57-439A-A086-EF657B7ED6B4" ' COM GUI does not allow lower case id's.
End Module
