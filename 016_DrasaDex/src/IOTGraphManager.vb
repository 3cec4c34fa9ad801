Option Explicit On

<System.Runtime.InteropServices.Guid(IOTGraphManagerGUID)>
Public Interface IOTGraphManager
    ReadOnly Property SelectedGraph() As IOTGraph
    Sub AddGraph(ByVal oGraph As IOTGraph)
    Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean
    Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean
    Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean
    ' The picture the managed graphs and plots draw on.
    ReadOnly Property OTPicture() As IOTPicture
End Interface
