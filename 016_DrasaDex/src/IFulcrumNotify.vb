' Declares a named listener that is told through FulcrumFired which fulcrum has fired.
Option Explicit On
<System.Runtime.InteropServices.Guid("84AC6309-4AEB-41B5-909F-5ADFF8619DDA")>
    Public Interface IFulcrumNotify

    'UICOMPLETED
    ReadOnly Property Name() As String

    'UICOMPLETED
    Sub FulcrumFired(ByVal oFulcrum As IFulcrum)

End Interface
