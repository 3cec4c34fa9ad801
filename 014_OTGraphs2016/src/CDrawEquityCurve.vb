' Draws one or all curves of a data provider's equity-curve calculation onto a chart picture, and
' lets the user pick a curve with the mouse. Initialize must run first because it stores the
' picture and the data provider, and Draw and MouseDown return early if either is missing. The
' field mnMethod chooses the curve: when it equals mnNumMethods the graph is in summary mode,
' where every method index is drawn and the captions are laid out in a row; otherwise only that
' index is drawn. MouseDown records the curve that was hit in mnSelectedMethod, which Draw uses
' for selection boxes and the property methods use to route line style, width and colour edits.
' Per-method appearance lives in a settings object that GetSettings and SetSettings carry as
' bytes.
#Region "Namespaces"

Imports DrasaDex
Imports OTUtility2016
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

#End Region

''' <summary>
''' Exposed to COM with fixed class and interface identifiers; its behaviour comes from overriding
''' the CGraphBase members below.
''' </summary>
<ComClass("45E12F61-B29F-4183-8DF2-C759877E4020", "27585790-45DA-4E63-B8AA-3351DB2D7451")> _
Public Class CDrawEquityCurve
    Inherits CGraphBase

#Region "Declaration Section"

    ''' <summary>
    ''' Drawing surface given by Initialize; all coordinate conversion, scale choice and drawing go
    ''' through it.
    ''' </summary>
    Private moPicture As IOTPicture

    ''' <summary>
    ''' Value stored by SetTag and returned by GetTag. SetTag converts with CInt, so a value that
    ''' cannot become an Integer fails into the handler and the old tag stays.
    ''' </summary>
    Private mlTag As Integer
    ''' <summary>
    ''' Method index of the curve to draw, set through property id 0. When it equals mnNumMethods
    ''' the graph is in summary mode and loops over indexes 0 to mnNumMethods - 1.
    ''' </summary>
    Private mnMethod As Integer
    ''' <summary>
    ''' Upper bound of the method loops in Draw and DoSelection, and the value of mnMethod that
    ''' marks summary mode.
    ''' </summary>
    Private mnNumMethods As Integer
    ''' <summary>
    ''' Set by MouseDown through the Selected property; DrawCurve draws selection boxes only while
    ''' it is True.
    ''' </summary>
    Private mbSelected As Boolean
    ''' <summary>
    ''' Method index found by the last left-click hit test, or -1 for no hit. In summary mode it
    ''' also decides which method the line properties address.
    ''' </summary>
    Private mnSelectedMethod As Integer

    ''' <summary>
    ''' Per-method line style, width and colour, plus chart zone, period, compression and exchange;
    ''' this is what GetSettings serialises.
    ''' </summary>
    Private moSettings As New CDrawSettingsEquityCurve
#End Region

