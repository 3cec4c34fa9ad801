' Holds the chart's display and lock settings that COM clients reach through the INSChart
' interface. Each setter stores the value in a private m-prefixed field and calls SetDirty with a
' text tag that names the change. Each getter returns the field inside an error wrapper that
' passes native exception details to logging. Two setters do more than store a value. LockTrade
' can replace the chart's data object (moDP) and then reapply the template, and LockZoom saves and
' restores the locked timeframe, clears zoom adjustments and raises events to the host.
Option Explicit On

Imports System.Runtime.InteropServices
Imports C1.Win.C1Chart
Imports DrasaDex
Imports OTIndicators2016
Imports OTLoadSave2016
Imports OTPatternEngine2016
Imports OTProcess2016
Imports OTReportingEngine2016
Imports OTUtility2016
Imports OTVotingEngine2016

<ComClass(CChart.ClassId, CChart.InterfaceId, CChart.EventsId)> _
Partial Public Class CChart
  Implements DrasaDex.INSChart, DrasaDex.IOTGraph, DrasaDex.IOTDataNotify, DrasaDex.IOTAnalyzeNotify, DrasaDex.IOTPicture, DrasaDex.IOTGraphManager, DrasaDex.IOTGraphNotify, System.IDisposable

#Region " COM GUIDs "
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no  longer be able to access the class.
    Public Const ClassId As String = "CD110F17-5D34-43A6-AFEE-B97B18095E7F"
    Public Const InterfaceId As String = "C7B8F976-7D56-49C1-AAE0-CE26361F0644"
    Public Const EventsId As String = "82311204-8822-4FB0-A69B-B8C5C569F902"
#End Region

  '======================================================================================================================
  'Properties

  Public Property ColorDataValuesText() As Integer Implements DrasaDex.INSChart.ColorDataValuesText
    Set(ByVal lColorDataValuesText As Integer)
      ' SetDirty runs only when the color actually changes, so assigning the same value again does
      ' not mark the chart dirty. The boolean setters below mark it dirty on every assignment.
      If mlColorDataValuesText <> lColorDataValuesText Then
        mlColorDataValuesText = lColorDataValuesText
        SetDirty("ColorDataValuesText")
      End If
    End Set
    Get
      ' sPROC is the procedure name that HandleError receives, so the error report can identify
      ' this getter.
      Const sPROC As String = "ColorDataValuesText.Get"
      Dim sNative As String = String.Empty

      ' This getter uses On Error with a label, while the other getters use Try/Catch with an
      ' exception filter. The two styles call different reporters.
      On Error GoTo ErrorHandler

      ColorDataValuesText = mlColorDataValuesText

ProcExit:
      'Clear error
      Exit Property

