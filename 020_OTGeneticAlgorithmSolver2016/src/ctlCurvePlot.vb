Option Explicit On

' The training curve of frmGARun: rules found (bars) and average fitness of the fittest (line)
' per iteration, the long pass and then the short pass.
Public Class ctlCurvePlot
    Inherits DrasaDex.ctlBase

    Private msTitle As String = "", msYTitle As String = "", msXTitle As String = ""
    ''' <summary>
    ''' Four series indexed as side * 2 + kind: 0 and 1 are the long pass's rules and fitness, 2 and
    ''' 3 the short pass's. The arrays are kept as passed, so OnPaint draws whatever they hold at
    ''' repaint time.
    ''' </summary>
    Private mafSeries(3)() As Single
    ''' <summary>
    ''' Iteration counts of the long pass (0) and the short pass (1); together they set the width of
    ''' the shared x axis.
    ''' </summary>
    Private manIterations(1) As Integer

    Public Sub New()
        DoubleBuffered = True
        BackColor = Color.White
    End Sub

    ' Takes the place and size of the hidden placeholder label.
    Public Sub SetControlSize(ByVal oPlaceholder As Control)
        Bounds = oPlaceholder.Bounds
        If Parent Is Nothing AndAlso oPlaceholder.Parent IsNot Nothing Then oPlaceholder.Parent.Controls.Add(Me)
        BringToFront()
    End Sub

    Public Sub Initialize(ByVal sTitle As String, ByVal sYTitle As String, ByVal sXTitle As String, ByVal fMinY As Single, ByVal bLogScale As Boolean,
                          ByVal nIterationsLong As Integer, ByVal oReserved As Object, ByVal afRulesLong() As Single, ByVal afFitnessLong() As Single,
                          ByVal nIterationsShort As Integer, ByVal afRulesShort() As Single, ByVal afFitnessShort() As Single, ByVal bShowLegend As Boolean)
        msTitle = sTitle : msYTitle = sYTitle : msXTitle = sXTitle
        manIterations(0) = nIterationsLong : manIterations(1) = nIterationsShort
        mafSeries(0) = afRulesLong : mafSeries(1) = afFitnessLong : mafSeries(2) = afRulesShort : mafSeries(3) = afFitnessShort
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        ' Margins are 30 left, 20 top, 10 right and 20 bottom. Math.Max keeps width and height at
        ' least 1 on a very small control.
        Dim rcPlot As New Rectangle(30, 20, Math.Max(1, Width - 40), Math.Max(1, Height - 40))
        g.DrawString(msTitle, Font, Brushes.Black, 30, 2)
        g.DrawString(msXTitle, Font, Brushes.Black, rcPlot.Left, rcPlot.Bottom + 2)
        g.DrawRectangle(Pens.Gray, rcPlot)
        ' At least 1, so the x division cannot fail when both counts are zero.
        Dim nTotal As Integer = Math.Max(1, manIterations(0) + manIterations(1))
        For nSide As Integer = 0 To 1
            ' The short pass starts where the long pass ends. With 100 long and 50 short
            ' iterations, the short pass's first point sits at 100/150 of the plot width.
            Dim nOffset As Integer = If(nSide = 0, 0, manIterations(0))
            For nKind As Integer = 0 To 1
                Dim af() As Single = mafSeries(nSide * 2 + nKind)
                If af Is Nothing OrElse af.Length = 0 Then Continue For
                ' Each series is scaled to its own maximum, but never below 1. A fitness peak of
                ' 0.4 therefore reaches only 40% of the height.
                Dim fMax As Single = Math.Max(1.0F, af.Max())
                ' Rule bars are steel blue on both sides; the fitness line is green for the long
                ' pass and red for the short pass.
                Dim oPen As Pen = If(nKind = 0, Pens.SteelBlue, If(nSide = 0, Pens.Green, Pens.Red))
                Dim ptPrev As PointF = PointF.Empty
                For i As Integer = 0 To af.Length - 1
                    Dim pt As New PointF(rcPlot.Left + CSng(rcPlot.Width * (nOffset + i) / nTotal), rcPlot.Bottom - rcPlot.Height * af(i) / fMax)
                    If nKind = 0 Then
                        g.DrawLine(oPen, pt.X, rcPlot.Bottom, pt.X, pt.Y)
                    ElseIf i > 0 Then
                        g.DrawLine(oPen, ptPrev, pt)
                    End If
                    ptPrev = pt
                Next
            Next
        Next
    End Sub

End Class
