' Holds the settings of one dynamic trend (a formula, its symbol and timeframes, segment layout,
' three-color scale and scaling limits), stores them in a ProfitView XML file, and turns the
' formula's output series into per-segment color levels. Load fills the fields from XML, and Save
' writes them back through a temporary file. SaveScripts writes the formula as a script, Compile
' builds it, and FunctionObj wraps the resulting function found under the application's VBA
' folder. GetColors runs that function over a data series, cuts its newest records into segments,
' reduces each segment to one value by the chosen method and scales it to a 0..100 level.
' ConvertValuesToColors blends the three colors for a set of values. Most members wrap their body
' in a Try whose Catch is guarded by FilterNativeException, so only exceptions that filter accepts
' are logged and swallowed, and the member then returns its type's default.
Option Strict On
Option Explicit On

Imports System.Xml
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports ZalneVo.modNSDataMain
Imports OTUtility2016
Imports OTIndicators2016
Imports OTVBA2016


Public Class CDynamicTrend
    Implements IDynamicTrend, IDisposable, IComparable

    ''' <summary>
    ''' Thresholds for ConvertValuesToColors. A value at or above HIGH_COLOR_VALUE gets the high
    ''' color, exactly MIDDLE_COLOR_VALUE the middle color, and at or below LOW_COLOR_VALUE the low
    ''' color, with linear blends in between. The blend divides by the gaps between them, so they
    ''' must rise strictly from low to high.
    ''' </summary>
    Private LOW_COLOR_VALUE As Single
    Private MIDDLE_COLOR_VALUE As Single
    Private HIGH_COLOR_VALUE As Single

    ''' <summary>
    ''' Trend name. Load takes it from the file name, and it keys the script directory, the function
    ''' name and the compile call.
    ''' </summary>
    Private msName As String
    Private msFormula As String
    Private mbUseSymbol As Boolean
    Private msSymbol As String
    ''' <summary>
    ''' Timeframe of the main data series. GetColors compares it with mnSegmentTF to decide whether
    ''' segments are counted in a separate series.
    ''' </summary>
    Private mnTimeframe As Integer
    ''' <summary>
    ''' Number of records per segment. Segment boundaries step back from the newest record by this
    ''' count.
    ''' </summary>
    Private mnSegments As Integer
    Private mnSegmentTF As Integer
    ''' <summary>
    ''' Reduction applied to each segment. Save and Load store it as text through MethodToString and
    ''' StringToMethod.
    ''' </summary>
    Private mnMethod As CIndicatorLibBase.enuDynamicTrendMethod
    Private moLowColor As Color
    Private moMiddleColor As Color
    Private moHighColor As Color
    ''' <summary>
    ''' Number of segments GetColors emits, newest first.
    ''' </summary>
    Private mnSegmentsToDisplay As Integer
    ''' <summary>
    ''' Only this many of the newest segments add to the sort value. Zero or less means none do.
    ''' </summary>
    Private mnSegmentsToSortOn As Integer
    Private mbDisplayNumericValues As Boolean
    Private mbAutomaticScaling As Boolean
    ''' <summary>
    ''' Number of records passed to the lowest-low and highest-high calls when automatic scaling is
    ''' on.
    ''' </summary>
    Private mnAutomaticBars As Integer
    Private mfMinimumValue As Single
    Private mfMaximumValue As Single

    ''' <summary>
    ''' Cache for FunctionObj, created on first access.
    ''' </summary>
    Private moFunctionInstance As CVBAFuncFloat

    ''' <summary>
    ''' Set only by Load from the ReadOnly attribute.
    ''' </summary>
    Private mbReadOnly As Boolean

    ''' <summary>
    ''' Write time of the file last loaded, passed to the compiler by Compile.
    ''' </summary>
    Private mdLastModified As Date

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim sPrevError As String = String.Empty

        Try

        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Works as an equality test, not an ordering. It returns 0 only when all seventeen compared
    ''' settings match and -1 otherwise, never a positive value. Name and the read-only flag are not
    ''' compared, and Nothing or an object of another type gives -1.
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        Dim sPrevError As String = String.Empty

        Try
            If TypeOf obj Is CDynamicTrend = False Then Return -1

            Dim trend As CDynamicTrend = CType(obj, CDynamicTrend)

            If Formula <> trend.Formula Then Return -1
            If Symbol <> trend.Symbol Then Return -1
            If UseSymbol <> trend.UseSymbol Then Return -1
            If Timeframe <> trend.Timeframe Then Return -1
            If Segments <> trend.Segments Then Return -1
            If SegmentTimeframe <> trend.SegmentTimeframe Then Return -1
            If Method <> trend.Method Then Return -1
            ' Color's <> operator also compares whether a color is a named color, so a named color
            ' and an identical FromArgb color count as different.
            If LowColor <> trend.LowColor Then Return -1
            If MiddleColor <> trend.MiddleColor Then Return -1
            If HighColor <> trend.HighColor Then Return -1
            If SegmentsToDisplay <> trend.SegmentsToDisplay Then Return -1
            If SegmentsToSortOn <> trend.SegmentsToSortOn Then Return -1
            If DisplayNumericValues <> trend.DisplayNumericValues Then Return -1
            If AutomaticScaling <> trend.AutomaticScaling Then Return -1
            If AutomaticBars <> trend.AutomaticBars Then Return -1
            If MinimumValue <> trend.MinimumValue Then Return -1
            If MaximumValue <> trend.MaximumValue Then Return -1

            Return 0


        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
        End Try
    End Function

    ''' <summary>
    ''' Getters here share one pattern: the field is returned inside a Try whose Catch runs only
    ''' when FilterNativeException accepts the exception, and the text left in sPrevError is
    ''' appended after the stack in the log. Setters store the value without validation.
    ''' </summary>
    Public Property Name() As String Implements IDynamicTrend.Name
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return msName


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As String)
            ' The cached function object in moFunctionInstance is not rebuilt when the name
            ' changes here.
            msName = Value
        End Set
    End Property

    Public Property Method() As CIndicatorLibBase.enuDynamicTrendMethod Implements IDynamicTrend.Method
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return mnMethod


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As CIndicatorLibBase.enuDynamicTrendMethod)
            mnMethod = Value
        End Set
    End Property

    Public Property Formula() As String Implements IDynamicTrend.Formula
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return msFormula


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As String)
            msFormula = Value
        End Set
    End Property

    Public Property UseSymbol() As Boolean Implements IDynamicTrend.UseSymbol
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return mbUseSymbol


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbUseSymbol = Value
        End Set
    End Property

    Public Property Symbol() As String Implements IDynamicTrend.Symbol
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return msSymbol


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As String)
            msSymbol = Value
        End Set
    End Property

    Public Property Timeframe() As Integer Implements IDynamicTrend.Timeframe
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return mnTimeframe


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As Integer)
            mnTimeframe = Value
        End Set
    End Property

    Public Property Segments() As Integer Implements IDynamicTrend.Segments
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return mnSegments


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As Integer)
            mnSegments = Value
        End Set
    End Property

    Public Property SegmentTimeframe() As Integer Implements IDynamicTrend.SegmentTimeframe
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return mnSegmentTF


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As Integer)
            mnSegmentTF = Value
        End Set
    End Property

    Public Property LowColor() As Color Implements IDynamicTrend.LowColor
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return moLowColor


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As Color)
            moLowColor = Value
        End Set
    End Property

    Public Property MiddleColor() As Color Implements IDynamicTrend.MiddleColor
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return moMiddleColor


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As Color)
            moMiddleColor = Value
        End Set
    End Property

    Public Property HighColor() As Color Implements IDynamicTrend.HighColor
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return moHighColor


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As Color)
            moHighColor = Value
        End Set
    End Property

    Public Property SegmentsToDisplay() As Integer Implements IDynamicTrend.SegmentsToDisplay
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return mnSegmentsToDisplay


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As Integer)
            mnSegmentsToDisplay = Value
        End Set
    End Property

    Public Property SegmentsToSortOn() As Integer Implements IDynamicTrend.SegmentsToSortOn
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return mnSegmentsToSortOn


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As Integer)
            mnSegmentsToSortOn = Value
        End Set
    End Property

    Public Property DisplayNumericValues() As Boolean Implements IDynamicTrend.DisplayNumericValues
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return mbDisplayNumericValues


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbDisplayNumericValues = Value
        End Set
    End Property

    Public Property AutomaticScaling() As Boolean Implements IDynamicTrend.AutomaticScaling
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return mbAutomaticScaling


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbAutomaticScaling = Value
        End Set
    End Property

    Public Property AutomaticBars() As Integer Implements IDynamicTrend.AutomaticBars
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return mnAutomaticBars


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As Integer)
            mnAutomaticBars = Value
        End Set
    End Property

    ''' <summary>
    ''' Used only when AutomaticScaling is False. GetColors returns False unless this is below
    ''' MaximumValue.
    ''' </summary>
    Public Property MinimumValue() As Single Implements IDynamicTrend.MinimumValue
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return mfMinimumValue


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As Single)
            mfMinimumValue = Value
        End Set
    End Property

    Public Property MaximumValue() As Single Implements IDynamicTrend.MaximumValue
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return mfMaximumValue


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
        Set(ByVal Value As Single)
            mfMaximumValue = Value
        End Set
    End Property

    ''' <summary>
    ''' No setter exists, and Save writes no ReadOnly attribute, so only a file loaded with
    ''' ReadOnly="True" sets it.
    ''' </summary>
    Public ReadOnly Property SetupReadOnly() As Boolean
        Get
            Dim sPrevError As String = String.Empty

            Try
                Return mbReadOnly


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Maps each input value to a blended RGB color and fills anColors with one entry per value. It
    ''' returns False for Nothing or an empty array, leaving anColors untouched.
    ''' </summary>
    Public Function ConvertValuesToColors(anValues() As Integer, ByRef anColors() As Integer) As Boolean Implements IDynamicTrend.ConvertValuesToColors
        Dim sPrevError As String = String.Empty

        Try
            Dim loLowColor As Color = moLowColor
            Dim loMiddleColor As Color = moMiddleColor
            Dim loHighColor As Color = moHighColor

            Dim fLowColorValue As Single = LOW_COLOR_VALUE
            Dim fMiddleColorValue As Single = MIDDLE_COLOR_VALUE
            Dim fHighColorValue As Single = HIGH_COLOR_VALUE

            If anValues Is Nothing OrElse anValues.Length = 0 Then Return False

            Dim nOutputColor As Integer

            Dim lnImageColor As Integer

            ' ReDim replaces the caller's array (passed ByRef) with one matching the input length.
            ReDim anColors(anValues.Length - 1)

            For i As Integer = 0 To anValues.Length - 1
                Dim value As Single = anValues(i)

                ' Each channel is a piecewise-linear blend, each term capped at its full span by
                ' Math.Min/Math.Max. The first term moves from the high color toward the middle
                ' color as the value falls from HIGH to MIDDLE. The second moves from the middle
                ' color toward the low color as it falls from MIDDLE to LOW. With thresholds of,
                ' say, 0, 50 and 100, a value of 75 gives a first fraction of 25/50 = 0.5 and a
                ' second of 0, so the channel lies halfway between the high and middle colors.
                Dim r = CInt(loHighColor.R + (CInt(loMiddleColor.R) - loHighColor.R) * Math.Min(Math.Max(0, fHighColorValue - value), fHighColorValue - fMiddleColorValue) / (fHighColorValue - fMiddleColorValue) _
                                               + (CInt(loLowColor.R) - loMiddleColor.R) * Math.Min(fMiddleColorValue - fLowColorValue, Math.Max(fMiddleColorValue - value, 0)) / (fMiddleColorValue - fLowColorValue))

                Dim b = CInt(loHighColor.B + (CInt(loMiddleColor.B) - loHighColor.B) * Math.Min(Math.Max(0, fHighColorValue - value), fHighColorValue - fMiddleColorValue) / (fHighColorValue - fMiddleColorValue) _
                                               + (CInt(loLowColor.B) - loMiddleColor.B) * Math.Min(fMiddleColorValue - fLowColorValue, Math.Max(fMiddleColorValue - value, 0)) / (fMiddleColorValue - fLowColorValue))

                Dim g = CInt(loHighColor.G + (CInt(loMiddleColor.G) - loHighColor.G) * Math.Min(Math.Max(0, fHighColorValue - value), fHighColorValue - fMiddleColorValue) / (fHighColorValue - fMiddleColorValue) _
                                               + (CInt(loLowColor.G) - loMiddleColor.G) * Math.Min(fMiddleColorValue - fLowColorValue, Math.Max(fMiddleColorValue - value, 0)) / (fMiddleColorValue - fLowColorValue))

                ' r, g and b are computed in a different order but passed to FromArgb as red,
                ' green, blue. CByte throws OverflowException outside 0..255, and alpha is fixed
                ' at 255.
                lnImageColor = Color.FromArgb(255, CByte(r), CByte(g), CByte(b)).ToArgb

                ' Masking with &HFFFFFF keeps only the 24 RGB bits before CUtility.ReverseColor
                ' produces the value stored for the caller.
                nOutputColor = CUtility.ReverseColor(lnImageColor And &HFFFFFF)

                anColors(i) = nOutputColor
            Next
            Return True


        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
        End Try
    End Function

    ''' <summary>
    ''' Create a string with segments and colors 
    ''' </summary>
    Public Function GetColors(oDP As CNSDPBase, oSegmentDP As CNSDPBase, ByRef sColors As String, ByRef fSortValue As Single) As Boolean Implements IDynamicTrend.GetColors
        Dim sPrevError As String = String.Empty

        Try
            ' Without the script wrapper there is nothing to evaluate, so no colors are produced.
            Dim oFunction As CVBAFuncFloat = Me.FunctionObj
            If oFunction Is Nothing Then Return False

            Dim afSourceData() As Single
            ' afSourceData receives the formula's value for each record of oDP. All later reads,
            ' including the RecentValue lookups and the segment ranges, index into this array.
            If oFunction.GetFloatData(oDP, goIndiLib, afSourceData) = False Then Return False

            Dim nAutomaticBars As Integer = mnAutomaticBars
            Dim fMinimumValue As Single
            Dim fMaximumValue As Single
            Dim afScaleData() As Single

            ' With automatic scaling, the scale comes from the data itself rather than from
            ' MinimumValue/MaximumValue.
            If mbAutomaticScaling Then
                Dim afMomentum() As Single
                If mnMethod = CIndicatorLibBase.enuDynamicTrendMethod.Momentum Then
                    ' For Momentum the scale is built from record-to-record differences. Source
                    ' values 5, 7, 4 give 0, 2, -3, with element 0 left at 0 by ReDim.
                    ReDim afMomentum(afSourceData.Length - 1)
                    Dim i As Integer
                    For i = 1 To afMomentum.Length - 1
                        afMomentum(i) = afSourceData(i) - afSourceData(i - 1)
                    Next
                Else
                    ' The other methods scale on the source values. This assignment shares the
                    ' same array rather than copying it.
                    afMomentum = afSourceData
                End If

                ' The last element of each lowest-low and highest-high result, computed with
                ' AutomaticBars, becomes the scale's minimum and maximum.
                If goIndiLib.indLowestLow(0, afMomentum.Length, afMomentum, nAutomaticBars, afScaleData) = False Then Return False
                fMinimumValue = afScaleData(afScaleData.Length - 1)

                If goIndiLib.indHighestHigh(0, afMomentum.Length, afMomentum, nAutomaticBars, afScaleData) = False Then Return False
                fMaximumValue = afScaleData(afScaleData.Length - 1)
            Else
                fMinimumValue = mfMinimumValue
                fMaximumValue = mfMaximumValue
            End If

            ' An empty or inverted scale is rejected, which also keeps the level division below
            ' from dividing by zero.
            If fMinimumValue >= fMaximumValue Then Return False


            'the main data record index for a TF that is different from the display TF is the last record index
            Dim nRecordIndex As Integer
            Dim nSegmentEndIndex As Integer
            ' When segments use a coarser timeframe than the main data, segment positions count
            ' back from the end of oSegmentDP and are later mapped to main-data indices by date.
            ' Otherwise they count back directly through afSourceData.
            If mnSegmentTF > mnTimeframe Then
                nRecordIndex = oSegmentDP.NumRec
            Else
                nRecordIndex = afSourceData.Length
            End If
            If nRecordIndex < 0 Then Return False
            ' For the range methods, the first segment ends at the newest main-data index, Length
            ' - 1, which is seeded here through nSegmentEndIndex. Each later segment ends one
            ' record before the previous one started.
            If mnMethod = CIndicatorLibBase.enuDynamicTrendMethod.AverageValue OrElse mnMethod = CIndicatorLibBase.enuDynamicTrendMethod.Momentum OrElse mnMethod = CIndicatorLibBase.enuDynamicTrendMethod.MedianValue Then nSegmentEndIndex = afSourceData.Length

            Dim nSegmentIndex As Integer
            Dim nMainDataIndex As Integer
            Dim nSegmentEndRecord As Integer
            Dim fSegmentValue As Single
            Dim nColor As Integer
            ' fSortValue restarts at zero, but sColors is appended to as it stands.
            fSortValue = 0

            ' Segment 0 is the newest, so the levels come out newest to oldest.
            For nSegmentIndex = 0 To mnSegmentsToDisplay - 1
                fSegmentValue = 0
                ' RecentValue takes one value per segment, at that segment's newest record. With
                ' nRecordIndex = 100 and Segments = 5, segment 0 reads index 99, segment 1 index
                ' 94, and segment 2 index 89.
                If mnMethod = CIndicatorLibBase.enuDynamicTrendMethod.RecentValue Then
                    'given the current segment, find the time series value that coresponds to it
                    nMainDataIndex = nRecordIndex - 1 - (nSegmentIndex * mnSegments)
                    ' With a coarser segment timeframe, the index points into oSegmentDP, and its
                    ' date is looked up in oDP to get the main-data index. A negative index before
                    ' or after the lookup ends the loop early, leaving fewer levels in sColors.
                    If mnSegmentTF > mnTimeframe Then
                        If nMainDataIndex < 0 Then
                            Exit For
                        End If
                        nMainDataIndex = oDP.FindRecordByDate(oSegmentDP.Date(nMainDataIndex))
                    End If
                    If nMainDataIndex < 0 Then Exit For

                    fSegmentValue = afSourceData(nMainDataIndex)
                Else
                    ' Example with 100 source values and Segments = 5 on one timeframe: segment 0
                    ' covers indices 95..99, segment 1 covers 90..94, and so on, so the segments
                    ' are contiguous.
                    nSegmentEndRecord = nSegmentEndIndex - 1
                    nSegmentEndIndex = nRecordIndex - (nSegmentIndex + 1) * mnSegments
                    If mnSegmentTF > mnTimeframe Then
                        If nSegmentEndIndex < 0 Then
                            Exit For
                        End If
                        nSegmentEndIndex = oDP.FindRecordByDate(oSegmentDP.Date(nSegmentEndIndex))
                    End If

                    ' The loop stops on a negative start or end, or on an end before the start (as
                    ' when Segments is zero). The method still returns True with the segments
                    ' gathered so far.
                    If nSegmentEndIndex < 0 OrElse nSegmentEndRecord < 0 OrElse nSegmentEndRecord < nSegmentEndIndex Then Exit For

                    ' Each value is divided by the record count before adding, so the sum is the
                    ' plain mean over start..end inclusive.
                    If mnMethod = CIndicatorLibBase.enuDynamicTrendMethod.AverageValue Then
                        Dim nIndex As Integer
                        For nIndex = nSegmentEndIndex To nSegmentEndRecord
                            fSegmentValue += afSourceData(nIndex) / (nSegmentEndRecord - nSegmentEndIndex + 1)
                        Next

                    ElseIf mnMethod = CIndicatorLibBase.enuDynamicTrendMethod.MedianValue Then
                        ' Median of the segment: the copy is sorted and the middle element taken.
                        ' For an even count it is averaged with the element below, so sorted
                        ' values 1, 2, 3, 4 give (3 + 2) / 2 = 2.5, while five values give the
                        ' third.
                        Dim nIndex As Integer
                        Dim afValues() As Single
                        ReDim afValues(nSegmentEndRecord - nSegmentEndIndex)
                        For nIndex = nSegmentEndIndex To nSegmentEndRecord
                            afValues(nIndex - nSegmentEndIndex) = afSourceData(nIndex)
                        Next
                        Array.Sort(afValues)
                        fSegmentValue = afValues(afValues.Length \ 2)
                        If afValues.Length Mod 2 = 0 Then fSegmentValue = (fSegmentValue + afValues(afValues.Length \ 2 - 1)) / 2
                    Else
                        ' Momentum is the change from the segment's first to its last record,
                        ' divided by the record count rather than the number of steps. A value of
                        ' 10 at index 95 and 20 at index 99 gives (20 - 10) / 5 = 2.
                        fSegmentValue = (afSourceData(nSegmentEndRecord) - afSourceData(nSegmentEndIndex)) / (nSegmentEndRecord - nSegmentEndIndex + 1)
                    End If
                End If

                ' The segment value becomes a 0..100 level on the scale and is clamped, so values
                ' outside the scale saturate. With minimum 0, maximum 4 and a value of 2, the
                ' level is 50. CInt rounds halves to even.
                nColor = CInt((fSegmentValue - fMinimumValue) / (fMaximumValue - fMinimumValue) * 100)
                nColor = Math.Max(nColor, 0)
                nColor = Math.Min(nColor, 100)

                ' Each of the newest SegmentsToSortOn segments adds a bucket from 0 to 9, computed
                ' as (level - 0.5) / 10 clamped and rounded. Level 50 gives 4.95, so 5. Level 15
                ' gives 1.45, so 1. Level 100 gives 9.95, capped to 9, and level 0 gives 0.
                If mnSegmentsToSortOn > 0 AndAlso nSegmentIndex < mnSegmentsToSortOn Then fSortValue += CInt(Math.Min(9, Math.Max(0, ((nColor - 0.5) / 10))))

                ' Each level is added as "level/".
                sColors &= nColor.ToString
                sColors &= "/"
            Next
            ' Drops the final separator, giving for example "80/50/20" for three segments.
            If sColors.Length > 0 Then sColors = sColors.Remove(sColors.Length - 1)

            Return True


        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
        End Try
    End Function


    ''' <summary>
    ''' Built on first access from the script directory for the current name plus the name from
    ''' GetFunctionName, then cached. Later name changes through Rename or the Name setter do not
    ''' rebuild it.
    ''' </summary>
    Public ReadOnly Property FunctionObj() As CVBAFuncFloat
        Get
            Dim sPrevError As String = String.Empty

            Try
                If moFunctionInstance Is Nothing Then

                    Dim fullName As String = AppPath & "\VBA" & CIDE.GetScriptDirectory(enumVBAScriptType.enuDynamicTrendFunc, msName)
                    moFunctionInstance = New CVBAFuncFloat(fullName & "\" & CDynamicTrend.GetFunctionName(msName))
                End If

                Return moFunctionInstance


            Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Copies from oTrend into this instance, setting formula, symbol, timeframes, segment, method,
    ''' color, display and scaling fields. The name, read-only flag, last-modified time and cached
    ''' function object stay as they are.
    ''' </summary>
    Public Sub CopyTo(oTrend As CDynamicTrend)
        Dim sPrevError As String = String.Empty

        Try
            msFormula = oTrend.Formula
            msSymbol = oTrend.Symbol
            mnTimeframe = oTrend.Timeframe
            mnSegments = oTrend.Segments
            mnSegmentTF = oTrend.SegmentTimeframe
            mnMethod = oTrend.Method
            moLowColor = oTrend.LowColor
            moMiddleColor = oTrend.MiddleColor
            moHighColor = oTrend.HighColor
            mnSegmentsToDisplay = oTrend.SegmentsToDisplay
            mnSegmentsToSortOn = oTrend.SegmentsToSortOn
            mbDisplayNumericValues = oTrend.DisplayNumericValues
            mbAutomaticScaling = oTrend.AutomaticScaling
            mnAutomaticBars = oTrend.AutomaticBars
            mfMinimumValue = oTrend.MinimumValue
            mfMaximumValue = oTrend.MaximumValue


        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
        End Try
    End Sub

    Public Sub Rename(sNewName As String)
        Dim sPrevError As String = String.Empty

        Try
            msName = sNewName


        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Missing numeric attributes keep the field's current value. Boolean attributes become False
    ''' unless they equal "True", ignoring case.
    ''' </summary>
    Public Sub Load(sFile As String)
        Dim sPrevError As String = String.Empty

        Try
            Dim loXmlDoc As XmlDocument
            loXmlDoc = New XmlDocument

            Dim sNumber As String
            Dim nRed As Integer
            Dim nGreen As Integer
            Dim nBlue As Integer

            ' The name is the file's base name minus its last three characters, so a
            ' nine-character base name keeps its first six. A base name shorter than three
            ' characters makes Substring throw.
            msName = System.IO.Path.GetFileNameWithoutExtension(sFile)
            msName = msName.Substring(0, msName.Length - 3)

            Try
                loXmlDoc.Load(sFile)

                ' If the loaded document has no content, only the name has changed.
                If loXmlDoc.InnerXml.Length = 0 Then Return

                mdLastModified = System.IO.File.GetLastWriteTime(sFile)

                Dim loNode As XmlNode = loXmlDoc.SelectSingleNode("/ProfitView")

                msFormula = GetXMLValue(loNode, "@Formula")
                mbUseSymbol = (String.Compare(GetXMLValue(loNode, "@UseSymbol"), Boolean.TrueString, True) = 0)
                msSymbol = GetXMLValue(loNode, "@Symbol")

                sNumber = GetXMLValue(loNode, "@Timeframe")
                If sNumber.Length > 0 Then mnTimeframe = CInt(sNumber)
                sNumber = GetXMLValue(loNode, "@Segments")
                If sNumber.Length > 0 Then mnSegments = CInt(sNumber)
                sNumber = GetXMLValue(loNode, "@SegmentTF")
                If sNumber.Length > 0 Then mnSegmentTF = CInt(sNumber)

                ' StringToMethod throws for an unrecognised method. The inner Catch below logs it,
                ' and the colors and later settings are then not read.
                mnMethod = StringToMethod(GetXMLValue(loNode, "@Method"))
                ' nRed, nGreen and nBlue are shared by all three colors and never reset, so a
                ' missing channel attribute reuses the value read for the previous color (or 0 for
                ' the low color). CByte throws for numbers outside 0..255.
                moLowColor = Nothing
                sNumber = GetXMLValue(loNode, "@LowColorRed")
                If sNumber.Length > 0 Then nRed = CInt(sNumber)
                sNumber = GetXMLValue(loNode, "@LowColorBlue")
                If sNumber.Length > 0 Then nBlue = CInt(sNumber)
                sNumber = GetXMLValue(loNode, "@LowColorGreen")
                If sNumber.Length > 0 Then nGreen = CInt(sNumber)
                moLowColor = Color.FromArgb(255, CByte(nRed), CByte(nGreen), CByte(nBlue))
                moMiddleColor = Nothing
                sNumber = GetXMLValue(loNode, "@MiddleColorRed")
                If sNumber.Length > 0 Then nRed = CInt(sNumber)
                sNumber = GetXMLValue(loNode, "@MiddleColorBlue")
                If sNumber.Length > 0 Then nBlue = CInt(sNumber)
                sNumber = GetXMLValue(loNode, "@MiddleColorGreen")
                If sNumber.Length > 0 Then nGreen = CInt(sNumber)
                moMiddleColor = Color.FromArgb(255, CByte(nRed), CByte(nGreen), CByte(nBlue))
                moHighColor = Nothing
                sNumber = GetXMLValue(loNode, "@HighColorRed")
                If sNumber.Length > 0 Then nRed = CInt(sNumber)
                sNumber = GetXMLValue(loNode, "@HighColorBlue")
                If sNumber.Length > 0 Then nBlue = CInt(sNumber)
                sNumber = GetXMLValue(loNode, "@HighColorGreen")
                If sNumber.Length > 0 Then nGreen = CInt(sNumber)
                moHighColor = Color.FromArgb(255, CByte(nRed), CByte(nGreen), CByte(nBlue))

                sNumber = GetXMLValue(loNode, "@SegmentsToDisplay")
                If sNumber.Length > 0 Then mnSegmentsToDisplay = CInt(sNumber)
                sNumber = GetXMLValue(loNode, "@SegmentsToSortOn")
                If sNumber.Length > 0 Then mnSegmentsToSortOn = CInt(sNumber)
                mbDisplayNumericValues = (String.Compare(GetXMLValue(loNode, "@DisplayNumericValues"), Boolean.TrueString, True) = 0)
                mbAutomaticScaling = (String.Compare(GetXMLValue(loNode, "@AutomaticScaling"), Boolean.TrueString, True) = 0)
                sNumber = GetXMLValue(loNode, "@AutomaticBars")
                If sNumber.Length > 0 Then mnAutomaticBars = CInt(sNumber)

                sNumber = GetXMLValue(loNode, "@MinimumValue")
                ' Parsed through StringToDecimalUS, pairing with the invariant-culture text Save
                ' writes.
                If sNumber.Length > 0 Then mfMinimumValue = Convert.ToSingle(StringToDecimalUS(sNumber))
                sNumber = GetXMLValue(loNode, "@MaximumValue")
                If sNumber.Length > 0 Then mfMaximumValue = Convert.ToSingle(StringToDecimalUS(sNumber))

                mbReadOnly = (String.Compare(GetXMLValue(loNode, "@ReadOnly"), Boolean.TrueString, True) = 0)

            Catch ex As Exception
                ' A failure while reading is logged and swallowed. Fields already read keep their
                ' new values, and the rest keep their old ones.
                LogError(ex, Err.Number, Err.Description, True)
            End Try

        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the settings as attributes of one ProfitView element, first into sFile &amp; "tmp"
    ''' and only afterwards over sFile. The name is not stored, since Load takes it from the file
    ''' name.
    ''' </summary>
    Public Sub Save(sFile As String)
        Dim sPrevError As String = String.Empty

        Try
            Dim sTmpFile As String = sFile & "tmp"
            If System.IO.File.Exists(sTmpFile) = True Then System.IO.File.Delete(sTmpFile)

            Dim loWriter As XmlTextWriter = New XmlTextWriter(sTmpFile, System.Text.Encoding.UTF8)

            Try
                With loWriter
                    .WriteStartDocument()
                    XMLNewLine(loWriter, 0)

                    .WriteStartElement("ProfitView")

                    .WriteAttributeString("Formula", msFormula)
                    .WriteAttributeString("UseSymbol", mbUseSymbol.ToString)
                    .WriteAttributeString("Symbol", msSymbol)

                    .WriteAttributeString("Timeframe", mnTimeframe.ToString)
                    .WriteAttributeString("Segments", mnSegments.ToString)
                    .WriteAttributeString("SegmentTF", mnSegmentTF.ToString)

                    ' Momentum is written as "Change", whose first letter StringToMethod maps back
                    ' to Momentum.
                    .WriteAttributeString("Method", MethodToString(mnMethod))

                    ' Channels are written under explicit names, which Load reads by name, so
                    ' their order does not matter.
                    .WriteAttributeString("LowColorRed", moLowColor.R.ToString)
                    .WriteAttributeString("LowColorBlue", moLowColor.B.ToString)
                    .WriteAttributeString("LowColorGreen", moLowColor.G.ToString)

                    .WriteAttributeString("MiddleColorRed", moMiddleColor.R.ToString)
                    .WriteAttributeString("MiddleColorBlue", moMiddleColor.B.ToString)
                    .WriteAttributeString("MiddleColorGreen", moMiddleColor.G.ToString)

                    .WriteAttributeString("HighColorRed", moHighColor.R.ToString)
                    .WriteAttributeString("HighColorBlue", moHighColor.B.ToString)
                    .WriteAttributeString("HighColorGreen", moHighColor.G.ToString)

                    .WriteAttributeString("SegmentsToDisplay", mnSegmentsToDisplay.ToString)
                    .WriteAttributeString("SegmentsToSortOn", mnSegmentsToSortOn.ToString)
                    .WriteAttributeString("DisplayNumericValues", mbDisplayNumericValues.ToString)
                    .WriteAttributeString("AutomaticScaling", mbAutomaticScaling.ToString)
                    .WriteAttributeString("AutomaticBars", mnAutomaticBars.ToString)

                    ' Invariant culture keeps the decimal separator independent of the user's
                    ' locale.
                    .WriteAttributeString("MinimumValue", mfMinimumValue.ToString(Globalization.CultureInfo.InvariantCulture))
                    .WriteAttributeString("MaximumValue", mfMaximumValue.ToString(Globalization.CultureInfo.InvariantCulture))

                    .WriteEndElement()
                    XMLNewLine(loWriter, 0)
                    .WriteEndDocument()

                End With

                ' The target is deleted and the writer closed before the rename, because
                ' FileSystem.Rename needs the temporary file released and the destination free.
                ' Setting loWriter to Nothing keeps Finally from closing it a second time.
                If System.IO.File.Exists(sFile) Then System.IO.File.Delete(sFile)
                loWriter.Close()
                loWriter = Nothing
                FileSystem.Rename(sTmpFile, sFile)
            Catch ex As Exception
                ' If writing throws, for instance from MethodToString, the error is logged, sFile
                ' has not been deleted yet, and the temporary file stays behind.
                LogError(ex, Err.Number, Err.Description, True)
            Finally
                If loWriter IsNot Nothing Then loWriter.Close()
            End Try

        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Compiles the dynamic-trend project for this name. On failure the compiler's error text is
    ''' shown in a message box and False is returned.
    ''' </summary>
    Public Function Compile() As Boolean
        Dim sPrevError As String = String.Empty

        Try
            Dim sError As String
            ' Scripts are rewritten first so the compiler sees the current formula.
            SaveScripts()

            If CIDE.GetInstance.Compile(enuVBACompileProject.enuCompileDynamicTrends, msName, False, False, False, False, mdLastModified, sError) = False Then
                MsgBox("Compile error: " & vbCrLf & sError, MsgBoxStyle.Exclamation, msName + ": Setup Compile Errors")
                Return False
            End If

            Return True


        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
        End Try
    End Function

    ''' <summary>
    ''' Shared so that FunctionObj and SaveScripts derive the same function name: the trend name
    ''' with a leading underscore, passed through CIDE.ScriptNameFix.
    ''' </summary>
    Public Shared Function GetFunctionName(sDynamicTrend As String) As String
        Dim sPrevError As String = String.Empty

        Try
            GetFunctionName = CIDE.ScriptNameFix("_" & sDynamicTrend)

        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
        End Try
    End Function

    Public Sub SaveScripts()
        Dim sPrevError As String = String.Empty

        Try
            ' Existing scripts for this name are deleted first, so only the function built from
            ' the formula remains.
            CIDE.DeleteProjectScripts(enuVBACompileProject.enuCompileDynamicTrends, msName)

            SaveScript(GetFunctionName(msName), msFormula)

        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
        End Try
    End Sub

    Public Sub SaveScript(sFunction As String, sScript As String)
        Dim sPrevError As String = String.Empty

        Try
            ' Only CR-LF pairs become spaces, turning the formula into a single line.
            sScript = sScript.Replace(vbCrLf, " ").Trim
            ' InStr returns 1 only when the text starts with "Return", compared
            ' case-insensitively. Any other formula gets the keyword prefixed, so "Close - Open"
            ' becomes "Return Close - Open".
            If InStr(sScript, "Return", CompareMethod.Text) <> 1 Then sScript = "Return " & sScript
            CIDE.SaveScript(enumVBAScriptType.enuDynamicTrendFunc, msName, sFunction, sScript, True)


        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers, sPrevError)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts a numeric enum value, or a name judged only by its first letter (R, C, A or M, in
    ''' any case). Anything else throws ApplicationException, which is not logged here and so
    ''' reaches the caller.
    ''' </summary>
    Friend Shared Function StringToMethod(sMethod As String) As CIndicatorLibBase.enuDynamicTrendMethod
        If IsNumeric(sMethod) Then Return CType(Integer.Parse(sMethod), CIndicatorLibBase.enuDynamicTrendMethod)

        Select Case sMethod.ToUpper.Substring(0, 1)
            Case "R"
                Return CIndicatorLibBase.enuDynamicTrendMethod.RecentValue
            Case "C"
                Return CIndicatorLibBase.enuDynamicTrendMethod.Momentum
            Case "A"
                Return CIndicatorLibBase.enuDynamicTrendMethod.AverageValue
            Case "M"
                Return CIndicatorLibBase.enuDynamicTrendMethod.MedianValue
            Case Else
                Throw New ApplicationException("Invalid ProfitView method: " & sMethod)
        End Select
    End Function

    ''' <summary>
    ''' Inverse of StringToMethod for the four known methods, producing the texts Save writes. An
    ''' unknown value throws.
    ''' </summary>
    Friend Function MethodToString(nMethod As CIndicatorLibBase.enuDynamicTrendMethod) As String
        Select Case nMethod
            Case CIndicatorLibBase.enuDynamicTrendMethod.RecentValue
                Return "Recent Value"
            Case CIndicatorLibBase.enuDynamicTrendMethod.Momentum
                Return "Change"
            Case CIndicatorLibBase.enuDynamicTrendMethod.AverageValue
                Return "Average Value"
            Case CIndicatorLibBase.enuDynamicTrendMethod.MedianValue
                Return "Median Value"
            Case Else
                Throw New ApplicationException("Invalid ProfitView method: " & nMethod)
        End Select
    End Function


End Class
