Option Strict On
Option Explicit On

Imports System.Drawing
Imports DrasaDex

' CDynamicTrend's constructors: a new setup colours its segments red (low) through yellow to green (high) over
' the formula's values 0, 50 and 100.
Partial Public Class CDynamicTrend

    Public Sub New()
        LOW_COLOR_VALUE = 0 : MIDDLE_COLOR_VALUE = 50 : HIGH_COLOR_VALUE = 100
        msName = "" : msFormula = "" : msSymbol = ""
        moLowColor = Color.Red : moMiddleColor = Color.Yellow : moHighColor = Color.Lime
        mnSegments = 1 : mnSegmentsToDisplay = 1 : mnSegmentsToSortOn = 1
        mbAutomaticScaling = True : mnAutomaticBars = 100 : mfMaximumValue = 100
    End Sub

    Public Sub New(ByVal sName As String)
        Me.New()
        msName = sName
    End Sub

    ' The description has no place in a setup's file and is not kept.
    Public Sub New(ByVal sName As String, ByVal sFormula As String, ByVal sDescription As String, ByVal nTimeframe As Integer, ByVal nSegments As Integer, ByVal nSegmentTimeframe As Integer, ByVal nMethod As CIndicatorLibBase.enuDynamicTrendMethod)
        Me.New(sName)
        msFormula = If(sFormula, "") : mnTimeframe = nTimeframe : mnSegments = nSegments : mnSegmentTF = nSegmentTimeframe : mnMethod = nMethod
    End Sub

End Class
