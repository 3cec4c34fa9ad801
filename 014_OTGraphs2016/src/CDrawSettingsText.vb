Option Strict On

Imports DrasaDex

' Text label settings: the line layout (its anchor and colour) plus the label's text.
Friend Class CDrawSettingsText
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Short = 1

    ''' <summary>
    ''' Stored as a single byte in both methods.
    ''' </summary>
    Friend nRealLine As Byte
    Friend lTag As Integer = -1
    ''' <summary>
    ''' Written last, as a length-prefixed string, so an empty label round-trips as empty.
    ''' </summary>
    Friend sText As String = ""

    Public Sub New()
        MyBase.mnGraphType = enuGraphType.enuGraphTypeText
        MyBase.mnVersion = VERSION_1
    End Sub

    ' Same field order in both methods.
    Protected Overrides Sub FromBinary(ByVal oReader As System.IO.BinaryReader)
        ' The base class fields come first here as well. Unlike the target layout, there is no
        ' chart zone or exchange, and the flag comes before the string.
        MyBase.FromBinary(oReader)
        nPeriod = ByteToPeriodicity(oReader.ReadByte)
        nRealLine = oReader.ReadByte
        lTag = oReader.ReadInt32
        nCompression = oReader.ReadInt16
        ' Any nonzero Int16 reads back as True; the writer stores True as -1.
        bShowAcrossTimeframes = CBool(oReader.ReadInt16)
        sText = oReader.ReadString()
    End Sub

    Protected Overrides Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
        MyBase.ToBinary(oWriter)
        oWriter.Write(PeriodicityToByte(nPeriod))
        oWriter.Write(nRealLine)
        oWriter.Write(lTag)
        oWriter.Write(nCompression)
        oWriter.Write(CShort(bShowAcrossTimeframes))
        oWriter.Write(sText)
    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        ' True only when the graph type read or set is the text type.
        Return (mnGraphType = enuGraphType.enuGraphTypeText)
    End Function

End Class
