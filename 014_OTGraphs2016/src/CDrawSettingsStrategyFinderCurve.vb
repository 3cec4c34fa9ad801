' Holds the display settings for a set of strategy curves. A chart zone, periodicity, compression
' and exchange are shared by all of them, and each strategy has its own colour, line style and
' width in parallel arrays. The strategy count is fixed at construction and never stored in the
' stream, so FromBinary reads correctly only data written by an instance built with the same
' count. Indexed properties give per-strategy access to the arrays, and Color is the default
' property, so an instance can be indexed directly. Default colours come from a fixed table of
' twenty entries.
Imports System.IO
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

Public Class CDrawSettingsStrategyFinderCurve
    Inherits CDrawSettingsBase

    Private Const VERSION_1 As Int16 = 1
    Private Const CURRENT_VERSION As Int16 = VERSION_1

    Public nPeriodicity As enuPeriodicity
    Public nCompression As Int16
    Friend sTPExchange As String
    Public nChartZone As enuPCDChartZone
    ''' <summary>
    ''' Indexed by strategy number from 0. The three arrays always share one length and are sized
    ''' once, by the constructor.
    ''' </summary>
    Private manColor() As Int32
    Private manLineWidth() As Int16
    Private manLineStyle() As enuLineStyle
    ''' <summary>
    ''' This count drives both serialisation loops, and it may be 0 while the arrays still hold one
    ''' element.
    ''' </summary>
    Private mnNumStrategies As Int32

    Public Sub New()
        ' With no count the object has no strategies: the arrays hold one element and nothing is
        ' serialised per strategy.
        Me.New(0)
    End Sub

    ' Settings for nNumStrategies curves, each in its default colour, solid and one pixel wide.
    Public Sub New(ByVal nNumStrategies As Integer)
        MyBase.mnGraphType = enuGraphType.enuGraphTypeStrategyFinderCurve
        MyBase.mnVersion = CURRENT_VERSION
        mnNumStrategies = nNumStrategies
        ' Math.Max keeps each upper bound at 0 or more, so the arrays always have at least one
        ' element. For 3 strategies the bound is 2, giving indices 0 to 2.
        ReDim manColor(Math.Max(0, nNumStrategies - 1)), manLineWidth(Math.Max(0, nNumStrategies - 1)), manLineStyle(Math.Max(0, nNumStrategies - 1))
        ' For a count of 0 this loop runs no times, so element 0 keeps colour 0, width 0 and the
        ' enum's zero value.
        For n As Integer = 0 To nNumStrategies - 1
            manColor(n) = DefaultColor(n) : manLineWidth(n) = 1 : manLineStyle(n) = enuLineStyle.enuLineStyleSolid
        Next
    End Sub
    '---------------------------------------------------------------------------------------
    ' Procedure : DefaultColor
    ' DateTime  : 7/18/2011-10:40 AM
    ' Purpose   : Provides  Default color to prevent blank Line Style RE: OTB-1072
    '---------------------------------------------------------------------------------------
    '
    Private Function DefaultColor(ByVal nStrategy As Integer) As Int32
        ' Strategies 0 to 19 each get a distinct named colour, and any other index, negative or 20
        ' and above, falls through to Black. For example, strategy 2 gets Maroon and strategy 25
        ' gets Black. Every named colour's ARGB value passes through ReverseColor, as the other
        ' drawing settings do with their default colours.
        Select Case nStrategy
            Case 0
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.Blue.ToArgb)
            Case 1
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.Fuchsia.ToArgb)
            Case 2
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.Maroon.ToArgb)
            Case 3
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.DarkGreen.ToArgb)
            Case 4
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.Crimson.ToArgb)
            Case 5
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.Orange.ToArgb)
            Case 6
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.BlueViolet.ToArgb)
            Case 7
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.Red.ToArgb)
            Case 8
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.Brown.ToArgb)
            Case 9
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.Goldenrod.ToArgb)
            Case 10
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.Tomato.ToArgb)
            Case 11
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.DarkSeaGreen.ToArgb)
            Case 12
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.Aqua.ToArgb)
            Case 13
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.DarkSlateGray.ToArgb)
            Case 14
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.CornflowerBlue.ToArgb)
            Case 15
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.Firebrick.ToArgb)
            Case 16
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.Salmon.ToArgb)
            Case 17
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.Olive.ToArgb)
            Case 18
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.Orchid.ToArgb)
            Case 19
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.PeachPuff.ToArgb)
            Case Else
                DefaultColor = CGDIPlus.ReverseColor(Drawing.Color.Black.ToArgb)
        End Select
    End Function

    Default Property Color(ByVal nStrategy As Int32) As Int32
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' An index outside the array throws IndexOutOfRangeException. If the filter
                ' accepts it, the error is logged and the getter returns 0, and otherwise the
                ' exception propagates.
                Color = manColor(nStrategy)
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal anValue As Int32)
            ' The setter has no handler, so an out-of-range index throws straight to the caller.
            manColor(nStrategy) = anValue
        End Set
    End Property
    Property LineWidth(ByVal nStrategy As Int32) As Int16
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' Follows the same pattern as Color, so a logged failure yields 0.
                LineWidth = manLineWidth(nStrategy)
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal nLineWidth As Int16)
            manLineWidth(nStrategy) = nLineWidth
        End Set
    End Property
    Property LineStyle(ByVal nStrategy As Int32) As enuLineStyle
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' Follows the same pattern again, so a logged failure yields the enum's zero
                ' value.
                LineStyle = manLineStyle(nStrategy)
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal nLineStyle As enuLineStyle)
            manLineStyle(nStrategy) = nLineStyle
        End Set
    End Property
    Protected Overrides Sub FromBinary(ByVal oReader As BinaryReader)
        MyBase.FromBinary(oReader)

        ' Chart zone and periodicity each take four bytes here, matching the Int32 reads, rather
        ' than a single periodicity byte.
        nChartZone = oReader.ReadInt32
        nPeriodicity = oReader.ReadInt32
        nCompression = oReader.ReadInt16
        sTPExchange = oReader.ReadString

        ' Each strategy takes ten bytes in the order colour (4), style (4), width (2), so three
        ' strategies add 30 bytes after the exchange string.
        For anItr As Int32 = 0 To mnNumStrategies - 1
            manColor(anItr) = oReader.ReadInt32
            manLineStyle(anItr) = oReader.ReadInt32
            manLineWidth(anItr) = oReader.ReadInt16
            ' A stored width of 0 becomes 1 on load, and every other value, negatives included, is
            ' kept.
            If manLineWidth(anItr) = 0 Then manLineWidth(anItr) = 1
        Next anItr
    End Sub

    Protected Overrides Sub ToBinary(ByVal oWriter As BinaryWriter)
        MyBase.ToBinary(oWriter)

        oWriter.Write(nChartZone)
        oWriter.Write(nPeriodicity)
        oWriter.Write(nCompression)
        oWriter.Write(sTPExchange)

        ' The loop bound is the same count that sized the arrays, so the indices stay in range and
        ' match what FromBinary reads back.
        For anItr As Int32 = 0 To mnNumStrategies - 1
            oWriter.Write(manColor(anItr))
            oWriter.Write(manLineStyle(anItr))
            oWriter.Write(manLineWidth(anItr))
        Next anItr
    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        Return (mnGraphType = enuGraphType.enuGraphTypeStrategyFinderCurve)
    End Function

End Class
