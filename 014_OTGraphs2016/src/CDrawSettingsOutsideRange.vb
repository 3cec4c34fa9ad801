' Holds settings for an outside-range drawing: two dated price points, two further prices fYR1 and
' fYR2, and line colour, style and width. It derives from CDrawSettingsBase rather than the line
' base, so it keeps its own line fields. ToBinary and FromBinary mirror each other field for field
' after the base part, so their orders must change together.
Imports System.IO
Imports DrasaDex

Friend Class CDrawSettingsOutsideRange
    Inherits CDrawSettingsBase

    Private Const VERSION_1 As Int16 = 1
    Private Const CURRENT_VERSION As Int16 = VERSION_1

    Friend nPeriod As enuPeriodicity
    Friend nCompression As Int16
    Friend sTPExchange As String
    Friend nRealLine As Byte
    Friend nChartZone As enuPCDChartZone
    Friend lTag As Int32
    Friend nColor As Int32
    Friend nStyle As enuLineStyle
    Friend nWidth As Int16
    Friend dX1 As Date
    Friend fY1 As Single
    Friend dX2 As Date
    Friend fY2 As Single
    Friend fYR1 As Single
    Friend fYR2 As Single
    Friend bShowAcrossTimeframes As Boolean

    ''' <summary>
    ''' Defaults are lTag -1, a solid one-pixel line, an empty exchange string and display across
    ''' timeframes, while nColor stays 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mnGraphType = enuGraphType.enuGraphTypeOutsideRange
        lTag = -1
        mnVersion = VERSION_1
        nWidth = 1
        nStyle = enuLineStyle.enuLineStyleSolid
        sTPExchange = ""
        bShowAcrossTimeframes = True
    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As BinaryReader)
        MyBase.FromBinary(oReader)
        nPeriod = ByteToPeriodicity(oReader.ReadByte)
        nCompression = oReader.ReadInt16
        sTPExchange = oReader.ReadString
        nRealLine = oReader.ReadByte
        nChartZone = oReader.ReadInt32
        lTag = oReader.ReadInt32
        nColor = oReader.ReadInt32
        ' Style travels as four bytes and width as two, matching the Int32 and Int16 writes in
        ' ToBinary.
        nStyle = oReader.ReadInt32
        nWidth = oReader.ReadInt16
        ' Both dates are stored back to back as OLE Automation doubles, followed by all four
        ' prices, so the stream order differs from the declaration order.
        dX1 = Date.FromOADate(oReader.ReadDouble)
        dX2 = Date.FromOADate(oReader.ReadDouble)
        fY1 = oReader.ReadSingle
        fY2 = oReader.ReadSingle
        fYR1 = oReader.ReadSingle
        fYR2 = oReader.ReadSingle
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
        oWriter.Write(nColor)
        oWriter.Write(nStyle)
        oWriter.Write(nWidth)
        oWriter.Write(dX1.ToOADate)
        oWriter.Write(dX2.ToOADate)
        oWriter.Write(fY1)
        oWriter.Write(fY2)
        oWriter.Write(fYR1)
        oWriter.Write(fYR2)

        ' True is written as -1 through CType and comes back True, because FromBinary only tests
        ' for nonzero.
        oWriter.Write(CType(bShowAcrossTimeframes, Int16))
    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        Return mnGraphType = enuGraphType.enuGraphTypeOutsideRange
    End Function

End Class
