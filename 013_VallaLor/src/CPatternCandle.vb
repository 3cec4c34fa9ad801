Option Strict Off
Option Explicit On

Imports DrasaDex

' Candlestick patterns: a bullish or bearish engulfing (the bar's body wraps the opposite body before
' it) and a doji (open and close nearly equal: indecision).
Public Class CPatternCandle
    Inherits CPatternTermBase

    ''' <summary>
    ''' With a term of 1, FindPatterns calls FindAt only from bar 1 onwards, so bar i - 1 always
    ''' exists. n is not used here.
    ''' </summary>
    Protected Overrides ReadOnly Property Terms() As Integer()
        Get
            Return New Integer() {1}
        End Get
    End Property

    Protected Overrides Function FindAt(ByVal oDP As CNSDPBase, ByVal i As Integer, ByVal n As Integer, ByRef nDirection As enuPatternDirection, ByRef nStrength As Integer) As String
        ' The body is positive for an up bar and negative for a down bar.
        Dim fBody As Single = oDP.Close(i) - oDP.Open(i)
        Dim fPrevBody As Single = oDP.Close(i - 1) - oDP.Open(i - 1)
        ' Both engulfings keep strength 3; the doji branch lowers it to 1.
        nStrength = 3
        ' Example: the previous bar opens at 10 and closes at 9 (body -1). The current bar opens
        ' at 8.9 and closes at 10.2 (body 1.3, which is more than 1), so this is Bullish
        ' Engulfing.
        If fPrevBody < 0 AndAlso fBody > 0 AndAlso oDP.Open(i) <= oDP.Close(i - 1) AndAlso oDP.Close(i) >= oDP.Open(i - 1) AndAlso fBody > -fPrevBody Then
            nDirection = enuPatternDirection.enuLongCurrent
            Return "Bullish Engulfing"
        ElseIf fPrevBody > 0 AndAlso fBody < 0 AndAlso oDP.Open(i) >= oDP.Close(i - 1) AndAlso oDP.Close(i) <= oDP.Open(i - 1) AndAlso -fBody > fPrevBody Then
            nDirection = enuPatternDirection.enuShortCurrent
            Return "Bearish Engulfing"
        ElseIf oDP.High(i) > oDP.Low(i) AndAlso Math.Abs(fBody) <= 0.1F * (oDP.High(i) - oDP.Low(i)) Then
            nDirection = enuPatternDirection.enuBoth : nStrength = 1
            Return "Doji"
        End If
        Return ""
    End Function

End Class