ErrorHandler:
      ' HandleError runs only when FilterNativeException returns False. sNative goes to both calls
      ' so that any native details can reach the report.
      If (Not FilterNativeException(Marshal.GetExceptionPointers, sNative)) Then HandleError(False, sPROC, Err.Number, Err.Source, Err.Description, sNative)
      ' Resume ProcExit leaves the getter cleanly. If the error came before the assignment, the
      ' property returns the Integer default of 0.
      Resume ProcExit
    End Get
  End Property
  
  Public Property ColorBTMarks() As Integer Implements DrasaDex.INSChart.ColorBTMarks
    Set(ByVal lColorBTMarks As Integer)
      If mlColorBTMarks <> lColorBTMarks Then
        mlColorBTMarks = lColorBTMarks
        SetDirty("ColorBTMarks")
      End If
    End Set
    Get
      Dim sNative As String = String.Empty

      ' The Catch filter takes only exceptions for which FilterNativeException returns True, and
      ' those are logged with the native stack appended. Other exceptions leave the getter
      ' uncaught, which is the reverse of the test in the ColorDataValuesText getter.
      Try
        ColorBTMarks = mlColorBTMarks
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property

  Public Property ColorCrossHairs() As Integer Implements DrasaDex.INSChart.ColorCrossHairs
    Set(ByVal lColorCrossHairs As Integer)
      If mlColorCrossHairs <> lColorCrossHairs Then
        mlColorCrossHairs = lColorCrossHairs
        SetDirty("ColorCrossHairs")
      End If
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        ColorCrossHairs = mlColorCrossHairs
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property
  
  Public Property ShowBidAsk() As Boolean Implements DrasaDex.INSChart.ShowBidAsk
    Set(ByVal bShowBidAsk As Boolean)
      ' There is no change check here, so every assignment reaches SetDirty even when the value is
      ' the same.
      mbShowBidAsk = bShowBidAsk
      SetDirty("ShowBidAsk")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        ShowBidAsk = mbShowBidAsk
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property

  Public Property Font() As System.Drawing.Font Implements DrasaDex.INSChart.Font
    Set(ByVal oFont As System.Drawing.Font)
      ' The setter keeps the caller's Font reference as given and marks the chart dirty.
      moFont = oFont
      SetDirty("Font")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        Font = moFont
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property
  
  Public Property ScaleAtLeft() As Boolean Implements DrasaDex.INSChart.ScaleAtLeft
    Set(ByVal bScaleAtLeft As Boolean)
      ' In MARKET_MODE the left-side scale is always off, whatever value is requested. SetDirty
      ' still runs, so callers see a change notification even though their value was ignored.
      If goGlobals.Mode = enuMode.MARKET_MODE Then
        mbScaleAtLeft = False
      Else
        mbScaleAtLeft = bScaleAtLeft
      End If
      SetDirty("ScaleAtLeft")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        ScaleAtLeft = mbScaleAtLeft
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property
  
  Public Property SignalsVisible() As Boolean Implements DrasaDex.INSChart.SignalsVisible
    Set(ByVal bSignalsVisible As Boolean)
      mbSignalsVisible = bSignalsVisible
      SetDirty("SignalsVisible")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        SignalsVisible = mbSignalsVisible
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property
  
  Public Property TitlebarVisible() As Boolean Implements DrasaDex.INSChart.TitlebarVisible
    Set(ByVal bTitlebarVisible As Boolean)
      mbTitlebarVisible = bTitlebarVisible
      SetDirty("TitlebarVisible")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        TitlebarVisible = mbTitlebarVisible
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property
  
  Public Property ShowReinforcedSignals() As Boolean Implements DrasaDex.INSChart.ShowReinforcedSignals
    Set(ByVal bShowReinforcedSignals As Boolean)
      mbShowReinforcedSignals = bShowReinforcedSignals
      SetDirty("ShowReinforcedSignals")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        ShowReinforcedSignals = mbShowReinforcedSignals
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property
  
  Public Property TemplateDropdownVisible() As Boolean Implements DrasaDex.INSChart.TemplateDropdownVisible
    Set(ByVal bTemplateDropdownVisible As Boolean)
      mbTemplateDropdownVisible = bTemplateDropdownVisible
      SetDirty("TemplateDropdownVisible")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        TemplateDropdownVisible = mbTemplateDropdownVisible
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property
  
  Public Property VolumeVisible() As Boolean Implements DrasaDex.INSChart.VolumeVisible
    Set(ByVal bVolumeVisible As Boolean)
      mbVolumeVisible = bVolumeVisible
      SetDirty("VolumeVisible")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        VolumeVisible = mbVolumeVisible
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property
  
  'Earnings date markers
  Public Property MarkEarnings() As Boolean Implements DrasaDex.INSChart.MarkEarnings
    Set(ByVal bMarkEarnings As Boolean)
      ' The value is stored as given. The dirty tag passed here is the string "MarkEarning".
      mbMarkEarnings = bMarkEarnings
      SetDirty("MarkEarning")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        MarkEarnings = mbMarkEarnings
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property
  
  Public Property LockZoomVisible() As Boolean Implements DrasaDex.INSChart.LockZoomVisible
    Set(ByVal bLockZoomVisible As Boolean)
      ' This and the other ...Visible properties below only store a flag and mark the chart dirty;
      ' none of them touches the lock state it is named after.
      mbLockZoomVisible = bLockZoomVisible
      SetDirty("LockZoomVisible")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        LockZoomVisible = mbLockZoomVisible
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property

  Public Property LockTradeVisible() As Boolean Implements DrasaDex.INSChart.LockTradeVisible
    Set(ByVal bVisible As Boolean)
      mbLockTradeVisible = bVisible
      SetDirty("LockTradeVisible")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        LockTradeVisible = mbLockTradeVisible
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property

  Public Property LockTrade() As Boolean Implements DrasaDex.INSChart.LockTrade
    Set(ByVal bLock As Boolean)
      ' Most of these locals are used only when unlocking a pair trade that uses a dynamic ratio.
      Dim SpreadDp As CDP
      Dim bEndIsFriday As Boolean
      Dim dtEndDate As Date
      Dim dtStartDate As Date
      Dim fRatioHistoric As Single
      Dim Dp1 As CDP
      Dim Dp2 As CDP
      Dim oDP As CDP

      ' The rest of the setter runs only for pair-trader data. Otherwise mbLockTrade is not
      ' updated, and the setter just reaches SetDirty at the end.
      If moRTData.PairTrader Then
        fRatioHistoric = 0.0#
        mbLockTrade = bLock

        ' Unlocking a pair with a Dynamic ratio freezes that ratio. A new spread is built over the
        ' dates currently loaded, using the last computed ratio and fixed dates.
        If Not bLock Then
          With moRTData.RatioSettings
            If .RatioType = enuPairRatioDateType.Dynamic Then
              ' The two leg data objects are taken through Copy, and the new spread is built from
              ' those results.
              Dp1 = moDP.PairDP1.Copy
              Dp2 = moDP.PairDP2.Copy

              ' The span runs from the first record to the last one. For example, with NumRec =
              ' 250 the dates come from Date(0) and Date(249).
              dtStartDate = moDP.Date(0)
              dtEndDate = moDP.Date(moDP.NumRec - 1)

              ' RatioType is changed on the shared RatioSettings before the spread is built. So
              ' .RatioType below passes FixedDates, and moRTData keeps FixedDates afterwards.
              .RatioType = enuPairRatioDateType.FixedDates

              ' bEndIsFriday is True only when the first leg is an index and the periodicity is
              ' neither daily nor weekly. Daily or weekly index data, and any non-index leg, give
              ' False.
              If Dp1.SymbolType = enuSymbolType.enuSymbolTypeIndex AndAlso moDP.Periodicity <> enuPeriodicity.enuPeriodDaily AndAlso moDP.Periodicity <> enuPeriodicity.enuPeriodWeekly Then
                bEndIsFriday = True
              Else
                bEndIsFriday = False
              End If

              ' The historic ratio is the value at the last record (index NumRec - 1), which keeps
              ' the frozen spread continuous with the current right edge.
              fRatioHistoric = moDP.ArrPairRatio(moDP.NumRec - 1)

              ' The spread is built from the copied legs plus the current symbol, periodicity and
              ' compression. It also takes the ratio settings read from RatioSettings, the frozen
              ' ratio and the date span worked out above.
              SpreadDp = CPairTraderModule.CreatePairTraderSpreadDp _
                    (Dp1, _
                     Dp2, _
                     moDP.Symbol, _
                     moDP.SymbolType, _
                     moDP.Periodicity, _
                     moDP.Compression, _
                     1, _
                     fRatioHistoric, _
                     Me.moDP.GetDPMgr, _
                     True, _
                     Nothing, _
                     .DetrendPeriod, _
                     .RatioMethod, _
                     Nothing, _
                     .UseDetrend, _
                     .RatioType, _
                     0, _
                     dtStartDate, _
                     dtEndDate, _
                     bEndIsFriday)

              ' From here on the chart draws from the rebuilt spread object instead of the data
              ' object it had before.
              Me.moDP = SpreadDp
            End If
          End With
        Else
          ' Locking gets the data object from moRTData at the global main periodicity and
          ' compression. It does not keep the chart's own timeframe.
          oDP = moRTData.DPObject(goGlobals.MainPeriodicity, goGlobals.MainCompression)
          Me.moDP = oDP
        End If

        ' The template is reapplied after either path. In the unlocked case with a non-Dynamic
        ' ratio, moDP is unchanged, but the chart is still rebuilt.
        Call Me.ApplyTemplate(True, False, CChartTemplate.enuTemplateUpdate.enuAll)
      End If

      ' This is reached for every assignment, pair trader or not.
      SetDirty("LockTrade")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        LockTrade = mbLockTrade
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property

  Public Property LockZoom() As Boolean Implements DrasaDex.INSChart.LockZoom
    Set(ByVal bLockZoom As Boolean)
      Dim bChanged As Boolean

      ' bChanged tells an actual toggle apart from a repeated assignment. The two cases save the
      ' timeframe snapshot under different conditions.
      bChanged = (mbLockZoom <> bLockZoom)
      If bChanged Then
        ' When the lock is released, the current timeframe-lock flag, periodicity and compression
        ' are saved so that a later re-lock can put them back.
        If bLockZoom = False Then
          'Save locked timeframe data
          bRestoreLockedTimeframe = mbLockTimeFrame
          nRestorePeriodicity = mnPeriodicity
          nRestoreCompression = mnCompression
        End If

        mbLockZoom = bLockZoom
        Call SetDirty("LockZoom")
      ElseIf (mbLockZoom AndAlso mbLockTimeFrame) Then
        'Save locked timeframe data
        bRestoreLockedTimeframe = mbLockTimeFrame
        nRestorePeriodicity = mnPeriodicity
        nRestoreCompression = mnCompression
      End If

      ' This block runs on every assignment while zoom is locked, including a repeated True, so
      ' zoom adjustments are reset each time.
      If mbLockZoom Then
        ' The date-scale adjustment is cleared first, so the auto-scale lock depends only on the
        ' other three adjustments. For example, a price offset of 0.5 with the rest at 0 makes
        ' mbLockAutoScale False.
        mfAdjustDateScale = 0
        mbLockAutoScale = ((mfAdjustPriceScale = 0) AndAlso (mfAdjustPriceOffset = 0) AndAlso _
            (mfAdjustDateScale = 0) AndAlso (mfAdjustDateOffset = 0))

        ' The ini setting MTCMouseWheel/MTZoom, which defaults to False, decides whether locking
        ' zoom also turns multi-timeframe mode off.
        If goGlobals.goIni.LoadData("MTCMouseWheel", "MTZoom", False) Then mnMultiTimeframe = enuMTOnly.enuNone

        ' No events are raised once application exit has started, because the host may already be
        ' shutting down.
        If goGlobals.ExitStarted = False Then RaiseEvent MouseWheelZoomReset()

        ' The restore uses the last saved snapshot, and the snapshot is not cleared afterwards.
        ' Later lock assignments can therefore raise SetTimeframe again with the same stored
        ' values.
        If bRestoreLockedTimeframe Then
          If goGlobals.ExitStarted = False Then
            ' The host is asked to switch to the saved periodicity and compression, unless exit
            ' has started.
            RaiseEvent SetTimeframe(nRestorePeriodicity, nRestoreCompression)
          End If

          ' The timeframe lock is put back as saved. Inside this branch the saved flag is True, so
          ' the timeframe ends up locked.
          mbLockTimeFrame = bRestoreLockedTimeframe
          Call SetDirty("LockZoom:Timeframe Restore")
        End If
      End If
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        LockZoom = mbLockZoom
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property

  Public Property LockSymbolVisible() As Boolean Implements DrasaDex.INSChart.LockSymbolVisible
    Set(ByVal bLockSymbolVisible As Boolean)
      mbLockSymbolVisible = bLockSymbolVisible
      SetDirty("LockSymbolVisible")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        LockSymbolVisible = mbLockSymbolVisible
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property

  Public Property LockTimeframeVisible() As Boolean Implements DrasaDex.INSChart.LockTimeframeVisible
    Set(ByVal bLockTimeframeVisible As Boolean)
      mbLockTimeframeVisible = bLockTimeframeVisible
      SetDirty("LockTimeframeVisible")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        LockTimeframeVisible = mbLockTimeframeVisible
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property

  Public Property LockSynchronizationVisible() As Boolean Implements DrasaDex.INSChart.LockSynchronizationVisible
    Set(ByVal bLockSynchVisible As Boolean)
      mbLockSynchVisible = bLockSynchVisible
      SetDirty("LockSynchronizationVisible")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        LockSynchronizationVisible = mbLockSynchVisible
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property
  
  Public Property GroupLockVisible() As Boolean Implements DrasaDex.INSChart.GroupLockVisible
    Set(ByVal bGroupLockVisible As Boolean)
      mbLockGroupVisible = bGroupLockVisible
      SetDirty("GroupLockVisible")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        GroupLockVisible = mbLockGroupVisible
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property
  
  Public Property AutoScaleLockVisible() As Boolean Implements DrasaDex.INSChart.AutoScaleLockVisible
    Set(ByVal bAutoScaleLockVisible As Boolean)
      mbLockAutoScaleVisible = bAutoScaleLockVisible
      SetDirty("AutoScaleLockVisible")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        AutoScaleLockVisible = mbLockAutoScaleVisible
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property
  
  Public Property LockSymbol() As Boolean Implements DrasaDex.INSChart.LockSymbol
    Set(ByVal bLockSymbol As Boolean)
      ' The setter only records the flag and marks the chart dirty; it has no side effects like
      ' those in LockTrade or LockZoom.
      mbLockSymbol = bLockSymbol
      SetDirty("LockSymbol")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        LockSymbol = mbLockSymbol
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property

  Public Property LockType() As enuLockType Implements DrasaDex.INSChart.LockType
    Set(ByVal nLockType As enuLockType)
      ' The lock type is stored as given with no validation against the enuLockType members, then
      ' marked dirty.
      mnLockType = nLockType
      SetDirty("LockType")
    End Set
    Get
      Dim sNative As String = String.Empty

      Try
        LockType = mnLockType
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNative)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
      End Try
    End Get
  End Property

End Class
