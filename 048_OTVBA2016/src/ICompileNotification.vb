Imports DrasaDex
Imports OTVBAParser2016

''' <summary>
'''  Interface for notification post compile
''' </summary>
Friend Interface ICompileNotification
    ''' <summary>
    ''' Called after a compile; the argument gives the compile project type.
    ''' </summary>
    Sub UpdateDelegate(nCompileType As enuVBACompileProject)
    Function Key() As String

    Function StackTrace() As String
End Interface
