Imports System.IO

' Settings of a tool anchored at two points of one timeframe.
Public MustInherit Class CDrawSettingsTimeframeBase
    Inherits CDrawSettingsBase

    ''' <summary>
    ''' These three aren't written or read by this level's ToBinary/FromBinary, so only the anchor
    ''' points below go into the binary form.
    ''' </summary>
    Public nPeriod As enuPeriodicity
    Public nCompression As Short
    Public bShowAcrossTimeframes As Boolean
    Public dX1 As Date
    Public dX2 As Date
    Public fY1 As Single
    Public fY2 As Single

    Protected Overrides Sub FromBinary(ByVal oReader As BinaryReader)
        MyBase.FromBinary(oReader)
        ' Each date is read as an OLE Automation double (8 bytes), then each Y as a 4-byte single.
        ' The order must match ToBinary exactly.
        dX1 = Date.FromOADate(oReader.ReadDouble())
        dX2 = Date.FromOADate(oReader.ReadDouble())
        fY1 = oReader.ReadSingle()
        fY2 = oReader.ReadSingle()
    End Sub

    Protected Overrides Sub ToBinary(ByVal oWriter As BinaryWriter)
        ' Written after the base header (Int32 graph type, Int16 version) and before any subclass
        ' fields.
        MyBase.ToBinary(oWriter)
        oWriter.Write(dX1.ToOADate())
        oWriter.Write(dX2.ToOADate())
        oWriter.Write(fY1)
        oWriter.Write(fY2)
    End Sub

End Class
