Imports System.Xml

' The kinds of signal-rank condition: the number CDSSSignalRank.Save writes as a condition's Type.
Public Enum enumDSSSignalRankConditionType
    enumDSSSRCTypeAPR = 1
    enumDSSSRCTypePPT = 2
    enumDSSSRCTypeHitRate = 3
End Enum

' A condition on the voted signals' annual percentage return (015 CDSSManager compares TSTATS.btapr).
Public Class CDSSSignalRankConditionAPR
    Inherits CDSSSignalRankCondition

    Public Sub New(xmlNode As XmlNode)
        MyBase.New(xmlNode)
    End Sub
End Class

' A condition on the voted signals' average profit per trade (TSTATS.fBTAvgPerTrade).
Public Class CDSSSignalRankConditionPPT
    Inherits CDSSSignalRankCondition

    Public Sub New(xmlNode As XmlNode)
        MyBase.New(xmlNode)
    End Sub
End Class

' A condition on the voted signals' hit rate (TSTATS.bthr).
Public Class CDSSSignalRankConditionHitRate
    Inherits CDSSSignalRankCondition

    Public Sub New(xmlNode As XmlNode)
        MyBase.New(xmlNode)
    End Sub
End Class
