Option Explicit On

''' <summary>
''' No members are declared; the Guid constant alone gives it a COM identity, so it serves as a
''' marker type.
''' </summary>
<System.Runtime.InteropServices.Guid(INSVoteLineGUID)>
Public Interface INSVoteLine
End Interface
