Option Explicit On

' One rule of the genetic algorithm: its genes (-1 = don't care) and the results of the last
' fitness run over the data set.
<Serializable()>
Public Class CChromosome

    Public Genes() As Integer
    Public Fitness As Single
    Public Hits As Integer
    Public Profit As Single
    Public APR As Single
    Public HitRate As Single
    Public StandardDeviation As Single
    Public SignalToNoiseRatio As Single
    Public AvgBarsInTrade As Single
    Public Excursion As Single
    Public WildersRisk As Single
    Public Uniqueness As Single
    Public NumActiveGenes As Integer
    Public RuleNumber As Integer
    Public StartDate As Date
    Public EndDate As Date

    ' Clears the results; the genes stay.
    Public Sub Reset()
        Fitness = 0 : Hits = 0 : Profit = 0 : APR = 0 : HitRate = 0 : StandardDeviation = 0
        SignalToNoiseRatio = 0 : AvgBarsInTrade = 0 : Excursion = 0 : WildersRisk = 0 : Uniqueness = 0 : NumActiveGenes = 0
    End Sub

    ' Copies the genes and results of oSource.
    Public Sub Initialize(ByVal oSource As CChromosome)
        Genes = If(oSource.Genes Is Nothing, Nothing, CType(oSource.Genes.Clone(), Integer()))
        Fitness = oSource.Fitness : Hits = oSource.Hits : Profit = oSource.Profit : APR = oSource.APR : HitRate = oSource.HitRate
        StandardDeviation = oSource.StandardDeviation : SignalToNoiseRatio = oSource.SignalToNoiseRatio : AvgBarsInTrade = oSource.AvgBarsInTrade
        Excursion = oSource.Excursion : WildersRisk = oSource.WildersRisk : Uniqueness = oSource.Uniqueness : NumActiveGenes = oSource.NumActiveGenes
        RuleNumber = oSource.RuleNumber : StartDate = oSource.StartDate : EndDate = oSource.EndDate
    End Sub

    ' True when both rules have the same genes.
    Public Function CompareTo(ByVal oOther As CChromosome) As Boolean
        If oOther Is Nothing OrElse Genes Is Nothing OrElse oOther.Genes Is Nothing OrElse Genes.Length <> oOther.Genes.Length Then Return False
        For i As Integer = 0 To Genes.Length - 1
            If Genes(i) <> oOther.Genes(i) Then Return False
        Next
        Return True
    End Function

End Class
