' Holds sine wave settings, amplitude and frequency with the wave's own colour, style and width.
' It round-trips them through a binary stream after the base class's part. ToBinary and FromBinary
' keep the same order and widths, so a field moved in one must be moved in the other.
Imports System.IO
Imports DrasaDex

Public Class CDrawSettingsSineWave
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Int16 = 1
    Private Const CURRENT_VERSION As Int16 = VERSION_1

    Friend nPeriod As enuPeriodicity
    Friend nRealLine As Byte
    Friend lTag As Int32
    Friend nChartZone As enuPCDChartZone
    Friend nCompression As Int16
    Friend sTPExchange As String
    Friend fAmplitude As Single
    Friend fFrequency As Single
    Friend nColor As Int32
    Friend nStyle As enuLineStyle
    Friend nWidth As Int16
    Friend bShowAcrossTimeframes As Boolean

    ''' <summary>
    ''' Only the graph type and version are set here, so amplitude, frequency and the line fields
    ''' start at zero and the exchange string at Nothing.
    ''' </summary>
    Public Sub New()
        mnGraphType = enuGraphType.enuGraphTypeSineWave
        mnVersion = CURRENT_VERSION
    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As BinaryReader)
        MyBase.FromBinary(oReader)
        ' One byte holds the periodicity and two the compression, and the exchange string carries
        ' its own length prefix.
        nPeriod = ByteToPeriodicity(oReader.ReadByte)
        nRealLine = oReader.ReadByte
        lTag = oReader.ReadInt32
        nChartZone = oReader.ReadInt32
        nCompression = oReader.ReadInt16
        sTPExchange = oReader.ReadString
        fAmplitude = oReader.ReadSingle
        fFrequency = oReader.ReadSingle
        nColor = oReader.ReadInt32
        nStyle = oReader.ReadInt32
        nWidth = oReader.ReadInt16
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
        oWriter.Write(fAmplitude)
        oWriter.Write(fFrequency)
        oWriter.Write(nColor)
        oWriter.Write(nStyle)
        oWriter.Write(nWidth)
        ' True becomes -1 through CType, and FromBinary reads any nonzero value as True.
        oWriter.Write(CType(bShowAcrossTimeframes, Int16))
    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        Return mnGraphType = enuGraphType.enuGraphTypeSineWave
    End Function

End Class
