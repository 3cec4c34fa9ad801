' Supplies per-bar series for the scripting language, each a Single array with one slot per
' SymbolData record and indexed like SymbolData.ArrDate, so results line up bar for bar. SDKData
' runs a registered plug-in indicator and returns either its long or its short entry filter. The
' time functions either mark bars with -1 (0 elsewhere) against a clock time or the daily session,
' or copy one date part of each bar, reading only SymbolData. The fundamental functions forward a
' numeric selector to PluginData. On a native exception accepted by the filter, each function logs
' it and returns Nothing instead of an array.
#If IG = 0 Then
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports Editor

Partial Public Module _modIndicators

    ''' <summary>
    ''' Returns the long or short entry-filter series of the indicator registered under
    ''' sIndicatorName. atParam is read by position, entry i feeding parameter i, so it needs at
    ''' least NumParameters entries in the indicator's own parameter order. When the name is not
    ''' registered or GetEntryFilterData returns False, it flags a failure through _SetVBAFailure
    ''' and returns an all-zero array of NumRec elements, so callers still get a correctly sized
    ''' series.
    ''' </summary>
    Public Function SDKData(ByVal sIndicatorName As String, ByVal bLong As Boolean, ByVal atParam() As ParameterInfo) As Single()
        Const FCT_NAME As String = "SDKData"
        Dim ErrorNumber As Integer = 0
        Dim InBuiltErrorNumber As Integer = 0
        Dim ErrorDescription As String = ""
        Dim InbuiltErrorDescription As String = ""
        Dim ErrorSource As String = FCT_NAME
        Dim sNativeExceptionInfo As String = String.Empty

        Try


            Dim atLSArray() As Single
            Dim afLong() As Single
            Dim afShort() As Single
            Dim bSeparateArrays As Boolean


            ' The collection maps a language-level indicator name to a class name; an unknown name
            ' goes straight to the failure path below.
            If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then

                Dim iIndicator As Integer
                Dim sClassname As String
                Dim oSDKIndi As DrasaDex.CIndicatorBase

                sClassname = CLanguageLib.mcolIndicators(sIndicatorName)

                ' A fresh indicator object is created on every call, so parameter values set below
                ' never carry over from one call to the next.
                oSDKIndi = DrasaDex.modMain.gdelCreatePlottable(sClassname)

                'Set up parameters
                For iIndicator = 0 To oSDKIndi.NumParameters - 1
                    ' String and enum parameters take the text in sValue, and every other type
                    ' takes the numeric nValue, so each ParameterInfo must have the field filled
                    ' that matches the indicator's declared type.
                    If oSDKIndi.ParameterType(iIndicator) = DrasaDex.enuParamType.enuParamTypeString Then
                        oSDKIndi.ParameterValueString(iIndicator) = atParam(iIndicator).sValue
                    ElseIf oSDKIndi.ParameterType(iIndicator) = DrasaDex.enuParamType.enuParamTypeEnum Then
                        oSDKIndi.ParameterValueEnum(iIndicator) = atParam(iIndicator).sValue
                    Else
                        oSDKIndi.ParameterValue(iIndicator) = atParam(iIndicator).nValue
                    End If
                Next

                ' Both arrays are filled by this one call. The one that bLong does not pick is
                ' discarded, along with bSeparateArrays.
                If oSDKIndi.GetEntryFilterData(SymbolData, New OTIndi2016.CIndicatorLib, afLong, afShort, bSeparateArrays) Then
                    ' CleanData runs in place and only on the array that is returned.
                    If bLong Then
                        OTIndi2016.CIndicatorLib.CleanData(afLong)
                        Return afLong
                    Else
                        OTIndi2016.CIndicatorLib.CleanData(afShort)
                        Return afShort
                    End If
                End If

            End If

            ' Reached on both failure paths: an unregistered name or a False result from
            ' GetEntryFilterData. Sizing with NumRec - 1 gives indices 0 to NumRec - 1, every
            ' element 0.
            _SetVBAFailure(True)
            atLSArray = New Single(SymbolData.NumRec - 1) {}
            Return atLSArray
        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            ' Exit Function returns Nothing, so callers of any function in this module must cope
            ' with a missing array after a logged exception.
            Exit Function
        End Try

    End Function


    ''' <summary>
    ''' Marks with -1 each bar whose time of day is at or after nHour:nMinutes and leaves 0
    ''' elsewhere. The date part is ignored, so the test repeats every day. With the default 9, 30,
    ''' a 09:30 bar gives -1 and a 09:29 bar gives 0.
    ''' </summary>
    <COTLanguageFunctions()>
    <CProperty("AfterTime", "", "Time", "9, 30")>
    Public Function AfterTime(ByVal nHour As Integer, ByVal nMinutes As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try


            Dim tStartTime As TimeSpan
            Dim atTime() As Date
            Dim i As Integer
            Dim atReturn() As Single
            ' Seconds are fixed at zero, so a bar stamped 09:30:45 still counts as at or after 9,
            ' 30. An hour of 24 or more makes a span of a day or longer, which no TimeOfDay
            ' reaches, so every bar stays 0.
            tStartTime = New TimeSpan(nHour, nMinutes, 0)

            ' ReDim leaves every element at 0, so only bars that pass the test need writing.
            ReDim atReturn(SymbolData.NumRec - 1)

            atTime = SymbolData.ArrDate
            For i = 0 To SymbolData.NumRec - 1
                If atTime(i).TimeOfDay >= tStartTime Then
                    atReturn(i) = -1
                End If
            Next i

            Return atReturn

        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Exact complement of AfterTime for the same arguments: the strict &lt; here against &gt;=
    ''' there means each bar is flagged by exactly one of the two. With 9, 30, a 09:29 bar gives -1
    ''' and a 09:30 bar gives 0.
    ''' </summary>
    <COTLanguageFunctions()>
    <CProperty("BeforeTime", "", "Time", "9, 30")>
    Public Function BeforeTime(ByVal nHour As Integer, ByVal nMinutes As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim tStartTime As TimeSpan
            Dim atTime() As Date
            Dim i As Integer
            Dim atReturn() As Single
            tStartTime = New TimeSpan(nHour, nMinutes, 0)

            ReDim atReturn(SymbolData.NumRec - 1)

            atTime = SymbolData.ArrDate
            For i = 0 To SymbolData.NumRec - 1
                If atTime(i).TimeOfDay < tStartTime Then
                    atReturn(i) = -1
                End If
            Next i

            Return atReturn

        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Marks with -1 each bar inside its own day's window. The window starts
    ''' nHourAfter:nMinutesAfter after the date MakeTradeDate returns and ends at the date
    ''' MakeCloseDate returns, both ends inclusive.
    ''' </summary>
    <COTLanguageFunctions()>
    <CProperty("AfterSessionOpen", "", "Time", "0, 30")>
    Public Function AfterSessionOpen(ByVal nHourAfter As Integer, ByVal nMinutesAfter As Integer) As Single()
        Const FCT_NAME As String = "AfterSessionOpen"
        Dim ErrorNumber As Integer = 0
        Dim InBuiltErrorNumber As Integer = 0
        Dim ErrorDescription As String = ""
        Dim InbuiltErrorDescription As String = ""
        Dim ErrorSource As String = FCT_NAME
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim atDate() As Date
            Dim atReturn() As Single
            Dim i As Integer
            Dim tpPeriod As DrasaDex.INSTradePeriodPC
            Dim tSessionOpen As Date
            Dim tSessionClose As Date
            Dim tafterSpan As TimeSpan

            ' The daily trade period with compression 1 is used whatever the chart's own
            ' periodicity, so each bar is compared with the session of the day it falls in.
            tpPeriod = SymbolData.TradePeriod(DrasaDex.enuPeriodicity.enuPeriodDaily, 1)
            tafterSpan = New TimeSpan(nHourAfter, nMinutesAfter, 0)
            ReDim atReturn(SymbolData.NumRec - 1)
            atDate = SymbolData.ArrDate

            For i = 0 To SymbolData.NumRec - 1
                ' Both window ends are recomputed from each bar's own date, so days with different
                ' session times are each handled. Example: if MakeTradeDate gives 09:30 and
                ' MakeCloseDate 16:00, the default 0, 30 flags bars from 10:00 to 16:00. An offset
                ' reaching past the close leaves the whole day at 0.
                tSessionOpen = tpPeriod.MakeTradeDate(atDate(i)).Add(tafterSpan)
                tSessionClose = tpPeriod.MakeCloseDate(atDate(i))
                If atDate(i) >= tSessionOpen AndAlso atDate(i) <= tSessionClose Then
                    atReturn(i) = -1
                End If
            Next

            Return atReturn

        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Mirror of AfterSessionOpen. The window starts at the MakeTradeDate result and ends
    ''' nHourPrior:nMinutePrior before the MakeCloseDate result, inclusive at both ends.
    ''' </summary>
    <COTLanguageFunctions()>
    <CProperty("BeforeSessionClose", "", "Time", "0, 30")>
    Public Function BeforeSessionClose(ByVal nHourPrior As Integer, ByVal nMinutePrior As Integer) As Single()
        Const FCT_NAME As String = "BeforeSessionClose"
        Dim ErrorNumber As Integer = 0
        Dim InBuiltErrorNumber As Integer = 0
        Dim ErrorDescription As String = ""
        Dim InbuiltErrorDescription As String = ""
        Dim ErrorSource As String = FCT_NAME
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim atDate() As Date
            Dim atReturn() As Single
            Dim i As Integer
            Dim tpPeriod As DrasaDex.INSTradePeriodPC
            Dim tSessionOpen As Date
            Dim tSessionClose As Date
            Dim tafterPrior As TimeSpan

            tpPeriod = SymbolData.TradePeriod(DrasaDex.enuPeriodicity.enuPeriodDaily, 1)
            tafterPrior = New TimeSpan(nHourPrior, nMinutePrior, 0)
            ReDim atReturn(SymbolData.NumRec - 1)
            atDate = SymbolData.ArrDate

            For i = 0 To SymbolData.NumRec - 1
                tSessionOpen = tpPeriod.MakeTradeDate(atDate(i))
                ' Example: with 09:30 from MakeTradeDate, 16:00 from MakeCloseDate and the default
                ' 0, 30, bars from 09:30 through 15:30 give -1 and a 15:31 bar gives 0.
                tSessionClose = tpPeriod.MakeCloseDate(atDate(i)).Subtract(tafterPrior)
                If atDate(i) >= tSessionOpen AndAlso atDate(i) <= tSessionClose Then
                    atReturn(i) = -1
                End If
            Next

            Return atReturn

        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Copies each bar's calendar year into the series as a Single. A four-digit year is far below
    ''' the 2^24 limit of exact integers in Single, so no rounding occurs.
    ''' </summary>
    <COTLanguageFunctions()>
    <CProperty("BarYear", "", "Time")>
    Public Function BarYear() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim i As Integer
            Dim atDate() As Date
            Dim atReturn() As Single
            atDate = SymbolData.ArrDate
            ReDim atReturn(SymbolData.NumRec - 1)
            For i = 0 To SymbolData.NumRec - 1
                atReturn(i) = atDate(i).Year
            Next i
            Return atReturn
        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Month numbers run from 1 for January to 12 for December.
    ''' </summary>
    <COTLanguageFunctions()>
    <CProperty("BarMonth", "", "Time")>
    Public Function BarMonth() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim i As Integer
            Dim atDate() As Date
            Dim atReturn() As Single
            atDate = SymbolData.ArrDate
            ReDim atReturn(SymbolData.NumRec - 1)
            For i = 0 To SymbolData.NumRec - 1
                atReturn(i) = atDate(i).Month
            Next i
            Return atReturn
        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Day of the month per bar, from 1 to at most 31.
    ''' </summary>
    <COTLanguageFunctions()>
    <CProperty("BarDayOfMonth", "", "Time")>
    Public Function BarDayOfMonth() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim i As Integer
            Dim atDate() As Date
            Dim atReturn() As Single
            atDate = SymbolData.ArrDate
            ReDim atReturn(SymbolData.NumRec - 1)
            For i = 0 To SymbolData.NumRec - 1
                atReturn(i) = atDate(i).Day
            Next
            Return atReturn
        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' DayOfWeek is stored as its enum value, which runs from 0 for Sunday to 6 for Saturday, so a
    ''' Monday bar yields 1.
    ''' </summary>
    <COTLanguageFunctions()>
    <CProperty("BarDayOfWeek", "", "Time")>
    Public Function BarDayOfWeek() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim i As Integer
            Dim atDate() As Date
            Dim atReturn() As Single
            atDate = SymbolData.ArrDate
            ReDim atReturn(SymbolData.NumRec - 1)
            For i = 0 To SymbolData.NumRec - 1
                atReturn(i) = atDate(i).DayOfWeek
            Next
            Return atReturn
        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' DayOfYear runs from 1 to 366, the last only in leap years. 1 January gives 1, and 31
    ''' December gives 365 or 366.
    ''' </summary>
    <COTLanguageFunctions()>
    <CProperty("BarDayOfYear", "", "Time")>
    Public Function BarDayOfYear() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim i As Integer
            Dim atDate() As Date
            Dim atReturn() As Single
            atDate = SymbolData.ArrDate
            ReDim atReturn(SymbolData.NumRec - 1)
            For i = 0 To SymbolData.NumRec - 1
                atReturn(i) = atDate(i).DayOfYear
            Next
            Return atReturn
        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Hour from 0 to 23 on the bar's own timestamp. Minutes and seconds are dropped, so 09:59
    ''' yields 9.
    ''' </summary>
    <COTLanguageFunctions()>
    <CProperty("BarHour", "", "Time")>
    Public Function BarHour() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim i As Integer
            Dim atDate() As Date
            Dim atReturn() As Single
            atDate = SymbolData.ArrDate
            ReDim atReturn(SymbolData.NumRec - 1)
            For i = 0 To SymbolData.NumRec - 1
                atReturn(i) = atDate(i).Hour
            Next
            Return atReturn
        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Minute within the hour, from 0 to 59. Hour and seconds are dropped, so 14:07:30 yields 7.
    ''' </summary>
    <COTLanguageFunctions()>
    <CProperty("BarMinute", "", "Time")>
    Public Function BarMinute() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim i As Integer
            Dim atDate() As Date
            Dim atReturn() As Single
            atDate = SymbolData.ArrDate
            ReDim atReturn(SymbolData.NumRec - 1)
            For i = 0 To SymbolData.NumRec - 1
                atReturn(i) = atDate(i).Minute
            Next i
            Return atReturn
        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' For each bar, counts how many bars separate it from the start of its trading day as found
    ''' through the daily trade date, so a bar at that start gives 0.
    ''' </summary>
    <COTLanguageFunctions()>
    <CProperty("NumBarsSinceOpen", "", "Time")>
    Public Function NumBarsSinceOpen() As Single()
        Const FCT_NAME As String = "NumBarsSinceOpen"
        Dim ErrorNumber As Integer = 0
        Dim InBuiltErrorNumber As Integer = 0
        Dim ErrorDescription As String = ""
        Dim InbuiltErrorDescription As String = ""
        Dim ErrorSource As String = FCT_NAME
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim atDate() As Date
            Dim atReturn() As Single
            Dim i As Integer
            Dim dt As Date
            Dim dBOFirstDate As Integer
            Dim tp As DrasaDex.INSTradePeriodPC
            Dim tpDaily As DrasaDex.INSTradePeriodPC


            ' tp follows the chart's own periodicity and compression and serves only the fallback
            ' count; tpDaily only supplies each bar's daily trade date.
            tp = SymbolData.TradePeriod(SymbolData.Periodicity, SymbolData.Compression)
            tpDaily = SymbolData.TradePeriod(DrasaDex.enuPeriodicity.enuPeriodDaily, 1)
            atDate = SymbolData.ArrDate
            ReDim atReturn(SymbolData.NumRec - 1)
            For i = 0 To SymbolData.NumRec - 1
                dt = tpDaily.MakeTradeDate(atDate(i))
                ' A non-negative result is used as the record index for dt, and the count is a
                ' plain index difference. Example: the day's record at 100 and bar i = 103 give 3.
                dBOFirstDate = SymbolData.FindRecordByDate(dt)
                If dBOFirstDate >= 0 Then
                    atReturn(i) = i - dBOFirstDate
                Else
                    ' When no record index is found for dt, the count comes from TBO values
                    ' instead: the bar's TBO minus the TBO that the chart's own period assigns to
                    ' dt. This yields a count even without a record stamped at dt.
                    atReturn(i) = SymbolData.TBO(i) - tp.ConvertDateToTBO(dt)
                End If
            Next i
            Return atReturn
        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Fundamental series come from PluginData with the plug-in name Fundamental, True and a
    ''' one-element Single array holding a selector. The functions in this group differ only in that
    ''' selector and their CProperty entry; here the selector is 1.
    ''' </summary>
    <CProperty("EPS", "OTIndi2016.CFundamental", "Fundamentals", "", "Basic EPS")>
    <COTLanguageFunctions()>
    Public Function BasicEPS() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            ' The series is returned exactly as PluginData gives it, with no CleanData step such
            ' as SDKData applies.
            Return PluginData("Fundamental", True, New Single() {1})

        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Same PluginData request as BasicEPS, with selector 2.
    ''' </summary>
    <CProperty("NETINC", "OTIndi2016.CFundamental", "Fundamentals", "", "Net Income")>
    <COTLanguageFunctions()>
    Public Function NetIncome() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Return PluginData("Fundamental", True, New Single() {2})

        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Same request again, with selector 3. The order of the two attributes does not change what is
    ''' passed.
    ''' </summary>
    <COTLanguageFunctions()>
    <CProperty("OPINC", "OTIndi2016.CFundamental", "Fundamentals", "", "Operating Income")>
    Public Function OperatingIncome() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Return PluginData("Fundamental", True, New Single() {3})

        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function


    ''' <summary>
    ''' Selector 4 through the same Fundamental request.
    ''' </summary>
    <CProperty("CASHEQ", "OTIndi2016.CFundamental", "Fundamentals", "", "Cash And Equivalents")>
    <COTLanguageFunctions()>
    Public Function CashAndEquivalents() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Return PluginData("Fundamental", True, New Single() {4})

        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Selector 5 through the same Fundamental request.
    ''' </summary>
    <CProperty("CASHFLW", "OTIndi2016.CFundamental", "Fundamentals", "", "Free Cash Flow")>
    <COTLanguageFunctions()>
    Public Function FreeCashFlow() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Return PluginData("Fundamental", True, New Single() {5})

        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Selector 6 through the same Fundamental request.
    ''' </summary>
    <CProperty("CASHOP", "OTIndi2016.CFundamental", "Fundamentals", "", "Net Cash From Operating Activities")>
    <COTLanguageFunctions()>
    Public Function NetCashFromOperatingActivities() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Return PluginData("Fundamental", True, New Single() {6})

        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Selector 7 through the same Fundamental request. A ratio arrives in the same Single series
    ''' shape as the absolute amounts.
    ''' </summary>
    <CProperty("DEBTEQ", "OTIndi2016.CFundamental", "Fundamentals", "", "Total Debt Equity Ratio")>
    <COTLanguageFunctions()>
    Public Function TotalDebtEquityRatio() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Return PluginData("Fundamental", True, New Single() {7})

        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Selector 9 through the same Fundamental request. As in the rest of the group, a logged
    ''' native exception yields Nothing rather than an empty series.
    ''' </summary>
    <CProperty("OPINCBD", "OTIndi2016.CFundamental", "Fundamentals", "", "Operating Income Before Depreciation")>
    <COTLanguageFunctions()>
    Public Function OperatingIncomeBeforeDepreciation() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Return PluginData("Fundamental", True, New Single() {9})

        Catch ex As System.Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.NewLine + ControlChars.NewLine + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.NewLine + sNativeExceptionInfo, False)
            Exit Function
        End Try

    End Function

End Module
#End If
