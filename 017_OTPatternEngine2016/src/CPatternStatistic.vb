Option Strict Off
Option Explicit On

' When a pattern was last analysed for a symbol, and the date of the last bar it saw then.
Friend Class CPatternStatistic

    Private msName As String
    Private mdLastBarDate As Date
    Private mdLastAnalyzed As Date

    Public Sub New(ByVal sPatternName As String, ByVal dLastBarDate As Date, ByVal dAnalysisDate As Date)
        msName = sPatternName
        mdLastBarDate = dLastBarDate
        mdLastAnalyzed = dAnalysisDate
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return msName
        End Get
    End Property

    Public Property LastBarDate() As Date
        Get
            Return mdLastBarDate
        End Get
        Set(ByVal value As Date)
            mdLastBarDate = value
        End Set
    End Property

    Public Property LastAnalyzed() As Date
        Get
            Return mdLastAnalyzed
        End Get
        Set(ByVal value As Date)
            mdLastAnalyzed = value
        End Set
    End Property

End Class
