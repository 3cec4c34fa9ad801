' Holds Gann fan settings and writes them to, or reads them from, a binary stream after the base
' class's own part. ToBinary and FromBinary handle the same fields in the same order and widths,
' so a change to one must be mirrored in the other or every later field is misread.
Imports System.IO
Imports DrasaDex

Public Class CDrawSettingsGannFan
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Int16 = 1
    Private Const CURRENT_VERSION As Int16 = VERSION_1

    Friend nPeriod As enuPeriodicity
    Friend nRealLine As Byte
    Friend lTag As Int32
    Friend nChartZone As enuPCDChartZone
    Friend nCompression As Int16
    Friend sTPExchange As String
    Friend bShowAcrossTimeframes As Boolean

    Public Sub New()
        mnGraphType = enuGraphType.enuGraphTypeGannFan
        mnVersion = CURRENT_VERSION
    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As BinaryReader)
        MyBase.FromBinary(oReader)
        ' Periodicity takes one byte in the stream: PeriodicityToByte converts it on write and
        ' ByteToPeriodicity on read.
        nPeriod = ByteToPeriodicity(oReader.ReadByte)
        nRealLine = oReader.ReadByte
        lTag = oReader.ReadInt32
        nChartZone = oReader.ReadInt32
        nCompression = oReader.ReadInt16
        sTPExchange = oReader.ReadString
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
        ' CType(True, Int16) is -1, so the flag is saved as -1 or 0.
        oWriter.Write(CType(bShowAcrossTimeframes, Int16))
    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        Return mnGraphType = enuGraphType.enuGraphTypeGannFan
    End Function

End Class
