Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' A text label on the chart, its top-left corner at a bar and a price. The next press on the chart places it
''' there and its release asks its text (no text given: no label); a press on the text selects it, a drag moves it. Its
''' colour and whether it shows on all timeframes are set in the line dialog (frmTrendLineSet's text case).
''' </summary>
<ComClass(CDrawTextClassID, CDrawTextInterfaceID)>
Public Class CDrawText
    Inherits CGraphBase

    Private moPCD As IOTPicture
    Private moGraphManager As IOTGraphManager
    Private moSettings As New CDrawSettingsText

    Private mbSelected As Boolean
    ''' <summary>
    ''' False until the first press places the label or saved settings restore it.
    ''' </summary>
    Private mbRealLine As Boolean
    Private mbMouseIn As Boolean

    Private mfX1 As Single  'Date in TBO
    Private mfY1 As Single
    ' The position at MouseDown (MouseUp raises GraphChange only when it moved) and the pointer's last one.
    Private mfX1Orig As Single
    Private mfY1Orig As Single
    Private mfX As Single
    Private mfY As Single

    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        Dim sNativeInfo As String = String.Empty

        Try
            If moPCD Is Nothing Or moDP Is Nothing Or Not mbRealLine Then Exit Sub
            If Not moPCD.PointVisible(mfX1, mfY1, mlScale) Then Exit Sub

            Dim fXDev As Single = moPCD.XUserToDev(mfX1, mlScale)
            Dim fYDev As Single = moPCD.YUserToDev(mfY1, mlScale)
            Dim lScale As Integer = moPCD.DrawScale
            Dim enLineStyle As enuLineStyle = moPCD.LineStyle

            ' The text is written in pixels from its corner; the caller's scale and style come back after it.
            moPCD.DrawScale = 0
            moPCD.LineStyle = enuLineStyle.enuLineStyleSolid
            moPCD.Text(moSettings.sText, fXDev, fYDev, 0, 0, moSettings.lColor, Nothing, enuTextFormat.enuTextFormatLeftTop)
            If mbSelected Then
                moPCD.LineWidth = 1
                moPCD.Line(enuLineFlags.B, fXDev - 3, fYDev - 3, fXDev + 3, fYDev + 3, HighLightColor(moPCD.BackColor))
            End If
            moPCD.LineStyle = enLineStyle
            moPCD.DrawScale = lScale

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ' The line dialog's ids: 100 style, 101 width, 102 colour, -9992 shown on all timeframes.
    Public Overrides Function GetProperties(ByVal nPropId As Short) As Object
        Select Case nPropId
            Case enuTrendlineProp.enuLinePropStyle : Return moSettings.lLineStyle
            Case enuTrendlineProp.enuLinePropWidth : Return moSettings.lLineWidth
            Case enuTrendlineProp.enuLinePropColor : Return moSettings.lColor
            Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes : Return moSettings.bShowAcrossTimeframes
        End Select
        Return 0
    End Function

    Public Overrides Sub SetProperties(ByVal nPropId As Short, ByVal Value As Object)
        Select Case nPropId
            Case enuTrendlineProp.enuLinePropStyle : moSettings.lLineStyle = CInt(Value)
            Case enuTrendlineProp.enuLinePropWidth : moSettings.lLineWidth = CInt(Value)
            Case enuTrendlineProp.enuLinePropColor : moSettings.lColor = CInt(Value)
            Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes : moSettings.bShowAcrossTimeframes = Value
        End Select
    End Sub

    Public Overrides Function GetSettings() As Byte()
        If IsEmpty Then Return Nothing
        ' The date is written again only on the timeframe the label was placed on, as the other tools do.
        If Not moDP Is Nothing AndAlso moDP.Periodicity = moSettings.nPeriod AndAlso moDP.Compression = moSettings.nCompression Then
            moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
            moSettings.dX2 = moSettings.dX1
            moSettings.fY1 = mfY1
            moSettings.fY2 = mfY1
        End If
        moSettings.nRealLine = mbRealLine
        Return moSettings.WriteToBinary()
    End Function

    Public Overrides Sub SetSettings(ByVal oValue() As Byte)
        moSettings.LoadFromBinary(oValue)
        mbRealLine = moSettings.nRealLine
        If mbRealLine And Not moDP Is Nothing Then PlaceFromSettings()
    End Sub

    Private Sub PlaceFromSettings()
        mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
        mfY1 = moSettings.fY1
    End Sub

    Public Overrides Function GetTag() As Object
        Return moSettings.lTag
    End Function

    Public Overrides Sub SetTag(ByVal oValue As Object)
        moSettings.lTag = CInt(oValue)
    End Sub

    Public Overloads Overrides Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As COTDPBase)
        moDP = oDP
        moPCD = oPicture
        moGraphManager = oGraphManager
        If moDP Is Nothing Then Exit Sub

        ' A new label takes the chart's text colour (the line dialog keeps no default for text) and stamps the
        ' current timeframe; a restored one keeps its own.
        If Not mbRealLine Then
            moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphText)
            moSettings.nPeriod = moDP.Periodicity
            moSettings.nCompression = moDP.Compression
        Else
            PlaceFromSettings()
        End If
    End Sub

    ' A label not placed yet is empty (GetSettings gives nothing for it).
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Return Not moDP Is Nothing And Not mbRealLine
        End Get
    End Property

    ' The first press places the label at the pointer (its text is asked on the release); after that a press on the
    ' text selects it.
    Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            If Not mbRealLine Then
                If (nButton And enuMouseButtons.enuLeftButton) = 0 Then Exit Function
                mbRealLine = True
                moPCD.PointDevToUser(fX, fY, mfX1, mfY1, False, mlScale)
            ElseIf Not HitTest(fX, fY) Then
                Selected = False
                Exit Function
            End If

            If (nButton And enuMouseButtons.enuLeftButton) > 0 Then
                mfX1Orig = mfX1
                mfY1Orig = mfY1
                moPCD.PointDevToUser(fX, fY, mfX, mfY, False, mlScale)
                mbMouseIn = True
            End If
            Selected = True
            MouseDown = True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ' A drag moves the label by the pointer's movement.
    Public Overrides Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        If Not mbMouseIn Or moPCD Is Nothing Then Return False
        Dim fx1 As Single, fy1 As Single
        moPCD.PointDevToUser(fX, fY, fx1, fy1, False, mlScale)
        mfX1 = mfX1 + fx1 - mfX
        mfY1 = mfY1 + fy1 - mfY
        mfX = fx1
        mfY = fy1
        Return True
    End Function

    ' The release snaps the corner to a whole bar. The release that placed the label asks its text (after the press,
    ' so that the box takes no part of it); no text given, the label leaves the chart that was placing it.
    Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            If Not mbMouseIn Or moPCD Is Nothing Then Exit Function
            mbMouseIn = False
            mfX1 = Math.Round(mfX1)
            If moSettings.sText = "" Then
                moSettings.sText = InputBox(TL("Text:"), TL("Add Text"))
                If moSettings.sText = "" Then
                    mbRealLine = False
                    If Not moGraphManager Is Nothing Then moGraphManager.DeleteGraph(Me)
                    Exit Function
                End If
            ElseIf mfX1Orig <> mfX1 Or mfY1Orig <> mfY1 Then
                moPCD.GraphChange(Me)
            End If
            MouseUp = True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ' True when the press hits the text (or its corner's handle).
    Private Function HitTest(ByVal fX As Single, ByVal fY As Single) As Boolean
        If Not mbRealLine Then Return False
        Dim fXDev As Single = moPCD.XUserToDev(mfX1, mlScale)
        Dim fYDev As Single = moPCD.YUserToDev(mfY1, mlScale)
        Return fX >= fXDev - 3 And fX <= fXDev + moPCD.TextWidth(moSettings.sText) + 3 And fY >= fYDev - 3 And fY <= fYDev + moPCD.TextHeight(moSettings.sText) + 3
    End Function

    Public Overrides Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        If moPCD Is Nothing Or moDP Is Nothing Then Return False
        Return HitTest(fX, fY)
    End Function

    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            Dim oFrmSet As New frmTrendLineSet
            oFrmSet.Initialize(Me, moPCD)
            oFrmSet.Text = TL("Text Settings")
            oFrmSet.ShowDialog()
            DoSettings = oFrmSet.SettingsChanged
            oFrmSet.Dispose()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "CDrawText: " & If(moDP Is Nothing, "", moDP.Symbol)
        End Get
    End Property

    ' A selected label shows the handle at its corner.
    Public Overrides Property Selected() As Boolean
        Get
            Return mbSelected
        End Get
        Set(ByVal Value As Boolean)
            mbSelected = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Return enuGraphType.enuGraphTypeText
        End Get
    End Property

End Class
