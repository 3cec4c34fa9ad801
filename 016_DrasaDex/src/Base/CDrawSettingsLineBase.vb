Imports System.IO

' Settings of a tool drawn as lines: two anchor points plus the line's colour, style and width.
Public MustInherit Class CDrawSettingsLineBase
    Inherits CDrawSettingsTimeframeBase

    Public lColor As Integer
    Public lLineStyle As Integer = enuLineStyle.enuLineStyleSolid
    Public lLineWidth As Integer = 1

    Protected Overrides Sub FromBinary(ByVal oReader As BinaryReader)
        MyBase.FromBinary(oReader)
        lColor = oReader.ReadInt32()
        lLineStyle = oReader.ReadInt32()
        lLineWidth = oReader.ReadInt32()
    End Sub

    Protected Overrides Sub ToBinary(ByVal oWriter As BinaryWriter)
        MyBase.ToBinary(oWriter)
        oWriter.Write(lColor)
        oWriter.Write(lLineStyle)
        oWriter.Write(lLineWidth)
    End Sub

End Class
