' Holds option-finder settings. These are a target type with point, range and double-range inputs,
' min/max filter pairs, loss and margin amounts, a direction and label options. Settings copy
' through Clone, stream through ToBinary/FromBinary and load or save against a path and table
' name. A read-only Dirty flag accompanies them.
Imports System.IO
Imports System.Runtime.InteropServices

<Guid("5138EF45-A8BF-4F0E-AB14-64CD55A7477D")> _
Public Interface IOptionFinderSettings
    ''' <summary>
    ''' Explicit values 0 to 3. The Point, Range and DoubleRange property groups below carry the
    ''' inputs for the first three target types by name.
    ''' </summary>
    <Guid("58453188-FA51-4F6F-9802-88D9C35B7A26")> _
    Enum enuOptionTargetType
        enuPoint = 0
        enuRange = 1
        enuDoubleRange = 2
        enuExpiration = 3
    End Enum

    ''' <summary>
    ''' No explicit values, so members take 0 to 4 in order, for example enuNeutralBullish is 3.
    ''' Inserting a member shifts every later value.
    ''' </summary>
    <Guid("D2041573-D702-47F7-927D-B598338309AE")> _
    Enum enuOptionFinderDirection
        enuBullish
        enuBearish
        enuNeutral
        enuNeutralBullish
        enuNeutralBearish
    End Enum

    ''' <summary>
    ''' enuLeft is set to 0, so enuCenter becomes 1 and enuRight 2.
    ''' </summary>
    <Guid("F024CFFA-92AF-4660-B329-EBF561B26E43")> _
    Enum enuOptionLabelJustify
        enuLeft = 0
        enuCenter
        enuRight
    End Enum

    Sub ToBinary(ByVal oWriter As BinaryWriter)
    Sub FromBinary(ByVal oReader As BinaryReader)
    Function Clone() As IOptionFinderSettings
    ''' <summary>
    ''' CompareTo is declared directly and typed to IOptionFinderSettings. This interface does not
    ''' inherit IComparable.
    ''' </summary>
    Function CompareTo(ByVal oSettings As IOptionFinderSettings) As Integer
    Sub Load(ByVal sPath As String, ByVal sTableName As String)
    Sub Save(ByVal sPath As String, ByVal sTableName As String)

    Property TargetType As enuOptionTargetType
    ''' <summary>
    ''' Point and range inputs are strings, so any numeric use needs a conversion. The double range
    ''' has four prices but only two times and no loss fields.
    ''' </summary>
    Property PointPrice As String
    Property PointTime As String
    Property PointLoss As String
    Property RangePrice1 As String
    Property RangeTime1 As String
    Property RangePrice2 As String
    Property RangeTime2 As String
    Property RangeLoss1 As String
    Property RangeLoss2 As String
    Property DoubleRangePrice1 As String
    Property DoubleRangeTime1 As String
    Property DoubleRangePrice2 As String
    Property DoubleRangeTime2 As String
    Property DoubleRangePrice3 As String
    Property DoubleRangePrice4 As String
    Property ApplyFilters As Boolean
    Property RunAllPlans As Boolean
    Property RiskFixedLoss As Boolean
    Property CurveLabelsPercent As Boolean
    Property CurveLabelsPoints As Boolean
    Property CurveLabelsTotalGain As Boolean
    ''' <summary>
    ''' Margin, loss and calculated maximum amounts are Double, while price, volume, spread, IV and
    ''' gain bounds are Single.
    ''' </summary>
    Property MarginMin As Double
    Property MarginMax As Double
    Property PriceMin As Single
    Property PriceMax As Single
    Property VolumeMin As Single
    Property VolumeMax As Single
    Property BidAskSpreadMin As Single
    Property BidAskSpreadMax As Single
    Property BidAskSpreadPercentMin As Single
    Property BidAskSpreadPercentMax As Single
    Property IVMin As Single
    Property IVMax As Single
    Property GainUnitMin As Single
    Property GainUnitMax As Single
    Property GainTotalValueMin As Single
    Property GainTotalValueMax As Single
    Property LossAmount As Double
    Property AdjustedLossAmount1 As Double
    Property AdjustedLossAmount2 As Double
    Property IVMultiplier As Single
    Property CalcMarginMax As Double
    Property CalcRiskMax As Double
    Property MaxPriceAtExpiration As Single
    Property OptionFinderDirection As enuOptionFinderDirection
    Property OptionLabelJustify As enuOptionLabelJustify
    ReadOnly Property Dirty() As Boolean
End Interface
