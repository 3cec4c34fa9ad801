' Holds a signal marker's settings: which signal, its single anchor point and width, and the
' display options. FromBinary restores them after the base class reads its part.
Imports System.IO
Imports DrasaDex

Friend Class CDrawSettingsSignal
    Inherits CDrawSettingsBase

    Private Const VERSION_1 As Int16 = 1
    Private Const CURRENT_VERSION As Int16 = VERSION_1

    Friend nSignal As enuSignals
    Friend dX1 As Date
    Friend fY1 As Single
    Friend fWidth As Single
    Friend nPeriod As enuPeriodicity
    Friend bNoClip As Boolean
    Friend lTag As Int32
    Friend nChartZone As enuPCDChartZone
    Friend nCompression As Int16
    Friend sTPExchange As String
    Friend bShowAcrossTimeframes As Boolean

    ''' <summary>
    ''' Starts with lTag -1, width 1, clipping allowed, display across timeframes and an empty
    ''' exchange.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mnGraphType = enuGraphType.enuGraphTypeSignal
        lTag = -1
        mnVersion = VERSION_1
        fWidth = 1
        bNoClip = False
        bShowAcrossTimeframes = True
        sTPExchange = ""
    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As BinaryReader)
        MyBase.FromBinary(oReader)

        ' The signal kind is a four-byte integer and comes first, ahead of its date and price.
        nSignal = oReader.ReadInt32
        dX1 = Date.FromOADate(oReader.ReadDouble)
        fY1 = oReader.ReadSingle
        fWidth = oReader.ReadSingle
        nPeriod = oReader.ReadInt16
        ' bNoClip, like the timeframe flag, is two bytes in which any nonzero value means True.
        bNoClip = (oReader.ReadInt16 <> 0)
        lTag = oReader.ReadInt32
        nChartZone = oReader.ReadInt32
        nCompression = oReader.ReadInt16
        sTPExchange = oReader.ReadString
        bShowAcrossTimeframes = (oReader.ReadInt16 <> 0)
    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        Return (mnGraphType = enuGraphType.enuGraphTypeSignal)
    End Function

End Class
