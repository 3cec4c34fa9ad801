Option Explicit On

''' <summary>
''' This is a sink for account events. Each implementer supplies a Name, which the summary requires
''' to be unique.
''' </summary>
<System.Runtime.InteropServices.Guid("6832F3BB-0F5B-4113-8D10-3B8FB5B5E569")> _
Public Interface IAccountEventsNotify

    Sub AccountAdded(oAccount As IAccount)
    Sub AccountRemoved(oAccount As IAccount)
    Sub AccountUpdated(oAccount As IAccount)
    Sub AccountChanged(oAccount As IAccount)
    Sub AccountDefaultChanged(oAccount As IAccount)
    Sub EquityCurveUpdated(oAccount As IAccount)

    ''' <summary>
    ''' This is the (unique) name of the entity, which is either the component name or the name of the class that implements this interface
    ''' </summary>
    ReadOnly Property Name() As String

End Interface
