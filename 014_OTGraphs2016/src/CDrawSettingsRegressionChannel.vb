' Holds regression channel settings, including whether the channel extends left and right. It
' round-trips them through a binary stream after the base class's part, in the same order both
' ways.
Imports System.IO
Imports DrasaDex

Friend Class CDrawSettingsRegressionChannel
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Int16 = 1
    Private Const CURRENT_VERSION As Int16 = VERSION_1

    Friend nPeriod As enuPeriodicity
    Friend nRealLine As Byte
    Friend lTag As Int32
    Friend nChartZone As enuPCDChartZone
    Friend nCompression As Int16
    Friend sTPExchange As String
    Friend bExtendLeft As Boolean
    Friend bExtendRight As Boolean
    Friend bShowAcrossTimeframes As Boolean

    ''' <summary>
    ''' Defaults are lTag -1, an empty exchange and display across timeframes, with no extension on
    ''' either side.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mnGraphType = enuGraphType.enuGraphTypeRegressionChannel
        mnVersion = VERSION_1
        bShowAcrossTimeframes = True
        lTag = -1
        sTPExchange = ""
    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As BinaryReader)
        MyBase.FromBinary(oReader)

        nPeriod = ByteToPeriodicity(oReader.ReadByte)
        nRealLine = oReader.ReadByte
        lTag = oReader.ReadInt32
        nChartZone = oReader.ReadInt32
        nCompression = oReader.ReadInt16
        sTPExchange = oReader.ReadString
        ' The extend flags are one-byte Booleans while the timeframe flag below is a two-byte
        ' integer, so each read must keep its own width to stay aligned with ToBinary.
        bExtendLeft = oReader.ReadBoolean
        bExtendRight = oReader.ReadBoolean
        bShowAcrossTimeframes = (oReader.ReadInt16 <> 0)
    End Sub
    Protected Overrides Sub ToBinary(ByVal oWriter As BinaryWriter)
        MyBase.ToBinary(oWriter)
        oWriter.Write(PeriodicityToByte(nPeriod))
        oWriter.Write(nRealLine)
        oWriter.Write(lTag)
        oWriter.Write(nChartZone)
        oWriter.Write(nCompression)
        oWriter.Write(sTPExchange)
        oWriter.Write(bExtendLeft)
        oWriter.Write(bExtendRight)
        ' This writes -1 for True and 0 for False, and FromBinary accepts any nonzero value as
        ' True.
        oWriter.Write(CType(bShowAcrossTimeframes, Int16))
    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        Return (mnGraphType = enuGraphType.enuGraphTypeRegressionChannel)
    End Function

End Class
