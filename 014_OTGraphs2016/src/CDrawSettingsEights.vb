' Carries the settings of an eighths drawing: division count, line extension, price labels, width,
' placement on the chart, alert options, sub-type and scale type. The constructor fills in
' defaults. ToBinary and FromBinary move every field, after the base class's data, in one shared
' order, and FromBinary then normalises the sub-type once all fields are in. CheckGraphType
' accepts both this type and the Fibonacci retracement type.
Option Strict On

Imports DrasaDex
Imports OTUtility2016

Friend Class CDrawSettingsEights
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Short = 1

    Private Const CURRENT_VERSION As Short = VERSION_1

    Friend nDivideBy As Short

    Friend bExtendLines As Boolean

    Friend bPriceLabels As Boolean

    Friend fWidth As Single

    Friend nPeriod As enuPeriodicity

    Friend nRealLine As Byte

    Friend lTag As Integer = -1

    Friend nChartZone As enuPCDChartZone

    Friend nCompression As Short

    Friend bAlert As Boolean
    Friend bAlertEnabled As Boolean
    Friend nAlertLine As Short
    Friend bAutoCalcAlert As Boolean
    Friend bAlertAbove As Boolean

    Friend nSubType As Short

    Friend nScaleType As Integer

    Friend sTPExchange As String = ""

    Friend bShowAcrossTimeframes As Boolean = True

    Public Sub New()

        Me.mnGraphType = enuGraphType.enuGraphTypeEights
        Me.lTag = -1
        Me.nDivideBy = 8
        ' fWidth is set to 0 here, but the later assignment leaves it at 14.
        Me.fWidth = 0
        Me.bExtendLines = False
        Me.bPriceLabels = True
        Me.nScaleType = CDrawEights.enuScaleType.enuScaleTypePercentage
        Me.mnVersion = VERSION_1

        Me.fWidth = 14
        Me.nAlertLine = 0
        Me.bAlertEnabled = True
        Me.bAutoCalcAlert = True
        ' The sub-type starts as this class's own graph type, stored as a 16-bit number.
        Me.nSubType = CShort(enuGraphType.enuGraphTypeEights)

    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As System.IO.BinaryReader)

        MyBase.FromBinary(oReader)

        ' 38 bytes of fixed-size fields come before the exchange string: ten 16-bit values, one
        ' Single, two single bytes and three Int32 values.
        Me.nDivideBy = oReader.ReadInt16
        Me.bExtendLines = CBool(oReader.ReadInt16)
        Me.bPriceLabels = CBool(oReader.ReadInt16)
        Me.fWidth = oReader.ReadSingle
        Me.nPeriod = ByteToPeriodicity(oReader.ReadByte)
        Me.nRealLine = oReader.ReadByte
        Me.lTag = oReader.ReadInt32
        Me.nChartZone = CType(oReader.ReadInt32, enuPCDChartZone)
        Me.nCompression = oReader.ReadInt16
        Me.bAlert = CBool(oReader.ReadInt16)
        Me.bAlertEnabled = CBool(oReader.ReadInt16)
        Me.nAlertLine = oReader.ReadInt16
        Me.bAutoCalcAlert = CBool(oReader.ReadInt16)
        Me.bAlertAbove = CBool(oReader.ReadInt16)
        Me.nSubType = oReader.ReadInt16
        Me.nScaleType = oReader.ReadInt32
        Me.sTPExchange = oReader.ReadString()

        Me.bShowAcrossTimeframes = CBool(oReader.ReadInt16)

        ' A stored sub-type of enuGraphTypeOther is replaced by the eighths type, so the loaded
        ' settings never hold Other.
        If Me.nSubType = enuGraphType.enuGraphTypeOther Then Me.nSubType = CShort(enuGraphType.enuGraphTypeEights)

    End Sub

    Protected Overrides Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)

        MyBase.ToBinary(oWriter)

        oWriter.Write(Me.nDivideBy)
        oWriter.Write(CShort(Me.bExtendLines))
        oWriter.Write(CShort(Me.bPriceLabels))
        oWriter.Write(Me.fWidth)
        oWriter.Write(PeriodicityToByte(Me.nPeriod))
        oWriter.Write(Me.nRealLine)
        oWriter.Write(Me.lTag)
        oWriter.Write(CInt(Me.nChartZone))
        oWriter.Write(Me.nCompression)
        oWriter.Write(CShort(Me.bAlert))
        oWriter.Write(CShort(Me.bAlertEnabled))
        oWriter.Write(Me.nAlertLine)
        oWriter.Write(CShort(Me.bAutoCalcAlert))
        oWriter.Write(CShort(Me.bAlertAbove))
        oWriter.Write(Me.nSubType)
        oWriter.Write(Me.nScaleType)
        oWriter.Write(Me.sTPExchange)

        oWriter.Write(CShort(Me.bShowAcrossTimeframes))

    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        ' Uses Or rather than OrElse, so both comparisons run; the result is True for either graph
        ' type.
        Return (mnGraphType = enuGraphType.enuGraphTypeEights) Or (mnGraphType = enuGraphType.enuGraphTypeFibonacciRetracement)
    End Function

End Class
