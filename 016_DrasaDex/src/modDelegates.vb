''' <summary>
''' Delegate types for wrapping methods as values: three no-argument functions returning Boolean,
''' Single or String, and subs that take nothing, one value, or a periodicity with a Short
''' compression, so any method with a matching signature fits.
''' </summary>
Public Module modDelegates
    Public Delegate Function DelegateGetBoolean() As Boolean
    Public Delegate Function DelegateGetSingle() As Single
    Public Delegate Function DelegateGetString() As String

    Public Delegate Sub DelegateThreadSynchSub()
    Public Delegate Sub DelegateThreadSynchSubBoolean(bValue As Boolean)
    Public Delegate Sub DelegateThreadSynchSubInteger(nValue As Integer)
    Public Delegate Sub DelegateThreadSynchSubPC(nPeriodicity As enuPeriodicity, nCompression As Short)
    Public Delegate Sub DelegateThreadSynchSubSingle(fValue As Single)
    Public Delegate Sub DelegateThreadSynchSubString(sValue As String)

End Module
