' Draws one polyline per plotted strategy from a strategy-finder run's per-bin statistic values,
' adds vertical bin separators with bin numbers, and lets a left click pick a strategy by how
' close the click is to its curve. Initialize must run first to store the picture and data
' provider; until it does, Draw and MouseDown return without acting. Draw sends each plotted
' strategy through DrawCurve and DrawSingleCaption, then each bin through DrawBinArea. MouseDown
' goes through DoSelection, GetPolyValues, CloseToPolyline and CloseToTrendline. The index in
' mnSelectedStrategy is shared by the mouse handlers, GetProperties, SetProperties and DrawCurve.
#If TWOTRACKS = 1 Then
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016
Imports VB = Microsoft.VisualBasic

''' <summary>
''' The two GUIDs are the class and interface identifiers that ComClass registers for COM clients,
''' so changing them breaks existing registrations.
''' </summary>
<ComClass("2A2C20D7-7258-4851-87D0-B0D79BBCA2D2", "C441C492-EFDF-4885-8BEB-543428166534")>
Public Class CDrawStrategyFinderCurve
    Inherits CGraphBase

    ''' <summary>
    ''' Set only by Initialize; every drawing call and coordinate conversion goes through this
    ''' surface.
    ''' </summary>
    Private moPicture As IOTPicture
    Private mlTag As Integer
    ''' <summary>
    ''' Upper bound for the strategy loops in Draw and DoSelection; it indexes abPlot and atResults,
    ''' so it must not exceed their lengths.
    ''' </summary>
    Private mnNumStrategies As Integer
    ''' <summary>
    ''' DrawCurve draws selection boxes only while this is True and the strategy being drawn equals
    ''' mnSelectedStrategy.
    ''' </summary>
    Private mbSelected As Boolean

    ''' <summary>
    ''' -1 means no strategy is selected; otherwise it indexes the per-strategy Color, LineStyle and
    ''' LineWidth settings.
    ''' </summary>
    Private mnSelectedStrategy As Integer

    ''' <summary>
    ''' Holds the bins' date ranges (atBins), each strategy's name and bin values (atResults) and
    ''' the per-strategy plot flags (abPlot).
    ''' </summary>
    Private mtRunResults As TypeHotStrategyFinderRunResults

    ''' <summary>
    ''' The constructor replaces this default instance with the settings object passed in.
    ''' </summary>
    Private moSettings As New CDrawSettingsStrategyFinderCurve

    ' The curves of a finder run's strategies (their bin statistics by bin), drawn with oSettings.
    Public Sub New(ByVal nNumStrategies As Integer, ByVal tRunResults As TypeHotStrategyFinderRunResults, ByVal oSettings As CDrawSettingsStrategyFinderCurve)
        mnNumStrategies = nNumStrategies
        mtRunResults = tRunResults
        moSettings = oSettings
        ' A new graph starts with nothing selected, the same -1 that MouseDown sets on a miss.
        mnSelectedStrategy = -1
    End Sub

    Public Overrides ReadOnly Property Name() As String

        Get
            Dim sTmp As String = String.Empty

            Try
                ' Before Initialize there is no data provider, so the name is only the count, for
                ' example "CDrawStrategyFinderCurve: 3"; afterwards ": " and the symbol are
                ' appended.
                If moDP Is Nothing Then
                    Name = "CDrawStrategyFinderCurve: " & mnNumStrategies
                    Exit Property
                Else
                    Name = "CDrawStrategyFinderCurve: " & mnNumStrategies & ": " & moDP.Symbol
                End If
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTmp)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTmp, False)
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property [Type]() As enuGraphType
        Get
            Dim sTmp As String = String.Empty

            Try
                [Type] = enuGraphType.enuGraphTypeStrategyFinderCurve
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTmp)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTmp, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Assigns moDP before dereferencing it, and copies the trade period's exchange into the
    ''' settings so GetProperties can report it.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, _
        ByVal oDP As COTDPBase)

        Dim sTmp As String = String.Empty

        Try
            moDP = oDP
            moPicture = oPicture
            moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTmp)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTmp, False)
        End Try
    End Sub

    Public Overrides Function GetTag() As Object

        Dim sTmp As String = String.Empty

        Try
            GetTag = mlTag
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTmp)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTmp, False)
        End Try
    End Function

    Public Overrides Sub SetTag(ByVal nValue As Object)

        Dim sTmp As String = String.Empty

        Try
            ' The Object value is converted implicitly to Integer; a value that cannot convert
            ' raises a cast exception, which reaches the handler.
            mlTag = nValue
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTmp)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTmp, False)
        End Try
    End Sub

    Public Overrides Property Selected() As Boolean

        Get
            Dim sTmp As String = String.Empty

            Try
                Selected = mbSelected
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTmp)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTmp, False)
            End Try
        End Get

        Set(ByVal bSelected As Boolean)

            ' Unlike the getter, the setter has no exception handler.
            mbSelected = bSelected
        End Set
    End Property

    Public Overrides ReadOnly Property IsEmpty() As Boolean

        Get
            Dim sTmp As String = String.Empty

            Try
                ' The graph never reports itself empty, even when the run results hold no data.
                IsEmpty = False
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTmp)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTmp, False)
            End Try
        End Get
    End Property

    Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, _
        ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, _
        ByVal fWidth As Single, ByVal fHeight As Single) As Boolean

        Dim sTmp As String = String.Empty

        Try
            ' Without a picture, data provider or results, the function leaves early and returns
            ' the default False.
            If moPicture Is Nothing Or moDP Is Nothing Then Exit Function
            If mtRunResults.atResults Is Nothing Then Exit Function

            ' A button other than the left one clears the selection and returns False.
            If nButton <> enuMouseButtons.enuLeftButton Then
                Selected = False
                mnSelectedStrategy = -1
                Exit Function
            End If

            ' A hit returns True and marks the graph selected; a miss stores -1 and clears the
            ' selection.
            mnSelectedStrategy = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
            MouseDown = mnSelectedStrategy >= 0

            Selected = mnSelectedStrategy >= 0
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTmp)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTmp, False)
        End Try
    End Function

    Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, _
        ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, _
        ByVal fWidth As Single, ByVal fHeight As Single) As Boolean

        Dim sTmp As String = String.Empty

        ' The Try block is empty, so MouseUp always returns False.
        Try
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTmp)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTmp, False)
        End Try
    End Function

    ''' <summary>
    ''' The click is converted to price-plot user units only for the visibility test. The hit test
    ''' keeps device units, because CloseToTrendline converts each curve point into device units.
    ''' Strategies are tested in index order, and the lowest index whose curve passes within 4 units
    ''' wins.
    ''' </summary>
    Private Function DoSelection(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, _
        ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Integer

        Dim lStrategy As Integer
        Dim lNumPoints As Integer
        Dim fX_User As Single
        Dim fY_User As Single
        Dim afTBO() As Single
        Dim afBinValues() As Single
        Dim lScale As Integer

        lScale = moPicture.GetScale(enuPCDChartZone.enuChartZonePricePlot)

        fX_User = moPicture.XDevToUser(fX, lScale)
        fY_User = moPicture.YDevToUser(fY, lScale)

        If Not moPicture.PointVisible(fX_User, fY_User, lScale) Then
            Return -1
        End If

        For lStrategy = 0 To mnNumStrategies - 1
            ' The curve is rebuilt with the last record as the end record, the same way DrawCurve
            ' builds it for drawing.
            lNumPoints = GetPolyValues(lStrategy, moDP.NumRec - 1, afTBO, afBinValues)
            If CloseToPolyline(fX, fY, afTBO, afBinValues, lNumPoints) Then
                DoSelection = lStrategy
                Exit Function
            End If
        Next

        DoSelection = -1

        Exit Function

    End Function

    ''' <summary>
    ''' Shows the settings dialog modally and returns whether it reports a change.
    ''' </summary>
    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean

        Dim bRet As Boolean
        Dim sTmp As String = String.Empty

        Try
            Dim frmSet As New frmTrendLineSet

            Call frmSet.Initialize(Me, moPicture)

            frmSet.Text = TL("Strategy Finder Performance Curve Settings")

            frmSet.ShowDialog()

            ' SettingsChanged is read before Dispose, so the value comes from a form that has not
            ' yet been released.
            bRet = frmSet.SettingsChanged

            frmSet.Dispose()

            DoSettings = bRet
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTmp)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTmp, False)
        End Try
    End Function

    Public Overrides Function GetProperties(ByVal nPropId As Short) As Object

        Dim sTmp As String = String.Empty

        Try
            Select Case nPropId
                ' Style, width and color below are indexed by mnSelectedStrategy, so a caller
                ' first sets enuGraphPropLineIndex to choose which strategy they describe.
                Case enuGraphProp.enuGraphPropLineIndex
                    GetProperties = mnSelectedStrategy
                Case enuTrendlineProp.enuLinePropStyle
                    GetProperties = moSettings.LineStyle(mnSelectedStrategy)
                Case enuTrendlineProp.enuLinePropWidth
                    GetProperties = moSettings.LineWidth(mnSelectedStrategy)
                Case enuTrendlineProp.enuLinePropColor
                    GetProperties = moSettings.Color(mnSelectedStrategy)
                Case enuGraphProp.enuGraphPropChartZone
                    GetProperties = moSettings.nChartZone
                Case enuGraphProp.enuGraphPropDataPeriod
                    GetProperties = moSettings.nPeriodicity
                Case enuGraphProp.enuGraphPropDataCompression
                    GetProperties = moSettings.nCompression
                Case enuGraphProp.enuGraphTPExchange
                    GetProperties = moSettings.sTPExchange
                ' The trade-period flag is always reported False, and unknown ids return 0.
                Case enuGraphProp.enuGraphPropTPAvailable
                    GetProperties = False
                Case Else
                    GetProperties = 0
            End Select
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTmp)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTmp, False)
        End Try
    End Function

    Public Overrides Sub SetProperties(ByVal nPropId As Short, ByVal oValue As Object)

        Dim sTmp As String = String.Empty

        Try
            Select Case nPropId
                ' Set this before style, width or color, because those assignments go to the
                ' strategy at the current index.
                Case enuGraphProp.enuGraphPropLineIndex
                    mnSelectedStrategy = oValue
                Case enuTrendlineProp.enuLinePropStyle
                    moSettings.LineStyle(mnSelectedStrategy) = oValue
                Case enuTrendlineProp.enuLinePropWidth
                    moSettings.LineWidth(mnSelectedStrategy) = oValue
                Case enuTrendlineProp.enuLinePropColor
                    moSettings.Color(mnSelectedStrategy) = oValue
                Case enuGraphProp.enuGraphPropChartZone
                    moSettings.nChartZone = oValue
                Case enuGraphProp.enuGraphPropDataPeriod
                    moSettings.nPeriodicity = oValue
                Case enuGraphProp.enuGraphPropDataCompression
                    moSettings.nCompression = oValue
                Case enuGraphProp.enuGraphTPExchange
                    moSettings.sTPExchange = oValue
                ' The trade-period flag and unknown ids are accepted and ignored.
                Case enuGraphProp.enuGraphPropTPAvailable
                Case Else
            End Select
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTmp)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTmp, False)
        End Try
    End Sub

    Public Overrides Function GetSettings() As Byte()

        Dim sTmp As String = String.Empty

        Try
            ' GetSettings and SetSettings round-trip the settings through WriteToBinary and
            ' LoadFromBinary.
            GetSettings = moSettings.WriteToBinary()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTmp)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTmp, False)
        End Try
    End Function

    Public Overrides Sub SetSettings(ByVal anValue() As Byte)

        Dim sTmp As String = String.Empty

        Try
            moSettings.LoadFromBinary(anValue)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTmp)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTmp, False)
        End Try
    End Sub

    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, _
        ByVal fWidth As Single, ByVal fHeight As Single, _
        ByVal nStartRec As Integer, ByVal nEndRec As Integer)

        Dim sTmp As String = String.Empty

        Try
            Dim fNewOriX As Single
            Dim lStrategy As Integer
            Dim lBin As Integer

            If moPicture Is Nothing Or moDP Is Nothing Then Exit Sub
            If mtRunResults.atResults Is Nothing Then Exit Sub

            ' Copy-pen mode is set once here, so curves, captions and bin marks all overwrite the
            ' background.
            moPicture.DrawMode = enuPCDDrawMode.enuDrawCopyPen

            For lStrategy = 0 To mnNumStrategies - 1
                ' Only strategies flagged in abPlot are drawn. Each caption starts at the previous
                ' caption's origin plus its returned width: with widths 60 and 45, the third
                ' caption starts 105 after the first.
                If mtRunResults.abPlot(lStrategy) Then
                    Call DrawCurve(lStrategy, nStartRec, nEndRec)
                    fNewOriX = DrawSingleCaption(lStrategy, True, fOri_X, fOri_Y, fWidth, fHeight)
                    fOri_X = fOri_X + fNewOriX
                End If
            Next

            ' Bin separators and numbers are drawn after the curves, so they appear on top of
            ' them.
            For lBin = 0 To mtRunResults.atBins.Length - 1
                Call DrawBinArea(lBin, nStartRec, nEndRec)
            Next
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sTmp)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTmp, False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the pen from this strategy's settings, draws its bin polyline on the price-plot scale,
    ''' and adds selection boxes when it is the selected strategy.
    ''' </summary>
    Private Sub DrawCurve(ByVal nStrategy As Integer, ByVal nStartRec As Integer, ByVal nEndRec As Integer)

        Dim lColor As Integer
        Dim fMinUserX As Single
        Dim fMinUserY As Single
        Dim fMaxUserY As Single
        Dim lNumPoints As Integer
        Dim afTBO() As Single
        Dim afBinValues() As Single

        If mtRunResults.atResults Is Nothing Then Exit Sub

        lColor = moSettings.Color(nStrategy)

        moPicture.ForeColor = lColor
        moPicture.LineStyle = moSettings.LineStyle(nStrategy)
        moPicture.LineWidth = moSettings.LineWidth(nStrategy)

        moPicture.GetScaleInfo(enuPCDChartZone.enuChartZonePricePlot, False, fMinUserX, fMinUserY, fMinUserX, fMaxUserY)

        lNumPoints = GetPolyValues(nStrategy, nEndRec, afTBO, afBinValues)

        moPicture.DrawScale = moPicture.GetScale(enuPCDChartZone.enuChartZonePricePlot)
        moPicture.PolyLine(afTBO, afBinValues, lNumPoints, lColor)

        If mbSelected And nStrategy = mnSelectedStrategy Then
            Call DrawSelection(nStartRec, nEndRec, afTBO, afBinValues)
        End If

    End Sub

    ''' <summary>
    ''' Draws one bin's separator line on the price plot and its 1-based number on the x axis.
    ''' </summary>
    Private Sub DrawBinArea(ByVal nBin As Integer, ByVal nStartRec As Integer, ByVal nEndRec As Integer)

        Dim lStartRec As Integer
        Dim lEndRec As Integer
        Dim fMinUserX As Single
        Dim fMinUserY As Single
        Dim fMaxUserY As Single
        Dim lColor As Integer
        Dim fStartTBO As Single
        Dim fEndTBO As Single
        Dim fCenterTBO As Single
        Dim fWidth As Single
        Dim fFont As System.Drawing.Font

        If mtRunResults.atResults Is Nothing Then Exit Sub

        ' A positive background value gives black (0) marks, and a zero background gives white
        ' &HFFFFFF, so the marks contrast with the background.
        If (moPicture.BackColor Or 0) > 0 Then
            lColor = 0
        Else
            lColor = &HFFFFFF
        End If

        moPicture.ForeColor = lColor
        moPicture.LineStyle = enuLineStyle.enuLineStyleSolid
        moPicture.LineWidth = 1

        moPicture.GetScaleInfo(enuPCDChartZone.enuChartZonePricePlot, False, fMinUserX, fMinUserY, fMinUserX, fMaxUserY)

        ' The lookups are crossed: lStartRec holds the record of the bin's end date, so fEndTBO
        ' ends up as the bin's end position and fStartTBO as its begin position.
        lStartRec = moDP.FindRecordByDate(mtRunResults.atBins(nBin).dDateEnd)
        lEndRec = moDP.FindRecordByDate(mtRunResults.atBins(nBin).dDateBegin)

        fEndTBO = moDP.TBO(lStartRec)
        fStartTBO = moDP.TBO(lEndRec)

        ' The first bin gets no separator; every later bin gets a vertical marker at its end
        ' position.
        If nBin > 0 Then
            moPicture.DrawScale = moPicture.GetScale(enuPCDChartZone.enuChartZonePricePlot)
            moPicture.VerticalMarker(0, fEndTBO, fMinUserY + fMaxUserY, fEndTBO, fMinUserY, lColor)
        End If

        moPicture.DrawScale = moPicture.GetScale(enuPCDChartZone.enuChartZoneXAxis)

        fFont = moPicture.GetGraphFont()

        ' The label sits at the midpoint of the bin: a start of 100 and an end of 140 give 140 -
        ' 40 / 2 = 120.
        fCenterTBO = fEndTBO - (fEndTBO - fStartTBO) / 2.0!
        fWidth = moPicture.TextWidthEx((nBin + 1).ToString(), fFont) + 15
        ' The label is the 1-based bin number, centered in its width plus 15, at height 0.75 on
        ' the x-axis scale.
        moPicture.Text((nBin + 1).ToString(), fCenterTBO, 0.75, fWidth, 0, lColor, fFont, enuTextFormat.enuTextFormatCenter)
    End Sub

    ''' <summary>
    ''' Draws the strategy's name in its curve color just below the given device origin, converted
    ''' to price-plot user units. It returns the text width plus 15 so Draw can move the next
    ''' caption over.
    ''' </summary>
    Private Function DrawSingleCaption(ByVal nStrategy As Integer, ByVal bSummary As Boolean, _
        ByVal fOri_X As Single, ByVal fOri_Y As Single, _
        ByVal fWidth As Single, ByVal fHeight As Single) As Single

        Dim sText As String
        Dim fTextUserX As Single
        Dim fTextUserY As Single
        Dim fTextWidth As Single
        Dim fFont As System.Drawing.Font

        moPicture.DrawScale = moPicture.GetScale(enuPCDChartZone.enuChartZonePricePlot)

        sText = mtRunResults.atResults(nStrategy).sStrategy

        fFont = moPicture.GetGraphFont()

        fTextUserX = moPicture.XDevToUser(fOri_X, moPicture.DrawScale)
        fTextUserY = moPicture.YDevToUser(fOri_Y + 5, moPicture.DrawScale)
        fTextWidth = moPicture.TextWidthEx(sText, fFont) + 15

        moPicture.Text(sText, fTextUserX, fTextUserY, fTextWidth, 0, moSettings.Color(nStrategy), fFont, enuTextFormat.enuTextFormatCenter)

        DrawSingleCaption = fTextWidth

    End Function

    Private Sub DrawSelection(ByVal nStartRec As Integer, ByVal nEndRec As Integer, _
        ByVal afTBO() As Single, ByVal afBinValues() As Single)

        Dim lBin As Integer

        ' A negative start record is clamped to 0 before being used as a TBO index.
        If nStartRec < 0 Then nStartRec = 0

        ' Boxes are drawn only at points whose x lies between the positions of the start and end
        ' records. This includes the extra zero-valued anchor point that GetPolyValues appends.
        For lBin = 0 To afTBO.Length - 1
            If afTBO(lBin) >= moDP.TBO(nStartRec) AndAlso afTBO(lBin) <= moDP.TBO(nEndRec) Then
                Call DrawSelectionBox(afTBO(lBin), afBinValues(lBin))
            End If
        Next
    End Sub

    Private Sub DrawSelectionBox(ByVal fUserX As Single, ByVal fUserY As Single)

        Dim fX As Single
        Dim fY As Single
        Dim lScale As Integer
        Dim lDrawMode As enuPCDDrawMode
        Dim nOldLineStyle As Short
        Dim nOldLineWidth As Short

        ' Values beyond ±1.0E+20 are treated as having no value and get no box.
        If fUserY < -1.0E+20 Or fUserY > 1.0E+20 Then Exit Sub

        ' Draw mode, line style and line width are saved and restored, so later curve drawing
        ' keeps its own pen.
        lDrawMode = moPicture.DrawMode

        nOldLineStyle = moPicture.LineStyle
        nOldLineWidth = moPicture.LineWidth

        moPicture.LineStyle = enuLineStyle.enuLineStyleSolid
        moPicture.LineWidth = 1

        moPicture.DrawScale = enuPCDChartZone.enuChartZoneLegends

        lScale = moPicture.GetScale(enuPCDChartZone.enuChartZonePricePlot)

        fX = moPicture.XUserToDev(fUserX, lScale)
        fY = moPicture.YUserToDev(fUserY, lScale)

        ' BF draws a filled box about 6 device units wide, centered on the point; only x is
        ' truncated with Fix.
        moPicture.Line(enuLineFlags.BF, Fix(fX - 3), fY - 3, Fix(fX + 3), fY + 3, _
            OTUtility2016.modGraphUtils.HighLightColor(moPicture.BackColor))

        moPicture.LineStyle = nOldLineStyle
        moPicture.LineWidth = nOldLineWidth

        moPicture.DrawMode = lDrawMode

    End Sub

    ''' <summary>
    ''' Fills the caller's arrays (ByRef) with one point per bin: x is the center of the bin's date
    ''' range, and y is the strategy's statistic for that bin. It returns the bin count plus one.
    ''' ReDim with upper bound Length makes room for one extra point, which is added after the last
    ''' bin at that bin's start position with y = 0. For example, 3 bins give 4 points: three
    ''' centers and the final anchor.
    ''' </summary>
    Private Function GetPolyValues(ByVal nStrategy As Integer, ByVal nEndRec As Integer, ByRef afTBO() As Single, _
        ByRef afBinValues() As Single) As Integer

        Dim fEndTBO As Single
        Dim lBin As Integer
        Dim fCenterTBO As Single
        Dim lStartRec As Integer
        Dim lEndRec As Integer
        Dim fStartTBO As Single

        fEndTBO = moDP.TBO(nEndRec)

        ReDim afTBO(mtRunResults.atBins.Length)
        ReDim afBinValues(mtRunResults.atBins.Length)

        For lBin = 0 To mtRunResults.atBins.Length - 1
            lStartRec = moDP.FindRecordByDate(mtRunResults.atBins(lBin).dDateEnd)
            lEndRec = moDP.FindRecordByDate(mtRunResults.atBins(lBin).dDateBegin)
            fStartTBO = moDP.TBO(lEndRec)
            fEndTBO = moDP.TBO(lStartRec)
            fCenterTBO = fEndTBO - (fEndTBO - fStartTBO) / 2.0!

            afTBO(lBin) = fCenterTBO
            afBinValues(lBin) = mtRunResults.atResults(nStrategy).afBinStatValues(lBin)

            ' The anchor point is written only on the last bin, so with no bins the loop never
            ' runs and the single point keeps its default (0, 0).
            If lBin = mtRunResults.atBins.Length - 1 Then
                afTBO(lBin + 1) = fStartTBO
                afBinValues(lBin + 1) = 0
            End If
        Next

        Return mtRunResults.atBins.Length + 1

    End Function

    Private Function CloseToPolyline(ByVal fX As Single, ByVal fY As Single, _
        ByRef afX() As Single, ByRef afY() As Single, ByVal nNumPoints As Integer) As Boolean

        Dim i As Integer

        ' Tests each consecutive pair of points as a segment, so n points give n - 1 segments, and
        ' fewer than 2 points always give False.
        For i = 0 To nNumPoints - 2
            If CloseToTrendline(fX, fY, afX(i + 1), afY(i + 1), _
                    afX(i), afY(i)) Then
                Return True
            End If
        Next

        Return False

    End Function


    ''' <summary>
    ''' Converts the segment's ends to device units and measures the click's distance to the
    ''' segment, not to the infinite line. The click counts as close when that distance is under 4
    ''' units.
    ''' </summary>
    Private Function CloseToTrendline(ByVal fX As Single, ByVal fY As Single, ByVal fX1 As Single, _
        ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean

        Dim fLineDevX1 As Single
        Dim fLineDevY1 As Single
        Dim fLineDevX2 As Single

        Dim fLineDevY2 As Single
        Dim fDistP1P2 As Single
        Dim fPointDistP1 As Single
        Dim fPointDistP2 As Single
        Dim fDist As Single
        Dim fParam As Single

        ' An end value beyond ±1.0E+20 returns the default False.
        If fY1 < -1.0E+20 Or fY1 > 1.0E+20 Or _
            fY2 < -1.0E+20 Or fY2 > 1.0E+20 Then Exit Function

        fLineDevX1 = moPicture.XUserToDev(fX1, Me.mlScale)
        fLineDevX2 = moPicture.XUserToDev(fX2, Me.mlScale)
        fLineDevY1 = moPicture.YUserToDev(fY1, Me.mlScale)
        fLineDevY2 = moPicture.YUserToDev(fY2, Me.mlScale)


        ' USING NOTATION FROM : http://mathworld.wolfram.com/Point-LineDistance2-Dimensional.html

        ' p1 = fLineDevX1, fLineDevY1
        ' p2 = fLineDevX2, fLineDevY2
        ' p0 = fX, fY

        fDistP1P2 = GetDistBetweenPoints(fLineDevX1, fLineDevY1, fLineDevX2, fLineDevY2)
        ' fParam is where the click projects along p1→p2: 0 at p1 and 1 at p2. For p1 (0,0), p2
        ' (10,0) and a click at (5,3), it is 50 / 100 = 0.5. When both ends coincide, the floating
        ' division by zero gives NaN or an infinity instead of an error, and both paths then
        ' measure the distance to that single point.
        fParam = ((fX - fLineDevX1) * (fLineDevX2 - fLineDevX1) + (fY - fLineDevY1) * (fLineDevY2 - fLineDevY1)) / (fDistP1P2 ^ 2)

        ' A projection outside the segment uses the nearer endpoint: a click at (13,0) gives
        ' fParam 1.3 and a distance of 3 to p2, so it is a hit.
        If fParam < 0 Or fParam > 1 Then
            fPointDistP1 = GetDistBetweenPoints(fX, fY, fLineDevX1, fLineDevY1)
            fPointDistP2 = GetDistBetweenPoints(fX, fY, fLineDevX2, fLineDevY2)

            fDist = Math.Min(fPointDistP1, fPointDistP2)
        Else
            ' Inside the segment the perpendicular distance is used: the click at (5,3) is 3 from
            ' the line, under 4, so it is a hit.
            fDist = DistPointToLine(fX, fY, fLineDevX1, fLineDevY1, fLineDevX2, fLineDevY2)
        End If

        CloseToTrendline = fDist < 4!

    End Function

    Private Function GetDistBetweenPoints(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, _
        ByVal fY2 As Single) As Single

        ' Euclidean distance; ^ works in Double, and the result is narrowed to Single.
        GetDistBetweenPoints = Math.Abs(Math.Sqrt((fX2 - fX1) ^ 2 + (fY2 - fY1) ^ 2))

    End Function

    ''' <summary>
    ''' Distance from (x, y) to the infinite line through the two points, as |a·x + b·y + c| / √(a²
    ''' + b²) with a = y0 - y1, b = x1 - x0 and c = x0·y1 - x1·y0. For the line (0,0)-(10,0) and the
    ''' point (5,3), a = 0, b = 10 and c = 0, which gives 30 / 10 = 3.
    ''' </summary>
    Private Function DistPointToLine(ByVal x As Single, ByVal y As Single, _
        ByVal x0 As Single, ByVal y0 As Single, ByVal x1 As Single, ByVal y1 As Single) As Single

        ' When both points are equal the line is undefined, so the distance to that point is used
        ' instead.
        If (x1 = x0) And (y1 = y0) Then
            DistPointToLine = Math.Abs(Math.Sqrt((x1 - x) * (x1 - x) + (y1 - y) * (y1 - y)))
        Else
            DistPointToLine = Math.Abs((((y0 - y1) * x) + ((x1 - x0) * y) + ((x0 * y1) - (x1 * y0))) / Math.Sqrt(((x1 - x0) * (x1 - x0)) + ((y1 - y0) * (y1 - y0))))
        End If

    End Function


End Class
#End If
