' Holds the saved settings of an arrow drawing and round-trips them through a binary stream. After
' the base class's data, both stream methods handle the period, line number, tag, chart zone,
' compression, exchange text and timeframe flag in the same order. A new field must go into both
' methods at the same position.
Option Strict On

Imports DrasaDex
Imports OTUtility2016

Friend Class CDrawSettingsArrow
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Short = 1

    Private Const CURRENT_VERSION As Short = VERSION_1

    Friend nPeriod As enuPeriodicity
    Friend nCompression As Short
    Friend nRealLine As Byte
    Friend lTag As Integer = -1
    Friend nChartZone As enuPCDChartZone
    Friend sTPExchange As String = ""
    ''' <summary>
    ''' New arrows show on every timeframe until FromBinary overwrites the flag.
    ''' </summary>
    Friend bShowAcrossTimeframes As Boolean = True

    Public Sub New()

        MyBase.mnGraphType = enuGraphType.enuGraphTypeArrow
        MyBase.mnVersion = VERSION_1

    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As System.IO.BinaryReader)

        MyBase.FromBinary(oReader)

        ' Twelve bytes of fixed-size fields (1+1+4+4+2) come before the length-prefixed exchange
        ' string.
        nPeriod = ByteToPeriodicity(oReader.ReadByte)
        nRealLine = oReader.ReadByte
        lTag = oReader.ReadInt32
        nChartZone = CType(oReader.ReadInt32, enuPCDChartZone)
        nCompression = oReader.ReadInt16
        sTPExchange = oReader.ReadString()

        bShowAcrossTimeframes = CBool(oReader.ReadInt16)

    End Sub

    Protected Overrides Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)

        MyBase.ToBinary(oWriter)

        oWriter.Write(PeriodicityToByte(nPeriod))
        oWriter.Write(nRealLine)
        oWriter.Write(lTag)
        oWriter.Write(CInt(nChartZone))
        oWriter.Write(nCompression)
        oWriter.Write(sTPExchange)

        oWriter.Write(CShort(bShowAcrossTimeframes))

    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        Return (mnGraphType = enuGraphType.enuGraphTypeArrow)
    End Function

End Class
