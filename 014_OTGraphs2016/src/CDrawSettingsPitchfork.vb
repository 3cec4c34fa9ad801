' Holds a pitchfork's three anchor points (centre, high, low) plus colour, style and width. It
' saves and restores them through a binary stream after the base class's part. Both directions
' list the three dates together and then the three prices, so the stream groups coordinates by
' axis rather than by point. ToBinary and FromBinary must keep that shared order.
Imports System.IO
Imports DrasaDex

Public Class CDrawSettingsPitchfork
    Inherits CDrawSettingsBase

    Private Const VERSION_1 As Int16 = 1
    Private Const CURRENT_VERSION As Int16 = VERSION_1

    Friend nPeriod As enuPeriodicity
    Friend nCompression As Int16
    Friend sTPExchange As String
    Friend nRealLine As Byte
    Friend nChartZone As enuPCDChartZone
    Friend lTag As Int32
    Friend dCenterX As Date
    Friend fCenterY As Single
    Friend dHighX As Date
    Friend fHighY As Single
    Friend dLowX As Date
    Friend fLowY As Single
    Friend nColor As Int32
    Friend nStyle As enuLineStyle
    Friend nWidth As Int16
    Friend bShowAcrossTimeframes As Boolean

    ''' <summary>
    ''' Only the graph type and version are set here, so every other field keeps its type default
    ''' and the exchange string starts as Nothing.
    ''' </summary>
    Public Sub New()
        mnGraphType = enuGraphType.enuGraphTypePitchfork
        mnVersion = CURRENT_VERSION
    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As BinaryReader)
        MyBase.FromBinary(oReader)
        ' One byte holds periodicity and two hold compression, then the exchange follows as the
        ' length-prefixed string that ReadString expects.
        nPeriod = ByteToPeriodicity(oReader.ReadByte)
        nCompression = oReader.ReadInt16
        sTPExchange = oReader.ReadString
        nRealLine = oReader.ReadByte
        nChartZone = oReader.ReadInt32
        lTag = oReader.ReadInt32
        ' A point's date and price are not adjacent: the centre, high and low dates come first,
        ' then the same three prices in the same order.
        dCenterX = Date.FromOADate(oReader.ReadDouble)
        dHighX = Date.FromOADate(oReader.ReadDouble)
        dLowX = Date.FromOADate(oReader.ReadDouble)
        fCenterY = oReader.ReadSingle
        fHighY = oReader.ReadSingle
        fLowY = oReader.ReadSingle
        nColor = oReader.ReadInt32
        nStyle = oReader.ReadInt32
        nWidth = oReader.ReadInt16
        ' Any nonzero saved value, including the -1 that CType(True, Int16) produces, reads as
        ' True.
        bShowAcrossTimeframes = (oReader.ReadInt16 <> 0)
    End Sub
    Protected Overrides Sub ToBinary(ByVal oWriter As BinaryWriter)
        MyBase.ToBinary(oWriter)
        oWriter.Write(PeriodicityToByte(nPeriod))
        oWriter.Write(nCompression)
        oWriter.Write(sTPExchange)
        oWriter.Write(nRealLine)
        oWriter.Write(nChartZone)
        oWriter.Write(lTag)
        oWriter.Write(dCenterX.ToOADate)
        oWriter.Write(dHighX.ToOADate)
        oWriter.Write(dLowX.ToOADate)
        oWriter.Write(fCenterY)
        oWriter.Write(fHighY)
        oWriter.Write(fLowY)
        oWriter.Write(nColor)
        oWriter.Write(nStyle)
        oWriter.Write(nWidth)
        oWriter.Write(CType(bShowAcrossTimeframes, Int16))
    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        Return mnGraphType = enuGraphType.enuGraphTypePitchfork
    End Function

End Class
