' Carries the settings of a Fibonacci retracement drawing. It has the same division, label, width,
' placement, alert, sub-type and scale fields as the eighths settings, plus a vertical-line flag
' and a table of ten levels. Each level has a draw flag, a ratio and a color, held in three
' parallel arrays. The constructor fills in defaults and a standard set of ratios. ToBinary and
' FromBinary stream the scalar fields after the base class's data, then the level table as a fixed
' block, in matching order.
Option Strict On

Imports DrasaDex
Imports OTUtility2016

Friend Class CDrawSettingsFibonacciRetracements
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Short = 1

    Private Const CURRENT_VERSION As Short = 2

    ''' <summary>
    ''' Fixes both the length of each level array and the number of level records streamed, so
    ''' changing it changes the stream layout.
    ''' </summary>
    Friend Const NUM_LEVELS As Integer = 10

    Friend nDivideBy As Short

    Friend bExtendLines As Boolean

    Friend bPriceLabels As Boolean

    Friend bDrawVerticalLine As Boolean

    Friend fWidth As Single

    Friend nPeriod As enuPeriodicity

    Friend nRealLine As Byte

    Friend lTag As Integer = -1

    Friend nChartZone As enuPCDChartZone

    Friend nCompression As Short

    Friend bAlert As Boolean
    Friend bAlertEnabled As Boolean
    Friend nAlertLine As Short
    Friend bAutoCalcAlert As Boolean
    Friend bAlertAbove As Boolean

    Friend nSubType As Short

    Friend nScaleType As Integer

    Friend sTPExchange As String = ""

    Friend bShowAcrossTimeframes As Boolean = True

    ' level information
    Friend abDrawLevel() As Boolean
    ''' <summary>
    ''' The three arrays are parallel: index i of each array describes the same level.
    ''' </summary>
    Friend afLevelValue() As Single
    Friend alLevelColor() As Integer

    Public Sub New()

        MyBase.mnGraphType = enuGraphType.enuGraphTypeFibonacciRetracement
        Me.lTag = -1
        Me.nDivideBy = 8
        Me.fWidth = 0
        Me.bExtendLines = False
        Me.bPriceLabels = True
        Me.bDrawVerticalLine = True
        Me.nScaleType = CDrawFibonacciRetracements.enuScaleType.enuScaleTypePercentage
        Me.mnVersion = 2

        ' This overwrites the 0 assigned above, so the default width is 14.
        Me.fWidth = 14
        Me.nAlertLine = 0
        Me.bAlertEnabled = True
        Me.bAutoCalcAlert = True
        Me.nSubType = CShort(enuGraphType.enuGraphTypeFibonacciRetracement)

        ' Allocated here, so a new instance already has all ten levels before any load.
        ReDim Me.abDrawLevel(NUM_LEVELS - 1)
        ReDim Me.afLevelValue(NUM_LEVELS - 1)
        ReDim Me.alLevelColor(NUM_LEVELS - 1)

        ' set some defaults
        Me.abDrawLevel(0) = True
        Me.afLevelValue(0) = 0
        ' Level colors are OLE color integers from ColorTranslator.ToOle, not ARGB values;
        ' ColorTranslator.FromOle turns them back into colors.
        Me.alLevelColor(0) = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Blue)

        Me.abDrawLevel(1) = True
        Me.afLevelValue(1) = 0.25
        Me.alLevelColor(1) = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.LawnGreen)

        Me.abDrawLevel(2) = True
        Me.afLevelValue(2) = 0.382
        Me.alLevelColor(2) = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.DeepPink)

        ' Levels 3, 6, 8 and 9 get ratios and colors but start hidden.
        Me.abDrawLevel(3) = False
        Me.afLevelValue(3) = 0.48
        Me.alLevelColor(3) = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.SlateGray)

Me.abDrawLevel(4) = True
Me.afLevelValue(4) = 0.5
Me.alLevelColor(4) = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.MediumPurple)

Me.abDrawLevel(5) = True
        Me.afLevelValue(5) = 0.618
        Me.alLevelColor(5) = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Green)

        Me.abDrawLevel(6) = False
        Me.afLevelValue(6) = 0.786
        Me.alLevelColor(6) = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Brown)

        Me.abDrawLevel(7) = True
        Me.afLevelValue(7) = 1
        Me.alLevelColor(7) = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black)

        Me.abDrawLevel(8) = False
        Me.afLevelValue(8) = 1.382
        Me.alLevelColor(8) = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Purple)

        Me.abDrawLevel(9) = False
        Me.afLevelValue(9) = 1.618
        Me.alLevelColor(9) = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.DarkGreen)

    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As System.IO.BinaryReader)

        Dim i As Integer

        MyBase.FromBinary(oReader)

        ' 40 bytes of fixed-size fields come before the exchange string. That is two more than the
        ' eighths layout, because of the vertical-line flag.
        Me.nDivideBy = oReader.ReadInt16
        Me.bExtendLines = CBool(oReader.ReadInt16)
        Me.bPriceLabels = CBool(oReader.ReadInt16)
        ' This flag sits fourth, right after the price-labels flag; the eighths layout goes
        ' straight to the width at that point.
        Me.bDrawVerticalLine = CBool(oReader.ReadInt16)
        Me.fWidth = oReader.ReadSingle
        Me.nPeriod = ByteToPeriodicity(oReader.ReadByte)
        Me.nRealLine = oReader.ReadByte
        Me.lTag = oReader.ReadInt32
        Me.nChartZone = CType(oReader.ReadInt32, enuPCDChartZone)
        Me.nCompression = oReader.ReadInt16
        Me.bAlert = CBool(oReader.ReadInt16)
        Me.bAlertEnabled = CBool(oReader.ReadInt16)
        Me.nAlertLine = oReader.ReadInt16
        Me.bAutoCalcAlert = CBool(oReader.ReadInt16)
        Me.bAlertAbove = CBool(oReader.ReadInt16)
        Me.nSubType = oReader.ReadInt16
        Me.nScaleType = oReader.ReadInt32
        Me.sTPExchange = oReader.ReadString

        Me.bShowAcrossTimeframes = CBool(oReader.ReadInt16)

        ' The arrays are reallocated to NUM_LEVELS before reading, so a load never depends on
        ' their previous length.
        ReDim Me.abDrawLevel(NUM_LEVELS - 1)
        ReDim Me.afLevelValue(NUM_LEVELS - 1)
        ReDim Me.alLevelColor(NUM_LEVELS - 1)

        ' Each level record is 10 bytes (Int16 flag, Single ratio, Int32 color), so the table adds
        ' 100 bytes after the timeframe flag.
        For i = 0 To CDrawSettingsFibonacciRetracements.NUM_LEVELS - 1
            Me.abDrawLevel(i) = CBool(oReader.ReadInt16)
            Me.afLevelValue(i) = oReader.ReadSingle
            Me.alLevelColor(i) = oReader.ReadInt32
        Next i

        If Me.nSubType = enuGraphType.enuGraphTypeOther Then Me.nSubType = CShort(enuGraphType.enuGraphTypeEights)

    End Sub

    Protected Overrides Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)

        Dim i As Integer

        MyBase.ToBinary(oWriter)

        oWriter.Write(Me.nDivideBy)
        oWriter.Write(CShort(Me.bExtendLines))
        oWriter.Write(CShort(Me.bPriceLabels))
        oWriter.Write(CShort(Me.bDrawVerticalLine))
        oWriter.Write(Me.fWidth)
        oWriter.Write(PeriodicityToByte(Me.nPeriod))
        oWriter.Write(Me.nRealLine)
        oWriter.Write(Me.lTag)
        oWriter.Write(CInt(Me.nChartZone))
        oWriter.Write(Me.nCompression)
        oWriter.Write(CShort(Me.bAlert))
        oWriter.Write(CShort(Me.bAlertEnabled))
        oWriter.Write(Me.nAlertLine)
        oWriter.Write(CShort(Me.bAutoCalcAlert))
        oWriter.Write(CShort(Me.bAlertAbove))
        oWriter.Write(Me.nSubType)
        oWriter.Write(Me.nScaleType)
        oWriter.Write(Me.sTPExchange)

        oWriter.Write(CShort(Me.bShowAcrossTimeframes))

        ' The loop bound is NUM_LEVELS, which matches the fixed count FromBinary reads back.
        For i = 0 To CDrawSettingsFibonacciRetracements.NUM_LEVELS - 1
            oWriter.Write(CShort(Me.abDrawLevel(i)))
            oWriter.Write(Me.afLevelValue(i))
            oWriter.Write(Me.alLevelColor(i))
        Next i

    End Sub

    ''' <summary>
    ''' Only the retracement type passes here, though the eighths settings also accept this type.
    ''' </summary>
    Protected Overrides Function CheckGraphType() As Boolean
        Return (Me.mnGraphType = enuGraphType.enuGraphTypeFibonacciRetracement)
    End Function

End Class
