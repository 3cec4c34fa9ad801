Option Explicit On

' A colour chart: panes of the chart (zone and pane), each split in areas whose bars are coloured by the
' first criteria rule (a rule on a symbol, "Current" = the chart's own) that holds; as CChartTemplate saves it.
Public Class CColorChart
    ''' <summary>
    ''' Panes are kept in list order. Item reads this list from index 0, so valid indexes run from 0
    ''' to NumColorPanes - 1, and any other index throws ArgumentOutOfRangeException.
    ''' </summary>
    Private ReadOnly moPanes As New List(Of CColorPane)

    Public ReadOnly Property NumColorPanes() As Integer
        Get
            Return moPanes.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal nPane As Integer) As CColorPane
        Get
            Return moPanes(nPane)
        End Get
    End Property

End Class

''' <summary>
''' A pane's areas are addressed the same way as the chart's panes: Item(n) for n from 0 to
''' NumColorPaneAreas - 1.
''' </summary>
Public Class CColorPane
    Private ReadOnly moAreas As New List(Of CColorPaneArea)

    Public Property ChartZone As DrasaDex.enuPCDChartZone
    Public Property Pane As Integer

    Public ReadOnly Property NumColorPaneAreas() As Integer
        Get
            Return moAreas.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal nArea As Integer) As CColorPaneArea
        Get
            Return moAreas(nArea)
        End Get
    End Property

End Class

Public Class CColorPaneArea
    ''' <summary>
    ''' Each rule is one tuple, so Rule, Symbol, Color and Function called with the same index all
    ''' read one rule. For example, index 2 gives the third rule's text, symbol, colour and function
    ''' together.
    ''' </summary>
    Private ReadOnly moRules As New List(Of (sRule As String, sSymbol As String, oColor As System.Drawing.Color, sFunction As String))

    Public Property Area As String

    Public ReadOnly Property NumCriteriaRules() As Integer
        Get
            Return moRules.Count
        End Get
    End Property

    Public ReadOnly Property Rule(ByVal nRule As Integer) As String
        Get
            Return moRules(nRule).sRule
        End Get
    End Property

    Public ReadOnly Property Symbol(ByVal nRule As Integer) As String
        Get
            Return moRules(nRule).sSymbol
        End Get
    End Property

    Public ReadOnly Property Color(ByVal nRule As Integer) As System.Drawing.Color
        Get
            Return moRules(nRule).oColor
        End Get
    End Property

    ''' <summary>
    ''' The brackets are needed because Function is a Visual Basic keyword.
    ''' </summary>
    Public ReadOnly Property [Function](ByVal nRule As Integer) As String
        Get
            Return moRules(nRule).sFunction
        End Get
    End Property

End Class
