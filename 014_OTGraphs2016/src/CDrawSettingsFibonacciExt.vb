' Holds the settings of a Fibonacci extension drawing, including its own color, line style, width
' and three anchor points, each a date paired with a price. It derives from CDrawSettingsBase
' rather than the line base, so the line attributes are carried here. Both stream methods follow
' the base class's data with placement fields, then the line attributes, then the three dates, the
' three prices and the timeframe flag, in matching order.
Option Strict On

Imports DrasaDex
Imports OTUtility2016

Public Class CDrawSettingsFibonacciExt
    Inherits CDrawSettingsBase

    Private Const VERSION_1 As Short = 1

    Private Const CURRENT_VERSION As Short = VERSION_1

    Friend nPeriod As enuPeriodicity

    Friend nRealLine As Byte

    Friend lTag As Integer = -1

    Friend nChartZone As enuPCDChartZone

    Friend nCompression As Short

    Friend sTPExchange As String = ""

    ' =================== to return information about this object:
    Friend lColor As Integer
    Friend lLineWidth As Short
    Friend lLineStyle As enuLineStyle

    ''' <summary>
    ''' Each anchor pairs a dX with the fY of the same number.
    ''' </summary>
    Friend dX1 As Date
    Friend dX2 As Date
    Friend dX3 As Date

    Friend fY1 As Single
    Friend fY2 As Single
    Friend fY3 As Single

    Friend bShowAcrossTimeframes As Boolean

    Public Sub New()

        Me.mnGraphType = enuGraphType.enuGraphTypeFibonacciExt
        Me.mnVersion = CURRENT_VERSION

    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As System.IO.BinaryReader)

        MyBase.FromBinary(oReader)

        Me.nPeriod = ByteToPeriodicity(oReader.ReadByte)
        Me.nRealLine = oReader.ReadByte
        Me.lTag = oReader.ReadInt32
        Me.nChartZone = CType(oReader.ReadInt32, enuPCDChartZone)
        Me.nCompression = oReader.ReadInt16
        Me.sTPExchange = oReader.ReadString()

        Me.lColor = oReader.ReadInt32
        Me.lLineStyle = CType(oReader.ReadInt32, enuLineStyle)
        Me.lLineWidth = oReader.ReadInt16

        ' Dates travel as OLE Automation doubles through ToOADate and FromOADate, at eight bytes
        ' each.
        Me.dX1 = Date.FromOADate(oReader.ReadDouble)
        Me.dX2 = Date.FromOADate(oReader.ReadDouble)
        Me.dX3 = Date.FromOADate(oReader.ReadDouble)

        ' After the exchange string the record holds 48 fixed bytes: 10 for the line attributes,
        ' 24 for the dates, 12 for the prices and 2 for the flag.
        Me.fY1 = oReader.ReadSingle
        Me.fY2 = oReader.ReadSingle
        Me.fY3 = oReader.ReadSingle

        Me.bShowAcrossTimeframes = CBool(oReader.ReadInt16)

    End Sub

    Protected Overrides Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)

        MyBase.ToBinary(oWriter)

        oWriter.Write(PeriodicityToByte(Me.nPeriod))
        oWriter.Write(Me.nRealLine)
        oWriter.Write(Me.lTag)
        oWriter.Write(CInt(Me.nChartZone))
        oWriter.Write(Me.nCompression)
        oWriter.Write(Me.sTPExchange)

        oWriter.Write(Me.lColor)
        oWriter.Write(CInt(Me.lLineStyle))
        oWriter.Write(Me.lLineWidth)

        oWriter.Write(Me.dX1.ToOADate)
        oWriter.Write(Me.dX2.ToOADate)
        oWriter.Write(Me.dX3.ToOADate)

        oWriter.Write(Me.fY1)
        oWriter.Write(Me.fY2)
        oWriter.Write(Me.fY3)

        oWriter.Write(CShort(Me.bShowAcrossTimeframes))

    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        Return (Me.mnGraphType = enuGraphType.enuGraphTypeFibonacciExt)
    End Function

End Class
