' Exposes technical indicators to the scripting language by wrapping one shared CIndicatorLibBase
' instance, which _Initialize stores and _IndicatorLibBase returns. Each indicator comes as a pair
' of overloads. The short overload reads the current bar series from _modMain.SymbolData and
' forwards them. The data overload calls the library over the range from 0 to the input length. A
' successful result is passed through CleanData, and a library or cleaning failure raises the
' failure flag through _modMain._SetVBAFailure; a failed library call also yields a zero-filled
' array as long as the input. Alongside, a keyed list holds ParameterInfo arrays, readable by key
' and written at most once per key.
Option Strict On
Option Explicit On

Imports DrasaDex
Imports DrasaDex.modOTError
Imports OTIndi2016.CIndicatorLib
Imports System.Math
Imports System.Runtime.InteropServices

<CLSCompliant(False)>
Partial Public Module _modIndicators

    ''' <summary>
    ''' The most negative finite Single, equal to -Single.MaxValue.
    ''' </summary>
    Const FLT_FLOOR As Single = -3.4028235E+38F
    ''' <summary>
    ''' Shared by every indicator call in this module and Nothing until _Initialize assigns it. A
    ''' data overload called before that fails on its indXxx call with a NullReferenceException.
    ''' </summary>
    Private moIndicators As CIndicatorLibBase
    ''' <summary>
    ''' These three objects are created once, when the module's fields are first initialized, and
    ''' then live for the rest of the process.
    ''' </summary>
    Private moSeasonality As OTIndi2016.CSeasonalityIndicator = New OTIndi2016.CSeasonalityIndicator
    Private moNetLongs As OTIndi2016.CCOTNetLongs = New OTIndi2016.CCOTNetLongs
    Private moCOTIndex As OTIndi2016.CCOTIndex = New OTIndi2016.CCOTIndex

    ''' <summary>
    ''' SortedList keeps the keys in sorted order; each key maps to the ParameterInfo array stored
    ''' through the ParamsInfo setter.
    ''' </summary>
    Private moParamsList As New SortedList   'List of User Entered Params (Parameter.Names)

    <CLSCompliant(False)>
    Public Sub _Initialize(ByVal oIndicators As CIndicatorLibBase)
        Const sPROC As String = "_Initialize"

        Dim sNativeExceptionInfo As String = String.Empty


        ' Only exceptions for which FilterNativeException returns True are caught and logged; any
        ' other exception passes on to the caller. sNativeExceptionInfo goes to the filter, and
        ' its contents afterwards are appended to the logged stack trace. The same pattern is used
        ' in every Try block below.
        Try

            ' Only the reference is stored. Passing Nothing leaves moIndicators Nothing, with the
            ' effect noted on the field.
            moIndicators = oIndicators


        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
            Exit Sub

        End Try
    End Sub
    ''' <summary>
    ''' The getter returns the array stored under sKey, or Nothing when the key is absent. The
    ''' setter stores the result of CopyParamInfo(Value) only for a key not yet present, so the
    ''' first value set for a key wins and later sets are ignored. A Nothing sKey makes SortedList
    ''' throw ArgumentNullException.
    ''' </summary>
    Public Property ParamsInfo(ByVal sKey As String) As ParameterInfo()
        Get
            Const sPROC As String = "ParamInfo_get"

            Dim sNativeExceptionInfo As String = String.Empty


            Try
                If moParamsList.ContainsKey(sKey) Then
                    ParamsInfo = CType(moParamsList.Item(sKey), ParameterInfo())
                    ' Exit Property returns the value already assigned to ParamsInfo on the line
                    ' above.
                    Exit Property
                Else
                    ParamsInfo = Nothing
                End If

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
                Exit Property

            End Try

        End Get
        Set(ByVal Value As ParameterInfo())
            Const sPROC As String = "ParamInfo_set"


            ' The setter has no Try block, so errors from CopyParamInfo or from Add reach the
            ' caller directly.
            If moParamsList.ContainsKey(sKey) Then
                Exit Property
            Else
                moParamsList.Add(sKey, CopyParamInfo(Value))
            End If

        End Set

    End Property

    <CLSCompliant(False)>
    Public ReadOnly Property _IndicatorLibBase() As CIndicatorLibBase

        Get

            Const sPROC As String = "_Engine"

            Dim sNativeExceptionInfo As String = String.Empty


            Try
                Return moIndicators

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
                Exit Property

            End Try

        End Get
    End Property

    ''' <summary>
    ''' The input list "H,L,C,V" matches the series this short overload reads from SymbolData, in
    ''' the same order: high, low, close and volume.
    ''' </summary>
    <Editor.CProperty("AD", "OTIndi2016.CAccumDist", "Indicator", "", "", "H,L,C,V", Editor.CProperty.enuLongsShorts.eBoth)>
    <Editor.COTLanguageFunctions()>
    Public Function AccumulationDistribution() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return AccumulationDistribution(_modMain.SymbolData.ArrHigh(), _modMain.SymbolData.ArrLow(), _modMain.SymbolData.ArrClose(), _modMain.SymbolData.ArrVolume())

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' After a caught exception, control reaches End Function without a Return, so the
            ' function yields Nothing instead of an array. Every short and data overload below
            ' behaves the same way.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("AD", "OTIndi2016.CAccumDist", "Indicator", "", "", "H,L,C,V", Editor.CProperty.enuLongsShorts.eBoth)>
    Public Function AccumulationDistribution(ByVal afHigh As Single(), ByVal afLow As Single(), ByVal afClose As Single(), ByVal afVolume As Single()) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim afResult As Single() = Nothing

        Try
            Dim nEnd As Integer
            Dim nStart As Integer = 0
            ' A Nothing afHigh throws NullReferenceException at this line, before the library is
            ' reached.
            nEnd = afHigh.Length
            ' True from the library means afResult was filled. The result then goes through
            ' CleanData. If CleanData returns False, the failure flag is raised but the array is
            ' still returned.
            If moIndicators.indAccumDist(nStart, nEnd, afHigh, afLow, afClose, afVolume, afResult) Then
                If Not CleanData(afResult) Then
                    _modMain._SetVBAFailure(True)
                End If
            Else
                _modMain._SetVBAFailure(True)
                ' ReDim yields a zero-filled array with one element per input bar, so callers
                ' still get a series of matching length. For example, 250 bars give indices 0 to
                ' 249, all holding 0.
                ReDim afResult(afHigh.Length - 1)
            End If
            Return afResult

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("ASWING", "OTIndi2016.CAccumulationSwingIndex", "Indicator", "", "", "O,H,L,C", Editor.CProperty.enuLongsShorts.eBoth)>
    Public Function AccumulationSwingIndex(ByVal nPeriods As Integer, ByVal fLimitMove As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return AccumulationSwingIndex(_modMain.SymbolData.ArrOpen(), _modMain.SymbolData.ArrHigh(), _modMain.SymbolData.ArrLow(), _modMain.SymbolData.ArrClose(), nPeriods, fLimitMove)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("ASWING", "OTIndi2016.CAccumulationSwingIndex", "Indicator", "", "", "O,H,L,C", Editor.CProperty.enuLongsShorts.eBoth)>
    Public Function AccumulationSwingIndex(ByVal afOpen As Single(), ByVal afHigh As Single(), ByVal afLow As Single(), ByVal afClose As Single(), ByVal nPeriods As Integer, ByVal fLimitMove As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim afResult As Single() = Nothing

        Try
            Dim nEnd As Integer
            Dim nStart As Integer = 0
            ' Both the end bound and the fallback size come from afOpen alone.
            nEnd = afOpen.Length
            If moIndicators.indAccumulationSwingIndex(nStart, nEnd, afOpen, afHigh, afLow, afClose, nPeriods, fLimitMove, afResult) Then
                If Not CleanData(afResult) Then
                    _modMain._SetVBAFailure(True)
                End If
            Else
                _modMain._SetVBAFailure(True)
                ReDim afResult(afOpen.Length - 1)
            End If
            Return afResult

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.CProperty("ADX", "OTIndi2016.CADX", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.eBoth)>
    <Editor.COTLanguageFunctions()>
    Public Function AverageDirectionalMovementIndex(ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return AverageDirectionalMovementIndex(_modMain.SymbolData.ArrHigh(), _modMain.SymbolData.ArrLow(), _modMain.SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.CProperty("ADX", "OTIndi2016.CADX", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.eBoth)>
    <Editor.COTLanguageFunctions()>
    Public Function AverageDirectionalMovementIndex(ByVal afHigh As Single(), ByVal afLow As Single(), ByVal afClose As Single(), ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim afADX As Single() = Nothing
        Dim afADXR As Single() = Nothing
        Dim afDIMinus As Single() = Nothing
        Dim afDIPlus As Single() = Nothing

        Try
            Dim nEnd As Integer
            Dim nStart As Integer = 0
            nEnd = afHigh.Length
            If moIndicators.indADX(nStart, nEnd, afHigh, afLow, afClose, nPeriods, afADX, afADXR, afDIPlus, afDIMinus) Then
                If Not CleanData(afADX) Then
                    _modMain._SetVBAFailure(True)
                End If
            Else
                _modMain._SetVBAFailure(True)
                ReDim afADX(afHigh.Length - 1)
            End If
            Return afADX

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.CProperty("ADX_R", "OTIndi2016.CADX", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.eNeither)>
    <Editor.COTLanguageFunctions()>
    Public Function AverageDirectionalMovementRating(ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return AverageDirectionalMovementRating(_modMain.SymbolData.ArrHigh(), _modMain.SymbolData.ArrLow(), _modMain.SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.CProperty("ADX_R", "OTIndi2016.CADX", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.eNeither)>
    <Editor.COTLanguageFunctions()>
    Public Function AverageDirectionalMovementRating(ByVal afHigh As Single(), ByVal afLow As Single(), ByVal afClose As Single(), ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim afADX As Single() = Nothing
        Dim afADXR As Single() = Nothing
        Dim afDIMinus As Single() = Nothing
        Dim afDIPlus As Single() = Nothing

        Try
            Dim nEnd As Integer
            Dim nStart As Integer = 0
            nEnd = afHigh.Length
            If moIndicators.indADX(nStart, nEnd, afHigh, afLow, afClose, nPeriods, afADX, afADXR, afDIPlus, afDIMinus) Then
                ' CleanData is applied only to afADXR; the other three outputs are dropped without
                ' cleaning.
                If Not CleanData(afADXR) Then
                    _modMain._SetVBAFailure(True)
                End If
            Else
                _modMain._SetVBAFailure(True)
                ReDim afADXR(afHigh.Length - 1)
            End If
            Return afADXR

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("AR_DOWN", "OTIndi2016.CAroon", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.eShorts)>
    Public Function AroonDown(ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return AroonDown(_modMain.SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.CProperty("AR_DOWN", "OTIndi2016.CAroon", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.eShorts)>
    <Editor.COTLanguageFunctions()>
    Public Function AroonDown(ByVal afData As Single(), ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim afDown As Single() = Nothing
        Dim afUp As Single() = Nothing
        Dim afOsc As Single() = Nothing

        Try
            Dim nEnd As Integer
            Dim nStart As Integer = 0
            nEnd = afData.Length
            ' The output order is up, down, oscillator. Swapping afUp and afDown in this call
            ' would swap the two lines that AroonUp and AroonDown return.
            If moIndicators.indAroonOscillator(nStart, nEnd, afData, nPeriods, afUp, afDown, afOsc) Then
                If Not CleanData(afDown) Then
                    _modMain._SetVBAFailure(True)
                End If
            Else
                _modMain._SetVBAFailure(True)
                ' As elsewhere, a failed call returns zeros sized from afData rather than Nothing.
                ReDim afDown(afData.Length - 1)
            End If
            Return afDown

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("AR_UP", "OTIndi2016.CAroon", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.eLongs)>
    Public Function AroonUp(ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return AroonUp(_modMain.SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("AR_UP", "OTIndi2016.CAroon", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.eLongs)>
    Public Function AroonUp(ByVal afData As Single(), ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim afDown As Single() = Nothing
        Dim afUp As Single() = Nothing
        Dim afOsc As Single() = Nothing

        Try
            Dim nEnd As Integer
            Dim nStart As Integer = 0
            nEnd = afData.Length
            If moIndicators.indAroonOscillator(nStart, nEnd, afData, nPeriods, afUp, afDown, afOsc) Then
                If Not CleanData(afUp) Then
                    _modMain._SetVBAFailure(True)
                End If
            Else
                _modMain._SetVBAFailure(True)
                ReDim afUp(afData.Length - 1)
            End If
            Return afUp

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("AROSC", "OTIndi2016.CAroonOscillator", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.eBoth)>
    Public Function AroonOscillator(ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return AroonOscillator(_modMain.SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("AROSC", "OTIndi2016.CAroonOscillator", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.eBoth)>
    Public Function AroonOscillator(ByVal afData As Single(), ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim afDown As Single() = Nothing
        Dim afUp As Single() = Nothing
        Dim afOsc As Single() = Nothing

        Try
            Dim nEnd As Integer
            Dim nStart As Integer = 0
            nEnd = afData.Length
            If moIndicators.indAroonOscillator(nStart, nEnd, afData, nPeriods, afUp, afDown, afOsc) Then
                If Not CleanData(afOsc) Then
                    _modMain._SetVBAFailure(True)
                End If
            Else
                _modMain._SetVBAFailure(True)
                ReDim afOsc(afData.Length - 1)
            End If
            Return afOsc

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("BOP", "OTIndi2016.CBalanceOfPower", "Indicator", "", "", "O,H,L,C", Editor.CProperty.enuLongsShorts.eBoth)>
    Public Function BalanceOfPower(ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return BalanceOfPower(_modMain.SymbolData.ArrOpen(), _modMain.SymbolData.ArrHigh(), _modMain.SymbolData.ArrLow(), _modMain.SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.CProperty("BOP", "OTIndi2016.CBalanceOfPower", "Indicator", "", "", "O,H,L,C", Editor.CProperty.enuLongsShorts.eBoth)>
    <Editor.COTLanguageFunctions()>
    Public Function BalanceOfPower(ByVal afOpen As Single(), ByVal afHigh As Single(), ByVal afLow As Single(), ByVal afClose As Single(), ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim afResult As Single() = Nothing

        Try
            Dim nEnd As Integer
            Dim nStart As Integer = 0
            ' nPeriods is passed straight to the library. Nothing here checks its range, so zero
            ' or negative values are left to indBalanceOfPower.
            nEnd = afOpen.Length
            If moIndicators.indBalanceOfPower(nStart, nEnd, afOpen, afHigh, afLow, afClose, nPeriods, afResult) Then
                If Not CleanData(afResult) Then
                    _modMain._SetVBAFailure(True)
                End If
            Else
                _modMain._SetVBAFailure(True)
                ReDim afResult(afOpen.Length - 1)
            End If
            Return afResult

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("BEAR", "OTIndi2016.CBearPower", "Indicator", "", "", "L,C", Editor.CProperty.enuLongsShorts.eBoth)>
    Public Function BearPower(ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return BearPower(_modMain.SymbolData.ArrLow(), _modMain.SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("BEAR", "OTIndi2016.CBearPower", "Indicator", "", "", "L,C", Editor.CProperty.enuLongsShorts.eBoth)>
    Public Function BearPower(ByVal afLow As Single(), ByVal afClose As Single(), ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim afResult As Single() = Nothing

        Try
            Dim nEnd As Integer
            Dim nStart As Integer = 0
            ' Both the end bound and the fallback size come from afLow.
            nEnd = afLow.Length
            If moIndicators.indBearPower(nStart, nEnd, afLow, afClose, nPeriods, afResult) Then
                If Not CleanData(afResult) Then
                    _modMain._SetVBAFailure(True)
                End If
            Else
                _modMain._SetVBAFailure(True)
                ReDim afResult(afLow.Length - 1)
            End If
            Return afResult

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    <Editor.CProperty("BETA", "OTIndi2016.CBeta", "Indicator", "", "", "", Editor.CProperty.enuLongsShorts.eBoth)>
    <Editor.COTLanguageFunctions()>
    Public Function Beta(ByVal nPeriods As Integer, ByVal sRefSymbol As String) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return Beta(_modMain.SymbolData.ArrClose(), nPeriods, sRefSymbol)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function


End Module
