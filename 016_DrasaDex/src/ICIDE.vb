' Shows or hides a code editor and compiles a project, returning success as a Boolean and passing
' the error log back through the ByRef sErrorLog string.
Option Explicit On

<System.Runtime.InteropServices.Guid("E8005866-882C-4C0A-8534-4E80AF20AE53")> _
Public Interface ICIDE
    Sub ShowIDE(ByVal bAuthorizedPro As Boolean)
    Sub HideIDE()
    Function Compile(ByVal nCompileType As enuVBACompileProject, _
            ByVal sProject As String, _
            ByVal bDebug As Boolean, _
            ByVal bStrict As Boolean, _
            ByVal bAllowPartialCompile As Boolean, _
            ByVal bForce As Boolean, _
            ByVal dKnownModified As Date, _
            ByRef sErrorLog As String) As Boolean
End Interface
