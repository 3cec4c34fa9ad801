' Provides five fundamental-data indicator functions for the scripting language and a small
' parameter structure. Each function is a single PluginData call that passes a plugin name and
' True, and returns the resulting Single array. The CProperty attributes register each function
' under a short code, a handler class and the Fundamentals category. Every call shares the same
' native-exception filter and logging path.
Imports DrasaDex.modGlobals
Imports DrasaDex.modOTError
Imports Editor


Partial Public Module _modIndicators


#Region "Fundamentals"

    ''' <summary>
    ''' Passes plugin name "Fundamental" with the one-element selector 10; the other Fundamental
    ''' functions differ only in this selector and their registration.
    ''' </summary>
    <CProperty("GRMRG", "OTIndi2016.CFundamental", "Fundamentals", , "Gross Margin", , CProperty.enuLongsShorts.eLong)> _
    <COTLanguageFunctions()> _
    Public Function GrossMargin() As Single()
        'OLANG_COTLanguageFunctionsARGS: fundamental()
        Dim sNativeExceptionInfo As String = String.Empty

        ' The When filter runs before the stack unwinds, so GetExceptionPointers still sees the
        ' faulting context. The exception is caught and logged only if FilterNativeException
        ' returns True; otherwise it propagates to the caller.
        Try
            Return PluginData("Fundamental", True, New Single() {10})
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            ' After logging, control reaches End Function without a Return, so the function yields
            ' Nothing rather than an array, and callers must allow for that.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try
    End Function
    ''' <summary>
    ''' Same pattern as GrossMargin, with selector 11.
    ''' </summary>
    <COTLanguageFunctions()> _
        <CProperty("PRMRG", "OTIndi2016.CFundamental", "Fundamentals", , "Profit Margin", , CProperty.enuLongsShorts.eLong)> _
    Public Function ProfitMargin() As Single()
        'OLANG_COTLanguageFunctionsARGS: fundamental()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return PluginData("Fundamental", True, New Single() {11})
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try
    End Function
    ''' <summary>
    ''' Same pattern as GrossMargin, with selector 8.
    ''' </summary>
    <COTLanguageFunctions()> _
       <CProperty("OPERPR", "OTIndi2016.CFundamental", "Fundamentals", , "Operating Profit", , CProperty.enuLongsShorts.eLong)> _
    Public Function OperatingProfit() As Single()
        'OLANG_COTLanguageFunctionsARGS: fundamental()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return PluginData("Fundamental", True, New Single() {8})
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try
    End Function


    ''' <summary>
    ''' Same pattern as GrossMargin, with selector 13.
    ''' </summary>
    <CProperty("EPSEST", "OTIndi2016.CFundamental", "Fundamentals", , "Earnings Estimate", , CProperty.enuLongsShorts.eLong)> _
    <COTLanguageFunctions()> _
    Public Function EarningsEstimate() As Single()
        'OLANG_COTLanguageFunctionsARGS: fundamental()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return PluginData("Fundamental", True, New Single() {13})
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the four functions above, this one uses the "DaysToEarnings" plugin and its own
    ''' handler class.
    ''' </summary>
    <CProperty("DTOE", "OTIndi2016.CDaysToEarnings", "Fundamentals", , "Days to Earnings Report Date", , CProperty.enuLongsShorts.eLong)> _
    <COTLanguageFunctions()> _
    Public Function DaysToEarnings() As Single()
        'OLANG_COTLanguageFunctionsARGS:
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' Nothing is passed in place of a selector array, because this plugin is called
            ' without one.
            Return PluginData("DaysToEarnings", True, Nothing)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try
    End Function

#End Region

    Public Structure ParameterInfo
        Dim nType As DrasaDex.enuParamType
        Dim sName As String
        Dim sValue As String
        Dim nValue As Single

        ''' <summary>
        ''' Sets only the name and type, so sValue stays Nothing and nValue stays 0 until they are
        ''' assigned separately.
        ''' </summary>
        Public Sub New(ByVal sName As String, ByVal nType As DrasaDex.enuParamType)
            Me.sName = sName
            Me.nType = nType
        End Sub
    End Structure

End Module
