' A chart pattern of a pattern library.
Public Class CPatternBase

    ' One find of a pattern: which pattern, and the bar it completes on.
    Public Structure TypePatternResult
        Dim sPattern As String
        Dim nRecord As Integer
    End Structure

End Class
