' Holds parallel-lines settings, chiefly the spacing fDistance, on top of the line base class. It
' round-trips them through a binary stream after the base class's part. FromBinary reads exactly
' the sequence ToBinary writes, so the two must change together.
Imports System.IO
Imports DrasaDex

Friend Class CDrawSettingsParallelLines
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Int16 = 1
    Private Const CURRENT_VERSION As Int16 = VERSION_1

    Friend nPeriod As enuPeriodicity
    Friend nRealLine As Byte
    Friend lTag As Int32
    Friend nChartZone As enuPCDChartZone
    Friend nCompression As Int16
    Friend sTPExchange As String
    Friend fDistance As Single
    Friend bShowAcrossTimeframes As Boolean

    ''' <summary>
    ''' lTag starts at -1, the exchange at an empty string and cross-timeframe display on, while
    ''' fDistance starts at 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mnGraphType = enuGraphType.enuGraphTypeParallelLines
        mnVersion = VERSION_1
        lTag = -1
        bShowAcrossTimeframes = True
        sTPExchange = ""
    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As BinaryReader)
        MyBase.FromBinary(oReader)
        ' Periodicity occupies a single byte through the PeriodicityToByte and ByteToPeriodicity
        ' pair.
        nPeriod = ByteToPeriodicity(oReader.ReadByte)
        nRealLine = oReader.ReadByte
        lTag = oReader.ReadInt32
        nChartZone = oReader.ReadInt32
        nCompression = oReader.ReadInt16
        sTPExchange = oReader.ReadString
        ' The distance sits between the exchange string and the flag, so a field inserted ahead of
        ' it shifts every later read.
        fDistance = oReader.ReadSingle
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
        oWriter.Write(fDistance)
        oWriter.Write(CType(bShowAcrossTimeframes, Int16))
    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        Return mnGraphType = enuGraphType.enuGraphTypeParallelLines
    End Function
End Class
