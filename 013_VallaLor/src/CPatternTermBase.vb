Option Strict Off
Option Explicit On

Imports DrasaDex

' The patterns of the library share this: each looks for its pattern on a bar over a term (the bars it
' looks back over). This library runs a pattern over one term; the three-term library (029) runs the
' same pattern over a short, medium and long term, and a find more terms confirm is stronger.
Public MustInherit Class CPatternTermBase
    Inherits CPatternBase

    Protected Overridable ReadOnly Property Terms() As Integer()
        Get
            Return New Integer() {20}
        End Get
    End Property

    ' The pattern's name for a find on bar i over the n bars before it ("" for none), its direction and
    ' strength (1 to 5).
    Protected MustOverride Function FindAt(ByVal oDP As CNSDPBase, ByVal i As Integer, ByVal n As Integer, ByRef nDirection As enuPatternDirection, ByRef nStrength As Integer) As String

    Public Overrides Function FindPatterns(ByVal oDP As CNSDPBase) As TypePatternResult()
        Dim colFound As New List(Of TypePatternResult)
        For i As Integer = 1 To oDP.NumRec - 1
            Dim colTerms As New List(Of TypePatternResult)
            For Each n As Integer In Terms
                If i < n Then Continue For
                Dim nDirection As enuPatternDirection
                Dim nStrength As Integer
                Dim sPattern As String = FindAt(oDP, i, n, nDirection, nStrength)
                If Len(sPattern) > 0 Then colTerms.Add(New TypePatternResult With {.sPattern = sPattern, .nRecord = i, .nDirection = nDirection, .nStrength = CType(nStrength, enuPatternPower)})
            Next
            If colTerms.Count = 0 Then Continue For
            ' The strongest find, one stronger for each other term that finds the same direction.
            Dim tFind As TypePatternResult = colTerms.OrderByDescending(Function(t) t.nStrength).First()
            tFind.nStrength = CType(Math.Min(tFind.nStrength + colTerms.FindAll(Function(t) t.nDirection = tFind.nDirection).Count - 1, 5), enuPatternPower)
            colFound.Add(tFind)
        Next
        Return colFound.ToArray()
    End Function

    Protected Shared Function Highest(ByVal oDP As CNSDPBase, ByVal nFrom As Integer, ByVal nTo As Integer) As Single
        Dim f As Single = oDP.High(nFrom)
        For j As Integer = nFrom + 1 To nTo
            f = Math.Max(f, oDP.High(j))
        Next
        Return f
    End Function

    Protected Shared Function Lowest(ByVal oDP As CNSDPBase, ByVal nFrom As Integer, ByVal nTo As Integer) As Single
        Dim f As Single = oDP.Low(nFrom)
        For j As Integer = nFrom + 1 To nTo
            f = Math.Min(f, oDP.Low(j))
        Next
        Return f
    End Function

    Protected Shared Function AverageClose(ByVal oDP As CNSDPBase, ByVal nFrom As Integer, ByVal nTo As Integer) As Single
        Dim f As Single = 0
        For j As Integer = nFrom To nTo
            f += oDP.Close(j)
        Next
        Return f / (nTo - nFrom + 1)
    End Function

End Class
