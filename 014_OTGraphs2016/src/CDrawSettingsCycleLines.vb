' Keeps the persisted settings of a cycle-lines drawing. ToBinary writes the base class's data and
' then this class's fields, and FromBinary reads them back in exactly that sequence. That sequence
' is the only thing tying a field to its position in the stream.
Option Strict On

Imports DrasaDex
Imports OTUtility2016

Friend Class CDrawSettingsCycleLines
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Short = 1

    Private Const CURRENT_VERSION As Short = VERSION_1

    Friend nPeriod As enuPeriodicity
    Friend nRealLine As Byte
    ''' <summary>
    ''' -1 marks a tag that has not yet been assigned or loaded.
    ''' </summary>
    Friend lTag As Integer = -1
    Friend nChartZone As enuPCDChartZone
    Friend nCompression As Short

    Friend sTPExchange As String = ""

    Friend bShowAcrossTimeframes As Boolean = True

    Public Sub New()

        MyBase.mnGraphType = enuGraphType.enuGraphTypeCycleLines
        MyBase.mnVersion = VERSION_1

    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As System.IO.BinaryReader)

        MyBase.FromBinary(oReader)

        ' The periodicity is packed into one byte through ByteToPeriodicity and PeriodicityToByte,
        ' so both directions must use that same pair.
        nPeriod = ByteToPeriodicity(oReader.ReadByte)
        nRealLine = oReader.ReadByte
        lTag = oReader.ReadInt32
        nChartZone = CType(oReader.ReadInt32, enuPCDChartZone)
        nCompression = oReader.ReadInt16
        sTPExchange = oReader.ReadString()

        ' Read last, after the exchange string. True was stored as -1 by CShort, and any non-zero
        ' 16-bit value comes back as True.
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
        Return (mnGraphType = enuGraphType.enuGraphTypeCycleLines)
    End Function

End Class
