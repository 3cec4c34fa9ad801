' A chart pattern of a pattern library.
Public Class CPatternBase

    ' One find of a pattern: which pattern, and the bar it completes on.
    Public Structure TypePatternResult
        Dim sPattern As String
        Dim nRecord As Integer
        Dim nDirection As enuPatternDirection
        Dim nStrength As enuPatternPower
    End Structure

    ' The names the pattern manager lists the pattern under.
    Public Overridable ReadOnly Property Name As String
        Get
            Return Me.GetType().Name
        End Get
    End Property

    Public Overridable ReadOnly Property ShortName As String
        Get
            Return Name
        End Get
    End Property

    Public Overridable ReadOnly Property Description As String
        Get
            Return Name
        End Get
    End Property

    ' Every find of the pattern over the bars of oDP, in bar order.
    Public Overridable Function FindPatterns(ByVal oDP As CNSDPBase) As TypePatternResult()
        Return New TypePatternResult() {}
    End Function

End Class
