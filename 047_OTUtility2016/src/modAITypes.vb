' The kinds of item the AI editors (049 ctlAIEditor) edit.
Public Module modAITypes

    Public Enum enuAIType
        eInput = 0
    End Enum

End Module
