Option Strict On

Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' Fibonacci arc settings.
''' </summary>
Public Class CDrawsettingsFibonacciArc
	Inherits CDrawSettingsLineBase

	''' <summary>
	''' Stores a Fibonacci arc drawing's settings and writes them to, or reads them from, a binary
	''' stream after the base line settings. The constructor sets the graph type and version, and
	''' CheckGraphType accepts only that graph type.
	''' </summary>
	Private Const VERSION_1 As Short = 1

	Private Const CURRENT_VERSION As Short = VERSION_1

	Friend nPeriod As enuPeriodicity

       Friend nRealLine As Byte

       ''' <summary>
       ''' Stays -1 until a stream read overwrites it.
       ''' </summary>
       Friend lTag As Integer = -1

       Friend nChartZone As enuPCDChartZone

       Friend nCompression As Short

       Friend sTPExchange As String = ""

       ''' <summary>
       ''' Defaults to False here, unlike the arrow class.
       ''' </summary>
       Friend bShowAcrossTimeframes As Boolean

       Public Sub New()

           MyBase.mnGraphType = enuGraphType.enuGraphTypeFibonacciArc
           MyBase.mnVersion = CURRENT_VERSION

       End Sub

       ''' <summary>
       ''' Same field layout as the arrow and cycle line classes. The order must mirror ToBinary.
       ''' </summary>
       Protected Overrides Sub FromBinary(ByVal oReader As System.IO.BinaryReader)

           MyBase.FromBinary(oReader)

           nPeriod = ByteToPeriodicity(oReader.ReadByte)
           nRealLine = oReader.ReadByte
           lTag = oReader.ReadInt32
           nChartZone = CType(oReader.ReadInt32, enuPCDChartZone)
           nCompression = oReader.ReadInt16
           sTPExchange = oReader.ReadString()

           bShowAcrossTimeframes = CBool(oReader.ReadInt16)

       End Sub

       Protected Overrides Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)

           MyBase.ToBinary(oWriter)

           ' The period is stored as one byte and decoded on read by ByteToPeriodicity.
           oWriter.Write(PeriodicityToByte(nPeriod))
           oWriter.Write(nRealLine)
           oWriter.Write(lTag)
           ' The chart zone enum is written as a 32-bit integer, matching the ReadInt32 in
           ' FromBinary.
           oWriter.Write(CInt(nChartZone))
           oWriter.Write(nCompression)
           oWriter.Write(sTPExchange)

           ' CShort(True) is -1 in Visual Basic, and on read CBool turns any nonzero Int16 into
           ' True.
           oWriter.Write(CShort(bShowAcrossTimeframes))

       End Sub

       Protected Overrides Function CheckGraphType() As Boolean
           Return (mnGraphType = enuGraphType.enuGraphTypeFibonacciArc)
       End Function

   End Class
