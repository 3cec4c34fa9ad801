Option Strict Off
Option Explicit On

' The patterns found on one symbol's bars (015 keeps one per period); the Final* members give the
' latest pattern that passes a pattern power (power N keeps the patterns of strength N and above;
' Off keeps none).
Public Class CPatternInfo

    Private matPatterns() As TypePatternInfo

    Public Sub New(ByVal atPatterns() As TypePatternInfo)
        matPatterns = If(atPatterns, New TypePatternInfo() {})
    End Sub

    Public Function GetPatternCollection() As TypePatternInfo()
        Return matPatterns
    End Function

    Public Shared Function PassesPower(ByVal nStrength As enuPatternPower, ByVal nPower As enuPatternPower) As Boolean
        Return nPower > enuPatternPower.enuPatternPowerOff AndAlso nStrength >= nPower
    End Function

    ' The index of the pattern on the latest bar that passes nPower (the strongest of that bar), or -1.
    Private Function FinalIndex(ByVal nPower As enuPatternPower) As Integer
        Dim nFinal As Integer = -1
        For i As Integer = 0 To matPatterns.Length - 1
            If PassesPower(matPatterns(i).nStrength, nPower) Then
                If nFinal < 0 OrElse matPatterns(i).nBarsAgo < matPatterns(nFinal).nBarsAgo OrElse _
                   (matPatterns(i).nBarsAgo = matPatterns(nFinal).nBarsAgo AndAlso matPatterns(i).nStrength > matPatterns(nFinal).nStrength) Then nFinal = i
            End If
        Next
        Return nFinal
    End Function

    Public Function FinalPattern(ByVal nPower As enuPatternPower) As String
        Dim i As Integer = FinalIndex(nPower)
        Return If(i < 0, "", matPatterns(i).sPattern)
    End Function

    Public Function FinalShortName(ByVal nPower As enuPatternPower) As String
        Dim i As Integer = FinalIndex(nPower)
        Return If(i < 0, "", matPatterns(i).sShortName)
    End Function

    Public Function FinalStrength(ByVal nPower As enuPatternPower) As enuPatternPower
        Dim i As Integer = FinalIndex(nPower)
        Return If(i < 0, enuPatternPower.enuPatternPowerOff, matPatterns(i).nStrength)
    End Function

    Friend Function FinalBarsAgo(ByVal nPower As enuPatternPower) As Integer
        Dim i As Integer = FinalIndex(nPower)
        Return If(i < 0, 0, matPatterns(i).nBarsAgo)
    End Function

    Public Function FinalDirection(ByVal nPower As enuPatternPower) As enuPatternDirection
        Dim i As Integer = FinalIndex(nPower)
        Return If(i < 0, enuPatternDirection.enuNone, matPatterns(i).nDirection)
    End Function

End Class
