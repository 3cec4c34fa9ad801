Option Strict On

Imports DrasaDex

' Trend line settings: the line layout plus the alert flags and the template the line came from.
Friend Class CDrawSettingsTrendline
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Short = 1

    Friend nRealLine As Byte
    Friend lTag As Integer = -1
    Friend bEnabled As Boolean
    Friend bAlert As Boolean
    Friend sTemplate As String = ""
    Friend nChartZone As Byte
    Friend sTPExchange As String = ""

    ''' <summary>
    ''' A new object takes the segment type, but CheckGraphType also accepts plain, ray and dashed
    ''' horizontal lines, so this one layout serves all four.
    ''' </summary>
    Public Sub New()
        MyBase.mnGraphType = enuGraphType.enuGraphTypeSegment
        MyBase.mnVersion = VERSION_1
    End Sub

    ' Same field order in both methods; the across-timeframes flag is the last Int16.
    Protected Overrides Sub FromBinary(ByVal oReader As System.IO.BinaryReader)
        MyBase.FromBinary(oReader)
        nPeriod = ByteToPeriodicity(oReader.ReadByte)
        nRealLine = oReader.ReadByte
        lTag = oReader.ReadInt32
        ' The two flags take an Int16 each. 0 reads as False and any other value as True, and
        ' ToBinary writes True as -1.
        bEnabled = CBool(oReader.ReadInt16)
        bAlert = CBool(oReader.ReadInt16)
        ' BinaryReader and BinaryWriter length-prefix strings, so an empty template still takes
        ' its prefix byte in the stream.
        sTemplate = oReader.ReadString()
        ' Unlike the Tirone levels and vertical line layouts, the chart zone here is a single
        ' byte, not an Int32.
        nChartZone = oReader.ReadByte
        nCompression = oReader.ReadInt16
        sTPExchange = oReader.ReadString()
        bShowAcrossTimeframes = CBool(oReader.ReadInt16)
    End Sub

    Protected Overrides Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
        MyBase.ToBinary(oWriter)
        oWriter.Write(PeriodicityToByte(nPeriod))
        oWriter.Write(nRealLine)
        oWriter.Write(lTag)
        oWriter.Write(CShort(bEnabled))
        oWriter.Write(CShort(bAlert))
        oWriter.Write(sTemplate)
        oWriter.Write(nChartZone)
        oWriter.Write(nCompression)
        oWriter.Write(sTPExchange)
        oWriter.Write(CShort(bShowAcrossTimeframes))
    End Sub

    ''' <summary>
    ''' Or evaluates every comparison, and a match on any one of the four line types gives True.
    ''' </summary>
    Protected Overrides Function CheckGraphType() As Boolean
        Return (mnGraphType = enuGraphType.enuGraphTypeLine) Or (mnGraphType = enuGraphType.enuGraphTypeSegment) Or (mnGraphType = enuGraphType.enuGraphTypeRay) Or (mnGraphType = enuGraphType.enuGraphTypeDashedHLine)
    End Function

End Class
