Option Strict On

Imports DrasaDex

' Target line settings (the arrow layout).
Friend Class CDrawSettingsTarget
    Inherits CDrawSettingsLineBase

    ''' <summary>
    ''' Passed to the base class through mnVersion.
    ''' </summary>
    Private Const VERSION_1 As Short = 1

    Friend nRealLine As Byte
    ''' <summary>
    ''' -1 is the value kept until a tag is assigned or read.
    ''' </summary>
    Friend lTag As Integer = -1
    Friend nChartZone As enuPCDChartZone
    Friend sTPExchange As String = ""

    Public Sub New()
        MyBase.mnGraphType = enuGraphType.enuGraphTypeTarget
        MyBase.mnVersion = VERSION_1
    End Sub

    ' Same field order in both methods; the across-timeframes flag is the last Int16.
    Protected Overrides Sub FromBinary(ByVal oReader As System.IO.BinaryReader)
        ' The base class fields come first in the stream, so the MyBase calls must stay first in
        ' both methods.
        MyBase.FromBinary(oReader)
        nPeriod = ByteToPeriodicity(oReader.ReadByte)
        nRealLine = oReader.ReadByte
        lTag = oReader.ReadInt32
        nChartZone = CType(oReader.ReadInt32, enuPCDChartZone)
        nCompression = oReader.ReadInt16
        ' BinaryReader strings are length-prefixed, so an empty exchange name reads back as empty.
        sTPExchange = oReader.ReadString()
        ' Any nonzero Int16 reads back as True; ToBinary writes True as CShort(True), which is -1.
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
        ' True only when the graph type read or set is the target type.
        Return (mnGraphType = enuGraphType.enuGraphTypeTarget)
    End Function

End Class