#Region "_COTGraph Members"

    ''' <summary>
    ''' Joins the method index and, once a data provider is set, its symbol; method 2 on a provider
    ''' with symbol ABC gives "CDrawEquityCurve, Method: 2: ABC".
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sErrString As String = ""
            ' Stays a null string if building the text fails with an exception the filter accepts.
            Name = vbNullString
            Try
                If moDP Is Nothing Then
                    Name = "CDrawEquityCurve, Method: " & mnMethod
                Else
                    Name = "CDrawEquityCurve, Method: " & mnMethod & ": " & moDP.Symbol
                End If

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrString)
                ' Logs the exception together with the native exception details that the filter
                ' wrote into sErrString; every handler in the class follows this pattern.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrString)

            End Try
        End Get

    End Property

    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Dim sErrString As String = ""
            Try
                ' Always reports the equity-curve graph type.
                Type = enuGraphType.enuGraphTypeEquityCurve

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrString)

            End Try
        End Get

    End Property

    ''' <summary>
    ''' oGraphManager is not kept. The exchange of the provider's trade period is copied into the
    ''' settings so it is saved with them; a null oDP makes that read fail into the handler after
    ''' both fields are already assigned.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As COTDPBase)
        Dim sErrString As String = ""
        Try
            moDP = oDP
            moPicture = oPicture

            moSettings.sTPExchange = moDP.TradePeriodPC.Exchange

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrString)

        End Try
    End Sub

    Public Overrides Function GetTag() As Object
        Dim sErrString As String = ""
        ' Starts as a null string so that a failed read still returns a value.
        GetTag = vbNullString
        Try
            GetTag = mlTag

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrString)

        End Try
    End Function

    Public Overrides Sub SetTag(ByVal nValue As Object)
        Dim sErrString As String = ""
        Try
            mlTag = CInt(nValue)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrString)

        End Try
    End Sub

    Public Overrides Property Selected() As Boolean
        Get
            Dim sErrString As String = ""
            Selected = False
            Try
                Selected = mbSelected

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrString)

            End Try
        End Get

        Set(ByVal bSelected As Boolean)
            ' The setter has no handler of its own, unlike the getter.
            mbSelected = bSelected
        End Set
    End Property

    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sErrString As String = ""
            IsEmpty = False
            Try
                ' Always False: this graph never reports itself empty.
                IsEmpty = False

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrString)

            End Try
        End Get
    End Property

    ''' <summary>
    ''' Only a left click runs the hit test. It returns True and marks the graph selected when
    ''' DoSelection finds a curve under the pointer. Any other button clears both the flag and the
    ''' selected method. Exceptions from DoSelection, which has no handler of its own, land in the
    ''' handler here.
    ''' </summary>
    Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sErrString As String = ""
        MouseDown = False
        Try
            ' Both are set by Initialize; without them the click is ignored and False is returned.
            If moPicture Is Nothing Or moDP Is Nothing Then Exit Function

            If nButton = enuMouseButtons.enuLeftButton Then
                mnSelectedMethod = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                MouseDown = (mnSelectedMethod >= 0)
                Selected = (mnSelectedMethod >= 0)
            Else
                Selected = False
                mnSelectedMethod = -1
            End If

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErrString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrString)

        End Try
    End Function

    ''' <summary>
    ''' Does nothing and returns the default False.
    ''' </summary>
    Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sErrString As String = ""
        Try

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrString)

        End Try
    End Function

    Private Function DoSelection(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Integer
        Dim nScale As Integer
        Dim afEquity() As Single
        Dim fUserX As Single
        Dim fUserY As Single
        Dim fDevY1 As Single
        Dim fDevY2 As Single
        Dim nTBO1 As Integer
        Dim nTBO2 As Integer
        Dim nRecTBO1 As Integer
        Dim nRecTBO2 As Integer
        Dim nMethod As Integer

        ' -1 means no curve is near the pointer. It stays the result on every early exit and when
        ' the loop finds no hit.
        DoSelection = -1

        ' The pointer is converted with the price plot scale because the equity values are plotted
        ' on that scale.
        nScale = moPicture.GetScale(enuPCDChartZone.enuChartZonePricePlot)
        fUserX = moPicture.XDevToUser(fX, nScale)
        fUserY = moPicture.YDevToUser(fY, nScale)

        If Not moPicture.PointVisible(fUserX, fUserY, nScale) Then Exit Function

        ' Places the pointer between two whole bar offsets. CInt rounds to nearest: 12.3 gives 12,
        ' so the else branch picks 12 and 13. 12.7 gives 13 and lies below it, so it also picks 12
        ' and 13. An exact 12.0 also picks 12 and 13.
        If fUserX < CInt(fUserX) Then
            nTBO1 = CInt(fUserX) - 1
            nTBO2 = CInt(fUserX)
        Else
            nTBO1 = CInt(fUserX)
            nTBO2 = CInt(fUserX) + 1
        End If

        ' Bar offsets map to record indexes, and either one can fall outside 0 to NumRec - 1 at
        ' the ends of the data.
        nRecTBO1 = moDP.FindRecordByTBO(nTBO1)
        nRecTBO2 = moDP.FindRecordByTBO(nTBO2)

        ' An out-of-range record borrows the other one, so the test can still run against a single
        ' point. The function gives up only when both records are out of range.
        If nRecTBO1 < 0 Or nRecTBO1 >= moDP.NumRec Then
            nRecTBO1 = nRecTBO2
        End If

        If nRecTBO2 < 0 Or nRecTBO2 >= moDP.NumRec Then
            nRecTBO2 = nRecTBO1
        End If

        If nRecTBO1 < 0 Or nRecTBO1 >= moDP.NumRec Or nRecTBO2 < 0 Or nRecTBO2 >= moDP.NumRec Then
            Exit Function
        End If

        ' In summary mode every method is tested in order and the first hit wins; otherwise only
        ' mnMethod is tested.
        For nMethod = 0 To mnNumMethods - 1
            If nMethod = mnMethod Or mnMethod = mnNumMethods Then
                ' ArraySingleData(1) holds one equity value per record, the same array that
                ' DrawCurve plots.
                With moDP.GetDPCalculation(enuDPCalculationType.enuDPCalculationEquityCurve, enuTerm.enuTermNone, New Single() {nMethod})
                    afEquity = .ArraySingleData(1)
                    ' Skips a method whose equity array does not reach the records found.
                    If nRecTBO1 < afEquity.Length AndAlso nRecTBO2 < afEquity.Length Then
                        fDevY1 = moPicture.YUserToDev(afEquity(nRecTBO1), nScale)
                        fDevY2 = moPicture.YUserToDev(afEquity(nRecTBO2), nScale)
                        ' A hit is a vertical band between the two curve points, widened by 5
                        ' device units each way. With points at 100 and 110, the pointer must lie
                        ' strictly between 95 and 115. The horizontal check is already done by the
                        ' bar bracketing.
                        If fY < Math.Max(fDevY1, fDevY2) + 5 AndAlso fY > Math.Min(fDevY1, fDevY2) - 5 Then
                            Return nMethod
                        End If
                    End If
                End With
            End If
        Next nMethod
    End Function

    ''' <summary>
    ''' Shows the modal settings dialog bound to this graph and picture, disposes it, and returns
    ''' whether anything changed; after a handled failure the result is False.
    ''' </summary>
    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
        Dim sErrString As String = ""
        Try
            Dim SettingsChanged As Boolean

            With New frmTrendLineSet
                .Initialize(Me, moPicture)
                .Text = TL("Equity Curve Settings")
                .ShowDialog()
                SettingsChanged = .SettingsChanged
                .Dispose()
            End With

            Return SettingsChanged

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrString)

        End Try
    End Function

    Public Overrides Function GetProperties(ByVal nPropId As Short) As Object
        Dim sErrString As String = ""
        Dim nMethod As Integer
        Try
            ' In summary mode with a curve selected, line properties address the selected curve;
            ' otherwise they address mnMethod.
            If mnMethod = mnNumMethods And mnSelectedMethod >= 0 Then
                nMethod = mnSelectedMethod
            Else
                nMethod = mnMethod
            End If

            Select Case nPropId
                Case 0
                    ' Id 0 reports the method index itself rather than a line property.
                    GetProperties = mnMethod
                Case enuTrendlineProp.enuLinePropStyle
                    GetProperties = moSettings.LineStyle(nMethod)
                Case enuTrendlineProp.enuLinePropWidth
                    GetProperties = moSettings.LineWidth(nMethod)
                Case enuTrendlineProp.enuLinePropColor
                    GetProperties = moSettings.Color(nMethod)
                Case enuGraphProp.enuGraphPropChartZone
                    GetProperties = moSettings.nChartZone
                Case enuGraphProp.enuGraphPropDataPeriod
                    GetProperties = moSettings.nPeriodicity
                Case enuGraphProp.enuGraphPropDataCompression
                    GetProperties = moSettings.nCompression
                Case enuGraphProp.enuGraphTPExchange
                    GetProperties = moSettings.sTPExchange
                Case enuGraphProp.enuGraphPropTextUseBaseFont
                    GetProperties = False
                Case Else
                    ' Unknown ids read as 0.
                    GetProperties = 0
            End Select

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrString)

        End Try
    End Function

    Public Overrides Sub SetProperties(ByVal nPropId As Short, ByVal oValue As Object)
        Dim sErrString As String = ""
        Dim nMethod As Integer
        Try
            ' Uses the same routing as GetProperties, so edits made in summary mode change only
            ' the selected curve.
            If mnMethod = mnNumMethods And mnSelectedMethod >= 0 Then
                nMethod = mnSelectedMethod
            Else
                nMethod = mnMethod
            End If

            Select Case nPropId
                Case 0
                    ' Setting id 0 switches between a single method and summary mode. The object
                    ' converts implicitly, so a non-numeric value fails into the handler.
                    mnMethod = oValue
                Case enuTrendlineProp.enuLinePropStyle
                    moSettings.LineStyle(nMethod) = oValue
                Case enuTrendlineProp.enuLinePropWidth
                    moSettings.LineWidth(nMethod) = oValue
                Case enuTrendlineProp.enuLinePropColor
                    moSettings.Color(nMethod) = oValue
                Case enuGraphProp.enuGraphPropChartZone
                    moSettings.nChartZone = oValue
                Case enuGraphProp.enuGraphPropDataPeriod
                    moSettings.nPeriodicity = oValue
                Case enuGraphProp.enuGraphPropDataCompression
                    moSettings.nCompression = oValue
                Case enuGraphProp.enuGraphTPExchange
                    moSettings.sTPExchange = oValue
                ' Font ids are accepted and ignored.
                Case enuGraphProp.enuGraphPropTextUseBaseFont
                Case enuGraphProp.enuGraphPropTextFontSize
            End Select

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrString)

        End Try

    End Sub

    Public Overrides Function GetSettings() As Byte()
        Dim sErrString As String = ""
        Try
            ' Serialises the whole settings object; SetSettings reads such bytes back.
            GetSettings = moSettings.WriteToBinary

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrString)

        End Try
    End Function

    Public Overrides Sub SetSettings(ByVal anValue() As Byte)
        Dim sErrString As String = ""
        Try
            moSettings.LoadFromBinary(anValue)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrString)

        End Try
    End Sub

    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        Dim sErrString As String = ""
        Try
            Dim nMethod As Integer
            Dim fTotal As Single

            If moPicture Is Nothing Or moDP Is Nothing Then Exit Sub

            ' The copy pen is used for all curves drawn in this pass, so each shows in its own colour.
            moPicture.DrawMode = enuPCDDrawMode.enuDrawCopyPen

            ' Summary mode draws every method and lays the captions out left to right, with each
            ' returned width moving the origin. With widths 75 and 60, the second caption starts
            ' at fOri_X + 75 and the third at fOri_X + 135. A method that draws no caption returns
            ' 0 and takes no space.
            If mnMethod = mnNumMethods Then
                For nMethod = 0 To mnNumMethods - 1
                    DrawCurve(nMethod, True, nStartRec, nEndRec)
                    fTotal = DrawSingleCaption(nMethod, True, fOri_X, fOri_Y, fWidth, fHeight)
                    fOri_X = fOri_X + fTotal
                Next nMethod
            Else
                ' A single method is still drawn when its calculation's second flag is off, and
                ' then in gray.
                DrawCurve(mnMethod, False, nStartRec, nEndRec)
                DrawSingleCaption(mnMethod, False, fOri_X, fOri_Y, fWidth, fHeight)
            End If

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrString)

        End Try
    End Sub

    Private Sub DrawCurve(ByVal nMethod As Integer, ByVal bSummary As Boolean, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        Dim afEquity() As Single
        Dim afTBO() As Single
        Dim nColor As Integer

        With moDP.GetDPCalculation(enuDPCalculationType.enuDPCalculationEquityCurve, enuTerm.enuTermNone, New Single() {nMethod})
            ' Nothing is drawn unless the calculation's first flag is set.
            If Not .BooleanValue(0) Then Exit Sub

            ' With the second flag set, the curve uses its configured colour. Without it, summary
            ' mode skips the method and single mode falls back to gray.
            If .BooleanValue(1) Then
                nColor = moSettings.Color(nMethod)
            Else
                If bSummary Then Exit Sub
                nColor = Color.Gray.ToArgb
            End If

            moPicture.ForeColor = nColor
            moPicture.LineStyle = moSettings.LineStyle(nMethod)
            moPicture.LineWidth = moSettings.LineWidth(nMethod)

            ' ArraySingleData(1) holds the equity values and ArraySingleData(2) a second series.
            ' Both must have one value per record, or nothing is drawn.
            afEquity = .ArraySingleData(1)
            afTBO = .ArraySingleData(2)

            If afEquity Is Nothing OrElse afEquity.Length <> moDP.NumRec OrElse _
               afTBO.Length <> moDP.NumRec Then Exit Sub

            ' X coordinates come from a copy of the provider's bar offsets cut to NumRec entries,
            ' which both polylines and the selection boxes share.
            Dim afTempTBO(moDP.NumRec - 1) As Single
            Array.Copy(moDP.ArrTBO, afTempTBO, moDP.NumRec)

            ' The second series is plotted against the volume plot scale and the equity against
            ' the price plot scale. DrawScale is left on the price scale afterwards.
            moPicture.DrawScale = moPicture.GetScale(enuPCDChartZone.enuChartZoneVolumePlot)
            moPicture.PolyLine(afTempTBO, afTBO, afTBO.Length, nColor)

            moPicture.DrawScale = moPicture.GetScale(enuPCDChartZone.enuChartZonePricePlot)
            moPicture.PolyLine(afTempTBO, afEquity, afEquity.Length, nColor)

            ' Selection boxes appear only on the method that the last click selected.
            If mbSelected And nMethod = mnSelectedMethod Then
                DrawSelection(nStartRec, nEndRec, afEquity, afTempTBO)
            End If
        End With
    End Sub


    Private Function DrawSingleCaption(ByVal nMethod As Integer, ByVal bSummary As Boolean, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Single

        Dim fUserX As Single
        Dim fUserY As Single
        Dim fLength As Single
        Dim sCaption As String
        Dim fnt As System.Drawing.Font

        ' Selects the price plot scale for the coordinate conversions below.
        moPicture.DrawScale = moPicture.GetScale(enuPCDChartZone.enuChartZonePricePlot)

        With moDP.GetDPCalculation(enuDPCalculationType.enuDPCalculationEquityCurve, enuTerm.enuTermNone, New Single() {nMethod})
            ' Returns 0, taking no caption space, when the calculation is not valid or, in summary
            ' mode, when its second flag is off; this matches the skip rules of DrawCurve.
            If Not .BooleanValue(0) Then Return 0
            If bSummary And Not .BooleanValue(1) Then Return 0

            sCaption = .StringValue(0)
            fnt = moPicture.GetGraphFont
            fUserX = moPicture.XDevToUser(fOri_X, moPicture.DrawScale)
            ' The caption sits at the passed origin, 5 device units down, converted to user units
            ' for Text.
            fUserY = moPicture.YDevToUser(fOri_Y + 5, moPicture.DrawScale)
            ' Adds 15 units as the gap before the next caption; text 60 units wide yields 75,
            ' which Draw adds to the origin.
            fLength = moPicture.TextWidthEx(sCaption, fnt) + 15

            ' The caption uses the configured colour even when DrawCurve draws the curve in gray.
            moPicture.Text(sCaption, fUserX, fUserY, fLength, 0, moSettings.Color(nMethod), fnt, enuTextFormat.enuTextFormatNoClip)

        End With

        Return fLength
    End Function

    Private Sub DrawSelection(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal afEquity() As Single, ByVal afTBO() As Single)
        Dim nRecTBO As Integer
        Dim nHop As Integer

        If nStartRec < 0 Then nStartRec = 0

        ' Aims at about five steps across the visible records. The / operator divides in floating
        ' point and the Integer assignment rounds. Records 0 to 100 give a step of 20 and boxes at
        ' 0, 20, 40, 60, 80 and 100. Records 0 to 2 give 0.4, which rounds to 0.
        nHop = (nEndRec - nStartRec) / 5

        ' A step of 0 would never advance the loop, so any step that is not positive becomes 1.
        nHop = IIf(nHop <= 0, 1, nHop)

        For nRecTBO = nStartRec To nEndRec Step nHop
            ' Records outside the arrays, such as an end record past NumRec - 1, are skipped.
            ' afEquity has the same length as afTBO because DrawCurve checked both against NumRec.
            If nRecTBO >= 0 AndAlso nRecTBO < afTBO.Length Then DrawSelectionBox(afTBO(nRecTBO), afEquity(nRecTBO))
        Next nRecTBO
    End Sub

    Private Sub DrawSelectionBox(ByVal fUserX As Single, ByVal fUserY As Single)
        ' Values beyond plus or minus 10^20 get no box.
        If fUserY < -10 ^ 20 Or fUserY > 10 ^ 20 Then Exit Sub

        Dim fDevX As Single
        Dim fDevY As Single
        Dim nScale As Integer
        Dim nOldDrawMode As enuPCDDrawMode
        Dim nOldLineStyle As Short
        Dim nOldLineWidth As Short

        ' Draw mode, style and width are saved so the box can be drawn solid and one unit wide
        ' without changing how later curves are drawn.
        nOldDrawMode = moPicture.DrawMode
        nOldLineStyle = moPicture.LineStyle
        nOldLineWidth = moPicture.LineWidth
        moPicture.LineStyle = enuLineStyle.enuLineStyleSolid
        moPicture.LineWidth = 1
        moPicture.DrawScale = 0
        ' Conversion uses the price plot scale explicitly rather than the current DrawScale.
        nScale = moPicture.GetScale(enuPCDChartZone.enuChartZonePricePlot)
        fDevX = moPicture.XUserToDev(fUserX, nScale)
        fDevY = moPicture.YUserToDev(fUserY, nScale)

        ' Draws a box 6 device units square centred on the point, in a colour that HighLightColor
        ' derives from the background.
        moPicture.Line(enuLineFlags.B, _
                       fDevX - 3, fDevY - 3, fDevX + 3, fDevY + 3, _
                       HighLightColor(moPicture.BackColor))
        moPicture.LineStyle = nOldLineStyle
        moPicture.LineWidth = nOldLineWidth
        moPicture.DrawMode = nOldDrawMode
    End Sub

#End Region

End Class
