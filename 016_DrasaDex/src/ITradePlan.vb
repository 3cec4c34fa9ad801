Option Explicit On

<System.Runtime.InteropServices.Guid(ITradePlan_GUID)>
Public Interface ITradePlan
    ReadOnly Property Symbol() As String
    ReadOnly Property Country() As String
    ReadOnly Property Completed() As Boolean
    ReadOnly Property CurrentStep() As Integer
    ''' <summary>
    ''' Steps is a parameterised read-only property, returning one ITradeStep per value of nStep.
    ''' </summary>
    ReadOnly Property Steps(ByVal nStep As Integer) As ITradeStep

    ' No caller names a member of these three; each holds the zero value only.
    <System.Runtime.InteropServices.Guid(enuEntryType_GUID)>
    Enum enuEntryType
        enuNone = 0
    End Enum

    <System.Runtime.InteropServices.Guid(enuValidationError_GUID)>
    Enum enuValidationError
        enuNoError = 0
    End Enum

    <System.Runtime.InteropServices.Guid(TypeTradePlanState_GUID)>
    Structure TypeTradePlanState
        ''' <summary>
        ''' As a structure it is copied on assignment, but a copy still refers to the same
        ''' ITradePlanState object.
        ''' </summary>
        Dim oState As ITradePlanState
    End Structure
End Interface
