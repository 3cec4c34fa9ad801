' Holds the fulcrum drawing's settings. The constructor seeds the defaults, and FromBinary
' restores a saved drawing from a BinaryReader. FromBinary lets the base class read its own part
' of the stream first. It then reads this class's fields in one fixed sequence, so the byte layout
' depends entirely on that order.
Imports System.IO
Imports DrasaDex

Friend Class CDrawSettingsFulcrum
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Int16 = 1
    Private Const CURRENT_VERSION As Int16 = VERSION_1

    Friend nRealLine As Byte
    Friend nChartZone As Byte
    Friend lTag As Int32
    Friend nPeriod As enuPeriodicity
    Friend bEnabled As Boolean
    Friend nCompression As Int16
    Friend sTPExchange As String
    Friend nTradingCushionWidth As Int16
    Friend nTradingCushionStyle As enuLineStyle
    Friend nTradingCushionColor As Int32
    Friend nFulcrumCushionWidth As Int16
    Friend nFulcrumCushionStyle As enuLineStyle
    Friend nFulcrumCushionColor As Int32
    Friend nFulcrumWidth As Int16
    Friend nFulcrumStyle As enuLineStyle
    Friend nFulcrumColor As Int32
    Friend dDateMid As Date
    Friend fPriceMid As Single

    ''' <summary>
    ''' Starts with lTag at -1 and all three line widths at 1. The two cushions are dashed and the
    ''' fulcrum is solid, and all three share the colour derived from Goldenrod through
    ''' ReverseColor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mnGraphType = enuGraphType.enuGraphTypeFulcrum
        lTag = -1
        mnVersion = VERSION_1
        nTradingCushionWidth = 1
        nFulcrumCushionWidth = 1
        nFulcrumWidth = 1
        nTradingCushionStyle = enuLineStyle.enuLineStyleDash
        nTradingCushionColor = OTUtility2016.CGDIPlus.ReverseColor(Drawing.Color.Goldenrod.ToArgb)
        nFulcrumCushionStyle = enuLineStyle.enuLineStyleDash
        nFulcrumCushionColor = OTUtility2016.CGDIPlus.ReverseColor(Drawing.Color.Goldenrod.ToArgb)
        nFulcrumStyle = enuLineStyle.enuLineStyleSolid
        nFulcrumColor = OTUtility2016.CGDIPlus.ReverseColor(Drawing.Color.Goldenrod.ToArgb)
        sTPExchange = ""
    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As BinaryReader)
        MyBase.FromBinary(oReader)

        ' The midpoint opens this class's part of the stream: the date as an OLE Automation
        ' double, then the price as a four-byte single.
        dDateMid = Date.FromOADate(oReader.ReadDouble)
        fPriceMid = oReader.ReadSingle

        nRealLine = oReader.ReadByte
        nChartZone = oReader.ReadByte
        lTag = oReader.ReadInt32
        nPeriod = oReader.ReadInt16
        ' Enabled is stored as a two-byte integer, and any nonzero value, not just 1 or -1, reads
        ' as True.
        bEnabled = Not (oReader.ReadInt16 = 0)
        nCompression = oReader.ReadInt16
        sTPExchange = oReader.ReadString
        ' Each line's group is read as width, colour, style, which differs from the field
        ' declaration order of width, style, colour.
        nTradingCushionWidth = oReader.ReadInt16
        nTradingCushionColor = oReader.ReadInt32
        nTradingCushionStyle = oReader.ReadInt16
        nFulcrumCushionWidth = oReader.ReadInt16
        nFulcrumCushionColor = oReader.ReadInt32
        nFulcrumCushionStyle = oReader.ReadInt16
        nFulcrumWidth = oReader.ReadInt16
        nFulcrumColor = oReader.ReadInt32
        nFulcrumStyle = oReader.ReadInt16
    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        Return (mnGraphType = enuGraphType.enuGraphTypeFulcrum)
    End Function

End Class
