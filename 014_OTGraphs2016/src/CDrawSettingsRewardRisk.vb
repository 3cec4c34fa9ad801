' Holds reward-to-risk drawing settings. FromBinary fills them from a binary stream in one fixed
' field order, after the base class has read its own part.
Imports System.IO
Imports DrasaDex

Friend Class CDrawSettingsRewardRisk
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Int16 = 1
    Private Const CURRENT_VERSION As Int16 = VERSION_1

    Friend bExtendLines As Boolean
    Friend bPriceLabels As Boolean
    Friend fWidth As Single
    Friend nPeriod As enuPeriodicity
    Friend nRealLine As Byte
    Friend lTag As Int32
    Friend nChartZone As enuPCDChartZone
    Friend nCompression As Int16
    Friend sTPExchange As String
    Friend nDecimals As Int16
    Friend fRatio As Single
    Friend nScaleType As Int32
    Friend bShowAcrossTimeframes As Boolean

    ''' <summary>
    ''' Defaults are price labels on, lines not extended, width 14, ratio 3, nScaleType 11, lTag -1
    ''' and cross-timeframe display on.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mnGraphType = enuGraphType.enuGraphTypeRewardRisk
        lTag = -1
        bExtendLines = False
        bPriceLabels = True
        nScaleType = 11
        mnVersion = VERSION_1
        fWidth = 14
        fRatio = 3
        sTPExchange = ""
        bShowAcrossTimeframes = True
    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As BinaryReader)
        MyBase.FromBinary(oReader)

        ' Both flags are two-byte integers in which any nonzero value means True.
        bExtendLines = (oReader.ReadInt16 <> 0)
        bPriceLabels = (oReader.ReadInt16 <> 0)
        fWidth = oReader.ReadSingle
        ' Periodicity is read here as a two-byte integer directly rather than through
        ' ByteToPeriodicity, and nRealLine is also read as two bytes although the field is a Byte.
        nPeriod = oReader.ReadInt16
        nRealLine = oReader.ReadInt16
        lTag = oReader.ReadInt32
        nChartZone = oReader.ReadInt32
        nCompression = oReader.ReadInt16
        sTPExchange = oReader.ReadString
        nDecimals = oReader.ReadInt16
        fRatio = oReader.ReadSingle
        nScaleType = oReader.ReadInt32
        bShowAcrossTimeframes = (oReader.ReadInt16 <> 0)
    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        Return (mnGraphType = enuGraphType.enuGraphTypeRewardRisk)
    End Function

End Class
