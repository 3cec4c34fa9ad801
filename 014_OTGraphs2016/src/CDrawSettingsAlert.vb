' Holds the saved settings of a chart alert line and moves them to and from a binary stream.
' ToBinary and FromBinary each call the base class first, then handle the alert's own fields in
' one fixed order. The two sequences must stay in step, because the stream carries no markers to
' resynchronise on.
Option Strict On

Imports DrasaDex
Imports OTUtility2016

Friend Class CDrawSettingsAlert
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Short = 1

    Private Const CURRENT_VERSION As Short = VERSION_1

    Friend nRealLine As Byte
    ''' <summary>
    ''' -1 stays in place until a tag is assigned or read from the stream.
    ''' </summary>
    Friend lTag As Integer = -1
    Friend bEnabled As Boolean
    Friend nChartZone As enuPCDChartZone

    Friend sTPExchange As String = ""

    Public Sub New()

        MyBase.mnGraphType = enuGraphType.enuGraphTypeAlert
        MyBase.mnVersion = VERSION_1

    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As System.IO.BinaryReader)

        MyBase.FromBinary(oReader)

        nPeriod = ByteToPeriodicity(oReader.ReadByte)
        nRealLine = oReader.ReadByte
        lTag = oReader.ReadInt32
        ' The flag travels as a 16-bit value: CShort(True) writes -1, and any non-zero value reads
        ' back as True.
        bEnabled = CBool(oReader.ReadInt16)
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
        oWriter.Write(CShort(bEnabled))
        oWriter.Write(CInt(nChartZone))
        oWriter.Write(nCompression)
        oWriter.Write(sTPExchange)

        oWriter.Write(CShort(bShowAcrossTimeframes))

    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        Return (mnGraphType = enuGraphType.enuGraphTypeAlert)
    End Function

End Class
