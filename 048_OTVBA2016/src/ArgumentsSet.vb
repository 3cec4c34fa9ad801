''' <summary>
''' Holds one argument's name, type name and two flags, plus parameter and original-argument strings
''' that each constructor either sets to empty or leaves at their default.
''' </summary>
Friend Structure ArgumentsSet
    Public sArgumentName As String
    Public sArgumentType As String
    Public sParameterName As String
    Public sOriArgument As String
    Public bIsBar As Boolean
    Public bIsArray As Boolean

    ''' <summary>
    ''' Defaults the type to "Single". Both flags stay False, and sParameterName and sOriArgument
    ''' stay Nothing rather than empty.
    ''' </summary>
    Public Sub New(ByVal sName As String)
        sArgumentName = sName
        sArgumentType = "Single"
    End Sub


    ''' <summary>
    ''' Leaves bIsArray False, and sets both strings to empty rather than Nothing.
    ''' </summary>
    Public Sub New(ByVal sName As String, ByVal sType As String, ByVal bBar As Boolean)
        sArgumentName = sName
        sArgumentType = sType
        bIsBar = bBar
        sParameterName = ""
        sOriArgument = ""
    End Sub

    Public Sub New(ByVal sName As String, ByVal sType As String, ByVal bBar As Boolean, ByVal bArray As Boolean)
        sArgumentName = sName
        sArgumentType = sType
        bIsBar = bBar
        bIsArray = bArray
        sParameterName = ""
        sOriArgument = ""
    End Sub
End Structure
