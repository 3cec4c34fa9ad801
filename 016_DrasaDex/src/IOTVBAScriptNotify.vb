' Declares a callback contract for script notifications. An implementer exposes a name, a settable
' unique ID and a priority. It receives calls when a script is deleted or changed, a separate
' final change call, and a call when delegates are updated.
Imports System.Runtime.InteropServices

<Guid("9F0BB098-1472-4B43-8F92-24A5DDA97F85")> _
Public Interface IOTVBAScriptNotify
    ReadOnly Property VBAScriptNotifyName(
    ) As String

    Property VBAScriptNotifyUniqueID(
    ) As Integer

    ReadOnly Property VBAScriptNotifyPriority(
    ) As enumNotifyPriority

    Sub VBAScriptDeleted(ByVal nType As enumVBAScriptType, ByVal sProgID As String)

    Sub VBAScriptChanged(ByRef anType() As enumVBAScriptType, ByRef asProgID() As String)

    Sub VBAScriptChangedFinalCall()

    ''' <summary>Invoked when delegates are updated</summary>
    Sub DelegatesUpdated(ByVal nType As enuVBACompileProject)

End Interface
